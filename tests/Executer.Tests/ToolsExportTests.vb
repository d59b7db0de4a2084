Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SybeTia.Executer
Imports System.Windows.Forms
Imports View = SolidWorks.Interop.sldworks.View
Imports Xunit

''' <summary>
''' The export, drawing and data tools, driven as the client drives them: the executer creates the
''' tool and its configuration, LOAD_TOOL hands it the CAD application, its views are shown, then
''' EXECUTE. Results are read from the files, properties and tables the tools leave.
''' </summary>
Public Class ToolsExportTests
    Implements IDisposable

    Private Const ErrorMark As String = "[ERROR]"
    Private ReadOnly app As New SldWorks()
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    Private ReadOnly host As New Form()

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(folder, "config"))
        MCContext.APPINSTANCE = New TestHost(app)
        LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_ERROR_MESSAGE = ErrorMark
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
        ' The folder itself stays: Mono's file dialog opens in the last folder it showed, and hangs
        ' when that is gone.
        For Each entry In New DirectoryInfo(folder).GetFileSystemInfos()
            If TypeOf entry Is DirectoryInfo Then CType(entry, DirectoryInfo).Delete(True) Else entry.Delete()
        Next
    End Sub

    ''' <summary>
    ''' The tool of the ID, loaded and configured, with its views shown. The configuration is
    ''' changed by <paramref name="configure"/> and given to the tool as the settings view does.
    ''' </summary>
    Private Function LoadTool(id As String, docTypes As swDocumentTypes_e(), Optional configure As Action(Of MCEToolConfig) = Nothing) As IMCETool
        Dim toolInfo As New Tool With {.ID = id, .Title = "", .RequiredSWVersion = "", .ModuleID = "", .AvailabledInDocuments = docTypes}
        Dim executer As New Executer()
        executer.Load(New List(Of Tool) From {toolInfo})
        executer.LoadAndUpdateToolConfig(toolInfo)
        Dim data = executer.ToolsData.Single()
        Dim tool As IMCETool = data.toolExecuteInstance
        Dim config = data.ToolConfigurations.First()
        configure?.Invoke(config)
        tool.Load(app)
        For Each control In {tool.GetConfigView(data.ToolConfigurations), tool.GetConsoleView(), tool.GetMainView()}.OfType(Of Control)()
            host.Controls.Add(control)
        Next
        host.Show()
        tool.SetCurrentConfig(config)
        Return tool
    End Function

    Private Shared Sub SetOption(config As MCEToolConfig, name As String, optionName As String)
        Dim prop = config.Properties.First(Function(p) p.Name = name)
        prop.Value = prop.Options.First(Function(o) o.Name = optionName)
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, Optional name As String = Nothing) As T
        Return parent.Controls.Find(name, True).OfType(Of T).FirstOrDefault()
    End Function

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Shared Function ConsoleText(tool As IMCETool) As String
        Return AllControls(CType(tool.GetConsoleView(), Control)).OfType(Of RichTextBox).Single().Text
    End Function

    ''' <summary>Hands the next modal dialog, once shown, to the action.</summary>
    Private Shared Sub OnNextDialog(answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next dialog: a file name for a file dialog, else the button's text.</summary>
    Private Shared Sub AnswerDialog(answer As String)
        OnNextDialog(Sub(dialog)
                         Dim fileName = AllControls(dialog).OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                         If fileName IsNot Nothing Then fileName.Text = answer
                         AllControls(dialog).OfType(Of Button).First(Function(b) fileName IsNot Nothing AndAlso {"Save", "Open"}.Contains(b.Text) OrElse b.Text.Replace("&", "") = answer).PerformClick()
                     End Sub)
    End Sub

    ''' <summary>Lets the queued settings of the settings view reach the tool.</summary>
    Private Shared Sub Wait(milliseconds As Integer)
        Dim deadline = DateTime.Now.AddMilliseconds(milliseconds)
        While DateTime.Now < deadline
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>A decoder code of the words, such as &lt;SW·DOC·Name&gt;.</summary>
    Private Shared Function Code(ParamArray words As String()) As String
        Return $"<{String.Join(DecoderManager.SeparatorCharString, words)}>"
    End Function

    Private Function SavedPart(name As String, ParamArray bodies As Body2()) As PartDoc
        Dim part As New PartDoc(Path.Combine(folder, name & ".SLDPRT"))
        For Each body In bodies
            part.AddBody(body)
        Next
        part.Save3(0, 0, 0)
        app.AddDocument(part)
        Return part
    End Function

    ''' <summary>A box-shaped body with its corners.</summary>
    Private Shared Function Box(name As String, x As Double, y As Double, z As Double, Optional sheetMetal As Boolean = False) As Body2
        Dim body As New Body2 With {.Name = name, .Box = {0, 0, 0, x, y, z}, .SheetMetal = sheetMetal}
        For Each corner In From cx In {0, x} From cy In {0, y} From cz In {0, z} Select New Double() {cx, cy, cz}
            body.AddVertex(New Vertex With {.Point = corner})
        Next
        Return body
    End Function

    ''' <summary>A cut-list folder of the bodies, which are added to the part.</summary>
    Private Function CutList(part As PartDoc, name As String, type As swCutListType_e, ParamArray bodies As Body2()) As Feature
        Dim folder As New BodyFolder With {.CutListType = type}
        folder.Bodies.AddRange(bodies.Select(Function(b) part.AddBody(b)))
        Return part.AddFeature(New Feature With {.Name = name, .TypeName = "CutListFolder", .SpecificFeature = folder})
    End Function

    Private Function SavedDrawing(path As String, ParamArray sheets As String()) As DrawingDoc
        Dim drawing As New DrawingDoc(path)
        drawing.Sheets.AddRange(sheets.Select(Function(name) New Sheet With {.Name = name}))
        drawing.Save3(0, 0, 0)
        Return drawing
    End Function

    <Fact>
    Public Sub SaveStepAsksForTheFileAndSaveXtWritesTheConfiguredOne()
        SavedPart("Bracket", Box("Body", 0.1, 0.05, 0.01))
        Dim stepTool = LoadTool("FE8DF96C-AA01-49C8-B602-9D70A3048702", {swDocumentTypes_e.swDocPART})
        Dim stepFile = Path.Combine(folder, "Bracket.step")
        AnswerDialog(stepFile)
        stepTool.Execute()
        Assert.StartsWith("swDocPART Bracket.SLDPRT", File.ReadAllText(stepFile))
        Assert.Equal(0, app.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP))

        Dim xtFile = Path.Combine(folder, "Bracket.x_t")
        Dim xtTool = LoadTool("0DB4F2BF-76F5-4661-B610-E6A42B2C86DD", {swDocumentTypes_e.swDocPART}, Sub(c) c.SetPropertyValue("OUTPUT_FILE_PATH", xtFile))
        xtTool.Execute()
        Assert.Contains("body Body", File.ReadAllText(xtFile))
        Assert.DoesNotContain(ErrorMark, ConsoleText(stepTool) & ConsoleText(xtTool))
    End Sub

    <Fact>
    Public Sub ExportPartConfigurationsToDxfWritesEachConfigurationsFlatPattern()
        Dim part = SavedPart("Plate", Box("Sheet", 0.2, 0.1, 0.002, True))
        part.AddConfiguration3("Long", "", "", 0)
        part.AddConfiguration3("Long FLAT", "", "", 0)
        Dim tool = LoadTool("D434288C-2B41-4CE8-B72A-669474FB7D0B", {swDocumentTypes_e.swDocPART},
            Sub(c)
                c.SetPropertyValue("EXPORT_PATH", Path.Combine(folder, "dxf"))
                SetOption(c, "EXPORT_EXTENSION", "EXPORT_EXTENSION_DXF_OPT")
            End Sub)
        tool.Execute()
        Assert.Equal({"Plate_Default.DXF", "Plate_Long.DXF"}, Directory.GetFiles(Path.Combine(folder, "dxf")).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Contains("flat pattern Sheet", File.ReadAllText(Path.Combine(folder, "dxf", "Plate_Long.DXF")))
    End Sub

    <Fact>
    Public Sub SplitDrawingWritesOneDrawingPerSheet()
        app.AddDocument(SavedDrawing(Path.Combine(folder, "Plans.SLDDRW"), "Sheet1", "Sheet2"))
        Dim output = Directory.CreateDirectory(Path.Combine(folder, "split")).FullName
        Dim tool = LoadTool("6411B2DB-DF79-4F85-9227-0E7001CA50B7", {swDocumentTypes_e.swDocDRAWING}, Sub(c) c.SetPropertyValue("OUTPUT_FOLDER", output))
        tool.Execute()
        Assert.Contains("sheet Sheet1", File.ReadAllText(Path.Combine(output, "Plans-Sheet1.SLDDRW")))
        Assert.DoesNotContain("sheet Sheet2", File.ReadAllText(Path.Combine(output, "Plans-Sheet1.SLDDRW")))
        Assert.Contains("sheet Sheet2", File.ReadAllText(Path.Combine(output, "Plans-Sheet2.SLDDRW")))
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))

        ' A drawing with one sheet gives its one copy.
        app.AddDocument(SavedDrawing(Path.Combine(folder, "Cover.SLDDRW"), "Front"))
        tool.Execute()
        Assert.Equal({"Plans-Sheet1.SLDDRW", "Plans-Sheet2.SLDDRW", "Cover-Front.SLDDRW"}.OrderBy(Function(n) n), Directory.GetFiles(output).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub ExportFacesToDxfWritesTheSelectedPlanarFacesOfAComponent()
        Dim body = Box("Body", 0.1, 0.1, 0.01)
        Dim top = body.AddFace(New Face2 With {.FaceId = 1, .Area = 0.01})
        Dim curved = body.AddFace(New Face2 With {.FaceId = 2, .Area = 0.02, .Planar = False})
        body.AddFace(New Face2 With {.FaceId = 3, .Area = 0.001})
        Dim part = SavedPart("Lid", body)
        Dim assembly As New AssemblyDoc(Path.Combine(folder, "Box.SLDASM"))
        assembly.AddComponent(part)
        app.AddDocument(assembly)
        Dim output = Path.Combine(folder, "faces")
        ' The default name code, with a suffix added: the file is named after the part.
        Dim tool = LoadTool("60AF71C7-5E27-4C07-A1FC-E0E5EA8545DD", {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY},
            Sub(c)
                c.SetPropertyValue("OUTPUT_FOLDER_PATH", output)
                c.SetPropertyValue("DWG_OUTPUT_NAME_CODE", CStr(c.GetPropertyValue("DWG_OUTPUT_NAME_CODE")) & "-top")
            End Sub)

        ' Nothing selected: nothing written.
        tool.Execute()
        Assert.False(Directory.Exists(output))

        assembly.Extension.MultiSelect2({top, curved}, False, Nothing)
        tool.Execute()
        Dim lines = File.ReadAllLines(Path.Combine(output, "Lid-top.DXF"))
        Assert.Contains("face 1", lines)
        Assert.DoesNotContain("face 2", lines)
        Assert.Same(assembly, app.ActiveDoc)
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub DrawingDimensionsNumberingCodesTheSelectedDimensionsAndClearsThem()
        Dim part = SavedPart("Shaft", Box("Body", 0.2, 0.03, 0.03))
        Dim drawing As New DrawingDoc(Path.Combine(folder, "Shaft.SLDDRW"))
        drawing.Sheets.Add(New Sheet With {.Name = "Sheet1"})
        Dim view = drawing.IGetCurrentSheet().AddView(New View With {.Name = "Drawing View1", .ReferencedDocument = part, .Position = {0.1, 0.1}})
        Dim dims = {"D1", "D2"}.Select(Function(name) view.AddDisplayDimension(New DisplayDimension(New Dimension With {.Name = name}))).ToArray()
        dims(0).Annotation.SetPosition(0.15, 0.12, 0)
        dims(1).Annotation.SetPosition(0.05, 0.12, 0)
        app.AddDocument(drawing)
        Dim tool = LoadTool("6FF42E6E-0E87-4197-976F-032F6962B067", {swDocumentTypes_e.swDocDRAWING})

        drawing.Extension.MultiSelect2(dims, False, Nothing)
        tool.Execute()
        Assert.Equal({"N.101", "N.102"}, dims.OrderBy(Function(d) d.Annotation.Position(0)).Select(Function(d) d.GetLowerText()))
        Dim stored As String = Nothing
        drawing.Extension.CustomPropertyManager("").Get5("MCDDN_Drawing View1", False, Nothing, stored, Nothing)
        Assert.Contains("""Position"":2", stored)
        ' A numeric code asked for after a run in letters is numeric.
        Assert.Equal("N.205", New ViewObjectHelper.ViewObjCode(2, 5) With {.LastExecutedCodeFormat = ViewObjectHelper.CodeFormat_e.AlphaGroup}.ToFormatted(ViewObjectHelper.CodeFormat_e.NumericStep))

        Find(Of RadioButton)(CType(tool.GetMainView(), Control), "rbClearAllSheets").Checked = True
        tool.Execute()
        Assert.All(dims, Sub(d) Assert.Equal("", d.GetLowerText()))
        Assert.Null(drawing.Extension.CustomPropertyManager("").GetNames())
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub DecoderTesterPreviewsCodesOnTheActivePartAndCutList()
        Dim part = SavedPart("Frame", Box("Tube", 1, 0.04, 0.04))
        Dim cutList = part.AddFeature(New Feature With {.Name = "Tube<1>", .TypeName = "CutListFolder", .SpecificFeature = New BodyFolder()})
        part.Extension.MultiSelect2({cutList}, False, Nothing)
        Dim tool = LoadTool("5B9DCBAA-4ECB-4DF7-A946-3CFE203809E7", {swDocumentTypes_e.swDocPART})
        Dim view = CType(tool.GetMainView(), Control)
        tool.Execute()

        Assert.NotEmpty(Find(Of TreeView)(view, "tvMCDModelTree").Nodes)
        ' The part is expanded again under the cut list's PARENTDOC, whose codes are picked there.
        Dim sw = Find(Of TreeView)(view, "tvMCDModelTree").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text.StartsWith("SW "))
        Dim cutListNode = sw.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text.StartsWith("CUTLIST "))
        Assert.NotEmpty(cutListNode.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text.StartsWith("PARENTDOC ")).Nodes)
        Find(Of TextBox)(view, "tbInsertCode").Text = Code("SW", "DOC", "Name") & "-" & Code("SW", "CUTLIST", "NAME")
        Assert.Equal("Frame-Tube<1>", Find(Of TextBox)(view, "tbInsertedCodePreview").Text)
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub ExportBomToExcelSavesTheAssemblysBillOfMaterials()
        Dim template = Path.Combine(folder, "bom.sldbomtbt")
        File.WriteAllText(template, "")
        Dim assembly As New AssemblyDoc(Path.Combine(folder, "Cart.SLDASM"))
        Dim wheel = SavedPart("Wheel")
        assembly.AddComponent(wheel)
        assembly.AddComponent(wheel)
        assembly.AddComponent(SavedPart("Pin"), assembly.AddComponent(New AssemblyDoc(Path.Combine(folder, "Hinge.SLDASM"))))
        Dim tool = LoadTool("8DEAEAC0-068D-40AA-9D8B-B5507392FD02", {swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING},
            Sub(c)
                c.SetPropertyValue("BOM_TEMPLATE", template)
                SetOption(c, "BOM_TYPE", "BOM_TYPE_PARTS_ONLY_OPT")
            End Sub)

        ' A part is refused.
        tool.Execute()
        Assert.Contains(ErrorMark, ConsoleText(tool))

        app.AddDocument(assembly)
        Dim target = Path.Combine(folder, "Cart.xls")
        AnswerDialog(target)
        tool.Execute()
        Assert.Equal({"ITEM NO.", "PART NUMBER", "QTY."}, File.ReadAllLines(target).First().Split(vbTab))
        Assert.Contains("Wheel" & vbTab & "2", File.ReadAllText(target))
        ' Parts only: the sub-assembly's part is listed, the sub-assembly is not.
        Assert.Equal({"Wheel", "Pin"}, File.ReadAllLines(target).Skip(1).Select(Function(l) l.Split(vbTab)(1)))
        Assert.DoesNotContain(assembly.Features, Function(f) f.TypeName = "BomFeat")

        ' A file that can't be written, its name being too long: the failed save is reported.
        Dim unwritable = Path.Combine(folder, New String("x"c, 300) & ".xls")
        AnswerDialog(unwritable)
        tool.Execute()
        Assert.Contains($"{ErrorMark} {unwritable}", ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub PartsCountSubAssemblyAddsTheAccumulatedQuantityColumn()
        Dim drawing As New DrawingDoc(Path.Combine(folder, "Cart.SLDDRW"))
        drawing.Sheets.Add(New Sheet With {.Name = "Sheet1"})
        app.AddDocument(drawing)
        Dim bom As New BomTableAnnotation(5, 3)
        bom.Cells.Clear()
        bom.Cells.AddRange({({"ITEM NO.", "PART NUMBER", "QTY."}), ({"1", "Axle set", "2"}), ({"1.1", "Wheel", "2"}), ({"1.1.1", "Bolt", "4"}), ({"2", "Frame", "1"})}.Select(Function(r) r.ToList()))
        bom.InsertColumn2(swTableItemInsertPosition_e.swTableItemInsertPosition_After, 2, "NOTE", 0)
        bom.ColumnHidden(3) = True
        Dim tool = LoadTool("BE4C71EB-4E4E-4EAD-BBF4-AD5BFCD4A19F", {swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING})

        ' No table selected: refused.
        tool.Execute()
        Assert.Equal(3, bom.ColumnCount)

        ' A table without the configured quantity column: refused, and left as it was.
        Dim other As New BomTableAnnotation(2, 2)
        other.Cells.Clear()
        other.Cells.AddRange({({"ITEM NO.", "AMOUNT"}), ({"1", "2"})}.Select(Function(r) r.ToList()))
        drawing.Extension.MultiSelect2({other}, False, Nothing)
        tool.Execute()
        Assert.Equal(2, other.ColumnCount)
        Assert.Contains("'QTY.'", ConsoleText(tool))

        drawing.Extension.MultiSelect2({bom}, False, Nothing)
        tool.Execute()
        Assert.Equal({"QTY ACU", "2", "4", "16", "1"}, bom.Cells.Select(Function(r) r(3)))
        ' The hidden NOTE column, now right of QTY ACU, stays hidden.
        Assert.Equal({False, True}, {bom.ColumnHidden(3), bom.ColumnHidden(4)})
    End Sub

    <Fact>
    Public Sub PartsCountToPropertiesWritesQuantitiesAndReferencesToTheCheckedParts()
        Dim wheel = SavedPart("Wheel")
        Dim plate = SavedPart("Plate")
        CutList(plate, "Plate<1>", swCutListType_e.swSheetmetalCutlist, Box("Sheet", 0.2, 0.1, 0.002, True))
        Dim assembly As New AssemblyDoc(Path.Combine(folder, "Cart.SLDASM"))
        assembly.AddComponent(SavedPart("Axle"))
        assembly.AddComponent(wheel)
        assembly.AddComponent(wheel)
        assembly.AddComponent(plate)
        app.AddDocument(assembly)
        Dim tool = LoadTool("8F7C7652-CE37-4C96-BC7B-56097B073304", {swDocumentTypes_e.swDocASSEMBLY})
        Dim view = CType(tool.GetMainView(), Control)
        ' The fast selection boxes check every part and every sheet-metal body.
        Find(Of CheckBox)(view, "cbPart").CheckState = CheckState.Checked
        Find(Of CheckBox)(view, "cbSheetMetal").CheckState = CheckState.Checked
        tool.Execute()

        Dim wheelProperties = wheel.ConfigurationManager.ActiveConfiguration.CustomPropertyManager
        Dim value As String = Nothing
        wheelProperties.Get5("AutoQty", False, Nothing, value, Nothing)
        Assert.Equal("2", value)
        wheelProperties.Get5("QtyIn", False, Nothing, value, Nothing)
        Assert.Equal("Cart-Default", value)
        Dim bodyProperties = plate.Features.Single(Function(f) f.TypeName = "CutListFolder").CustomPropertyManager
        bodyProperties.Get5("TotalQty", False, Nothing, value, Nothing)
        Assert.Equal("1", value)
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub ExportDrawingsDirExportsEveryDrawingOfTheFolder()
        Dim drawings = Directory.CreateDirectory(Path.Combine(folder, "drawings")).FullName
        Dim output = Path.Combine(folder, "out")
        Dim configure = Sub(c As MCEToolConfig)
                            c.SetPropertyValue("SELECTED_DRAWINGS_FOLDER", drawings)
                            c.SetPropertyValue("OUTPUT_FOLDER", output)
                        End Sub

        ' An empty folder: nothing to export.
        Dim tool = LoadTool("A94BAD06-5202-4F5C-AE53-A9572A46BE60", {swDocumentTypes_e.swDocDRAWING}, configure)
        tool.Execute()
        Assert.False(Directory.Exists(output))

        Dim frame = SavedDrawing(Path.Combine(drawings, "Frame.SLDDRW"), "Sheet1", "Sheet2")
        SavedDrawing(Path.Combine(drawings, "Cover.SLDDRW"), "Sheet1")
        tool = LoadTool("A94BAD06-5202-4F5C-AE53-A9572A46BE60", {swDocumentTypes_e.swDocDRAWING}, configure)
        tool.Execute()
        Using pdf = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(output, "Frame.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(2, pdf.PageCount)
        End Using
        Assert.True(File.Exists(Path.Combine(output, "Cover.pdf")))
        Assert.Empty(app.Documents)

        ' One DXF per sheet, each holding its own sheet. A drawing the user has open stays open.
        app.AddDocument(frame)
        tool = LoadTool("A94BAD06-5202-4F5C-AE53-A9572A46BE60", {swDocumentTypes_e.swDocDRAWING},
            Sub(c)
                configure(c)
                c.SetPropertyValue("EXPORT_ALL_SHEETS_ONEDOCUMET", False)
                SetOption(c, "EXPORT_EXTENSION", "EXPORT_EXTENSION_DXF_OPT")
            End Sub)
        tool.Execute()
        Assert.True(File.Exists(Path.Combine(output, "Frame_Sheet2.dxf")))
        Assert.DoesNotContain("sheet Sheet1", File.ReadAllText(Path.Combine(output, "Frame_Sheet2.dxf")))
        Assert.True(File.Exists(Path.Combine(output, "Cover_Sheet1.dxf")))
        Assert.Contains(frame, app.Documents)
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub ExportProjectFilesExportsTheCheckedComponents()
        Dim output = Path.Combine(folder, "export")
        Dim assembly As New AssemblyDoc(Path.Combine(folder, "Cart.SLDASM"))
        Dim wheel = SavedPart("Wheel", Box("Rim", 0.3, 0.3, 0.05))
        assembly.AddComponent(wheel)
        assembly.AddComponent(wheel)
        assembly.AddComponent(SavedPart("Axle", Box("Rod", 0.6, 0.02, 0.02)))
        app.AddDocument(assembly)
        Dim tool = LoadTool("B1FA0A31-727D-4F7A-93EE-25C954D5947B", {swDocumentTypes_e.swDocASSEMBLY},
            Sub(c)
                c.SetPropertyValue("EXPORT_PATH", output)
                c.SetPropertyValue("SAVE_STEP_ENABLED", True)
                c.SetPropertyValue("SAVE_PARASOLID_ENABLED", True)
                c.SetPropertyValue("OUTPUT_FILE_NAME_CODE", Code("SW", "DOC", "Name"))
            End Sub)
        Dim view = CType(tool.GetMainView(), Control)
        Find(Of RadioButton)(view, "rbAll").Checked = True
        Find(Of CheckBox)(view, "chCheck").CheckState = CheckState.Checked
        tool.Execute()

        Assert.Equal({"Axle.stp", "Axle.x_t", "Wheel.stp", "Wheel.x_t"}, Directory.GetFiles(output).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Contains("body Rod", File.ReadAllText(Path.Combine(output, "Axle.stp")))
        Assert.DoesNotContain(assembly.Features, Function(f) f.Name = "SketchDummy")
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))

        ' A part alone is exported as itself.
        SavedPart("Pin", Box("Pin", 0.05, 0.01, 0.01))
        tool = LoadTool("B1FA0A31-727D-4F7A-93EE-25C954D5947B", {swDocumentTypes_e.swDocPART},
            Sub(c)
                c.SetPropertyValue("EXPORT_PATH", output)
                c.SetPropertyValue("SAVE_STEP_ENABLED", True)
                c.SetPropertyValue("OUTPUT_FILE_NAME_CODE", Code("SW", "DOC", "Name"))
            End Sub)
        tool.Execute()
        Assert.Contains("body Pin", File.ReadAllText(Path.Combine(output, "Pin.stp")))
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub ProfileViewsGeneratorAddsAViewPerCutListBody()
        Dim part = SavedPart("Rack")
        CutList(part, "Plate<1>", swCutListType_e.swSheetmetalCutlist, Box("Plate", 0.1, 0.05, 0.002, True))
        Dim tube = Box("Tube", 0.15, 0.02, 0.02)
        tube.AddFace(New Face2 With {.FaceId = 1, .Area = 0.02, .Normal = {0, 0, 1}})
        tube.AddFace(New Face2 With {.FaceId = 2, .Area = 0.02, .Normal = {0, 1, 0}})
        CutList(part, "Tube<1>", swCutListType_e.swWeldmentCutlist, tube)
        ' A generic body with no cut angles and no four equal sides gets no projected view.
        Dim block = Box("Block", 0.05, 0.04, 0.03)
        block.AddFace(New Face2 With {.FaceId = 3, .Area = 0.002, .Normal = {0, 0, 1}})
        block.AddFace(New Face2 With {.FaceId = 4, .Area = 0.0015, .Normal = {0, 0, -1}})
        Dim blockList = CutList(part, "Block<1>", swCutListType_e.swGenericCutlist, block)
        blockList.CustomPropertyManager.Add3("ANGLE1", swCustomInfoType_e.swCustomInfoText, "0", swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)
        blockList.CustomPropertyManager.Add3("ANGLE2", swCustomInfoType_e.swCustomInfoText, "0", swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)
        Dim drawing As New DrawingDoc(Path.Combine(folder, "Rack.SLDDRW"))
        drawing.Sheets.Add(New Sheet With {.Name = "Sheet1"})
        Dim view = drawing.IGetCurrentSheet().AddView(New View With {.Name = "Drawing View1", .ReferencedDocument = part, .Position = {0.1, 0.1}})
        app.AddDocument(drawing)
        Dim tool = LoadTool("C0DAFDD9-1916-4213-996D-9BAC910EF099", {swDocumentTypes_e.swDocDRAWING})

        ' Nothing selected: refused.
        tool.Execute()
        Assert.Single(drawing.IGetCurrentSheet().Views)

        drawing.Extension.MultiSelect2({view}, False, Nothing)
        tool.Execute()
        Dim added = drawing.IGetCurrentSheet().Views.Skip(1).ToList()
        Assert.Single(added, Function(v) v.IsFlatPattern)
        Assert.Single(added, Function(v) v.Type = swDrawingViewTypes_e.swDrawingProjectedView)
        Assert.All(added, Sub(v) Assert.Equal(2, v.DisplayDimensions.Count))
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub BomByGeometryJoinsTheRowsOfIdenticalBodies()
        Dim assembly As New AssemblyDoc(Path.Combine(folder, "Frame.SLDASM"))
        Dim beamA = SavedPart("BeamA", Box("Beam", 1, 0.04, 0.04))
        assembly.AddComponent(beamA)
        assembly.AddComponent(beamA)
        assembly.AddComponent(SavedPart("BeamB", Box("Beam", 0.04, 1, 0.04)))
        assembly.AddComponent(SavedPart("Plate", Box("Plate", 0.2, 0.1, 0.01)))
        app.AddDocument(assembly)
        Dim drawing As New DrawingDoc(Path.Combine(folder, "Frame.SLDDRW"))
        drawing.Sheets.Add(New Sheet With {.Name = "Sheet1"})
        Dim view = drawing.IGetCurrentSheet().AddView(New View With {.Name = "Drawing View1", .ReferencedDocument = assembly})
        app.AddDocument(drawing)
        Dim tool = LoadTool("82134DFB-5409-47EB-9E19-A71989F08B7D", {swDocumentTypes_e.swDocDRAWING})

        ' No view selected: refused, no table.
        tool.Execute()
        Assert.Empty(drawing.IGetCurrentSheet().SheetView.Tables)

        drawing.Extension.MultiSelect2({view}, False, Nothing)
        tool.Execute()
        Dim table = drawing.IGetCurrentSheet().SheetView.Tables.Single()
        Assert.Equal({"ITEM NO.|PART NUMBER|QTY.", "1/2|BeamA/BeamB|3", "3|Plate|1"}, table.Cells.Select(Function(r) String.Join("|", r)))
        Assert.Empty(view.Tables)
        ' The assembly and the part saved from it are closed.
        Assert.All(app.Documents, Sub(d) Assert.True(d Is drawing OrElse TypeOf d Is PartDoc AndAlso d.GetPathName().StartsWith(folder)))
        Assert.DoesNotContain(assembly, app.Documents)
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub ExportCutlistBodiesWritesStepDxfAndOneMergedPdf()
        Dim part = SavedPart("Cabinet")
        For Each name In {"Side", "Door"}
            Dim sheet = Box(name, 0.5, 0.3, 0.002, True)
            Dim flat = part.AddFeature(New Feature With {.Name = "Flat-Pattern-" & name, .TypeName = "FlatPattern"})
            sheet.Features.Add(flat)
            CutList(part, name, swCutListType_e.swSheetmetalCutlist, sheet)
        Next
        CutList(part, "Rail", swCutListType_e.swWeldmentCutlist, Box("Rail", 1, 0.03, 0.03))
        Dim template = Path.Combine(folder, "A3.drwdot")
        File.WriteAllText(template, "")
        Dim output = Path.Combine(folder, "export")
        Dim tool = LoadTool("5BB7063F-A8DF-4F9D-BED1-A97BF105CBD1", {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY},
            Sub(c)
                c.SetPropertyValue("OUTPUT_FOLDER_PATH", output)
                For Each name In {"DWG_SHEETMETAL_OUTPUT_NAME_CODE", "STEP_SHEETMETAL_OUTPUT_NAME_CODE", "STEP_WELDMENT_OUTPUT_NAME_CODE", "STEP_SOLIDBODY_OUTPUT_NAME_CODE", "PDF_SHEETMETAL_OUTPUT_NAME_CODE"}
                    c.SetPropertyValue(name, Code("SW", "CUTLIST", "NAME"))
                Next
                SetOption(c, "EXPORT_DWG_EXTENSION", "EXPORT_DWG_EXTENSION_DXF_OPT")
                c.SetPropertyValue("EXPORT_PDF_SHEETMETAL_ENABLED", True)
                c.SetPropertyValue("EXPORT_PDF_SHEETMETAL_SINGLEFILE", True)
                c.SetPropertyValue("PDF_DRAWING_TEMPLATE_PATH", template)
            End Sub)
        Dim view = CType(tool.GetMainView(), Control)
        For Each selector In {"cbPart", "cbSheetMetal", "cbWeldments"}
            Find(Of CheckBox)(view, selector).CheckState = CheckState.Checked
        Next
        tool.Execute()

        Dim files = Directory.GetFiles(output).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal)
        Assert.Equal({"Cabinet-Default-SheetMetal.PDF", "Cabinet-Default.STEP", "Door.DXF", "Door.SLDDRW", "Door.STEP", "Rail.STEP", "Side.DXF", "Side.SLDDRW", "Side.STEP"}, files)
        Assert.Contains("flat pattern Door", File.ReadAllText(Path.Combine(output, "Door.DXF")))
        Using pdf = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(output, "Cabinet-Default-SheetMetal.PDF"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(2, pdf.PageCount)
            Assert.Equal({"Side", "Door"}, pdf.Outlines.Select(Function(o) o.Title))
        End Using
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    ''' <summary>
    ''' The tool on the database that build/start-mariadb.sh makes, with the given server type and
    ''' password.
    ''' </summary>
    Private Function ImportPropertiesTool(serverType As String, password As String) As IMCETool
        Return LoadTool("0CE0805E-0091-4CFA-924D-419CD54590EB", {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING},
            Sub(c)
                SetOption(c, "DB_SERVER_TYPE", serverType)
                SetOption(c, "DB_SSL_MODE", "DB_SSL_MODE_NONE")
                c.SetPropertyValue("DB_SERVER", "127.0.0.1")
                c.SetPropertyValue("DB_SERVER_PORT", 3306)
                c.SetPropertyValue("DB_DATABASE", "sybetia_test")
                c.SetPropertyValue("DB_USER", "sybetia_test")
                c.SetPropertyValue("DB_PASSWORD", password)
            End Sub)
    End Function

    <Fact>
    Public Sub ImportPropertiesFromDbWritesTheFieldsOfTheChosenRow()
        Using connection As New MySqlConnector.MySqlConnection("Server=127.0.0.1;Port=3306;Database=sybetia_test;User=sybetia_test;Password=sybetia_test;SslMode=None")
            connection.Open()
            Using command = connection.CreateCommand()
                command.CommandText = "DROP TABLE IF EXISTS ipf_parts; CREATE TABLE ipf_parts (code VARCHAR(20) PRIMARY KEY, description VARCHAR(100), material VARCHAR(50))"
                command.ExecuteNonQuery()
            End Using
            For Each row In {({"P-100", "Hinge", "AISI 304"}), ({"P-200", "Handle", "PA6"})}
                Using command = connection.CreateCommand()
                    command.CommandText = "INSERT INTO ipf_parts (code, description, material) VALUES (@code, @description, @material)"
                    command.Parameters.AddWithValue("@code", row(0))
                    command.Parameters.AddWithValue("@description", row(1))
                    command.Parameters.AddWithValue("@material", row(2))
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim part = SavedPart("Hinge")
        Dim properties = part.ConfigurationManager.ActiveConfiguration.CustomPropertyManager
        Dim tool = ImportPropertiesTool("DB_SERVER_TYPE_MYSQL", "sybetia_test")
        Dim view = CType(tool.GetMainView(), Control)
        Find(Of ComboBox)(view, "cbTargetTable").SelectedItem = "ipf_parts"
        Find(Of ComboBox)(view, "cbColumnName").SelectedItem = "code"
        Find(Of TextBox)(view, "txtUniqueValue").Text = "P-100"
        tool.Execute()

        Dim value As String = Nothing
        properties.Get5("description", False, Nothing, value, Nothing)
        Assert.Equal("Hinge", value)
        properties.Get5("material", False, Nothing, value, Nothing)
        Assert.Equal("AISI 304", value)
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))

        ' The chosen row is kept for the next run.
        properties.Delete2("material")
        ImportPropertiesTool("DB_SERVER_TYPE_MYSQL", "sybetia_test").Execute()
        properties.Get5("material", False, Nothing, value, Nothing)
        Assert.Equal("AISI 304", value)

        ' A drawing has no configuration: the fields go to its file properties.
        Dim drawing As New DrawingDoc(Path.Combine(folder, "Hinge.SLDDRW"))
        app.AddDocument(drawing)
        tool = ImportPropertiesTool("DB_SERVER_TYPE_MYSQL", "sybetia_test")
        tool.Execute()
        drawing.Extension.CustomPropertyManager("").Get5("material", False, Nothing, value, Nothing)
        Assert.Equal("AISI 304", value)
        app.CloseDoc(drawing.GetPathName())

        ' A wrong password, then SQL Server, which goes through ADODB and so only on Windows: no
        ' row, nothing written.
        properties.Delete2("material")
        tool = ImportPropertiesTool("DB_SERVER_TYPE_MYSQL", "wrong")
        tool.Execute()
        Assert.Contains("Access denied", ConsoleText(tool))
        tool = ImportPropertiesTool("DB_SERVER_TYPE_SQLSERVER", "sybetia_test")
        tool.Execute()
        Assert.Contains("only supported on Windows", ConsoleText(tool))
        Assert.False(properties.Get5("material", False, Nothing, value, Nothing))
    End Sub

    <Fact>
    Public Sub ImportRegistryFilesImportsTheCheckedFileAndRollsItBack()
        Dim keyPath = "Software\SybeTiaTests\" & Guid.NewGuid().ToString("N")
        Dim storage = Directory.CreateDirectory(Path.Combine(folder, "regs")).FullName
        File.WriteAllText(Path.Combine(storage, "Viewer.reg"), String.Join(vbCrLf, "Windows Registry Editor Version 5.00", "",
            $"[HKEY_CURRENT_USER\{keyPath}]", """Mode""=""fast""", """Count""=dword:00000007", """Folder""=""C:\\Tools""", ""), Text.Encoding.Unicode)
        Dim tool = LoadTool("AF48F7C8-EE32-43DD-BEE9-D8E10F84F7ED", {swDocumentTypes_e.swDocPART}, Sub(c) c.SetPropertyValue("FILES_STORAGE_PATH", storage))
        Dim view = CType(tool.GetMainView(), Control)
        Find(Of CheckedListBox)(view, "clbRegs").SetItemChecked(0, True)
        AnswerDialog("Yes")
        tool.Execute()

        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyPath)
            Assert.Equal("fast", key.GetValue("Mode"))
            Assert.Equal(7, key.GetValue("Count"))
            Assert.Equal("C:\Tools", key.GetValue("Folder"))
        End Using
        Assert.Single(Directory.GetFiles(Path.Combine(storage, "Rollback"), "*.reg"))

        ' The roll back, from the button of the recovery list.
        Dim recovery = Find(Of DataGridView)(view, "dgvRecovery")
        Dim button = recovery.Columns.OfType(Of DataGridViewButtonColumn).Single().Index
        AnswerDialog("Yes")
        recovery.GetType().GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(recovery, {New DataGridViewCellEventArgs(button, 0)})
        Dim deadline = DateTime.Now.AddSeconds(10)
        While Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyPath) IsNot Nothing AndAlso DateTime.Now < deadline
            Application.DoEvents()
        End While
        Assert.Null(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyPath))
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub MaterialsAndEdgeBandsEditorLoadsEditsFiltersAndSavesTheXml()
        Dim source = Path.Combine(folder, "SWOODMat.xml")
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(SWOODMat))
        Using stream = File.Create(source)
            serializer.Serialize(stream, New SWOODMat With {
                .Materials = {New SWOODMatMaterial With {.Name = "Oak"}, New SWOODMatMaterial With {.Name = "Walnut"}},
                .EdgeBands = {New SWOODMatEdgeBand With {.Name = "ABS 2mm"}}})
        End Using
        Dim backups = Directory.CreateDirectory(Path.Combine(folder, "backups")).FullName
        Dim tool = LoadTool("C46BEA5C-8434-4B6E-92C1-3C48D3C60CE0", {swDocumentTypes_e.swDocPART},
            Sub(c)
                c.SetPropertyValue("SELECTED_FILE_PATH", source)
                c.SetPropertyValue("BACKUP_FILES_FOLDER_PATH", backups)
            End Sub)
        Dim view = CType(tool.GetMainView(), Control)
        Dim materials = Find(Of Zuby.ADGV.AdvancedDataGridView)(view, "adgvMaterials")
        Assert.NotEmpty(Directory.GetFiles(backups, "CxmlEditorBACKUP_*.xml"))
        Assert.Equal({"Oak", "Walnut"}, materials.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))

        ' A new material, named in its cell; the filter shows the walnut only, then all again.
        Find(Of Button)(view, "btnAddMaterial").PerformClick()
        materials.Rows(2).Cells(0).Value = "Maple"
        materials.LoadFilterAndSort("([Name] IN ('Walnut'))", "")
        Assert.Equal({"Walnut"}, materials.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
        materials.CleanFilterAndSort()

        Dim target = Path.Combine(folder, "SWOODMat-edited.xml")
        AnswerDialog(target)
        tool.Execute()
        Using stream = File.OpenRead(target)
            Dim saved = CType(serializer.Deserialize(stream), SWOODMat)
            Assert.Equal({"Oak", "Walnut", "Maple"}, saved.Materials.Select(Function(m) m.Name))
            Assert.Equal("ABS 2mm", saved.EdgeBands.Single().Name)
        End Using
        Assert.DoesNotContain(ErrorMark, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub DecoderEditorOfTheSettingsMenuWritesTheCodeTheToolUses()
        Dim body = Box("Body", 0.1, 0.1, 0.01)
        Dim face = body.AddFace(New Face2 With {.FaceId = 1, .Area = 0.01})
        Dim part = SavedPart("Lid", body)
        part.Extension.MultiSelect2({face}, False, Nothing)
        Dim tool = LoadTool("60AF71C7-5E27-4C07-A1FC-E0E5EA8545DD", {swDocumentTypes_e.swDocPART}, Sub(c) c.SetPropertyValue("OUTPUT_FOLDER_PATH", folder))
        Dim settings = host.Controls.OfType(Of toolSettingsMenu).Single()
        Dim editorButton = AllControls(settings).OfType(Of Button).Single(Function(b) TypeOf TryCast(b.Tag, MCUIControlTag)?.Data Is MCDEditorInfo)

        OnNextDialog(Sub(dialog)
                         Assert.IsType(Of UserControlIntegrationForm)(dialog)
                         Find(Of TextBox)(dialog, "tbCodeWriting").Text = Code("SW", "DOC", "Name") & "-outline"
                         Find(Of Button)(dialog, "btnConfirm").PerformClick()
                     End Sub)
        editorButton.PerformClick()
        Wait(200)
        tool.Execute()
        Assert.True(File.Exists(Path.Combine(folder, "Lid-outline.DXF")))
    End Sub

    <Fact>
    Public Sub PropertyListSelectionMenuOfTheSettingsMenuSetsTheListedFolders()
        Dim tool = LoadTool("599716ED-1E5B-4E8D-9425-B6796523B955", {swDocumentTypes_e.swDocASSEMBLY})
        Dim settings = host.Controls.OfType(Of toolSettingsMenu).Single()
        Dim listButton = AllControls(settings).OfType(Of Button).Single(Function(b) TypeOf TryCast(b.Tag, MCUIControlTag)?.Data Is MCProperty)
        Dim chosen As String = Nothing
        OnNextDialog(Sub(dialog)
                         Assert.IsType(Of PropertyListSelectionMenu)(dialog)
                         ' Add, edit, remove, OK, cancel.
                         Dim buttons = AllControls(dialog).OfType(Of Button).ToList()
                         OnNextDialog(Sub(folders)
                                          Dim tree = AllControls(folders).OfType(Of TreeView).Single()
                                          tree.SelectedNode = tree.Nodes(0).Nodes(0)
                                          AllControls(folders).OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                      End Sub)
                         buttons(0).PerformClick()
                         chosen = AllControls(dialog).OfType(Of ListBox).Single().Items.Cast(Of String).Single()
                         buttons(3).PerformClick()
                     End Sub)
        listButton.PerformClick()

        ' Saved: a new start reads it back.
        LoadTool("599716ED-1E5B-4E8D-9425-B6796523B955", {swDocumentTypes_e.swDocASSEMBLY})
        Dim config = ExecuterSingleton.instance.ToolsData.Single().ToolConfigurations.First()
        Assert.Equal({chosen}, CType(config.GetPropertyValue("EXCLUDED_FOLDERS"), List(Of String)))
        Assert.True(Directory.Exists(chosen))
    End Sub
End Class
