' Generates profile drawing views for each cut-list body of the part shown in one selected drawing
' view, and lays them out on the current sheet. ProcessSelectedDrawingView checks the selection
' and makes sure the part is a saved weldment. It then passes the part's cut-list features to
' ProcessTargetSolidBodyFolders. That loop picks a view type for each kind of cut list: a flat
' pattern for sheet metal; for weldment and generic lists, a face-oriented relative view (or a
' front view as fallback), plus a projected view below it when needed. Each result becomes a grid
' cell, and the grid positions all cells at the end, or deletes them if a cell is too large or an
' exception occurs. The shared SwApp and ConsoleView are set by the entry method and read by the
' helpers, so it must run first.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports SybeTia.CLib.Const
Imports SybeTia.CLib.Models
Imports SybeTia.Decoder.Interfaces
Imports SybeTia.Decoder.Models.SW
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public NotInheritable Class PVGSFunctions
    Public Shared Property SwApp As SldWorks
    Public Shared Property ConsoleView As MCEProgressConsole

#Region "MAIN SECTION"
    Public Shared Sub ProcessSelectedDrawingView(SwApp As SldWorks, swDrawDoc As ModelDoc2, ByRef ConsoleView As MCEProgressConsole)
        PVGSFunctions.SwApp = SwApp
        PVGSFunctions.ConsoleView = ConsoleView
        Dim swSelMgr As SelectionMgr = swDrawDoc.SelectionManager
        Dim swView As View = Nothing
        ' Exactly one selected object is accepted, and a mark of -1 counts selections with any
        ' mark; with zero or several selections the run stops with a message.
        If swSelMgr.GetSelectedObjectCount2(-1) = 1 Then
            swView = swSelMgr.GetSelectedObjectsDrawingView2(1, -1)
        Else
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.SELECT_ONLY_ONE_DRAWING_VIEW_MESSAGE, Color.Red)
            Exit Sub
        End If
        ' A Nothing here means the single selected object could not be resolved to a drawing view.
        If swView Is Nothing Then
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.SELECTED_ENTITY_ISNT_VIEW_MESSAGE, Color.Red)
            Exit Sub
        End If
        ' Loads the referenced model so that ReferencedDocument below can return it.
        swView.LoadModel()

        Dim swRefModel As ModelDoc2 = swView.ReferencedDocument
        ' Only part documents go on; a missing reference or an assembly stops the run.
        If swRefModel Is Nothing OrElse swRefModel.GetType <> swDocumentTypes_e.swDocPART Then
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.VIEW_DOCUMENT_ISNT_PART_ERROR_MESSAGE, Color.Red)
            Exit Sub
        End If

        Dim swPartDoc As PartDoc = swRefModel
        swPartDoc.ForceRebuild()
        swDrawDoc.ForceRebuild3(False)
        ' A part that is not yet a weldment gets a weldment feature inserted and rebuilt, so that
        ' its bodies are grouped into cut-list folders before they are read; if the insertion
        ' fails, the run aborts.
        If Not swPartDoc.IsWeldment Then
            If Not SWFunctions.ModelDoc_InsertWeldmentFeatureStatus(swRefModel) Then
                ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.FAILURE_INSERTING_WELDMENT_FEATURE_MESSAGE, Color.Red)
                Exit Sub
            Else
                swRefModel.EditRebuild3()
            End If
        End If

        Dim saveErrors As Integer, saveWarnings As Integer
        ' Saves the part after any weldment insertion and rebuild, before its cut-list folders are
        ' collected.
        swRefModel.Save3(1, saveErrors, saveWarnings)
        swPartDoc.IFirstFeature()

        ' Each returned cut-list folder feature becomes one pass of the loop in
        ' ProcessTargetSolidBodyFolders.
        Dim swFeatureCutList As List(Of Feature) = SWFunctions.PartDoc_GetCutlistBodyFeatures(swRefModel, False, False)
        ProcessTargetSolidBodyFolders(swFeatureCutList, swView, swDrawDoc, swRefModel)
    End Sub

    Private Shared Sub ProcessTargetSolidBodyFolders(ByRef swFeatureCutList As List(Of Feature), ByRef swView As View, ByRef swDrawingDoc As ModelDoc2, ByRef swRefModel As ModelDoc2)
        Dim swDrawing As DrawingDoc = swDrawingDoc
        ' Sizes the progress range from the feature count; AddStep runs once per processed
        ' feature, at the NewIteration label.
        ConsoleView.Reset(swFeatureCutList.Count * 3)
        Dim swSheet As Sheet = swDrawing.GetCurrentSheet
        If swSheet Is Nothing Then
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.FAILURE_OBTAINING_CURRENT_DRAWING_SHEET_MESSAGE, Color.Red)
            Exit Sub
        Else
            ' PVGSheet wraps the sheet, and its ZoneSize bounds each cell below; PVGGrid collects
            ' the cells for positioning or deletion.
            Dim swSh As New PVGSheet(swSheet)
            Dim swGrid As New PVGGrid(swSh)
            ' Decoded part model, used here only by VerifyHasCutAngleProperty to read cut-list
            ' properties.
            Dim doc As MCD_SW_Part = Decoder.Helper.MCD_ObjectHelper.GenerateDoc(swRefModel, Nothing, 1)
            Dim AbortProcess As Boolean = False
            Try
                For Each swFeature As Feature In swFeatureCutList
                    ' After an abort, the remaining features are skipped with no message and no
                    ' progress step.
                    If AbortProcess Then
                        Continue For
                    End If
                    ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.InjectPropertyValues(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, New Dictionary(Of String, String) From {
                        {"TARGET_NAME", swFeature.Name}
                    }))
                    ' Features that are not body folders, and folders without bodies, are reported
                    ' and skipped, but they still count one progress step.
                    Dim body_folder As BodyFolder = swFeature.GetSpecificFeature2
                    If body_folder Is Nothing Then
                        ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.BODY_FEATURE_INVALID_MESSAGE, Color.Red)
                        GoTo NewIteration
                    End If
                    Dim B_Count As Integer = body_folder.GetBodyCount
                    ' Only the first body of each folder gets a view.
                    Dim swBody As Body2 = If(B_Count > 0, body_folder.GetBodies(0), Nothing)
                    If B_Count = 0 Then
                        ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.NO_BODIES_FOUND_MESSAGE, Color.Red)
                        GoTo NewIteration
                    End If
                    swBody.HideBody(False)
                    Dim cutListType As swCutListType_e = body_folder.GetCutListType

                    Dim swSheetView As View = Nothing
                    Dim swSheetViewProjected As View = Nothing
                    ' Set to True by the angle check, by ComputeOrientationFaces or by the
                    ' fallback path, to request a second, projected view below the main one.
                    Dim insertProjectedView_Enabled As Boolean = False

                    ' Cut-list kinds other than sheet metal, weldment and generic fall through
                    ' with swSheetView Nothing and are reported as view-creation errors.
                    Select Case cutListType
                        Case swCutListType_e.swSheetmetalCutlist 'Caso de plancha
                            swSheetView = InsertFlatPatternView(swDrawing, swRefModel, swBody)
                        Case swCutListType_e.swWeldmentCutlist, swCutListType_e.swGenericCutlist
                            Dim swFaceFront As Face2 = Nothing
                            Dim swFaceTop As Face2 = Nothing
                            ' Only generic cut lists are checked for cut angles; weldment lists
                            ' get the projected view from ComputeOrientationFaces or the fallback
                            ' instead.
                            If cutListType = swCutListType_e.swGenericCutlist Then
                                'Comprobación de propiedades
                                VerifyHasCutAngleProperty(swFeature, doc, insertProjectedView_Enabled)
                            End If
                            ComputeOrientationFaces(swBody, swFaceFront, swFaceTop, cutListType, insertProjectedView_Enabled)
                            ' Without both orientation faces the relative view cannot be defined,
                            ' so a plain front view is used and a projected view is always added
                            ' to it.
                            If swFaceFront Is Nothing OrElse swFaceTop Is Nothing Then
                                swSheetView = InsertBodyView(swDrawing, swRefModel, swBody)
                                insertProjectedView_Enabled = True
                            Else
                                swSheetView = InsertRelativeViewForBody(swDrawing, swRefModel, swView, swBody, swFaceFront, swFaceTop)
                            End If
                            If swSheetView IsNot Nothing Then
                                If insertProjectedView_Enabled Then
                                    swSheetViewProjected = InsertProjectedViewDown(swDrawing, swSheetView)
                                End If
                            End If
                    End Select
                    Dim forMessage As New Dictionary(Of String, String) From {
                            {"BODY_NAME", swBody.Name},
                            {"FEATURE_NAME", swFeature.Name}
                        }
                    ' A missing main view skips the cell entirely; a missing projected view only
                    ' leaves the cell without its second view.
                    If swSheetView Is Nothing Then
                        ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.InjectPropertyValues(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.ERROR_CREATING_BODY_VIEW_MESSAGE, forMessage), Color.Red)
                        GoTo NewIteration
                    End If

                    Dim sheetView As New PVGSheetView(swSheetView, True)
                    Dim sheetViewProjected As PVGSheetView = Nothing
                    If insertProjectedView_Enabled AndAlso swSheetViewProjected IsNot Nothing Then
                        sheetViewProjected = New PVGSheetView(swSheetViewProjected, False)
                    End If

                    ' The cell bundles the main view with the optional projected view; its needed
                    ' size is compared against the usable sheet zone.
                    Dim cell As New PVGGridCell(sheetView, sheetViewProjected)
                    If cell IsNot Nothing Then
                        ' A cell that exceeds the zone can never be placed, so the run is marked
                        ' aborted; the cell is still added to the grid, so the cleanup below
                        ' deletes its views along with the rest.
                        If cell.NeededHeight > swSh.ZoneSize.Height OrElse cell.NeededWidth > swSh.ZoneSize.Width Then
                            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.InjectPropertyValues(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.ERROR_BODY_VIEWS_DONT_FIT_ON_SHEET_MESSAGE, forMessage), Color.Red)
                            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.OPERATION_CANCELED_MESSAGE, Color.Red)
                            AbortProcess = True
                        End If
                    End If
                    swGrid.Cells.Add(cell)
NewIteration:
                    ConsoleView.AddStep()
                Next

                ' Views are laid out only when every cell fitted and no exception occurred.
                If Not AbortProcess Then
                    ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.POSITIONING_VIEWS_CONSOLE_MESSAGE)
                    swGrid.UpdateCellsPositions(swDrawing)
                End If
            Catch ex As Exception
                ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
                AbortProcess = True
            End Try
            ' On abort, every view created in this run, including an oversized one, is removed
            ' through the grid.
            If AbortProcess Then
                swGrid.DeleteCurrentCells(swDrawingDoc)
            End If
            ' Runs after both success and abort, so the drawing reflects the added or removed
            ' views.
            swDrawingDoc.ForceRebuild3(False)
        End If
    End Sub
    ''' <summary>
    ''' Reads the ANGLE1 and ANGLE2 cut-list properties and sets the ByRef flag to True when ANGLE2
    ''' parses and either angle is non-zero; it never resets the flag to False. Example: ANGLE1 "0"
    ''' and ANGLE2 "45°" become 0 and 45 and enable the projected view, while "0" and "0" leave the
    ''' flag unchanged.
    ''' </summary>
    Public Shared Sub VerifyHasCutAngleProperty(ByRef swFeature As Feature, ByRef mcdPartDoc As MCD_SW_Part, ByRef insertProjectedView_Enable As Boolean)
        Dim prop As MCD_SW_CutList_Properties = CType(Decoder.Helper.MCD_ObjectHelper.GenerateCutList(mcdPartDoc, swFeature, Nothing), IMCD_SW_CutList).PROP
        Dim Angulo2 As Double = 0
        Dim Angulo1 As Double = 0
        Dim StringA2 As String = prop("ANGLE2")
        ' Keeps only digits, commas and dots, so a value with a unit such as "45°" becomes "45"
        ' before parsing.
        StringA2 = Regex.Replace(StringA2, "[^0-9,\.]", "")
        If StringA2 = "-" Then
            Angulo2 = 0.01
        End If
        Dim StringA1 As String = prop("ANGLE1")
        StringA1 = Regex.Replace(StringA1, "[^0-9,\.]", "")
        If StringA1 = "-" Then
            Angulo1 = 0.01
        End If
        If Angulo1 <= 0 Then
            ' Invariant parsing is tried first, then the current culture; if both fail, ANGLE1
            ' stays 0 and no message is shown.
            If Not Double.TryParse(StringA1, NumberStyles.Any, CultureInfo.InvariantCulture, Angulo1) Then
                Double.TryParse(StringA1, NumberStyles.Any, CultureInfo.CurrentCulture, Angulo1)
            End If
        End If

        Dim AnguloA2 As Boolean = False
        If Angulo2 > 0 Then
            AnguloA2 = True
        Else
            ' Unlike ANGLE1, an unparsable ANGLE2 is reported below with both cleaned strings, and
            ' the flag is left unchanged.
            AnguloA2 = Double.TryParse(StringA2, NumberStyles.Any, CultureInfo.InvariantCulture, Angulo2)
            If Not AnguloA2 Then
                AnguloA2 = Double.TryParse(StringA2, NumberStyles.Any, CultureInfo.CurrentCulture, Angulo2)
            End If
        End If

        If AnguloA2 Then
            If Angulo2 <> 0 OrElse Angulo1 <> 0 Then
                insertProjectedView_Enable = True
            End If
        Else
            Dim forMessage As New Dictionary(Of String, String) From {
                    {"ANGLE1_VALUE", StringA1},
                    {"ANGLE2_VALUE", StringA2}
                }
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.InjectPropertyValues(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.ERROR_CONVERTING_STRING_TO_DOUBLE_MESSAGE, forMessage), Color.Red)
        End If
    End Sub

    ''' <summary>
    ''' The front face is the planar face with the largest area. The top face is the largest planar
    ''' face whose normal has the Parallel relation to the front normal. Both stay Nothing
    ''' when the body has no planar faces.
    ''' </summary>
    Private Shared Sub ComputeOrientationFaces(body As Body2, ByRef face1stOrientation As Face2, ByRef face2ndOrientation As Face2, ByRef CutListType As swCutListType_e, ByRef insertProjectedViewEnabled As Boolean)
        ' Both outputs are cleared first, so a body without faces or without planar faces returns
        ' them as Nothing, and the caller then uses a plain front view.
        face1stOrientation = Nothing
        face2ndOrientation = Nothing
        Dim fcs = body.GetFaces
        If fcs Is Nothing OrElse UBound(fcs) = -1 Then : Exit Sub : End If
        Dim maxAreaFace As Double = 0
        ' The first pass picks the largest planar face as front; the strict comparison keeps the
        ' earlier face on ties, and non-planar faces are ignored.
        For Each face As Face2 In fcs
            Dim area As Double = face.GetArea
            Dim swSurf As Surface = face.GetSurface
            If swSurf IsNot Nothing Then
                If swSurf.IsPlane Then
                    If area > maxAreaFace Then
                        maxAreaFace = area
                        face1stOrientation = face
                    End If
                End If
            End If
        Next
        If face1stOrientation Is Nothing Then : Exit Sub : End If
        Dim faceNormal_1 As Double() = face1stOrientation.Normal
        Dim vec_1 As New MCVector3(faceNormal_1(0), faceNormal_1(1), faceNormal_1(2))
        ' Starts at 1 for the front face itself and grows by one for each other planar face whose
        ' area equals the front face's and whose normal is parallel or perpendicular to it.
        Dim counter As Integer = 1
        For Each face As Face2 In fcs
            Dim surf As Surface = face.IGetSurface
            If surf IsNot Nothing AndAlso surf.IsPlane Then
                Dim normal2 As Double() = face.Normal
                Dim vectorNormal2 As New MCVector3(normal2(0), normal2(1), normal2(2))
                ' Faces with a zero normal, and faces whose normal equals the front normal (the
                ' front face itself included), are skipped.
                If vectorNormal2.X = 0 AndAlso vectorNormal2.Y = 0 AndAlso vectorNormal2.Z = 0 Then : GoTo nextFace : End If
                If vec_1.Equals(vectorNormal2) Then : GoTo nextFace : End If
                Dim shortestArista = vec_1.RelationTo(vectorNormal2, 1)
                If shortestArista = MCVectorRelation_e.Perpendicular OrElse shortestArista = MCVectorRelation_e.Parallel Then
                    Dim area = face.GetArea
                    If area = face1stOrientation.GetArea Then
                        counter += 1
                    End If
                    If shortestArista = MCVectorRelation_e.Parallel Then
                        If face2ndOrientation Is Nothing OrElse face2ndOrientation.GetArea < area Then
                            face2ndOrientation = face
                        End If
                    End If
                End If
            End If
nextFace:
        Next
        If insertProjectedViewEnabled Then : Exit Sub : End If
        ' Example: a square tube whose four outer walls are the largest equal faces gives the
        ' front plus three matches, so counter is 4 and the projected view is requested. Weldment
        ' cut lists request it in any case, and a flag already set by the angle check returns
        ' early unchanged.
        If counter = 4 Then
            insertProjectedViewEnabled = True
        ElseIf CutListType = swCutListType_e.swWeldmentCutlist Then
            insertProjectedViewEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a view oriented by the two faces: the front face gets mark 1, the top face mark 2 and
    ''' the body mark 4, all appended to one cleared selection that CreateRelativeView reads.
    ''' </summary>
    Private Shared Function InsertRelativeViewForBody(ByRef swDrawing As DrawingDoc, ByRef swModel As ModelDoc2, ByRef baseView As View, ByRef swBody As Body2, ByRef faceFront As Face2, ByRef faceTop As Face2) As View
        swModel.ClearSelection2(True)
        Dim swSelMgr As SelectionMgr = swModel.SelectionManager
        Dim swSelectData As SelectData = swSelMgr.CreateSelectData
        swSelectData.Mark = 1
        DirectCast(faceFront, SolidWorks.Interop.sldworks.Entity).Select4(True, swSelectData)
        Dim swEnt As SolidWorks.Interop.sldworks.Entity = faceTop
        swSelectData = swSelMgr.CreateSelectData
        swSelectData.Mark = 2
        swEnt.Select4(True, swSelectData)

        swSelectData = swSelMgr.CreateSelectData
        swSelectData.Mark = 4
        swBody.Select2(True, swSelectData)
        ' Created at fixed sheet coordinates 0.2, 0.2 (metres), like the other creation helpers;
        ' placement for each body is left to the grid after the loop.
        Dim swRelativeView As View = swDrawing.CreateRelativeView(swModel.GetPathName, 0.2, 0.2, 0, 2) 'Por cara'
        If swRelativeView Is Nothing Then
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.ERROR_CREATING_RELATIVE_VIEW_MESSAGE, Color.Red)
        End If
        Return swRelativeView
    End Function

    ''' <summary>
    ''' Selects the base view by name so that CreateUnfoldedViewAt3 projects from it; the new view
    ''' is placed at 0.2, 0.1, which is 0.1 below the point where base views are created.
    ''' </summary>
    Private Shared Function InsertProjectedViewDown(ByRef swDrawing As DrawingDoc, ByRef baseView As View) As View
        CType(swDrawing, ModelDoc2).Extension.SelectByID2(baseView.Name, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)
        Dim swProjectedView As View = swDrawing.CreateUnfoldedViewAt3(0.2, 0.1, 0, True)
        If swProjectedView Is Nothing Then
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.ERROR_CREATING_PROJECTED_VIEW_MESSAGE, Color.Red)
        End If
        Return swProjectedView
    End Function

    ''' <summary>
    ''' Selecting the body with Append False replaces any earlier selection before the flat pattern
    ''' view is created from the part.
    ''' </summary>
    Public Shared Function InsertFlatPatternView(ByRef swDrawing As DrawingDoc, ByRef swRefModel As ModelDoc2, ByRef body As Body2) As View
        body.Select2(False, Nothing)
        Return swDrawing.CreateFlatPatternViewFromModelView3(swRefModel.GetPathName, String.Empty, 0.2, 0.2, 0, False, False)
    End Function

    ''' <summary>
    ''' Same selection step as InsertFlatPatternView, followed by a standard *Front view of the
    ''' part; used when no orientation faces were found.
    ''' </summary>
    Public Shared Function InsertBodyView(ByRef swDrawing As DrawingDoc, ByRef swRefModel As ModelDoc2, ByRef body As Body2) As View
        body.Select2(False, Nothing)
        Return swDrawing.CreateDrawViewFromModelView3(swRefModel.GetPathName, "*Front", 0.2, 0.2, 0)
    End Function
#End Region

End Class
