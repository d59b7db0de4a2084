' Lists the part files of the active SolidWorks document in a bound grid and exports the ticked
' ones to Parasolid, IGES, STEP, JPEG and eDrawings files. Load reads the active document. A part
' becomes one row. An assembly is walked by ProcessAllComponents and ProcessComponent in Load
' mode, and each part component becomes an EPPartFile in _PartFiles. UpdateFileList then applies
' the radio-button filter to IsVisible, clears ToExport on rows the filter hides, and refreshes
' the counter and the master checkbox. Export walks the same components again in Export mode,
' matches them to grid rows by component name, and passes each ticked, shown part to SaveModelDoc,
' which names the output and calls Exportar for the formats switched on through the CFG_ setters.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports System.Reflection

Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models.solidworksapi
Imports SybeTia.CLib.Helpers
Imports SybeTia.Decoder
Imports SybeTia.Decoder.Helper
Imports SybeTia.Decoder.Interfaces
Imports SybeTia.Decoder.Models

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Class UserControlExportProjectFiles

#Region "CONFIGURATIONS"

    ''' <summary>
    ''' When False, SaveModelDoc appends "-" and the part's instance number to the decoded output
    ''' name. When True, the decoded name is used on its own.
    ''' </summary>
    Dim CustomInstance_Enabled As Boolean = False
    Public LoadedDoc As String = String.Empty
    ''' <summary>
    ''' Format switches read by Exportar. They are not independent: the IGES branch also writes JPEG
    ''' and eDrawings, and every Parasolid or STEP save also writes eDrawings when that switch is
    ''' on.
    ''' </summary>
    Dim SAVE_STEP_ENABLED As Boolean
    Dim SAVE_PARASOLID_ENABLED As Boolean
    Dim SAVE_JPEG_ENABLED As Boolean
    Dim SAVE_EDRAWING_ENABLED As Boolean
    Dim SAVE_IGES_ENABLED As Boolean
    ''' <summary>
    ''' Read by CheckIfPathExists. With this off, any format whose target file already exists is
    ''' skipped for that part.
    ''' </summary>
    Dim OVERRIDE_FILES_ON_SAVE_ENABLED As Boolean
    ''' <summary>
    ''' Code passed to MCD_ObjectHelper.Get_Decoded_Value to build each part's output file name.
    ''' </summary>
    Dim OUTPUT_FILE_NAME_CODE As String = String.Empty


    ''' <summary>
    ''' The CFG_*_CHANGE setters only store values. Nothing reads them until the next Load or
    ''' Export.
    ''' </summary>
    Public Sub CFG_NO_INSTANCE_ENABLED_CHANGE(NewValue As Boolean)
        CustomInstance_Enabled = NewValue
    End Sub
    Public Sub CFG_SAVE_STEP_ENABLED_CHANGE(NewValue As Boolean)
        SAVE_STEP_ENABLED = NewValue
    End Sub
    Public Sub CFG_SAVE_IGES_ENABLED_CHANGE(NewValue As Boolean)
        SAVE_IGES_ENABLED = NewValue
    End Sub
    Public Sub CFG_SAVE_PARASOLID_ENABLED_CHANGE(NewValue As Boolean)
        SAVE_PARASOLID_ENABLED = NewValue
    End Sub
    Public Sub CFG_SAVE_EDRAWING_ENABLED_CHANGE(NewValue As Boolean)
        SAVE_EDRAWING_ENABLED = NewValue
    End Sub
    Public Sub CFG_SAVE_JPEG_ENABLED_CHANGE(NewValue As Boolean)
        SAVE_JPEG_ENABLED = NewValue
    End Sub
    Public Sub CFG_OUTPUT_FILE_NAME_CODE_CHANGE(NewValue As String)
        OUTPUT_FILE_NAME_CODE = NewValue
    End Sub

    ''' <summary>
    ''' Named view that is shown and zoomed to fit before every JPEG save.
    ''' </summary>
    Dim CustomJPGView As String = ""
    Public Sub CFG_JPEG_VIEW_TYPE_CHANGE(NewValue As String)
        CustomJPGView = NewValue
    End Sub

    Public Sub CFG_OVERWRITE_FILES_ON_SAVE_CHANGE(NewValue As Boolean)
        OVERRIDE_FILES_ON_SAVE_ENABLED = NewValue
    End Sub
    ''' <summary>
    ''' Folder that receives the output files. SaveModelDoc combines it with the decoded part name.
    ''' </summary>
    Dim ExportPath As String = ""

#End Region


    Public Sub CFG_EXPORT_PATH_CHANGE(NewValue As String)
        ExportPath = NewValue
    End Sub
    ''' <summary>
    ''' Only the value "ASSEMBLY" has an effect. It makes SaveModelDoc build an AssemblyOrigin
    ''' coordinate system in each component part before saving. Any other value skips that step.
    ''' </summary>
    Dim CoordinateSystem As String = ""
    Public Sub CFG_COORDiNATE_SYSTEM_CHANGE(NewValue As String)
        CoordinateSystem = NewValue
    End Sub

    ''' <summary>
    ''' Set while an assembly export runs and cleared in its Finally block. Load returns early while
    ''' it is set, so a filter change cannot clear _PartFiles while ProcessComponent is still
    ''' looking rows up in it.
    ''' </summary>
    Dim ExportInProgress As Boolean = False


    ''' <summary>
    ''' Rows of the grid. Export also uses this list, matched by FullName, to decide which
    ''' components to save.
    ''' </summary>
    Dim _PartFiles As New System.ComponentModel.BindingList(Of EPPartFile)
    ''' <summary>
    ''' The grid binds to this. UpdateRowVisibility moves its Position and suspends it while hiding
    ''' rows.
    ''' </summary>
    Dim BINDING_PART_FILES_SOURCE As New BindingSource(_PartFiles, Nothing)
    ''' <summary>
    ''' Assigned by Load before its early-exit checks, so it is updated even during an export. The
    ''' radio-button handlers and Export reuse it.
    ''' </summary>
    Dim swApp As SldWorks
    ''' <summary>
    ''' Receives every status and error message. Load and Export both write to it, so it must be
    ''' supplied before either runs.
    ''' </summary>
    Dim ConsoleView As MCEProgressConsole
    '******************************************************************************

    Friend Sub New(ConsoleView As MCEProgressConsole)
        InitializeComponent()
        Me.ConsoleView = ConsoleView

        '******************************************************************************


        ' 4. Bind the DataGridView control to the BindingSource
        ' component.
        dgFiles.DataSource = BINDING_PART_FILES_SOURCE
    End Sub

    ''' <summary>
    ''' Sets each bound column to read-only when its EPPartFile property has an EditableAttribute
    ''' with AllowEdit False, and to editable otherwise. The item type is taken from the first
    ''' property descriptor of the binding source. Columns are looked up by property name, so
    ''' properties with no column are skipped.
    ''' </summary>
    Sub SetColumnsReadOnlyBasedOnAttributes()
        ' The grid-level flag is cleared first, because while DataGridView.ReadOnly is True every
        ' cell stays read-only whatever the columns say.
        dgFiles.ReadOnly = False
        ' Define quem pode e quem n pode ser editado
        For Each prop As PropertyInfo In BINDING_PART_FILES_SOURCE.GetItemProperties(Nothing)(0).ComponentType.GetProperties()
            Dim column As DataGridViewColumn = dgFiles.Columns(prop.Name)
            If column IsNot Nothing Then
                Dim editableAttr = Attribute.GetCustomAttribute(prop, GetType(EditableAttribute))
                If editableAttr IsNot Nothing Then
                    column.ReadOnly = Not DirectCast(editableAttr, EditableAttribute).AllowEdit
                Else
                    column.ReadOnly = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds _PartFiles from the active document and then calls UpdateFileList. An unsaved
    ''' document only produces a red message. An assembly lists every part component. A part becomes
    ''' a single row. Any other document type leaves the list empty.
    ''' </summary>
    Public Sub Load(SwApp As SldWorks)
        Me.swApp = SwApp
        If ExportInProgress Then Exit Sub
        If SwApp Is Nothing Then Exit Sub


        ' ActiveDoc is Nothing when no document is open. The list is then cleared and shown empty.
        Dim swModel As ModelDoc2 = SwApp.ActiveDoc

        ' The list is cleared before the document is checked, so an unsaved or unsupported
        ' document leaves an empty grid instead of stale rows.
        _PartFiles.Clear()

        If swModel IsNot Nothing Then

            ' An empty path means the document has never been saved. It is reported in red and
            ' nothing is listed.
            If String.IsNullOrEmpty(swModel.GetPathName) Then
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.PROJECT_NEVER_SAVED_ERROR_CONSOLE_MESSAGE, Color.Red)
            Else

                ' This GetType is compared against swDocumentTypes_e, so it is the SolidWorks
                ' document type, not the .NET type.
                Select Case swModel.GetType

                    Case swDocumentTypes_e.swDocASSEMBLY
                        ProcessAllComponents(swModel, ExportFilesAction_e.Load)
                    Case swDocumentTypes_e.swDocPART
                        ' A lone part uses its title as both FullName and Title, with no instance
                        ' parsing. It is flagged Selected as well as Visible, so it appears under
                        ' all three filters.
                        Dim PartFile As New EPPartFile() With {
                       .ConfigurationName = swModel.ConfigurationManager.ActiveConfiguration.Name,
                       .FilePath = swModel.GetPathName(),
                       .FullName = swModel.GetTitle(),
                       .Title = swModel.GetTitle(),
                       .IsVisible = swModel.Visible,
                       .ToExport = False
                   }
                        PartFile.Flag.Add(EPPartFileFlag_e.Visible)
                        PartFile.Flag.Add(EPPartFileFlag_e.Selected)
                        _PartFiles.Add(PartFile)

                    ' Drawings and other document types add nothing to the list.
                    Case Else
                End Select
            End If
        End If

        UpdateFileList()

    End Sub

    ''' <summary>
    ''' Selects whether ProcessComponent builds grid rows (Load) or saves the matching ticked parts
    ''' (Export).
    ''' </summary>
    Public Enum ExportFilesAction_e
        [Load]
        Export
    End Enum
    ''' <summary>
    ''' First records the names of the components currently selected in the assembly, then passes
    ''' every component to ProcessComponent in one flat pass. GetComponents(False) includes
    ''' components inside sub-assemblies. The three optional objects matter only for Export and are
    ''' passed through unchanged.
    ''' </summary>
    Public Sub ProcessAllComponents(ByRef swModel As ModelDoc2, ByRef TargetAction As ExportFilesAction_e, Optional ByRef MCD_SYS_Inst As MCD_SYS = Nothing, Optional ByRef SldVersion As SWVersion = Nothing, Optional ByRef MCD_MC_Inst As MCD_MC = Nothing)
        Dim swAsm As AssemblyDoc = CType(swModel, AssemblyDoc)
        Dim swSelMgr As SelectionMgr = CType(swModel.SelectionManager, SelectionMgr)

        Dim SelectedComponentsNames As New List(Of String)

        Dim selectedCount As Integer = swSelMgr.GetSelectedObjectCount2(-1)
        ' SelectionMgr numbers selected objects from 1, so the loop runs from 1 to the count.
        For i As Integer = 1 To selectedCount
            Try
                ' A selected item that is not a component, such as a face or an edge, fails here.
                ' It is reported and skipped, so the remaining selections are still recorded.
                Dim swSelComp As Component2 = CType(swSelMgr.GetSelectedObject6(i, -1), Component2)
                SelectedComponentsNames.Add(swSelComp.Name2)
            Catch ex As Exception
                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.SELECTED_COMPONENT_IDENTIFYING_ERROR_CONSOLE_MESSAGE}: {ex.Message}")
            End Try
        Next


        ' Obtenção de todos os componentes do assembly
        Dim vComponents As Object = swAsm.GetComponents(False)

        ' Sub-assemblies are visited too, but ProcessComponent acts only on parts.
        For Each swComp As Component2 In vComponents
            ProcessComponent(swComp, TargetAction, SelectedComponentsNames, MCD_SYS_Inst, SldVersion, MCD_MC_Inst)
        Next
    End Sub

    ''' <summary>
    ''' Handles one part component for the given action and ignores components of any other document
    ''' type. The Load branch adds a row. The Export branch finds the matching row and saves the
    ''' part through SaveModelDoc.
    ''' </summary>
    Public Sub ProcessComponent(ByRef swComp As Component2, ByRef TargetAction As ExportFilesAction_e, ByRef SelectedComponentsNames As List(Of String), Optional ByRef MCD_SYS_Inst As MCD_SYS = Nothing, Optional ByRef SldVersion As SWVersion = Nothing, Optional ByRef MCD_MC_Inst As MCD_MC = Nothing)

        If swComp.GetType = swDocumentTypes_e.swDocPART Then
            Dim swParentComp = swComp.GetParent
            Dim isVisible As Boolean = swComp.Visible

            ' The component's visibility is combined with its immediate parent's only. A part
            ' inside a hidden sub-assembly counts as hidden, but a visible part in a visible
            ' sub-assembly nested in a hidden one counts as visible.
            If swParentComp IsNot Nothing Then
                If isVisible Then isVisible = swParentComp.Visible
            End If

            Select Case TargetAction
                Case ExportFilesAction_e.Load
                    ' Name2 is the component path, such as "Sub-1/Bolt-2". SetPartNameAndInstance
                    ' derives Title and Instance from it.
                    Dim PartFile As New EPPartFile() With {
                   .ConfigurationName = swComp.ReferencedConfiguration,
                   .FilePath = swComp.GetPathName(),
                   .FullName = swComp.Name2,
                   .IsVisible = isVisible,
                   .ToExport = False
               }
                    Call SetPartNameAndInstance(PartFile)
                    ' Each row carries exactly one of the Visible or Hidden flags. UpdateFileList
                    ' relies on this flag because it later overwrites IsVisible.
                    PartFile.Flag.Add(IIf(isVisible, EPPartFileFlag_e.Visible, EPPartFileFlag_e.Hidden))
                    ' Selection is matched on the full component name, so only components picked
                    ' directly in the assembly are flagged. Selecting a sub-assembly does not flag
                    ' the parts inside it.
                    If SelectedComponentsNames.Contains(PartFile.FullName) Then PartFile.Flag.Add(EPPartFileFlag_e.Selected)

                    _PartFiles.Add(PartFile)
                Case ExportFilesAction_e.Export
                    Dim compName As String = swComp.Name2
                    ' Rows are matched by FullName. If two rows share a name, the first one is
                    ' used.
                    Dim EPFile As EPPartFile = _PartFiles.FirstOrDefault(Function(p) p.FullName = compName, Nothing)
                    If EPFile IsNot Nothing Then
                        ' IsVisible here is the grid filter result set by UpdateFileList, not the
                        ' SolidWorks visibility. The row must be both ticked and shown in the
                        ' grid.
                        If EPFile.ToExport AndAlso EPFile.IsVisible Then

                            ' GetModelDoc2 can return Nothing, for example for a suppressed
                            ' component. Such parts are skipped.
                            Dim swModel = swComp.GetModelDoc2()

                            If swModel IsNot Nothing Then
                                Dim swPar As ModelDoc2 = Nothing

                                If swParentComp IsNot Nothing Then
                                    swPar = swParentComp.GetModelDoc2()

                                End If
                                ' When the component has a parent document, that document is
                                ' wrapped and handed to the part's wrapper. Otherwise Nothing is
                                ' passed.
                                Dim ParentDOC As IMCD_SW_Assembly = IIf(swPar IsNot Nothing, MCD_ObjectHelper.GenerateDoc(swPar, Nothing, 1), Nothing)

                                Dim SW As New MCD_SW(SldVersion, MCD_ObjectHelper.GenerateDoc(swModel, ParentDOC, 1), Nothing, Nothing)
                                Dim SelectedDeccoderInstance As New MCDInstance_Model(SW, MCD_MC_Inst, MCD_SYS_Inst)
                                ' The comparison with "ASSEMBLY" becomes the Boolean that decides
                                ' whether the part gets an assembly-origin coordinate system.
                                Call SaveModelDoc(swModel, CoordinateSystem = "ASSEMBLY", EPFile, swComp, SelectedDeccoderInstance)
                            End If
                        End If
                    End If

            End Select
        End If


    End Sub

    Private Sub UpdateRowVisibility()
        ' A DataGridView refuses to hide the row at the currency manager's position, so binding is
        ' suspended while rows are hidden. Mono's grid ignores the suspension, so the position is
        ' first moved to a row that stays visible; with none, Mono keeps that one row shown.
        Dim firstVisible As Integer = _PartFiles.ToList().FindIndex(Function(p) p.IsVisible)
        If firstVisible >= 0 Then BINDING_PART_FILES_SOURCE.Position = firstVisible
        BINDING_PART_FILES_SOURCE.SuspendBinding()
        For Each row As DataGridViewRow In dgFiles.Rows
            Dim EPPartFile = TryCast(row.DataBoundItem, EPPartFile)
            If EPPartFile IsNot Nothing Then
                ' Setting Visible can still throw for the current row. In that case the row keeps
                ' its previous visibility.
                Try
                    row.Visible = EPPartFile.IsVisible
                Catch ex As InvalidOperationException
                End Try

            End If
        Next
        BINDING_PART_FILES_SOURCE.ResumeBinding()
    End Sub
    ''' <summary>
    ''' Splits the last path segment of FullName on "-". Everything before the last dash becomes
    ''' Title, and the text after it is parsed as Instance. Example: "Asm-1/Bracket-Left-3" gives
    ''' the segment "Bracket-Left-3", so Title is "Bracket-Left" and Instance is 3. A segment with
    ''' no dash keeps the whole text as Title and leaves Instance unchanged. A non-numeric suffix is
    ''' still dropped from Title and sets Instance to 0.
    ''' </summary>
    Public Sub SetPartNameAndInstance(ByRef TargetPart As EPPartFile)

        Dim pathLevels() As String = TargetPart.FullName.Split("/"c)
        Dim fileName() As String = pathLevels(pathLevels.Length - 1).Split("-"c)

        TargetPart.Title = (fileName(0))
        If fileName.Length >= 2 Then

            For index = 1 To fileName.Length - 1
                If index < fileName.Length - 1 Then
                    TargetPart.Title += $"-{fileName(index)}"
                Else
                    ' Inst starts from the current Instance only because TryParse needs a
                    ' variable. TryParse overwrites it either way and writes 0 on failure.
                    Dim Inst As Integer = TargetPart.Instance
                    Integer.TryParse(fileName(index).Trim, Inst)
                    TargetPart.Instance = Inst

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Updates the file list based on the selected filter and visibility settings.
    ''' </summary>
    ''' <param name="Update_Row_VisibilityStatus">
    ''' Optional parameter. If set to <c>True</c>, updates the visibility status of rows in the file list; 
    ''' otherwise, skips updating row visibility.
    ''' </param>
    ''' <remarks>
    ''' This function iterates through the parts in the <c>_PartFiles</c> collection, filtering them based on the selected radio button option:
    ''' <list type="bullet">
    ''' <item><description><c>rbSelected</c>: Shows only parts flagged as selected.</description></item>
    ''' <item><description><c>rbVisiveis</c>: Shows only visible parts.</description></item>
    ''' <item><description><c>rbAll</c>: Shows all parts regardless of their flags or visibility.</description></item>
    ''' </list>
    ''' 
    ''' If a part is marked for export (<c>ToExport = True</c>) but is hidden due to the current filter, 
    ''' the <c>ToExport</c> property is automatically set to <c>False</c>. Otherwise, the function updates the counter 
    ''' tracking how many parts are marked for export.
    ''' 
    ''' At the end, it calls <c>ShowSelectedRecords</c> to refresh the displayed counters and may update 
    ''' the visibility of the grid rows based on the <c>Update_Row_VisibilityStatus</c> parameter.
    ''' </remarks>
    Public Enum ListViewFilter_e
        ''' <summary>
        ''' The three members match the radio buttons. UpdateFileList checks rbAll, then rbVisiveis,
        ''' then rbSelected.
        ''' </summary>
        Selected
        Visible
        All
    End Enum
    Private Sub UpdateFileList(Optional Update_Row_VisibilityStatus As Boolean = True)
        Dim CheckedRowCount As Integer = 0
        ' If no radio button is checked, this keeps its default value, Selected, because that
        ' member is the enum's zero value.
        Dim CurrentListViewFilter As ListViewFilter_e
        If rbAll.Checked Then
            CurrentListViewFilter = ListViewFilter_e.All
        ElseIf rbVisiveis.Checked Then
            CurrentListViewFilter = ListViewFilter_e.Visible
        ElseIf rbSelected.Checked Then
            CurrentListViewFilter = ListViewFilter_e.Selected

        End If

        For Each p In _PartFiles
            '----------------------------------------------------------------------------------------------


            Select Case CurrentListViewFilter
                Case ListViewFilter_e.Selected

                    ' IsVisible is rebuilt here from the flags set at load time. The SolidWorks
                    ' visibility that ProcessComponent read survives only as the Visible or Hidden
                    ' flag.
                    p.IsVisible = p.Flag.Contains(EPPartFileFlag_e.Selected)
                Case ListViewFilter_e.Visible
                    p.IsVisible = p.Flag.Contains(EPPartFileFlag_e.Visible)
                Case ListViewFilter_e.All
                    p.IsVisible = True

            End Select

            ' Hidden rows lose their tick, so the counter only counts rows the user can see. For
            ' example, switching from All to Selected clears the tick on every unselected row.
            If p.ToExport AndAlso Not p.IsVisible Then
                p.ToExport = False
            ElseIf p.ToExport Then
                CheckedRowCount += 1
            End If

            '----------------------------------------------------------------------------------------------
        Next

        ShowSelectedRecords(CheckedRowCount)
        ' dgFiles_CellValueChanged passes False so that it only recounts and does not re-hide
        ' rows.
        If Update_Row_VisibilityStatus Then UpdateRowVisibility()

    End Sub
    ''' <summary>
    ''' Prepares one part and hands it to Exportar. It rebuilds the part, can insert an
    ''' "AssemblyOrigin" coordinate system placed by the assembly's SketchDummy lines, decodes the
    ''' output name and ensures the export folder exists. swComp is Nothing for a part exported on
    ''' its own. In that case no coordinate system is made and the document is not quit at the end.
    ''' </summary>
    Public Sub SaveModelDoc(swModel As ModelDoc2, CriarSistemaCoordenadas As Boolean, ByRef EPFile As EPPartFile, swComp As Component2, ByRef DecoderInstance As MCDInstance_Model)
        Dim modelPath As String
        Dim swFeat As Feature

        '-----------------------------------------
        ' Declare variables                                   
        Dim errors As Integer
        Dim warnings As Integer
        '-----------------------------------------

        Dim MainSwAsm As AssemblyDoc = TryCast(DecoderInstance.MC.INITIALDOC.SwModel, AssemblyDoc)

        ' MainSwAsm is Nothing when the top document is a part. It is used only inside the
        ' coordinate-system branch, which requires swComp.
        Dim MainSwDoc As ModelDoc2 = MainSwAsm

        Dim partName = DecoderInstance.SW.DOC.Name

        swModel.Extension.ForceRebuildAll()


        If swComp IsNot Nothing AndAlso CriarSistemaCoordenadas Then

            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CREATING_COORDENATE_SYSTEM_CONSOLE_MESSAGE} : {partName}")
            ' The component is selected and opened for in-context editing. The coordinate system
            ' inserted below therefore belongs to the part but can reference assembly geometry.
            MainSwDoc.Extension.SelectByID2(swComp.GetSelectByIDString, "COMPONENT", 0, 0, 0, False, 0, Nothing, 0)
            MainSwAsm.EditPart2(True, True, errors)

            ' The origin point and the three SketchDummy lines built by Export are selected with
            ' separate marks, so the coordinate system can tell its origin and axes apart. Line3
            ' is the X line, Line2 the Y line and Line1 the Z line.
            MainSwDoc.Extension.SelectByID2("Point1@" & Geral.DefOriginSW, "EXTSKETCHPOINT", 0, 0, 0, False, 1, Nothing, 0)

            MainSwDoc.Extension.SelectByID2("Line3@SketchDummy", "EXTSKETCHSEGMENT", 0, 0, 0, True, 2, Nothing, 0)
            MainSwDoc.Extension.SelectByID2("Line2@SketchDummy", "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
            MainSwDoc.Extension.SelectByID2("Line1@SketchDummy", "EXTSKETCHSEGMENT", 0, 0, 0, True, 8, Nothing, 0)


            swFeat = MainSwDoc.FeatureManager.InsertCoordinateSystem(False, False, False)

            If swFeat IsNot Nothing Then
                ' The new feature is renamed "AssemblyOrigin" through the part document.
                ' DeleteAssemblyCoordenateSystem later finds it by that name.
                Dim coordinateSystemName As String = swModel.GetEntityName(swFeat)
                If swModel.Extension.SelectByID2(coordinateSystemName, "COORDSYS", 0, 0, 0, False, 0, Nothing, 0) = False Then

                    swModel.Extension.SelectByID2(coordinateSystemName, "COORDSYS", 0, 0, 0, False, 0, Nothing, 0)
                End If
                swModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, "AssemblyOrigin")
            End If
            ' Selections are cleared and the assembly leaves in-context editing before the part is
            ' exported.
            MainSwDoc.ClearSelection2(True)
            MainSwAsm.EditAssembly()
        End If
        ' The output name is the decoded code, plus "-" and the instance number unless custom
        ' instance naming is on. For example, a decoded "P100" for instance 2 gives "P100-2".
        Dim PartInstance As String = MCD_ObjectHelper.Get_Decoded_Value(OUTPUT_FILE_NAME_CODE, DecoderInstance)
        If Not CustomInstance_Enabled Then
            PartInstance = $"{PartInstance}-{EPFile.Instance}"
        End If
        ' pathNoExt has no extension. Each format appends its own.
        Dim pathNoExt = System.IO.Path.Combine(ExportPath, PartInstance)

        FolderHelper.EnsureDirectoryExists(pathNoExt & ".bin")
        If CriarSistemaCoordenadas Then
            swModel.SetUserPreferenceStringValue(16, "AssemblyOrigin")
        End If
        Call Exportar(partName, pathNoExt, swModel, swComp)

        If swComp IsNot Nothing Then
            ' A component's part document is quit after its export so it does not stay open in
            ' SolidWorks.
            swApp.QuitDoc(swModel.GetPathName())
        End If
    End Sub
    ''' <summary>
    ''' Writes the enabled formats in this order: Parasolid, IGES, FinalizeModel, STEP, JPEG,
    ''' eDrawings. It finishes by removing the AssemblyOrigin coordinate system. Because SaveModel
    ''' also writes eDrawings after each save when that format is on, one part can have its .eprt
    ''' written more than once.
    ''' </summary>
    Private Sub Exportar(partName As String, pathNoExt As String, swModel As ModelDoc2, component As Component2)

        '-----------------------------------------
        ' Declare variables                                   
        Dim errors As Integer
        Dim warnings As Integer
        '-----------------------------------------

        Dim SaveModel As New Action(Of String, Action(Of String))(Sub(ext, saveAction)
                                                                      ' ext is appended to pathNoExt. If the file exists
                                                                      ' and overwriting is off, both the save and its
                                                                      ' eDrawings copy are skipped.
                                                                      Dim modelPath = pathNoExt & ext
                                                                      If CheckIfPathExists(modelPath) Then
                                                                          saveAction(modelPath)
                                                                          If SAVE_EDRAWING_ENABLED Then
                                                                              SalvarEDrawing(pathNoExt, swModel, component, partName, errors, warnings)
                                                                          End If
                                                                      End If

                                                                  End Sub)
        If SAVE_PARASOLID_ENABLED Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CREATING_PARASOLID_FILE_CONSOLE_MESSAGE} : {partName}")
            SaveModel.Invoke(".x_t",
                                                                         Sub(p)
                                                                             swModel.SaveAs3(p, 0, 0)
                                                                         End Sub
                                                                      )


        End If

        ' The IGES branch also saves the JPEG through SaveJPEG and the eDrawings file, which is
        ' why the later JPEG and eDrawings blocks check SAVE_IGES_ENABLED.
        If SAVE_IGES_ENABLED Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CREATING_IGES_FILE_CONSOLE_MESSAGE} : {partName}")
            component = If(component, Nothing)
            Dim modelPath As String = pathNoExt & ".igs"

            ' If the .igs file exists and overwriting is off, the coordinate system is deleted and
            ' the method returns at once. FinalizeModel, STEP, JPEG and eDrawings are then not
            ' reached for this part.
            If Not CheckIfPathExists(modelPath) Then
                DeleteAssemblyCoordenateSystem(swModel)
                Exit Sub
            End If

            ' A component's part is reopened as its own document first, through ReopenAndSave. A
            ' stand-alone part is saved directly.
            If component IsNot Nothing Then

                ReopenAndSave(swModel, modelPath, errors, warnings, pathNoExt, component, partName)
            Else
                swModel.SaveAs4(modelPath, swSaveAsVersion_e.swSaveAsCurrentVersion,
                                swSaveAsOptions_e.swSaveAsOptions_Silent, errors, warnings)
                SaveJPEG(pathNoExt, swModel, errors)
                If SAVE_EDRAWING_ENABLED Then
                    SalvarEDrawing(pathNoExt, swModel, Nothing, partName, errors, warnings)
                End If
            End If

        End If
        ' FinalizeModel hides and quits the document between the IGES step and the STEP step.
        FinalizeModel(swModel)

        If SAVE_STEP_ENABLED Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CREATING_STEP_FILE_CONSOLE_MESSAGE} : {partName}")
            SaveModel.Invoke(".stp",
                             Sub(p)
                                 swApp.SetUserPreferenceIntegerValue(75, 214)
                                 swModel.SaveAs3(p, 0, 0)
                             End Sub
                             )

        End If

        ' Skipped when IGES is on, because the IGES branch has already saved the JPEG.
        If SAVE_JPEG_ENABLED AndAlso Not SAVE_IGES_ENABLED Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CREATING_JPEG_FILE_CONSOLE_MESSAGE} : {partName}")
            Dim modelPath As String = pathNoExt & ".jpg"

            If component IsNot Nothing Then

                ReopenAndSaveJPEG(swModel, modelPath, pathNoExt, component, partName)

            Else
                swModel.ShowNamedView2(CustomJPGView, -1)
                swModel.ViewZoomtofit2()
                swModel.SaveAs3(modelPath, 0, 0)
                If SAVE_EDRAWING_ENABLED Then
                    SalvarEDrawing(pathNoExt, swModel, Nothing, partName, errors, warnings)
                End If
            End If
        End If

        ' eDrawings is written on its own only when neither JPEG nor IGES is on, since those
        ' branches already write it.
        If SAVE_EDRAWING_ENABLED AndAlso Not SAVE_JPEG_ENABLED AndAlso Not SAVE_IGES_ENABLED Then
            SalvarEDrawing(pathNoExt, swModel, component, partName, errors, warnings)
        End If
        ' Runs at the end of the method so the AssemblyOrigin feature created by SaveModelDoc is
        ' removed from the part again.
        DeleteAssemblyCoordenateSystem(swModel)
    End Sub

    ''' <summary>
    ''' Opens the part file silently as a stand-alone document, then saves IGES, the JPEG if
    ''' enabled, and eDrawings if enabled from it. Only the local swModel is replaced, so the
    ''' caller's reference is unchanged. errs receives the open result first and is then reused by
    ''' the saves.
    ''' </summary>
    Private Sub ReopenAndSave(swModel As ModelDoc2, newPath As String, ByRef errs As Integer, ByRef warns As Integer, pathNoExt As String, component As Object, partName As String)
        swModel = CType(swApp.OpenDocSilent(swModel.GetPathName(), CType(swDocumentTypes_e.swDocPART, Integer), errs), ModelDoc2)
        swModel.Visible = True


        swModel.SaveAs4(newPath, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, errs,
                        warns)
        SaveJPEG(pathNoExt, swModel, errs)
        If SAVE_EDRAWING_ENABLED Then SalvarEDrawing(pathNoExt, swModel, component, partName, errs,
                                                     warns)
    End Sub

    ''' <summary>
    ''' Reopens the part the same way as ReopenAndSave but saves only the JPEG and, if enabled,
    ''' eDrawings. It then closes the reopened document.
    ''' </summary>
    Private Sub ReopenAndSaveJPEG(swModel As ModelDoc2, newPath As String, pathNoExt As String, component As Object, partName As String)
        Dim errs As Integer

        swModel = CType(swApp.OpenDocSilent(swModel.GetPathName(), CType(swDocumentTypes_e.swDocPART, Integer), errs), ModelDoc2)
        swModel.Visible = True


        swModel.ShowNamedView2(CustomJPGView, -1)
        swModel.ViewZoomtofit2()
        swModel.SaveAs3(newPath, 0, 0)

        Dim warns As Integer

        If SAVE_EDRAWING_ENABLED Then SalvarEDrawing(pathNoExt, swModel, component, partName, errs,
                                                     warns)
        swApp.CloseDoc(swModel.GetPathName())
    End Sub

    ''' <summary>
    ''' Does nothing unless JPEG is enabled. It shows the configured view and zooms to fit, so every
    ''' image is framed the same way.
    ''' </summary>
    Private Sub SaveJPEG(pathNoExt As String, swModel As ModelDoc2, ByRef errs As Integer)
        If SAVE_JPEG_ENABLED Then
            swModel.ShowNamedView2(CustomJPGView, -1)
            swModel.ViewZoomtofit2()
            swModel.SaveAs3(pathNoExt & ".jpg", 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Saves pathNoExt.eprt silently in the current version. When a component was passed, it closes
    ''' the document afterwards.
    ''' </summary>
    Private Sub SalvarEDrawing(pathNoExt As String, swModel As ModelDoc2, component As Object, partName As String,
                               ByRef errs As Integer, ByRef warns As Integer)
        ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CREATING_EDRAWINGS_FILE_CONSOLE_MESSAGE} : {partName}")
        swApp.SetUserPreferenceToggle(212, True)

        swModel.SaveAs4(pathNoExt & ".eprt", swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent,
                        errs, warns)

        If component IsNot Nothing Then swApp.CloseDoc(swModel.GetPathName())
    End Sub

    ''' <summary>
    ''' Hides the model and quits it. Exportar calls it after the Parasolid and IGES steps.
    ''' </summary>
    Private Sub FinalizeModel(swModel As ModelDoc2)
        swModel.SetUserPreferenceToggle(198, True)
        swModel.Visible = False
        swApp.QuitDoc(swModel.GetPathName())
    End Sub
    ''' <summary>
    ''' Deletes the feature named AssemblyOrigin when selection finds it. A part without one is left
    ''' unchanged.
    ''' </summary>
    Private Sub DeleteAssemblyCoordenateSystem(ByRef swModel As ModelDoc2)
        Dim k As Boolean
        k = swModel.Extension.SelectByID2("AssemblyOrigin", "COORDSYS", 0, 0, 0, False, 0, Nothing, 0)

        If k = True Then
            swModel.Extension.DeleteSelection2(-1)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the file is absent or overwriting is on. For example, an existing file
    ''' with OVERRIDE_FILES_ON_SAVE_ENABLED False gives False, and that format is skipped.
    ''' </summary>
    Private Function CheckIfPathExists(ByRef path As String) As Boolean
        Dim Valid As Boolean
        If System.IO.File.Exists(path) Then
            If OVERRIDE_FILES_ON_SAVE_ENABLED Then
                Valid = True
            Else
                Valid = False
            End If
        Else
            Valid = True

        End If
        Return Valid
    End Function

    ''' <summary>
    ''' Sets the master checkbox from the ticked count: Unchecked for none, Checked when the count
    ''' equals the grid's row count, and Indeterminate otherwise. The total includes hidden rows, so
    ''' with a filter active, ticking every shown row gives Indeterminate. A state change here can
    ''' re-enter through chCheck_CheckedChanged. That nested pass computes the same count and state,
    ''' so it stops there.
    ''' </summary>
    Private Sub ShowSelectedRecords(ByRef CheckedRowCount As Integer)

        If CheckedRowCount = 0 Then
            chCheck.CheckState = CheckState.Unchecked


        ElseIf CheckedRowCount = dgFiles.Rows.Count Then
            chCheck.CheckState = CheckState.Checked
        Else
            chCheck.CheckState = CheckState.Indeterminate

        End If

        ' For example, 3 ticked rows out of 10 shows "3/10" after the localized title.
        lbRecords.Text = $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.DETETED_FILES_STATUS_COUNT_TITLE} {CheckedRowCount}/{dgFiles.Rows.Count}"
    End Sub

    ''' <summary>
    ''' Changing the filter reloads from SolidWorks instead of just refiltering, so all ticks are
    ''' lost. Both radio buttons in the group raise CheckedChanged, so Load runs twice per switch.
    ''' </summary>
    Private Sub rbVisiveis_CheckedChanged(sender As Object, e As EventArgs) Handles rbVisiveis.CheckedChanged
        Load(swApp)
    End Sub

    Private Sub rbAll_CheckedChanged(sender As Object, e As EventArgs) Handles rbAll.CheckedChanged
        Load(swApp)
    End Sub

    Private Sub rbSelected_CheckedChanged(sender As Object, e As EventArgs) Handles rbSelected.CheckedChanged
        Load(swApp)
    End Sub

    Private Sub dgFiles_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgFiles.CellContentClick

    End Sub

    Private Sub gbRecords_Enter(sender As Object, e As EventArgs) Handles gbRecords.Enter

    End Sub

    ''' <summary>
    ''' Applies the master checkbox to shown rows: Checked ticks them, Unchecked clears them and
    ''' Indeterminate leaves them as they are. Hidden rows are always cleared.
    ''' </summary>
    Private Sub chCheck_CheckedChanged(sender As Object, e As EventArgs) Handles chCheck.CheckedChanged
        Dim CurrentChState = chCheck.CheckState

        ' Percorrer todas as linhas e atualizar com base no estado selecionado
        For Each row As DataGridViewRow In dgFiles.Rows
            Dim EPPartFile = TryCast(row.DataBoundItem, EPPartFile)

            If EPPartFile IsNot Nothing Then
                If EPPartFile.IsVisible Then
                    Select Case chCheck.CheckState
                        Case CheckState.Unchecked
                            EPPartFile.ToExport = False

                        Case CheckState.Checked
                            EPPartFile.ToExport = True

                    End Select
                Else
                    EPPartFile.ToExport = False
                End If
            End If
        Next

        ' Resetar as vinculaes para atualizar a interface
        BINDING_PART_FILES_SOURCE.ResetBindings(True)

        ' Atualizar a lista
        UpdateFileList()
    End Sub


    ''' <summary>
    ''' Recounts the ticks after each committed edit without re-hiding rows.
    ''' </summary>
    Private Sub dgFiles_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgFiles.CellValueChanged
        UpdateFileList(False)

    End Sub

    ''' <summary>
    ''' Checkbox edits are committed at once. Without this, CellValueChanged would fire only when
    ''' the cell loses focus, and the counter would lag behind.
    ''' </summary>
    Private Sub dgFiles_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgFiles.CurrentCellDirtyStateChanged
        If TypeOf dgFiles.CurrentCell Is DataGridViewCheckBoxCell AndAlso dgFiles.IsCurrentCellDirty Then
            dgFiles.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Async Sub UserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The columns are set once the grid sits in its window: Mono builds the bound columns
        ' again when the grid is placed, and keeps them only while AutoGenerateColumns is on.
        ' The lookups below find columns by property name, so they rely on the columns already
        ' created from the data source.
        dgFiles.AutoGenerateColumns = False
        SetColumnsReadOnlyBasedOnAttributes()

        ' Configurar os cabeçalhos das colunas conforme o dicionário em EPPartFile
        Dim HEADER_INSTANCES = EPPartFile.GetColumnHeaders()


        '******************************************************************************
        For Each column As DataGridViewColumn In dgFiles.Columns
            ' Headers are matched by DataPropertyName. Columns not in the dictionary keep their
            ' generated header.
            If HEADER_INSTANCES.ContainsKey(column.DataPropertyName) Then
                column.HeaderText = HEADER_INSTANCES(column.DataPropertyName)
            End If
        Next

        ' Captions are read from the current locale once, when the control loads.
        gbSelFiles.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.FILES_TO_EXPORT_TITLE
        rbSelected.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.LIST_SELECTED_FILES_TITLE
        rbVisiveis.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.LIST_VISIBLE_FILES_TITLE
        rbAll.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.LIST_ALL_FILES_TITLE
        ' These controls draw their text with TextRenderer (GDI) instead of GDI+.
        lbRecords.UseCompatibleTextRendering = False
        rbSelected.UseCompatibleTextRendering = False
        rbAll.UseCompatibleTextRendering = False
        rbVisiveis.UseCompatibleTextRendering = False

        ' Sets the counter text and the checkbox state for whatever the list holds at this point.
        UpdateFileList()


    End Sub

    ''' <summary>
    ''' Exports from the active document. A part is saved directly from the first grid row. For an
    ''' assembly, a SketchDummy 3D sketch of three unit lines along Z, Y and X from the origin is
    ''' built if it is absent. Lightweight components are then resolved, the components are walked
    ''' in Export mode while ExportInProgress is set, and SketchDummy is deleted afterwards. Errors
    ''' on the assembly path go to the console, and ExportInProgress is cleared in every case.
    ''' </summary>
    Public Async Sub Export()
        Dim Model As ModelDoc2 = swApp.ActiveDoc
        If Model IsNot Nothing Then
            Select Case Model.GetType
                Case swDocumentTypes_e.swDocPART
                    Dim MCD_PartDoc = MCD_ObjectHelper.GenerateDoc(Model, Nothing, 1)
                    Dim PartDecoderInstance As New MCDInstance_Model(New MCD_SW(New SWVersion(swApp), MCD_PartDoc, Nothing, Nothing), New MCD_MC(MCD_PartDoc), New MCD_SYS)
                    SaveModelDoc(Model, False, _PartFiles.First, Nothing, PartDecoderInstance)

                Case swDocumentTypes_e.swDocASSEMBLY
                    Try
                        Dim swModelDocExt As ModelDocExtension
                        Dim swSketch As Sketch
                        Dim bRet As Boolean

                        '----------------------------------------------------------------------------------------------


                        bRet = Model.Extension.SelectByID2("SketchDummy", "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        ' The lines are created in this order so their names match what
                        ' SaveModelDoc selects: Line1 runs along Z, Line2 along Y and Line3 along
                        ' X.
                        If bRet = False Then
                            Model.SketchManager.Insert3DSketch(True)
                            Dim swFeat As Feature = Model.Extension.GetLastFeatureAdded()
                            Dim sketchName As String = Model.GetEntityName(swFeat)
                            Model.Extension.SelectByID2(sketchName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                            Model.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, "SketchDummy")

                            Model.SketchManager.CreateLine(0, 0, 0, 0, 0, 1)
                            Model.Extension.SelectByID2("Line1", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
                            Model.SketchAddConstraints("sgALONGZ3D")
                            System.Windows.Forms.Application.DoEvents()

                            Model.SketchManager.CreateLine(0, 0, 0, 0, 1, 0)
                            Model.Extension.SelectByID2("Line2", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
                            Model.SketchAddConstraints("sgALONGY3D")
                            System.Windows.Forms.Application.DoEvents()

                            Model.SketchManager.CreateLine(0, 0, 0, 1, 0, 0)
                            Model.Extension.SelectByID2("Line3", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
                            Model.SketchAddConstraints("sgALONGX3D")
                            System.Windows.Forms.Application.DoEvents()

                            Model.ClearSelection2(True)
                            '------------------------------------------------------------------------------------------------------------------------

                            Model.SketchManager.Insert3DSketch(False)

                        End If

                        Dim test As New IO.DirectoryInfo(Model.GetPathName)
                        Dim add As String = test.Name.Substring(0, test.Name.Length - 7)

                        Dim swAsm = CType(Model, AssemblyDoc)
                        Dim numComponents As Integer = swAsm.GetComponentCount(False)
                        ' The console's progress is sized to the component count, which includes
                        ' components inside sub-assemblies.
                        ConsoleView.Reset(numComponents)

                        ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.LOADING_LIGHTWEIGHT_COMPONENTS_CONSOLE_MESSAGE}",
                                              Color.Blue)
                        ' Lightweight components are resolved first. Otherwise GetModelDoc2 in
                        ' ProcessComponent can return Nothing and those parts would be skipped.
                        swAsm.ResolveAllLightWeightComponents(False)
                        ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.LIGHTWEIGHT_COMPONENTS_LOADED_CONSOLE_MESSAGE}",
                                               Color.Blue)




                        Dim SldVersion As New SWVersion(swApp)

                        Dim CONFIGURATION As New MCD_SYS

                        Dim MC_DOC As New MCD_MC(MCD_ObjectHelper.GenerateDoc(Model, Nothing, 1))

                        ExportInProgress = True
                        ProcessAllComponents(Model, ExportFilesAction_e.Export, CONFIGURATION, SldVersion, MC_DOC)

                        ' SketchDummy is deleted here even if it already existed before the
                        ' export.
                        Dim swSketchDummy = Model.Extension.SelectByID2("SketchDummy", "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        If swSketchDummy = True Then
                            Model.Extension.DeleteSelection2(-1)
                        End If

                        System.Threading.Thread.Sleep(50)

                    Catch ex As Exception

                        ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
                    Finally
                        ExportInProgress = False
                    End Try
                Case Else
                    ' Only parts and assemblies can be exported. Drawings and other document types
                    ' are reported in red.
                    ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Color.Red)

            End Select

        Else
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Color.Red)


        End If
    End Sub

End Class
