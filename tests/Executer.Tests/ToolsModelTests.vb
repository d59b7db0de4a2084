Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SybeTia.Executer
Imports Xunit

''' <summary>
''' The model, part and assembly tools, run as the client runs them: loaded by the executer with
''' their saved settings, their views created and shown, then Load and Execute on the active
''' document of the CAD stand-in.
''' </summary>
Public Class ToolsModelTests
    Implements IDisposable

    Private ReadOnly app As New SldWorks()
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    Private ReadOnly host As New Form()

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(folder, "config"))
        MCContext.APPINSTANCE = New TestHost(app)
        NameTexts(LocalesManager.CurrentLocale)
    End Sub

    ''' <summary>
    ''' The locale comes from the server: here every text it leaves empty is given its own key, so
    ''' that each console message can be told apart.
    ''' </summary>
    Private Shared Sub NameTexts(locale As Object)
        For Each prop In locale.GetType().GetProperties().Where(Function(p) p.CanWrite AndAlso p.GetIndexParameters().Length = 0)
            Dim value = prop.GetValue(locale)
            If prop.PropertyType Is GetType(String) Then
                If String.IsNullOrEmpty(CStr(value)) Then prop.SetValue(locale, prop.Name)
            ElseIf value IsNot Nothing AndAlso If(prop.PropertyType.Namespace, "").StartsWith("SybeTia.CLib.Models.Locales") Then
                NameTexts(value)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Loads the tool with its default settings, changed by configure as a user would in the
    ''' settings menu, then LOAD_TOOL and the views, shown in a window.
    ''' </summary>
    Private Function LoadTool(id As String, docTypes As swDocumentTypes_e(), Optional configure As Action(Of MCEToolConfig) = Nothing) As IMCETool
        Dim info As New Tool With {.ID = id, .Title = "", .RequiredSWVersion = "", .ModuleID = "", .AvailabledInDocuments = docTypes}
        Dim executer As New Executer()
        executer.Load(New List(Of Tool) From {info})
        executer.LoadAndUpdateToolConfig(info)
        Dim data = executer.ToolsData.Single()
        Dim tool As IMCETool = data.toolExecuteInstance
        configure?.Invoke(data.ToolConfigurations.Single())
        Dim views = {tool.GetConfigView(data.ToolConfigurations)}.ToList()
        tool.Load(app)
        views.Add(tool.GetConsoleView())
        views.Add(tool.GetMainView())
        host.Controls.AddRange(views.OfType(Of Control).ToArray())
        host.Show()
        Return tool
    End Function

    Private Function Run(id As String, docTypes As swDocumentTypes_e(), Optional configure As Action(Of MCEToolConfig) = Nothing) As IMCETool
        Dim tool = LoadTool(id, docTypes, configure)
        tool.Execute()
        Return tool
    End Function

    Private Shared Function Find(Of T As Control)(view As Object, name As String) As T
        Return CType(view, Control).Controls.Find(name, True).OfType(Of T).Single()
    End Function

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Runs the action, which opens a modal window; the window is answered from a timer running in
    ''' its message loop.
    ''' </summary>
    Private Shared Sub Answering(answer As Action(Of Form), action As Action)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                                       If dialog Is Nothing Then Return
                                       timer.Stop()
                                       answer(dialog)
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>Types the path into an open or save file dialog and accepts it.</summary>
    Private Shared Sub ChooseFile(dialog As Form, path As String)
        AllControls(dialog).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        CType(dialog.AcceptButton, Button).PerformClick()
    End Sub

    Private Shared Function ConsoleText(tool As IMCETool) As String
        Return Find(Of RichTextBox)(tool.GetConsoleView(), "RichTextBoxData").Text
    End Function

    Private Shared ReadOnly PartOrAssembly As swDocumentTypes_e() = {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}
    Private Shared ReadOnly PartOnly As swDocumentTypes_e() = {swDocumentTypes_e.swDocPART}
    Private Shared ReadOnly AssemblyOnly As swDocumentTypes_e() = {swDocumentTypes_e.swDocASSEMBLY}

    Private Function OpenPart(name As String, ParamArray bodies As String()) As PartDoc
        Dim part As New PartDoc(Path.Combine(folder, name & ".SLDPRT"))
        For Each body In bodies
            part.AddBody(New Body2 With {.Name = body, .Box = {0, 0, 0, 0.1, 0.05, 0.02}})
        Next
        app.AddDocument(part)
        Return part
    End Function

    ''' <summary>An assembly of the given parts, saved to disk, and active.</summary>
    Private Function OpenAssembly(ParamArray parts As PartDoc()) As AssemblyDoc
        Dim assembly As New AssemblyDoc(Path.Combine(folder, "Top.SLDASM"))
        For Each part In parts
            assembly.AddComponent(part)
            part.Save3(0, 0, 0)
        Next
        app.AddDocument(assembly)
        Return assembly
    End Function

    Private Shared ReadOnly Property Tools As SybeTia.CLib.Models.Locales.SECTIONS.MCToolsLocale
        Get
            Return LocalesManager.CurrentLocale.SECTIONS.TOOLS
        End Get
    End Property

    Private Const BlankDatumsId = "B21DBDCA-E8BC-4F1C-AF31-EFCA02FFCFEF"
    Private Const CheckAssemblyId = "3AE7A475-BB8C-42BB-AB36-EB4AEC144B5D"
    Private Const ConvertBodyToSurfacesId = "CB6F234F-C05F-4EE6-9F74-3DB1AA3DB6AB"
    Private Const DeleteAllEquationsId = "DA3C0D44-6041-4F4F-B33E-11DBDB3B5123"
    Private Const DeleteDisplayStatesId = "EC4A8BAD-7552-4537-8DF0-DA1901B57DE9"
    Private Const DeleteDisplayStatesAssemblyId = "26CD9FA7-4E42-40DF-8F50-9D95D8449FCB"
    Private Const DeleteDisplayStatesPartId = "74043EB8-BD60-43EB-A9C6-50469F43F4A0"
    Private Const DimensionsToMidToleranceId = "CE119A6E-A491-4192-8321-7F2AFA92AC01"
    Private Const MergeSketchesId = "75470D88-24D6-4A36-AE37-6AEE68181269"
    Private Const OneBodyPerConfigId = "A4BC4CEE-9E65-4C86-B906-90CB0E2D2E86"
    Private Const OpenAssociatedDrawingId = "0F6DE536-9CB8-4A95-873C-134BF68724ED"
    Private Const OpenComponentFolderId = "B94EC29C-08DE-4CA1-80F1-31A4F72459B6"
    Private Const PaintAllHolesId = "F567988F-D900-42F1-9893-54DD8CCD5AD7"
    Private Const RebuildAssemblyId = "4BB13FB6-0BB2-4C44-8D0D-9E56C22757EE"
    Private Const RenameAllPartsId = "2987665B-E99C-40E3-9A87-0975DE79B7B0"
    Private Const SaveAllId = "3B4EA0F9-1FD8-4FE0-B0FC-3E9EC0384856"
    Private Const SaveAsIndexingId = "78719915-BDEC-4C7D-AFC0-BF7E3917482F"
    Private Const SaveBodyToPartId = "8A8B589D-2A28-4E4C-9B71-DEF43C64EF04"
    Private Const SetPropertiesId = "599716ED-1E5B-4E8D-9425-B6796523B955"
    Private Const StockBoxId = "9AB9369F-3953-42BB-A0B9-FAE3F9DFBAB1"

    <Fact>
    Public Sub BlankDatumsHidesTheReferenceGeometryAndSketchesOfTheAssemblyAndItsParts()
        Dim part = OpenPart("Bracket")
        Dim plane = part.AddFeature(New RefPlane With {.Name = "Front Plane", .TypeName = "RefPlane"})
        Dim sketch = part.AddFeature(New Sketch With {.Name = "Sketch1", .TypeName = "ProfileFeature"})
        Dim boss = part.AddFeature(New Feature With {.Name = "Boss-Extrude1", .TypeName = "Extrusion"})
        Dim axis = OpenAssembly(part).AddFeature(New Feature With {.Name = "Axis1", .TypeName = "RefAxis"})

        Dim tool = Run(BlankDatumsId, PartOrAssembly)

        Dim hidden = CInt(swVisibilityState_e.swVisibilityStateHide)
        Assert.Equal({hidden, hidden, hidden}, {plane.Visible, sketch.Visible, axis.Visible})
        Assert.Equal(CInt(swVisibilityState_e.swVisibilityStateShown), boss.Visible)

        ' Run again in the session, on the assembly closed and opened anew, then on a part: each
        ' run hides its own document's features and leaves nothing selected.
        app.CloseDoc(Path.Combine(folder, "Top.SLDASM"))
        app.CloseDoc(part.GetPathName())
        Dim reopened = OpenPart("Bracket")
        Dim reopenedPlane = reopened.AddFeature(New RefPlane With {.Name = "Front Plane", .TypeName = "RefPlane"})
        OpenAssembly(reopened)
        tool.Execute()
        Assert.Equal(hidden, reopenedPlane.Visible)
        Dim cover = OpenPart("Cover")
        Dim coverSketch = cover.AddFeature(New Sketch With {.Name = "Sketch1", .TypeName = "ProfileFeature"})
        tool.Execute()
        Assert.Equal(hidden, coverSketch.Visible)
        Assert.Equal(0, cover.SelectionManager.GetSelectedObjectCount2(-1))
    End Sub

    <Fact>
    Public Sub CheckAssemblyListsTheFaultyBodiesOfEachComponent()
        Dim part = OpenPart("Bracket", "Body1", "Body2")
        part.Bodies(1).Faults.AddRange({"bad edge", "bad face"})
        OpenAssembly(part)

        Dim tool = Run(CheckAssemblyId, PartOrAssembly)

        Dim row = Find(Of DataGridView)(tool.GetMainView(), "dgvFiles").Rows.Cast(Of DataGridViewRow).Single(Function(r) Not r.IsNewRow)
        Assert.Equal({"Bracket-1", "2"}, row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
    End Sub

    <Fact>
    Public Sub ConvertBodyToSurfacesMakesOneSurfacePerFaceOfTheSelectedBody()
        Dim part = OpenPart("Bracket", "Body1")
        Dim body = part.Bodies(0)
        For i = 1 To 3
            body.AddFace(New Face2 With {.FaceId = i, .Area = i})
        Next
        body.Select2(False, Nothing)

        Run(ConvertBodyToSurfacesId, PartOnly)

        Dim sheets = part.Bodies.Where(Function(b) b.BodyType = swBodyType_e.swSheetBody).ToList()
        Assert.Equal({1, 2, 3}, sheets.Select(Function(s) s.Faces.Single().FaceId))
        Assert.Same(body, part.Bodies(0))
    End Sub

    <Fact>
    Public Sub ConvertBodyToSurfacesRefusesWhenNoBodyIsSelected()
        OpenPart("Bracket", "Body1")

        Dim tool = Run(ConvertBodyToSurfacesId, PartOnly)

        Assert.Contains(Tools.ConvertBodyToSurfaces.NO_SELECTED_BODIES_ERROR_MESSAGE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub DeleteAllEquationsDeletesTheBrokenOnesInTheAssemblyAndItsParts()
        Dim part = OpenPart("Bracket")
        part.EquationMgr.Equations.AddRange({"""W"" = 1", """H"" = ""X@Gone"""})
        part.EquationMgr.Broken.Add(1)
        Dim assembly = OpenAssembly(part)
        assembly.EquationMgr.Equations.AddRange({"""L"" = ""Y@Gone""", """D"" = 2"})
        assembly.EquationMgr.Broken.Add(0)

        Run(DeleteAllEquationsId, PartOrAssembly)

        Assert.Equal({"""W"" = 1"}, part.EquationMgr.Equations)
        Assert.Equal({"""D"" = 2"}, assembly.EquationMgr.Equations)
        Assert.True(part.SaveFlag)
    End Sub

    <Fact>
    Public Sub DeleteDisplayStatesRemovesStatesAndAppearancesOfThePart()
        Dim part = OpenPart("Bracket", "Body1")
        part.AddFeature(New Feature With {.Name = "Boss-Extrude1", .TypeName = "Extrusion"})
        part.AddFeature(New Feature With {.Name = "Cut-Extrude1", .TypeName = "Cut"})
        part.ConfigurationManager.ActiveConfiguration.DisplayStates.Add("Red")
        part.Bodies(0).MaterialPropertyValues = New Double() {1, 0, 0}

        Run(DeleteDisplayStatesId, PartOrAssembly, Sub(c) c.SetPropertyValue("REMOVE_MATERIALS_ENABLED", True))

        Assert.Single(part.ConfigurationManager.ActiveConfiguration.DisplayStates)
        Assert.Null(part.Bodies(0).MaterialPropertyValues)
        Assert.Null(part.MaterialPropertyValues)
    End Sub

    <Fact>
    Public Sub DeleteDisplayStatesAssemblySavesEachPartWithoutItsStates()
        Dim part = OpenPart("Bracket")
        Dim assembly = OpenAssembly(part)
        part.ConfigurationManager.ActiveConfiguration.DisplayStates.Add("Red")
        File.Delete(part.GetPathName())

        Run(DeleteDisplayStatesAssemblyId, AssemblyOnly)

        Assert.Single(part.ConfigurationManager.ActiveConfiguration.DisplayStates)
        Assert.True(File.Exists(part.GetPathName()))
    End Sub

    <Fact>
    Public Sub DeleteDisplayStatesPartRemovesTheStatesOfTheActivePart()
        Dim part = OpenPart("Bracket")
        part.ConfigurationManager.ActiveConfiguration.DisplayStates.Add("Red")

        Run(DeleteDisplayStatesPartId, PartOnly)

        Assert.Single(part.ConfigurationManager.ActiveConfiguration.DisplayStates)
    End Sub

    <Fact>
    Public Sub DimensionsToMidToleranceSetsEachDimensionToItsMidToleranceInANewConfiguration()
        Dim part = OpenPart("Bracket", "Body1")
        Dim dimension As New Dimension With {.Name = "D1@Sketch1", .SystemValue = 0.01, .DimensionType = swDimensionParamType_e.swDimensionParamTypeDoubleLinear}
        dimension.Tolerance.Type = 2
        dimension.Tolerance.MinValue = -0.0001
        dimension.Tolerance.MaxValue = 0.0002
        part.AddFeature(New Feature With {.Name = "Boss-Extrude1", .TypeName = "Extrusion"}).DisplayDimensions.Add(New DisplayDimension(dimension))

        Dim tool = Run(DimensionsToMidToleranceId, PartOnly)

        Assert.Equal("Default - Mid-Tolerance", part.ConfigurationManager.ActiveConfiguration.Name)
        Assert.Equal(0.01005, dimension.SystemValue, 9)
        Assert.Equal(0, dimension.Tolerance.Type)
        Assert.Contains("New Value    = 10.05 mm", ConsoleText(tool))
    End Sub

    Private Function PartWithSketches() As PartDoc
        Dim part = OpenPart("Bracket")
        For i = 1 To 2
            part.SketchManager.InsertSketch(True)
            part.SketchManager.CreateLine(0, 0, 0, i, 0, 0)
            part.SketchManager.InsertSketch(True)
        Next
        Return part
    End Function

    <Fact>
    Public Sub MergeSketchesCopiesTheSelectedSketchesIntoANamed3DSketchAndDeletesThem()
        Dim part = PartWithSketches()
        Dim sketches = part.Features.OfType(Of Sketch).ToList()
        sketches.ForEach(Sub(s) s.Select2(True, 0))

        Run(MergeSketchesId, PartOrAssembly, Sub(c)
                                                  c.SetPropertyValue("DELETE_SOURCES_SKETCHES", True)
                                                  c.SetPropertyValue("NEW_SKETCH_NAME", "Path")
                                              End Sub)

        Dim merged = part.Features.OfType(Of Sketch).Single()
        Assert.Equal("Path", merged.Name)
        Assert.True(merged.Is3D())
        Assert.Equal(2, merged.Segments.Count)
        Assert.Null(part.SketchManager.ActiveSketch)
    End Sub

    <Fact>
    Public Sub MergeSketchesRefusesAnOpen2DSketchAsTarget()
        Dim part = PartWithSketches()
        part.SketchManager.InsertSketch(True)

        Dim tool = Run(MergeSketchesId, PartOrAssembly)

        Assert.Contains(Tools.MergeSketches.ONLY_3D_SKETCHES_IS_SUPPORTED_AS_TARGET_SKETCH_ERROR_CONSOLE_MESSAGE, ConsoleText(tool))
        Assert.Equal(3, part.Features.OfType(Of Sketch).Count())
    End Sub

    <Fact>
    Public Sub OneBodyPerConfigKeepsOneBodyInEachNewConfiguration()
        Dim part = OpenPart("Bracket", "Body1", "Body2")

        Run(OneBodyPerConfigId, PartOnly)

        Dim deletes = part.Features.Where(Function(f) f.TypeName = "BodyDelete").ToList()
        Assert.Equal({"Body1", "Body2"}, deletes.Select(Function(f) f.Bodies.Single().Name))
        Assert.Equal({"Default", "Body1", "Body2"}, part.ConfigurationManager.Configurations.Select(Function(c) c.Name))
        Assert.Equal({"Body1"}, deletes(0).SuppressedIn)
        Assert.Equal({"Body2"}, deletes(1).SuppressedIn)
        Assert.Equal("Default", part.ConfigurationManager.ActiveConfiguration.Name)
    End Sub

    <Fact>
    Public Sub OneBodyPerConfigReportsAPartWithoutBodies()
        OpenPart("Empty")

        Dim tool = Run(OneBodyPerConfigId, PartOnly)

        Assert.Contains(Tools.OneBodyPerConfig.NO_DETECTED_BODIES_ERROR_CONSOLE_MESSAGE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub OpenAssociatedDrawingOpensTheDrawingsThatReferenceThePart()
        Dim part = OpenPart("Bracket", "Body1")
        part.Save3(0, 0, 0)
        Dim drawing = CType(app.AddDocument(New DrawingDoc(Path.Combine(folder, "Sheet.SLDDRW"))), DrawingDoc)
        drawing.Sheets.Add(New Sheet With {.Name = "Sheet1"})
        drawing.Sheets(0).AddView(New SolidWorks.Interop.sldworks.View With {.ReferencedDocument = part})
        drawing.Save3(0, 0, 0)
        Dim other As New DrawingDoc(Path.Combine(folder, "sub", "Other.SLDDRW"))
        other.Save3(0, 0, 0)
        app.CloseDoc(drawing.GetPathName())
        app.ActivateDoc(part.GetPathName())

        Run(OpenAssociatedDrawingId, PartOrAssembly, Sub(c) c.SetPropertyValue("OPEN_DRAWING_DETAILING", True))

        Dim opened = app.Documents.OfType(Of DrawingDoc).Single()
        Assert.Equal(drawing.GetPathName(), opened.GetPathName())
        Assert.True(opened.ViewOnly)
    End Sub

    <Fact>
    Public Sub OpenComponentFolderNamesTheSelectedComponentsFolder()
        Dim part As New PartDoc(Path.Combine(folder, "parts", "Bracket.SLDPRT"))
        Dim assembly = OpenAssembly(part)
        assembly.Components(0).Select4(False, Nothing, False)
        Tools.OpenComponentFolder.OPENING_THE_DOCUMENT_CONSOLE_MESSAGE = "Opening TARGET_NAME"

        Dim tool = Run(OpenComponentFolderId, PartOrAssembly)

        Assert.Contains("Opening " & part.GetPathName(), ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub OpenComponentFolderRefusesADocumentNeverSaved()
        app.AddDocument(New PartDoc(""))

        Dim tool = Run(OpenComponentFolderId, PartOrAssembly)

        Assert.Contains(Tools.OpenComponentFolder.DOCUMENT_NEVER_SAVED_ERROR_CONSOLE_MESSAGE, ConsoleText(tool))
    End Sub

    Private Function PartWithHole(type As Integer) As Face2
        Dim part = OpenPart("Plate", "Body1")
        Dim hole = part.AddFeature(New Feature With {.Name = "CBORE1", .TypeName = "HoleWzd", .Definition = New WizardHoleFeatureData2 With {.Type = type}})
        Dim boss = part.AddFeature(New Feature With {.Name = "Boss-Extrude1", .TypeName = "Extrusion"})
        part.Bodies(0).AddFace(New Face2 With {.FaceId = 1, .Feature = boss})
        Dim wall = part.Bodies(0).AddFace(New Face2 With {.FaceId = 2, .Feature = hole})
        hole.Faces.Add(wall)
        Return wall
    End Function

    Private Shared Sub ApplyToAll(config As MCEToolConfig)
        config.SetPropertyValue("APPLY_TYPE", config.Properties.Single(Function(p) p.Name = "APPLY_TYPE").Options.Single(Function(o) o.Name = "APPLY_TYPE_APPLY_TO_ALL"))
    End Sub

    Private Shared Function ColourOf(face As Face2) As IEnumerable(Of Double)
        Return CType(face.MaterialPropertyValues, Double()).Take(3)
    End Function

    <Fact>
    Public Sub PaintAllHolesPaintsEachHoleInItsCategorysColour()
        Dim wall = PartWithHole(10)

        Run(PaintAllHolesId, PartOrAssembly, AddressOf ApplyToAll)

        Assert.Equal({1.0, 1.0, 0.0}, ColourOf(wall))
        Assert.Null(CType(wall.GetBody(), Body2).Faces(0).MaterialPropertyValues)
    End Sub

    <Fact>
    Public Sub PaintAllHolesExportsItsPaletteAndPaintsWithAnImportedOne()
        Dim wall = PartWithHole(10)
        Dim palette = Path.Combine(folder, "palette.json")
        Dim tool = LoadTool(PaintAllHolesId, PartOrAssembly, AddressOf ApplyToAll)
        Dim view = tool.GetMainView()

        Answering(Sub(dialog) ChooseFile(dialog, palette), Sub() Find(Of Button)(view, "ButtonExport").PerformClick())
        Assert.Contains("""Counterbore hole""", File.ReadAllText(palette))
        File.WriteAllText(palette, File.ReadAllText(palette).Replace("""Yellow""", """Lime"""))
        Answering(Sub(dialog) ChooseFile(dialog, palette), Sub() Find(Of Button)(view, "ButtonImport").PerformClick())
        tool.Execute()

        Assert.Equal({0.0, 1.0, 0.0}, ColourOf(wall))
    End Sub

    <Fact>
    Public Sub PaintAllHolesLoadsThePaletteFileOfItsSettings()
        Dim wall = PartWithHole(10)
        Dim palette = Path.Combine(folder, "palette.json")
        File.WriteAllText(palette, "[{""Title"": ""Hole"", ""Categories"": [{""Title"": ""Bores"", ""Color"": ""Lime"", ""associatedTypes"": [10]}]}]")

        Run(PaintAllHolesId, PartOrAssembly, Sub(c)
                                                  ApplyToAll(c)
                                                  c.SetPropertyValue("AUTO_LOAD_CONFIG_PATH", palette)
                                              End Sub)

        Assert.Equal({0.0, 1.0, 0.0}, ColourOf(wall))
    End Sub

    <Fact>
    Public Sub PaintAllHolesReportsAPartWithoutHoles()
        OpenPart("Plate", "Body1")

        Dim tool = Run(PaintAllHolesId, PartOrAssembly, AddressOf ApplyToAll)

        Assert.Contains(Tools.PaintAllHoles.NO_DETECTED_HOLES_ERROR_CONSOLE_MESSAGE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub RebuildAssemblyRebuildsTheActiveAssembly()
        OpenAssembly(OpenPart("Bracket"))

        Dim tool = Run(RebuildAssemblyId, AssemblyOnly)

        Assert.Contains(Tools.REBUILDING_FINISHED_CONSOLE_MESSAGE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub RenameAllPartsPrefixesEachPartAndItsDrawingWithItsReference()
        Dim part = OpenPart("Bracket")
        part.Extension.CustomPropertyManager("").Add3("REF", 30, "R12-", 0)
        OpenAssembly(part)
        File.WriteAllText(Path.Combine(folder, "Bracket.SLDDRW"), "")

        Run(RenameAllPartsId, AssemblyOnly)

        Assert.Equal(Path.Combine(folder, "R12-Bracket.SLDPRT"), part.GetPathName())
        Assert.True(File.Exists(part.GetPathName()))
        Assert.True(File.Exists(Path.Combine(folder, "R12-Bracket.SLDDRW")))
    End Sub

    <Fact>
    Public Sub RenameAllPartsRefusesAnEmptyPropertyName()
        OpenAssembly(OpenPart("Bracket"))

        Dim tool = Run(RenameAllPartsId, AssemblyOnly, Sub(c) c.SetPropertyValue("PROPERTY_NAME", " "))

        Assert.Contains(Tools.RenameAllParts.CONFIG_PROPERTY_NAME_TITLE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub SaveAllSavesEveryOpenDocumentAndNamesTheFailures()
        Dim part = OpenPart("Bracket")
        app.AddDocument(New PartDoc("") With {.Title = "Part2"})
        Dim assembly = OpenAssembly(part)
        File.Delete(part.GetPathName())
        Tools.SaveAll.SAVE_ERROR_CONSOLE_MESSAGE = "Not saved: TARGET_NAME"

        Dim tool = Run(SaveAllId, PartOrAssembly, Sub(c) c.SetPropertyValue("SHOW_ERROR", True))

        Assert.True(File.Exists(part.GetPathName()))
        Assert.True(File.Exists(assembly.GetPathName()))
        Assert.Contains("Not saved: Part2", ConsoleText(tool))
        Assert.Contains(Tools.SaveAll.SOME_DOCUMENTS_FAILED_WHEN_SAVING, ConsoleText(tool))
    End Sub

    <Theory>
    <InlineData("CABCA0041.SLDPRT", "rbNewDesign", "CABCA0042.SLDPRT")>
    <InlineData("CABCA0007.SLDPRT", "rbNewDesign", "CABCA0100.SLDPRT", "CABCA0099.SLDPRT", "CABCA0012.SLDPRT", "CABCA0041.SLDPRT")>
    <InlineData("SABCA04102.SLDASM", "rbNewDesign", "SABCA04200.SLDASM")>
    <InlineData("SABCA04102.SLDASM", "rbNewVariant", "SABCA04103.SLDASM")>
    Public Sub SaveAsIndexingSavesUnderTheNextCodedName(current As String, action As String, expected As String, ParamArray others As String())
        Dim codedFolder = Directory.CreateDirectory(Path.Combine(folder, "ABC")).FullName
        For Each other In others
            File.WriteAllText(Path.Combine(codedFolder, other), "")
        Next
        Dim doc = ModelDoc2Of(Path.Combine(codedFolder, current))
        doc.Save3(0, 0, 0)
        app.AddDocument(doc)
        Dim tool = LoadTool(SaveAsIndexingId, PartOrAssembly)
        Find(Of RadioButton)(tool.GetMainView(), action).Checked = True

        tool.Execute()

        Assert.Equal(Path.Combine(codedFolder, expected), doc.GetPathName())
        Assert.True(File.Exists(doc.GetPathName()))
    End Sub

    Private Shared Function ModelDoc2Of(path As String) As ModelDoc2
        Return If(path.EndsWith(".SLDASM"), New AssemblyDoc(path), CType(New PartDoc(path), ModelDoc2))
    End Function

    <Fact>
    Public Sub SaveBodyToPartWritesEachBodyToItsOwnPart()
        OpenPart("Bracket", "Body1", "Body<2>")
        Dim output = Directory.CreateDirectory(Path.Combine(folder, "out")).FullName

        Run(SaveBodyToPartId, PartOnly, Sub(c) c.SetPropertyValue("OUTPUT_DIR", output))

        Assert.Equal({"Body1.sldprt", "Body_2_.sldprt"}, Directory.GetFiles(output).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.Contains("body Body1", File.ReadAllText(Path.Combine(output, "Body1.sldprt")))
    End Sub

    <Fact>
    Public Sub SaveBodyToPartRefusesAMissingOutputFolder()
        OpenPart("Bracket", "Body1")

        Dim tool = Run(SaveBodyToPartId, PartOnly, Sub(c) c.SetPropertyValue("OUTPUT_DIR", Path.Combine(folder, "missing")))

        Assert.Contains(Tools.SaveBodyToPart.CONFIG_OUTPUT_DIR_TITLE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub SetPropertiesWritesTheImportedPropertiesToTheCheckedComponents()
        Dim bracket = OpenPart("Bracket")
        Dim plate = OpenPart("Plate")
        Dim assembly = OpenAssembly(bracket, plate)
        assembly.Extension.CustomPropertyManager("").Add3("Project", 30, "P-100", 0)
        Dim tool = LoadTool(SetPropertiesId, AssemblyOnly)
        Dim menu = tool.GetMainView()

        Answering(Sub(dialog)
                      Find(Of DataGridView)(dialog, "dgvProperties").Rows(0).Cells("PropertyImport").Value = True
                      Find(Of Button)(dialog, "btnImport").PerformClick()
                  End Sub, Sub() Find(Of Button)(menu, "btnImportProperties").PerformClick())
        Find(Of CheckBox)(menu, "chkSelectAllCustom").Checked = True

        tool.Execute()

        For Each part In {bracket, plate}
            Dim value As String = Nothing
            part.Extension.CustomPropertyManager("").Get5("Project", False, Nothing, value, False)
            Assert.Equal("P-100", value)
        Next
    End Sub

    <Fact>
    Public Sub SetPropertiesRefusesAnEmptyPropertyList()
        OpenAssembly(OpenPart("Bracket"))

        Dim tool = Run(SetPropertiesId, AssemblyOnly)

        Assert.Contains(Tools.SetProperties.NO_PROERTIES_DEFINED_ERROR_CONSOLE_MESSAGE, ConsoleText(tool))
    End Sub

    <Fact>
    Public Sub StockBoxBuildsTheStockBlockAndWritesItsSizeToTheProperties()
        Dim part = OpenPart("Bracket", "Body1")
        part.Bodies(0).AddFace(New Face2 With {.TessTriangles = {0, 0, 0, 0.1F, 0, 0, 0.1F, 0.05F, 0.02F, 0, 0, 0, 0, 0.05F, 0.02F, 0.1F, 0.05F, 0.02F}})
        part.UserPreferenceIntegerValues(49) = 2
        part.UserPreferenceDoubleValues(7) = 7850

        Dim tool = Run(StockBoxId, PartOnly, Sub(c) c.SetPropertyValue("CUBIC_EXCESS_X_PLUS", 5))

        Assert.Equal("Config_Stock_Box1", part.ConfigurationManager.ActiveConfiguration.Name)
        Assert.Contains(part.Features, Function(f) f.Name = "Stock_Box_Ext1")
        Assert.Equal("105.00 mm x 20.00 mm x 50.00 mm", Find(Of TextBox)(tool.GetMainView(), "txDims").Text)
        Find(Of Button)(tool.GetMainView(), "btnAddToProperties").PerformClick()
        Dim value As String = Nothing
        part.Extension.CustomPropertyManager("Config_Stock_Box1").Get5("RealWeight", False, Nothing, value, False)
        Assert.Equal("785 g", value)
        part.Extension.CustomPropertyManager("Config_Stock_Box1").Get5("Max-X", False, Nothing, value, False)
        Assert.Equal(0.105, CDbl(value), 4)
        part.Extension.CustomPropertyManager("Config_Stock_Box1").Get5("Max-Y", False, Nothing, value, False)
        Assert.Equal(0.05, CDbl(value), 4)

        ' A cylindrical stock, as the second box.
        Run(StockBoxId, PartOnly, Sub(c)
                                      Dim shape = c.Properties.Single(Function(p) p.Name = "STOCK_SHAPE")
                                      shape.Value = shape.Options.Last()
                                  End Sub)
        Assert.Contains(part.Features, Function(f) f.Name = "Stock_Box_Ext2")

        ' A pin 62.5 x 62.5 x 125 mm along Z: the minus-end allowance lengthens its stock.
        Dim pin = OpenPart("Pin", "Body1")
        pin.Bodies(0).AddFace(New Face2 With {.TessTriangles = {0, 0, 0, 0.0625F, 0, 0.125F, 0, 0.0625F, 0.125F}})
        Run(StockBoxId, PartOnly, Sub(c)
                                      For Each name In {"STOCK_SHAPE", "CILINDRIC_AXE_DIRECTION"}
                                          Dim choice = c.Properties.Single(Function(p) p.Name = name)
                                          choice.Value = choice.Options.Last()
                                      Next
                                      c.SetPropertyValue("CUBIC_EXCESS_X_PLUS", 0)
                                      c.SetPropertyValue("CILINDRIC_Z_MINUS", 5)
                                  End Sub)
        pin.Extension.CustomPropertyManager("Config_Stock_Box1").Get5("StockSize", False, Nothing, value, False)
        Assert.Equal("Ø62.5mm - 130mm  ", value)
    End Sub

    <Theory>
    <InlineData(BlankDatumsId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(CheckAssemblyId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(ConvertBodyToSurfacesId, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    <InlineData(DeleteDisplayStatesId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(DeleteDisplayStatesAssemblyId, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(DeleteDisplayStatesPartId, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    <InlineData(DimensionsToMidToleranceId, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    <InlineData(MergeSketchesId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(OneBodyPerConfigId, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    <InlineData(OpenComponentFolderId, swDocumentTypes_e.swDocNONE, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING)>
    <InlineData(OpenAssociatedDrawingId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(PaintAllHolesId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    <InlineData(RebuildAssemblyId, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(RenameAllPartsId, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(SaveAsIndexingId, swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(SaveBodyToPartId, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    <InlineData(SetPropertiesId, swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY)>
    <InlineData(StockBoxId, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART)>
    Public Sub EachToolRefusesADocumentTypeItIsNotFor(id As String, active As swDocumentTypes_e, ParamArray allowed As swDocumentTypes_e())
        If active <> swDocumentTypes_e.swDocNONE Then
            app.AddDocument(If(active = swDocumentTypes_e.swDocPART, New PartDoc(Path.Combine(folder, "Bracket.SLDPRT")),
                               If(active = swDocumentTypes_e.swDocASSEMBLY, CType(New AssemblyDoc(Path.Combine(folder, "Top.SLDASM")), ModelDoc2), New DrawingDoc(Path.Combine(folder, "Sheet.SLDDRW"))))).Save3(0, 0, 0)
        End If

        Dim tool = Run(id, allowed, Sub(c) c.SetPropertyValue("OUTPUT_DIR", folder))

        Assert.Contains(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(allowed), ConsoleText(tool))
    End Sub
End Class
