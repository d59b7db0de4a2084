' Lays out a sequence of drawing views as a grid of cells across SolidWorks drawing sheets, then
' adds an overall width and height dimension to each view. PVGGrid keeps the sheets, with index 0
' as the template sheet, and the ordered cells. UpdateCellsPositions first assigns every cell a
' row and a sheet while it records row heights. When a row would run below the zone, it clones the
' template sheet to make a new one. A second pass then moves views onto their sheets, centres them
' in their cells and dimensions them. PVGGridCell pairs a main view with an optional projected
' view placed under it, and from these it derives the space the cell needs.
Imports System.Reflection.Metadata
Imports SybeTia.CLib.Models
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Helpers
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
''' <summary>
''' Needs at least one sheet, supplied to the constructor. All cell views start on that sheet and
''' are moved from it.
''' </summary>
Public Class PVGGrid
    ''' <summary>
    ''' Index 0 is the template sheet that UpdateCellsPositions copies. Later entries are the sheets
    ''' it adds, and a cell's SheeID indexes this list.
    ''' </summary>
    Public Property Sheets As List(Of PVGSheet)
    Public Property Cells As List(Of PVGGridCell)
    Public Sub New(ByRef initialSheet As PVGSheet)
        Sheets = New List(Of PVGSheet)
        Cells = New List(Of PVGGridCell)
        Sheets.Add(initialSheet)
    End Sub
    ''' <summary>
    ''' Works in two passes. The first pass wraps cells into rows and rows onto new sheets, using
    ''' the zone bounds of the template sheet. The second pass uses the final row heights, since a
    ''' row's height is only known once all of its cells are assigned.
    ''' </summary>
    Public Sub UpdateCellsPositions(ByRef swDrawing As DrawingDoc)
        ' Keyed by a row counter that keeps counting across sheets, so each row on any sheet has
        ' its own entry. A new row starts at height 0.
        Dim RowsHeigths As New Dictionary(Of Integer, Double)
        RowsHeigths.Add(0, 0)
        Dim swModel As ModelDoc2 = swDrawing
        Dim TemplateSheetName = Sheets(0).SwSheet.GetName
        Dim CurrentRowIndex = 0
        Dim CurrentSheetIndex = 0


        ' After each cell, X holds that cell's right edge and Y the top of the current row.
        Dim cellPosition = Sheets(0).ZoneSize.TopLeftPosition.Copy
        Dim cellIndex = 0
        For Each cell As PVGGridCell In Cells
            cellIndex += 1
            ' Wraps to a new row when the cell would pass the zone's right edge. Example: with the
            ' zone from X 0 to 100 and widths 40, 40, 30, X becomes 40, then 80, then
            ' 80+30=110>100. The third cell therefore starts row 1 with X = 0+30 = 30, and Y drops
            ' by the height of row 0.
            If cellPosition.X + cell.NeededWidth > Sheets(0).ZoneSize.BottomRightPosition.X Then
                cellPosition.X = Sheets(CurrentSheetIndex).ZoneSize.TopLeftPosition.X + cell.NeededWidth
                cellPosition.Y -= RowsHeigths(CurrentRowIndex)
                CurrentRowIndex += 1
                RowsHeigths.Add(CurrentRowIndex, 0)
            Else
                cellPosition.X += cell.NeededWidth
            End If
            ' Starts a new sheet when the cell's bottom would fall below the zone. The row that
            ' was just opened by a wrap then stays empty at height 0.
            If cellPosition.Y - cell.NeededHeight < Sheets(0).ZoneSize.BottomLeftPosition.Y Then
                Dim isPasted As Boolean = False
                ' Repeats select, copy and paste of the template sheet until PasteSheet returns
                ' True.
                While Not isPasted
                    swModel.Extension.SelectByID2(TemplateSheetName, "SHEET", 0, 0, 0, False, 0, Nothing, 0)
                    swModel.EditCopy()
                    isPasted = swDrawing.PasteSheet(2, 2)
                End While
                ' The pasted copy is taken to be the current sheet. It carries the template's
                ' views, so they are all deleted, because the ignore list is Nothing.
                Dim addedSheet As Sheet = swDrawing.IGetCurrentSheet
                swDrawing.ActivateSheet(addedSheet.GetName)
                Dim IgnoredDrawings As List(Of String) = Nothing
                DeleteAllSheetViews(swModel, addedSheet, IgnoredDrawings)
                Sheets.Add(New PVGSheet(addedSheet))
                ' The template is made active again, because later copies and view selections
                ' start from it by name.
                swDrawing.ActivateSheet(TemplateSheetName)
                CurrentSheetIndex += 1
                cellPosition.X = Sheets(CurrentSheetIndex).ZoneSize.TopLeftPosition.X + cell.NeededWidth
                cellPosition.Y = Sheets(CurrentSheetIndex).ZoneSize.TopLeftPosition.Y
                CurrentRowIndex += 1
                RowsHeigths.Add(CurrentRowIndex, 0)
            End If
            ' A row's height is the tallest NeededHeight among its cells.
            If RowsHeigths(CurrentRowIndex) < cell.NeededHeight Then
                RowsHeigths(CurrentRowIndex) = cell.NeededHeight
            End If
            cell.RowID = CurrentRowIndex
            cell.SheeID = CurrentSheetIndex
        Next

        ' Second pass. lastCellPosition is the top-left corner of the current cell's box.
        Dim lastCellPosition = Sheets(0).ZoneSize.TopLeftPosition.Copy
        Dim lastRow = 0
        Dim lastSheetId = 0
        For Each cell As PVGGridCell In Cells
            ' A new row on the same sheet steps down by the previous row's height and goes back to
            ' the zone's left edge. A change of sheet takes the ElseIf branch instead and restarts
            ' at that sheet's top-left.
            If lastRow <> cell.RowID AndAlso lastSheetId = cell.SheeID Then
                lastCellPosition.Y -= RowsHeigths(lastRow)
                lastCellPosition.X = Sheets(lastSheetId).ZoneSize.TopLeftPosition.X
                lastRow = cell.RowID
            ElseIf lastSheetId <> cell.SheeID Then
                lastSheetId = cell.SheeID
                lastRow = cell.RowID
                lastCellPosition.Y = Sheets(lastSheetId).ZoneSize.TopLeftPosition.Y
                lastCellPosition.X = Sheets(lastSheetId).ZoneSize.TopLeftPosition.X
            End If
            ' nextCellPosition is the box's bottom-right corner: the cell's width by the full row
            ' height. Example: top-left (10, 200), width 40 and row height 30 give (50, 170), so
            ' the midpoint is (30, 185).
            Dim nextCellPosition = lastCellPosition.Copy
            nextCellPosition.X += cell.NeededWidth
            nextCellPosition.Y -= RowsHeigths(lastRow)


            Dim cellmid = lastCellPosition.Midpoint(nextCellPosition)
            If lastSheetId > 0 Then
                ' Only cells assigned past the template sheet are moved, by cut and paste. This
                ' replaces cell.View, so the positioning below acts on the pasted view. Each move
                ' starts from the template sheet, where the views are selected by name.
                swDrawing.ActivateSheet(TemplateSheetName)
                MoveDrawingViewsToSheet(swDrawing, swModel, cell.View, Sheets(lastSheetId))
                If cell.ViewProjected IsNot Nothing Then
                    swDrawing.ActivateSheet(TemplateSheetName)
                    MoveDrawingViewsToSheet(swDrawing, swModel, cell.ViewProjected, Sheets(lastSheetId))
                End If
            End If
            ' A lone view is centred in its box.
            If cell.ViewProjected Is Nothing Then
                cell.View.View.Position = {cellmid.X, cellmid.Y}
            Else
                ' This is half of the spare height in the row, so the stacked pair is centred
                ' vertically. Example: with row height 50, a main view of 20 and a projected view
                ' of 10, the gap is (50-30)/2 = 10. The main view's band then runs from Y-10 to
                ' Y-30, and the projected band from Y-30 to Y-40.
                Dim projectedViewTopPosY = (RowsHeigths(cell.RowID) - cell.NeededHeight) / 2
                Dim bottomviewPointMid = lastCellPosition.Copy
                bottomviewPointMid.Y -= projectedViewTopPosY
                Dim bottomviewPointBottomRight = bottomviewPointMid.Copy
                bottomviewPointBottomRight.X += cell.NeededWidth
                bottomviewPointBottomRight.Y -= cell.View.Height
                Dim cell1mid = bottomviewPointMid.Midpoint(bottomviewPointBottomRight)

                ' The projected view's band starts where the main view's band ends.
                bottomviewPointMid.Y = bottomviewPointBottomRight.Y
                Dim topviewPointBottomRight = bottomviewPointBottomRight.Copy
                topviewPointBottomRight.Y -= cell.ViewProjected.Height
                Dim cell2mid = bottomviewPointMid.Midpoint(topviewPointBottomRight)

                ' Both views share the cell's horizontal centre, so only their Y values differ.
                cell.View.View.Position = {cellmid.X, cell1mid.Y}
                cell.View.View.UpdateViewDisplayGeometry()
                cell.ViewProjected.View.Position = {cellmid.X, cell2mid.Y}
                cell.ViewProjected.View.UpdateViewDisplayGeometry()
            End If
            ' Moves to this cell's right edge, where the next cell in the row begins.
            lastCellPosition.X = nextCellPosition.X
            InsertDispDimensionToView(swModel, cell.View)
            If cell.ViewProjected IsNot Nothing Then
                InsertDispDimensionToView(swModel, cell.ViewProjected)
            End If
            ' One progress step is reported per cell.
            PVGSFunctions.ConsoleView.AddStep()
        Next
    End Sub
    ''' <summary>
    ''' Cuts the named view from the active sheet and pastes it onto the target sheet. The last
    ''' entry of the target's GetViews is taken as the pasted view and replaces viewInfo.View, so
    ''' later calls act on the new view. If selection or sheet activation fails, viewInfo is left
    ''' unchanged.
    ''' </summary>
    Public Sub MoveDrawingViewsToSheet(ByRef swDrawingDoc As DrawingDoc, ByRef swModel As ModelDoc2, ByRef viewInfo As PVGSheetView, ByRef targetSheetInfo As PVGSheet)
        PVGSFunctions.ConsoleView.AddMessage($"A mover vista {viewInfo.View.Name}")
        Dim sourceSheet As Sheet = swDrawingDoc.IGetCurrentSheet
        If swModel.Extension.SelectByID2(viewInfo.View.Name, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0) Then
            swModel.EditCut()
            If swDrawingDoc.ActivateSheet(targetSheetInfo.SwSheet.GetName) Then
                swModel.Paste()


                Dim allviews = targetSheetInfo.SwSheet.GetViews
                Dim lastViewIndex = UBound(allviews)
                Dim pastedView As View = allviews(lastViewIndex)
                If pastedView IsNot Nothing Then
                    swModel.EditRebuild3()
                    viewInfo.View = pastedView
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Fallback search over the visible edges of each visible drawing component. Each edge is
    ''' placed by the point that GetDimensionLocation returns, and only 3-value results count. The
    ''' edge with the highest Y becomes edgeTop and the one with the lowest Y becomes edgeBottom. If
    ''' no edge qualifies, the caller's values are left as they were.
    ''' </summary>
    Private Sub getMaxPointsByEdges(ByRef swView As View, ByRef edgeTop As SolidWorks.Interop.sldworks.Entity, ByRef edgeBottom As SolidWorks.Interop.sldworks.Entity)
        Dim visibleComponensCount = swView.GetVisibleComponentCount
        Dim visibleCompoents = swView.GetVisibleDrawingComponents
        If visibleCompoents IsNot Nothing Then
            ' The sentinels start at the opposite extremes, so the first qualifying point replaces
            ' both.
            Dim maxyp As New MCVector(0, Double.MinValue)
            Dim maxym As New MCVector(0, Double.MaxValue)
            For Each diComponent As DrawingComponent In visibleCompoents
                Dim allvisibleEdges = swView.GetVisibleEntities2(diComponent.Component, swViewEntityType_e.swViewEntityType_Edge)
                If allvisibleEdges Is Nothing Then Continue For
                For Each swEdge As Edge In allvisibleEdges
                    Dim loc As Double() = GetDimensionLocation(swEdge, swView, PVGSFunctions.SwApp)
                    Dim len = GetEdgeLength(swEdge)
                    If loc.Length = 3 Then

                        Dim MCPoint As New MCVector(loc(0), loc(1))
                        If maxyp.Y < MCPoint.Y Then
                            maxyp = MCPoint.Copy
                            edgeTop = swEdge
                        End If
                        If maxym.Y > MCPoint.Y Then
                            maxym = MCPoint.Copy
                            edgeBottom = swEdge
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Maps each visible vertex from model space to view space with the view's
    ''' ModelToViewTransform. It keeps the vertices with the smallest and largest X and Y as left,
    ''' right, bottom and top. If no vertex is found, the outputs stay unset.
    ''' </summary>
    Private Sub getMaxPointsByVertexs(ByRef swView As View, ByRef vertexLeft As SolidWorks.Interop.sldworks.Entity, ByRef vertexRight As SolidWorks.Interop.sldworks.Entity, ByRef vertexBottom As SolidWorks.Interop.sldworks.Entity, ByRef vertexTop As SolidWorks.Interop.sldworks.Entity)
        Dim visibleComponensCount = swView.GetVisibleComponentCount
        Dim visibleCompoents = swView.GetVisibleComponents
        If visibleCompoents IsNot Nothing Then
            Dim viewMathTrasnform = swView.ModelToViewTransform
            Dim mathUtils = PVGSFunctions.SwApp.IGetMathUtility
            ' Nothing means no point has been seen yet, so the first vertex sets all four
            ' extremes.
            Dim maxxp, maxyp, maxxm, maxym As MCVector
            For Each swComponent As Component2 In visibleCompoents
                Dim allvisibleVertexs = swView.GetVisibleEntities2(swComponent, swViewEntityType_e.swViewEntityType_Vertex)
                If allvisibleVertexs IsNot Nothing Then
                    For Each swVertext As Vertex In allvisibleVertexs
                        Dim vertexPointData As Double() = swVertext.GetPoint
                        If vertexPointData.Length = 3 Then
                            Dim vertexCoordinates = swVertext.GetPoint
                            Dim swPoint As MathPoint = mathUtils.CreatePoint(vertexCoordinates)
                            ' Only X and Y of the transformed point are compared.
                            Dim mcPoint = CType(swPoint.MultiplyTransform(viewMathTrasnform), MathPoint).ArrayData
                            Dim mcPointObj As New MCVector(mcPoint(0), mcPoint(1))
                            If maxxp Is Nothing OrElse mcPointObj.X < maxxp.X Then
                                maxxp = mcPointObj.Copy
                                vertexLeft = swVertext
                            End If
                            If maxxm Is Nothing OrElse mcPointObj.X > maxxm.X Then
                                maxxm = mcPointObj.Copy
                                vertexRight = swVertext
                            End If
                            If maxyp Is Nothing OrElse mcPointObj.Y < maxyp.Y Then
                                maxyp = mcPointObj.Copy
                                vertexBottom = swVertext
                            End If
                            If maxym Is Nothing OrElse mcPointObj.Y > maxym.Y Then
                                maxym = mcPointObj.Copy
                                vertexTop = swVertext
                            End If

                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds a horizontal dimension between the extreme vertices and a vertical one between the top
    ''' and bottom entities. The text is placed half the view's height below its Position and half
    ''' its width to the right. Example: Position (0.2, 0.15), height 0.08 and width 0.1 give (0.2,
    ''' 0.11) and (0.25, 0.15).
    ''' </summary>
    Public Sub InsertDispDimensionToView(ByRef swModel As ModelDoc2, ByRef TargetView As PVGSheetView)
        swModel.ClearSelection2(True)
        Dim dinamicMessages = New Dictionary(Of String, String) From {
            {"VIEW_NAME", TargetView.View.Name}
        }
        PVGSFunctions.ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.SETTING_DIMENSIONS_MESSAGE, dinamicMessages))
        Dim swDrawing As DrawingDoc = swModel
        Dim currentView As View = TargetView.View

        ' The view is activated and refreshed before its position and visible entities are read.
        swDrawing.ActivateView(currentView.Name)
        currentView.UpdateViewDisplayGeometry()

        Dim viewPosition As Double() = TargetView.View.Position
        Dim midpoint As New MCVector3(viewPosition(0), viewPosition(1), 0)

        Dim dimensionLocationH = midpoint.Copy
        dimensionLocationH.Y -= TargetView.Height / 2

        Dim dimensionLocationV = midpoint.Copy
        dimensionLocationV.X += TargetView.Width / 2

        Dim InvertedVerticalDimension = False

        Dim maxEdgeLeft, maxEdgeRight, maxEdgeBottom, maxEdgeTop As SolidWorks.Interop.sldworks.Entity
        getMaxPointsByVertexs(currentView, maxEdgeLeft, maxEdgeRight, maxEdgeBottom, maxEdgeTop)
        ' If any of the four vertex extremes is missing, it falls back to edges. The horizontal
        ' dimension then comes from the bottom edge alone.
        If maxEdgeLeft Is Nothing OrElse maxEdgeRight Is Nothing OrElse maxEdgeBottom Is Nothing OrElse maxEdgeTop Is Nothing Then
            InvertedVerticalDimension = True
            getMaxPointsByEdges(currentView, maxEdgeTop, maxEdgeBottom)
        End If

        ' Selections go through this SelectData, so the entities are picked in the context of this
        ' view.
        Dim swSelectData = CType(swModel.SelectionManager, SelectionMgr).CreateSelectData
        swSelectData.View = currentView
        swModel.ClearSelection2(False)
        ' Select4 with True appends, so both vertices are selected together before
        ' AddHorizontalDimension2.
        If Not InvertedVerticalDimension Then
            maxEdgeLeft.Select4(True, swSelectData)
            maxEdgeRight.Select4(True, swSelectData)
            Dim swDimH As DisplayDimension = swModel.AddHorizontalDimension2(dimensionLocationH.X, dimensionLocationH.Y, dimensionLocationH.Z)
        Else
            ' False replaces the selection, so AddDimension2 sees only the bottom edge.
            maxEdgeBottom.Select4(False, swSelectData)
            Dim swDimH As DisplayDimension = swModel.AddDimension2(dimensionLocationH.X, dimensionLocationH.Y, dimensionLocationH.Z)
        End If
        swModel.ClearSelection2(False)
        ' In the fallback case these are the top and bottom edges, not vertices.
        maxEdgeTop.Select4(True, swSelectData)
        maxEdgeBottom.Select4(True, swSelectData)
        Dim swDimV As DisplayDimension = swModel.AddVerticalDimension2(dimensionLocationV.X, dimensionLocationV.Y, dimensionLocationV.Z)
        swModel.ClearSelection2(True)
        PVGSFunctions.ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.SETTING_DIMENSIONS_FINISHED_MESSAGE)
    End Sub
    ''' <summary>
    ''' Appends every cell view and every sheet after index 0 to one selection. A single EditDelete
    ''' then removes them all, leaving the template sheet itself in place.
    ''' </summary>
    Public Sub DeleteCurrentCells(ByRef swModel As ModelDoc2)
        swModel.ClearSelection2(True)
        Dim swDrawing As DrawingDoc = swModel
        swDrawing.ActivateSheet(Sheets(0).SwSheet.GetName)
        For Each Cell As PVGGridCell In Cells
            If Cell.View IsNot Nothing Then
                swModel.Extension.SelectByID2(Cell.View.View.Name, "DRAWINGVIEW", 0, 0, 0, True, 0, Nothing, 0)
            End If
            If Cell.ViewProjected IsNot Nothing Then
                swModel.Extension.SelectByID2(Cell.ViewProjected.View.Name, "DRAWINGVIEW", 0, 0, 0, True, 0, Nothing, 0)
            End If
        Next
        If Sheets.Count > 1 Then
            swDrawing.ActivateSheet(Sheets(0).SwSheet.GetName)
            For index = 1 To Sheets.Count - 1
                Dim sheet As PVGSheet = Sheets(index)
                swModel.Extension.SelectByID2(sheet.SwSheet.GetName, "SHEET", 0, 0, 0, True, 0, Nothing, 0)
            Next
        End If
        swModel.EditDelete()
    End Sub
    ''' <summary>
    ''' Selects every view on the given sheet except those whose names are listed, then deletes the
    ''' selection in one call.
    ''' </summary>
    Public Sub DeleteAllSheetViews(ByRef swModel As ModelDoc2, ByRef addedSheet As Sheet, Optional ByRef ignoreDrawingsNames As List(Of String) = Nothing)
        Dim sheetView As View = Nothing
        Dim views As Object = addedSheet.GetViews
        ' The ignore list applies only when it is non-null and non-empty. With Nothing or an empty
        ' list, every view is deleted.
        Dim ignoredFlagActived As Boolean = ignoreDrawingsNames IsNot Nothing AndAlso ignoreDrawingsNames.Count > 0
        swModel.ClearSelection2(True)
        For Each sheetView In views
            If Not ignoredFlagActived OrElse Not ignoreDrawingsNames.Contains(sheetView.Name) Then
                swModel.Extension.SelectByID2(sheetView.Name, "DRAWINGVIEW", 0, 0, 0, True, 0, Nothing, 0)
            End If
        Next
        swModel.EditDelete()
    End Sub
End Class
''' <summary>
''' One grid slot: a main view with an optional projected view placed under it.
''' </summary>
Public Class PVGGridCell
    ''' <summary>
    ''' The two views are stacked, so their heights add.
    ''' </summary>
    Public ReadOnly Property NeededHeight As Double
        Get
            If ViewProjected IsNot Nothing Then
                Return View.Height + ViewProjected.Height
            Else
                Return View.Height
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the wider of the two views. Example: widths 30 and 45 give 45, and equal widths
    ''' return View.Width.
    ''' </summary>
    Public ReadOnly Property NeededWidth As Double
        Get
            If ViewProjected IsNot Nothing AndAlso Not View.Width > ViewProjected.Width Then
                Return ViewProjected.Width
            End If
            Return View.Width
        End Get
    End Property

    Public Property View As PVGSheetView
    Public Property ViewProjected As PVGSheetView
    ''' <summary>
    ''' A row number that keeps counting across sheets. It and SheeID, an index into PVGGrid.Sheets,
    ''' are set by UpdateCellsPositions.
    ''' </summary>
    Public Property RowID As Integer
    Public Property SheeID As Integer

    Public Sub New(ByRef View As PVGSheetView, Optional ByRef ProjectedView As PVGSheetView = Nothing)
        Me.View = View
        Me.ViewProjected = ProjectedView
    End Sub

End Class
