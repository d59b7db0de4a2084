' Builds a bill of materials in which parts with matching geometry share one row, working from a
' drawing view of an assembly. ProcessSelectedDrawingViewDoc inserts a standard BOM table from the
' selected view. BuildGeneralTableContent copies that table into the shared InProgressTableData.
' ConvertAssemblyToPart saves the assembly as a temporary part, and GetPartCutListGeometryGroups
' lets its weldment cut list group identical bodies.
' UpdateGeneralTableContentAccordingToGeometryGroups merges the rows whose bodies share a group,
' and InsertGeneralTableContent writes the result as a new drawing table, so the shared table must
' be built before those last two run.
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Helpers
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public NotInheritable Class BBGInstance
    ''' <summary>
    ''' Every public routine below reports progress through ConsoleView, so it must be set before
    ''' any of them is called.
    ''' </summary>
    Public Shared Property ConsoleView As MCEProgressConsole ' The console view object
    Public Shared Property SwApp As SldWorks
    Public Shared Property QUANTITY_PROPERTY_NAME As String = String.Empty
    Public Shared Property BOM_TEMPLATE_FILEPATH As String = String.Empty
    ''' <summary>
    ''' Shared working table: filled by BuildGeneralTableContent, rows merged in place by the group
    ''' update, then read by InsertGeneralTableContent.
    ''' </summary>
    Public Shared Property InProgressTableData As BBGTable

    Public Shared Sub ProcessSelectedDrawingViewDoc(ByRef swModel As ModelDoc2, ByRef swRefModel As ModelDoc2, ByRef BOMTableRef As BomTableAnnotation)
        ' (1) Verify selection
        ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.VERIFYING_SELECTION_CONSOLE_MESSAGE)
        Dim swSelMgr As SelectionMgr = swModel.SelectionManager
        ' The -1 mark counts selections of any mark, so anything other than exactly one selected
        ' object stops here.
        If Not swSelMgr.GetSelectedObjectCount2(-1) = 1 Then
            ConsoleView.AddMessage("", Color.Red)
            Return
        End If
        Dim swView = swSelMgr.GetSelectedObjectsDrawingView2(1, -1)
        If swView Is Nothing Then
            ConsoleView.AddMessage(
                LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.SELECT_ONY_THE_VIEW_ERROR_MESSAGE,
                Color.Red)
            Return
        End If
        ' (2) Verify the referenced document and insert BOM table
        ConsoleView.AddMessage(
            LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.
            VERIFYING_SELECTED_VIEW_REFERENCED_DOCUMENT_MESSAGE)
        ' Loads the view's model before its referenced document is checked.
        swView.LoadModel()
        If swView.ReferencedDocument Is Nothing OrElse
           swView.ReferencedDocument.GetType <> swDocumentTypes_e.swDocASSEMBLY Then
            ConsoleView.AddMessage(
                LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.
                VIEW_REFERENCED_DOCUMENT_ISNT_ASSEMBLY_ERROR_MESSAGE, Color.Red)
            ' Only this failure clears swRefModel; the earlier returns leave the caller's value
            ' untouched, and it is set only after the BOM table is inserted.
            swRefModel = Nothing
            Return
        End If
        ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.
                               INSERTING_ORIGINAL_BOM_TABLE_MESSAGE)
        InsertBOMTableIntoDrawing(swView, BOMTableRef)
        swRefModel = swView.ReferencedDocument
        ConsoleView.AddStep()
    End Sub

    Public Shared Sub InsertBOMTableIntoDrawing(ByRef swView As View, ByRef ResultedBOMTable As BomTableAnnotation)
        ' The table is created from BOM_TEMPLATE_FILEPATH, and the result comes back to the caller
        ' through the ByRef argument.
        ResultedBOMTable = swView.InsertBomTable6(False, 0, 0, 3, 1, "", BOM_TEMPLATE_FILEPATH, False, 0, False, False, False)
    End Sub

    Public Shared Sub ConvertAssemblyToPart(ByRef swDrawDoc As ModelDoc2, ByRef swModelAssembly As ModelDoc2,
                                            ByRef swModelAssemby_PartConverted As ModelDoc2)
        ' (1) Resolve all lightweight components before saving as Part
        CType(swModelAssembly, AssemblyDoc).ResolveAllLightWeightComponents(False)
        ' (2) Activate the assembly
        Dim errors As Integer
        ' ActivateDoc3's result replaces the ByRef assembly reference, so the caller holds the
        ' activated document afterwards.
        swModelAssembly = CType(SwApp.ActivateDoc3(swModelAssembly.GetPathName(), False,
                                                   CInt(swRebuildOnActivation_e.swRebuildActiveDoc), errors),
                                ModelDoc2)
        ' (3) Convert
        Dim warnings As Integer
        ' A fresh GUID file name in the temp folder keeps each conversion from overwriting an
        ' earlier one.
        Dim partDocumentPath =
                System.IO.Path.Combine(System.IO.Path.GetTempPath(), $"{Guid.NewGuid().ToString()}.SLDPRT")
        Dim swAdvSaveAsOptions = swModelAssembly.Extension.GetAdvancedSaveAsOptions(0)
        swAdvSaveAsOptions.GeometryToSave = 0
        swAdvSaveAsOptions.PreserveGeometryReferences = False ' Prevent errors during part conversion
        ' When SaveAs3 fails, the output document is left unassigned and no progress step is
        ' added.
        If (swModelAssembly.Extension.SaveAs3(
                partDocumentPath, CInt(swSaveAsVersion_e.swSaveAsCurrentVersion),
                CInt(swSaveAsOptions_e.swSaveAsOptions_Silent), Nothing, swAdvSaveAsOptions,
                errors, warnings)) Then
            swModelAssemby_PartConverted = BBGInstance.SwApp.OpenDoc6(
                partDocumentPath, CInt(swDocumentTypes_e.swDocPART),
                CInt(swOpenDocOptions_e.swOpenDocOptions_Silent), "", errors, warnings)
            ' The document opened above is activated without a rebuild, and the activated
            ' reference replaces it.
            swModelAssemby_PartConverted =
                    BBGInstance.SwApp.ActivateDoc3(partDocumentPath, False,
                                                   CInt(swRebuildOnActivation_e.swDontRebuildActiveDoc), errors)
            ConsoleView.AddStep()
        End If
    End Sub

    ' Get the original BOMTable content
    Public Shared Sub BuildGeneralTableContent(ByRef swTableAnn As TableAnnotation, ConfigName As String)

        ' Each call starts a new table, so any previous content and merges are discarded.
        InProgressTableData = New BBGTable()

        Dim RowCount As Integer = swTableAnn.RowCount
        Dim i As Integer
        Dim j As Integer

        ' The cast requires the annotation to be a BOM table, because component lookups use the
        ' BOM interface.
        Dim swBOMTableAnn As BomTableAnnotation = swTableAnn
        For i = 0 To RowCount - 1
            Dim tRow As New BBGTableRow()
            For j = 0 To swTableAnn.ColumnCount - 1
                Dim CellText = swTableAnn.DisplayedText2(i, j, True)
                ' Row 0 supplies the column headers; every later row becomes a data row keyed by
                ' column index.
                If i = 0 Then
                    InProgressTableData.ColumnsHeaders.Add(CellText)
                Else
                    tRow.ColumnValues.AddCell(j, CellText)
                End If
            Next
            If i > 0 Then
                Dim ItemNo As String = String.Empty
                Dim PartNo As String = String.Empty
                ' The item and part numbers are returned through the string arguments.
                Dim CompsCount As Integer = swBOMTableAnn.GetComponentsCount2(i, ConfigName, ItemNo, PartNo)
                tRow.PartNumbers.Add(PartNo)
                tRow.ItemNumbers.Add(ItemNo)

                'Get components
                Dim vComps = swBOMTableAnn.GetComponents2(i, ConfigName)
                ' A row with no components is skipped before Rows.Add, so it is left out of the
                ' final table entirely.
                If vComps Is Nothing OrElse CompsCount <= 0 Then
                    Continue For
                End If
                Dim tComponent As Component2
                For j = 0 To UBound(vComps)
                    tComponent = vComps(j)
                    If Not tComponent Is Nothing Then
                        Dim tRowComp As New BBGTableRowComponent()
                        ' Only the text after the last "/" is used. For example, "Sub/Bracket-2"
                        ' gives ["Bracket","2"]: the 2 becomes Instance and the trimmed name is
                        ' "Bracket". "Bracket-A" keeps its full name, and TryParse leaves Instance
                        ' at 0.
                        Dim nameParts As String() = tComponent.Name2.Split("/"c).Last.Split("-"c)
                        Dim trimmedName As String = String.Empty
                        If Not Integer.TryParse(nameParts.Last, tRowComp.Instance) Then
                            trimmedName = String.Join("-", nameParts)
                        Else
                            trimmedName = String.Join("-", nameParts.SkipLast(1))
                        End If
                        ' The full Name2 is kept, because the group update matches body names
                        ' against this value.
                        tRowComp.Name = tComponent.Name2
                        tRowComp.TrimmedName = trimmedName
                        tRowComp.Configuration = tComponent.ReferencedConfiguration
                        tRowComp.SwComp = tComponent
                        tRow.Components.Add(tRowComp)
                    End If
                Next
                InProgressTableData.Rows.Add(tRow)
            End If
        Next
        ConsoleView.AddStep()
    End Sub

    Public Shared Sub UpdateGeneralTableContentAccordingToGeometryGroups(ByRef BodyNamesGroups _
            As Dictionary(Of Guid, List(Of String)))

        ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.
                               JOINING_ROWS_ACCORDING_TO_GROUPS_MESSAGE)
        ' Within each group, the first row found becomes the leader and absorbs every later
        ' distinct row, and each absorbed row is then removed from the table.
        For Each tGroup In BodyNamesGroups
            Dim LeaderRow As BBGTableRow = Nothing
            For Each bname In tGroup.Value
                ' Body names are matched against the full component name, and only the first
                ' matching row is used.
                Dim sRow = (From tRow In InProgressTableData.Rows
                            Where tRow.Components.Any(Function(tRowComp) tRowComp.Name = bname)).FirstOrDefault
                ' An unmatched body is reported and skipped; the rest of its group is still
                ' merged.
                If sRow Is Nothing Then
                    ConsoleView.AddMessage(
                        LocalesManager.InjectPropertyValues(
                        LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.
                        BODY_ROW_NOT_FOUND_ERROR_MESSAGE, New Dictionary(Of String, String) From
                        {{
                             "BODY_NAME", bname
                         }}), Color.Red)
                ElseIf LeaderRow Is Nothing Then
                    LeaderRow = sRow
                ElseIf Not LeaderRow.ID = sRow.ID Then
                    LeaderRow.MergeRow(sRow)
                    InProgressTableData.Rows.Remove(sRow)
                End If
            Next
        Next
        ConsoleView.AddStep()
    End Sub

    Public Shared Sub GetPartCutListGeometryGroups(ByRef swModelPart As ModelDoc2, ByRef BodyNamesGroups _
        As Dictionary(Of Guid, List(Of String)))
        ConsoleView.AddMessage(
            LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.GROUPING_GEOMETRY_MESSAGE)
        ' (1) Insert weldment feature
        If (Not SWFunctions.ModelDoc_InsertWeldmentFeatureStatus(swModelPart)) Then
            ConsoleView.AddMessage(
                LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.
                WELDMENT_FEATURE_INSERTION_FAIL_ERROR_MESSAGE, Color.Red)
            Return
        End If
        ' The part is saved and force-rebuilt so that the cut list folders exist before the
        ' feature tree is walked.
        swModelPart.Save3(1, 0, 0)
        swModelPart.ForceRebuild3(False)

        ' (2) Get groups
        Dim swFeat As Feature = swModelPart.FirstFeature()
        BodyNamesGroups = New Dictionary(Of Guid, List(Of String))
        Do While (Not swFeat Is Nothing)
            ' Each cut list folder becomes one group under a new GUID; a folder with no qualifying
            ' bodies still adds an empty list.
            If swFeat.GetTypeName2 = "CutListFolder" Then
                Dim BodyNames As New List(Of String)()
                Dim swCutListFolder As BodyFolder = swFeat.GetSpecificFeature2()
                Dim vBodies = swCutListFolder.GetBodies()
                If vBodies IsNot Nothing AndAlso swCutListFolder.GetBodyCount() > 0 Then
                    For Each swBody As Body2 In vBodies
                        ' Only bodies named with the "-solid1" suffix are kept. Removing those 7
                        ' characters turns "Bracket-1-solid1" into "Bracket-1", which matches a
                        ' component name.
                        If swBody.Name.EndsWith("-solid1") Then
                            Dim BodyName = String.Join("", swBody.Name.SkipLast(7))
                            BodyNames.Add(BodyName)
                        End If
                    Next
                End If
                BodyNamesGroups.Add(System.Guid.NewGuid(), BodyNames)
            End If
            swFeat = swFeat.GetNextFeature()
        Loop
        ConsoleView.AddStep()
    End Sub

    Public Shared Sub InsertGeneralTableContent(swModel As ModelDoc2)
        ConsoleView.AddMessage(
            LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.INSERTING_FINAL_TABLE_MESSAGE)
        Dim swDrawingDoc As DrawingDoc = swModel
        ' The extra row holds the headers, so data row i-1 is written to table row i.
        Dim RowCount As Integer = InProgressTableData.Rows.Count + 1
        Dim ColumnCount As Integer = InProgressTableData.ColumnsHeaders.Count
        ' The table is placed at 0,0 with a top-left anchor, and its columns match the header
        ' count from the source BOM.
        Dim swTableAnn As TableAnnotation = swDrawingDoc.InsertTableAnnotation2(True, 0, 0,
                                        CInt(swBOMConfigurationAnchorType_e.swBOMConfigurationAnchor_TopLeft),
                                        "", RowCount, ColumnCount)
        For i = 0 To RowCount - 1
            For j = 0 To ColumnCount - 1
                If i = 0 Then
                    swTableAnn.Text2(i, j, True) = InProgressTableData.ColumnsHeaders.Item(j)
                Else
                    ' Values come from each row's column map by index, including rows that
                    ' received merged content.
                    swTableAnn.Text2(i, j, True) = InProgressTableData.Rows.Item(i - 1).ColumnValues.GetColumnValue(j)
                End If
            Next
        Next

        ConsoleView.AddStep()
    End Sub
End Class

''' <summary>
''' Plain container for the headers and data rows of the table being rebuilt; both lists start empty
''' and are never null after construction.
''' </summary>
Public Class BBGTable
    Public Sub New()
        ColumnsHeaders = New List(Of String)
        Rows = New List(Of BBGTableRow)
    End Sub

    Public Property ColumnsHeaders As List(Of String)
    Public Property Rows As List(Of BBGTableRow)
End Class
