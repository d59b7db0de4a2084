' Drives SolidWorks drawing automation. It creates drawing views of a single body or of its flat
' pattern, finds the outermost visible edges of a view on the sheet, and adds overall-size
' dimensions or bend line dimensions between those edges and axis-aligned bend lines. It also
' picks a common scale so a set of views fits a sheet area without overlapping. Both dimensioning
' routines first call GetExtremeDrawingViewEntities, which projects every visible edge into sheet
' coordinates through the view's model-to-view transform. They then rely on the selection order:
' clear the selection, append two entities, then call the Add...Dimension2 method. The math
' utility always comes from the shared application instance MCContext.APPINSTANCE.
Imports SybeTia.CCLib
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class ECBFunctions

    ''' <summary>
    ''' Selects the body, replacing any current selection, immediately before creating the view, so
    ''' the view is built while that body is the only selected entity. The model is referenced by
    ''' its saved file path, so swRefModel needs a path on disk.
    ''' </summary>
    Public Shared Function InsertBodyView(ByRef swDrawing As DrawingDoc, ByRef swRefModel As ModelDoc2, ByRef body As Body2, ByRef viewName As String, locX As Double,
                                          locY As Double, locZ As Double) As View
        ' Body2 is assigned to the IBody2 interface only to call Select2; the same COM object is
        ' used.
        Dim swIBody2 As IBody2 = body

        swIBody2.Select2(False, Nothing)

        Return swDrawing.CreateDrawViewFromModelView3(swRefModel.GetPathName, viewName, locX, locY, locZ)

    End Function

    ''' <summary>
    ''' Works like InsertBodyView, but requests a flat pattern view with an empty view name and both
    ''' trailing flags False.
    ''' </summary>
    Public Shared Function InsertFlatPatternView(ByRef swDrawing As DrawingDoc, ByRef swRefModel As ModelDoc2, ByRef body As Body2, locX As Double,
                                                 locY As Double, locZ As Double) As View
        Dim swIBody2 As IBody2 = body

        swIBody2.Select2(False, Nothing)

        Return swDrawing.CreateFlatPatternViewFromModelView3(swRefModel.GetPathName, "", locX, locY, locZ, False, False)

    End Function

    ''' <summary>
    ''' Scans every visible component of the view, first its edges and then its silhouette edges,
    ''' and keeps one running minimum or maximum per side across all of them. The result therefore
    ''' describes the whole view, not one component. Each out parameter is written only when some
    ''' candidate qualifies, so a side with no qualifying edge keeps whatever the caller passed in
    ''' (Nothing in both callers here).
    ''' </summary>
    Public Shared Sub GetExtremeDrawingViewEntities(ByRef swView As View, ByRef edgeLeft As Object, ByRef edgeRight As Object, ByRef edgeTop As Object,
                                                    ByRef edgeBottom As Object)
        Dim drawingCompCount As Integer
        Dim visibleDrawingComps As Object

        drawingCompCount = swView.GetVisibleComponentCount
        visibleDrawingComps = swView.GetVisibleComponents

        ' The count and the array are both checked, so an empty view or a failed query leaves all
        ' four outputs untouched.
        If drawingCompCount <> 0 Then
            If Not visibleDrawingComps Is Nothing Then

                ' The limits start at the opposite infinities, so the first qualifying edge always
                ' wins each side it qualifies for.
                Dim minLeftX As Double = Double.MaxValue
                Dim maxRightX As Double = Double.MinValue
                Dim maxTopY As Double = Double.MinValue
                Dim minBottomY As Double = Double.MaxValue


                Dim swComponent As Component2


                Dim visibleDrawingEdges As Object


                ' The thresholds that decide whether an edge is "tall enough" or "wide enough"
                ' scale with the view: 5 % of the outline's height or width, but never below 0.5
                ' mm. For example, a view 0.2 m wide gives 0.01 m, while a view 5 mm wide would
                ' give 0.25 mm and is raised to 0.0005.
                Dim outline As Double() = swView.GetOutline()
                Dim minimalVerticalSpan As Double = 0.0005
                Dim minimalHorizontalSpan As Double = 0.0005
                If outline?.Length = 4 Then
                    minimalVerticalSpan = Math.Max(Math.Abs(outline(3) - outline(1)) * 0.05, 0.0005)
                    minimalHorizontalSpan = Math.Max(Math.Abs(outline(2) - outline(0)) * 0.05, 0.0005)
                End If

                For Each swComponent In visibleDrawingComps


                    visibleDrawingEdges = swView.GetVisibleEntities2(swComponent, swViewEntityType_e.swViewEntityType_Edge)

                    If Not visibleDrawingEdges Is Nothing Then

                        For Each visibleDrawingEdge In visibleDrawingEdges
                            Dim currentMinX As Double = 0.0
                            Dim currentMaxX As Double = 0.0
                            Dim currentMinY As Double = 0.0
                            Dim currentMaxY As Double = 0.0
                            Dim hasBounds As Boolean = False
                            Dim isCircularEntity As Boolean = False
                            ' The two flags written by GetMaxsPointsOfEdges are its isHorizontal
                            ' and isVertical outputs, here named hasBounds and isCircularEntity.
                            ' The box values are sheet coordinates in the transform's units.
                            If GetMaxsPointsOfEdges(visibleDrawingEdge, swView, currentMinX, currentMaxX, currentMinY, currentMaxY, hasBounds, isCircularEntity) Then
                                Dim widthSpan As Double = Math.Abs(currentMaxX - currentMinX)
                                Dim heightSpan As Double = Math.Abs(currentMaxY - currentMinY)
                                Dim isCircleEntity As Boolean = IsCircularDrawingObject(visibleDrawingEdge)
                                ' A circle whose projection counts as both horizontal and vertical
                                ' is treated as a full circle, or an arc whose ends meet on the
                                ' sheet. It is skipped, so holes never become left, right, top or
                                ' bottom references.
                                If isCircleEntity AndAlso hasBounds AndAlso isCircularEntity Then
                                    Continue For
                                End If
                                ' An edge can anchor left or right if it is flagged vertical and
                                ' at least the minimal height. A line also qualifies if it is at
                                ' least that tall while its width stays within 35 % of the
                                ' horizontal threshold. With a 0.01 threshold, a 0.02 tall line
                                ' may lean at most 0.0035 sideways.
                                Dim verticalCriterionForCircles As Boolean = isCircularEntity AndAlso heightSpan >= minimalVerticalSpan
                                Dim verticalCriterionForLines As Boolean = heightSpan >= minimalVerticalSpan AndAlso widthSpan <= minimalHorizontalSpan * 0.35
                                Dim horizontalCriterionForLines As Boolean = widthSpan >= minimalHorizontalSpan AndAlso heightSpan <= minimalVerticalSpan * 0.35
                                Dim verticalCriterion As Boolean = verticalCriterionForCircles OrElse verticalCriterionForLines
                                ' Top and bottom use a looser test: a horizontal flag alone is
                                ' enough, with no length requirement. Otherwise the edge must be
                                ' wide and flat by the mirrored thresholds.
                                Dim horizontalCriterion As Boolean = hasBounds OrElse horizontalCriterionForLines
                                Dim criterionForExtremeReference As Boolean = isCircleEntity

                                If verticalCriterion Then
                                    ' To replace the current left edge, a candidate must be more
                                    ' than 1e-6 further left. Within that tolerance, an arc takes
                                    ' over from whatever was picked before, so ties prefer curved
                                    ' edges.
                                    If currentMinX < minLeftX - 0.000001 OrElse (Math.Abs(currentMinX - minLeftX) <= 0.000001 AndAlso criterionForExtremeReference) Then
                                        minLeftX = currentMinX
                                        edgeLeft = visibleDrawingEdge
                                    End If
                                End If

                                If verticalCriterion Then
                                    If currentMaxX > maxRightX + 0.000001 OrElse (Math.Abs(currentMaxX - maxRightX) <= 0.000001 AndAlso criterionForExtremeReference) Then
                                        maxRightX = currentMaxX
                                        edgeRight = visibleDrawingEdge
                                    End If
                                End If

                                ' Top and bottom use strict comparisons with no tolerance, so on
                                ' an exact tie the first edge found keeps the side.
                                If horizontalCriterion AndAlso currentMaxY > maxTopY Then
                                    maxTopY = currentMaxY
                                    edgeTop = visibleDrawingEdge
                                End If

                                If horizontalCriterion AndAlso currentMinY < minBottomY Then
                                    minBottomY = currentMinY
                                    edgeBottom = visibleDrawingEdge
                                End If
                            End If
                        Next

                    End If

                    ' The silhouette query is wrapped in Try because it can throw for some
                    ' components. A failure is treated the same as no silhouette edges, and the
                    ' loop goes on to the next component.
                    Dim visibleDrawingCircularEdges As Object = Nothing
                    Try
                        visibleDrawingCircularEdges = swView.GetVisibleEntities2(swComponent, swViewEntityType_e.swViewEntityType_SilhouetteEdge)
                    Catch
                        visibleDrawingCircularEdges = Nothing
                    End Try

                    If Not visibleDrawingCircularEdges Is Nothing Then
                        ' Same selection rules as the edge pass above, applied to silhouette
                        ' entities. They compete against the extremes already set by ordinary
                        ' edges, so a silhouette wins only if it is strictly further out, or is an
                        ' arc within the tie tolerance. Entities that are not Edge objects with a
                        ' curve are skipped inside GetMaxsPointsOfEdges.
                        For Each visibleDrawingCircularEdge In visibleDrawingCircularEdges
                            Dim currentMinX As Double = 0.0
                            Dim currentMaxX As Double = 0.0
                            Dim currentMinY As Double = 0.0
                            Dim currentMaxY As Double = 0.0
                            Dim hasBounds As Boolean = False
                            Dim isCircularEntity As Boolean = False
                            If GetMaxsPointsOfEdges(visibleDrawingCircularEdge, swView, currentMinX, currentMaxX, currentMinY, currentMaxY, hasBounds, isCircularEntity) Then
                                Dim widthSpan As Double = Math.Abs(currentMaxX - currentMinX)
                                Dim heightSpan As Double = Math.Abs(currentMaxY - currentMinY)
                                Dim isCircleEntity As Boolean = IsCircularDrawingObject(visibleDrawingCircularEdge)
                                If isCircleEntity AndAlso hasBounds AndAlso isCircularEntity Then
                                    Continue For
                                End If
                                Dim verticalCriterionForCircles As Boolean = isCircularEntity AndAlso heightSpan >= minimalVerticalSpan
                                Dim verticalCriterionForLines As Boolean = heightSpan >= minimalVerticalSpan AndAlso widthSpan <= minimalHorizontalSpan * 0.35
                                Dim horizontalCriterionForLines As Boolean = widthSpan >= minimalHorizontalSpan AndAlso heightSpan <= minimalVerticalSpan * 0.35
                                Dim verticalCriterion As Boolean = verticalCriterionForCircles OrElse verticalCriterionForLines
                                Dim horizontalCriterion As Boolean = hasBounds OrElse horizontalCriterionForLines
                                Dim criterionForExtremeReference As Boolean = isCircleEntity

                                If verticalCriterion Then
                                    If currentMinX < minLeftX - 0.000001 OrElse (Math.Abs(currentMinX - minLeftX) <= 0.000001 AndAlso criterionForExtremeReference) Then
                                        minLeftX = currentMinX
                                        edgeLeft = visibleDrawingCircularEdge
                                    End If
                                End If

                                If verticalCriterion Then
                                    If currentMaxX > maxRightX + 0.000001 OrElse (Math.Abs(currentMaxX - maxRightX) <= 0.000001 AndAlso criterionForExtremeReference) Then
                                        maxRightX = currentMaxX
                                        edgeRight = visibleDrawingCircularEdge
                                    End If
                                End If

                                If horizontalCriterion AndAlso currentMaxY > maxTopY Then
                                    maxTopY = currentMaxY
                                    edgeTop = visibleDrawingCircularEdge
                                End If

                                If horizontalCriterion AndAlso currentMinY < minBottomY Then
                                    minBottomY = currentMinY
                                    edgeBottom = visibleDrawingCircularEdge
                                End If
                            End If
                        Next
                    End If



                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Sheet box of a visible drawing edge, and whether it runs horizontal and vertical on the sheet
    ''' (a full circle does both). False when the object is no edge with a curve.
    ''' </summary>
    Private Shared Function GetMaxsPointsOfEdges(ByRef drawingObject As Object, ByRef swView As View, ByRef esqX As Double, ByRef dirX As Double,
                                                 ByRef botY As Double, ByRef topY As Double, ByRef isHorizontal As Boolean, ByRef isVertical As Boolean) As Boolean
        ' TryCast plus the null-conditional call make any non-edge object, or an edge without a
        ' curve, return False before any geometry is read. In that case the caller leaves its
        ' bounds unused.
        Dim swEdge As Edge = TryCast(drawingObject, Edge)
        Dim swCurve As Curve = swEdge?.GetCurve
        If swCurve Is Nothing Then Return False

        ' Every projection in this chain uses ModelToViewTransform, so every box and flag is in
        ' sheet coordinates rather than model coordinates.
        Dim swMathUtil As MathUtility = CType(MCContext.APPINSTANCE.SWInstance.GetMathUtility(), MathUtility)
        Dim totalTransform As MathTransform = swView.ModelToViewTransform

        ' Circles and arcs need sampling or a radius, because their extent lies between the end
        ' points. Every other curve is measured only from the start and end points of its curve
        ' parameters.
        If swCurve.IsCircle Then
            CalculateCircularCurveExtremes(swView, swMathUtil, totalTransform, swCurve, esqX, dirX, botY, topY)
            CalculateCircularOrientationFlags(swView, swCurve, totalTransform, isHorizontal, isVertical)
        Else
            ' A missing parameter block returns False, leaving the out values as the caller
            ' initialised them.
            Dim swParamData As CurveParamData = swEdge.GetCurveParams3
            If swParamData Is Nothing Then Return False
            CalculateLineExtremes(swMathUtil, totalTransform, swParamData, esqX, dirX, botY, topY)
            CalculateOrientationFlagsFromCurveEndpoints(swMathUtil, totalTransform, swParamData.StartPoint, swParamData.EndPoint, isHorizontal, isVertical)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Projects two model points onto the sheet and returns their axis-aligned box. For example,
    ''' sheet points (0.02, 0.05) and (0.01, 0.08) give esqX 0.01, dirX 0.02, botY 0.05 and topY
    ''' 0.08. The Z value after projection is ignored.
    ''' </summary>
    Private Shared Sub CalculatePointsExtremes(ByRef swMathUtil As MathUtility, ByRef totalTransform As MathTransform, ByRef startPt3D As Double(),
                                               ByRef endPt3D As Double(), ByRef esqX As Double, ByRef dirX As Double, ByRef botY As Double, ByRef topY As Double)

        Dim startPtRef As MathPoint
        Dim endPtRef As MathPoint


        startPtRef = swMathUtil.CreatePoint(startPt3D)
        endPtRef = swMathUtil.CreatePoint(endPt3D)

        Dim startPtDt() As Double
        Dim endPtDt() As Double

        Dim swStartPtDw As MathPoint = startPtRef.MultiplyTransform(totalTransform)
        Dim swEndPtDw As MathPoint = endPtRef.MultiplyTransform(totalTransform)

        startPtDt = swStartPtDw.ArrayData
        endPtDt = swEndPtDw.ArrayData


        esqX = If(startPtDt(0) < endPtDt(0), startPtDt(0), endPtDt(0))
        dirX = If(startPtDt(0) > endPtDt(0), startPtDt(0), endPtDt(0))
        botY = If(startPtDt(1) < endPtDt(1), startPtDt(1), endPtDt(1))
        topY = If(startPtDt(1) > endPtDt(1), startPtDt(1), endPtDt(1))

    End Sub


    Private Shared Sub CalculateLineExtremes(ByRef swMathUtil As MathUtility, ByRef totalTransform As MathTransform, ByRef swParamData As CurveParamData,
                                             ByRef esqX As Double, ByRef dirX As Double, ByRef botY As Double, ByRef topY As Double)

        ' The arrays declared here are replaced by the arrays from StartPoint and EndPoint; their
        ' declared size has no effect.
        Dim swStartPt3D(2), swEndPt3D(2) As Double

        swStartPt3D = swParamData.StartPoint
        swEndPt3D = swParamData.EndPoint

        CalculatePointsExtremes(swMathUtil, totalTransform, swStartPt3D, swEndPt3D, esqX, dirX, botY, topY)

    End Sub

    ''' <summary>
    ''' Classifies the projected segment between two model points. Both flags are set when its ends
    ''' coincide within 1e-6. One flag is set when it is axis-aligned within 1e-6 or within a 3 %
    ''' slope, and none for any steeper slant. Every early Return leaves both flags False.
    ''' </summary>
    Private Shared Sub CalculateOrientationFlagsFromCurveEndpoints(ByRef swMathUtil As MathUtility, ByRef totalTransform As MathTransform,
                                                                    ByRef startPt3D As Double(), ByRef endPt3D As Double(),
                                                                    ByRef isHorizontal As Boolean, ByRef isVertical As Boolean)
        isHorizontal = False
        isVertical = False

        If swMathUtil Is Nothing OrElse totalTransform Is Nothing Then Return
        If startPt3D Is Nothing OrElse endPt3D Is Nothing Then Return
        If startPt3D.Length < 3 OrElse endPt3D.Length < 3 Then Return

        Dim startPtRef As MathPoint = swMathUtil.CreatePoint(startPt3D)
        Dim endPtRef As MathPoint = swMathUtil.CreatePoint(endPt3D)
        If startPtRef Is Nothing OrElse endPtRef Is Nothing Then Return

        Dim startPtDw As MathPoint = startPtRef.MultiplyTransform(totalTransform)
        Dim endPtDw As MathPoint = endPtRef.MultiplyTransform(totalTransform)
        If startPtDw Is Nothing OrElse endPtDw Is Nothing Then Return

        Dim startCoords() As Double = startPtDw.ArrayData
        Dim endCoords() As Double = endPtDw.ArrayData
        If startCoords Is Nothing OrElse endCoords Is Nothing Then Return
        If startCoords.Length < 2 OrElse endCoords.Length < 2 Then Return

        Dim deltaX As Double = Math.Abs(endCoords(0) - startCoords(0))
        Dim deltaY As Double = Math.Abs(endCoords(1) - startCoords(1))

        ' A segment that collapses to a point on the sheet, such as an edge seen end-on, is
        ' flagged both horizontal and vertical.
        If deltaX <= 0.000001 AndAlso deltaY <= 0.000001 Then
            isHorizontal = True
            isVertical = True
            Return
        End If

        If deltaY <= 0.000001 Then
            isHorizontal = True
            Return
        End If

        If deltaX <= 0.000001 Then
            isVertical = True
            Return
        End If

        Dim smallerAxis As Double = Math.Min(deltaX, deltaY)
        Dim largerAxis As Double = Math.Max(deltaX, deltaY)
        ' The ratio of the shorter to the longer sheet extent is the slope tangent. For example,
        ' deltaX 0.1 and deltaY 0.002 gives 0.02, so the segment is horizontal. With deltaY 0.004
        ' the ratio is 0.04, which exceeds 0.03, so it gets neither flag.
        Dim deviationRatio As Double = smallerAxis / largerAxis

        If deviationRatio > 0.03 Then Return

        If deltaY > deltaX Then
            isVertical = True
        Else
            isHorizontal = True
        End If
    End Sub

    ''' <summary>
    ''' For an arc, orientation comes from the chord between its end points, not from the arc's
    ''' shape. A half circle whose ends project to the same sheet Y is horizontal, while a quarter
    ''' arc with a 45° chord gets neither flag.
    ''' </summary>
    Private Shared Sub CalculateCircularOrientationFlags(ByRef swView As View, ByRef swCurve As Curve, ByRef totalTransform As MathTransform,
                                                         ByRef isHorizontal As Boolean, ByRef isVertical As Boolean)
        isHorizontal = False
        isVertical = False

        If IsFullCircleCurve(swCurve) Then
            isHorizontal = True
            isVertical = True
            Return
        End If

        Dim startParam As Double = 0.0
        Dim endParam As Double = 0.0
        Dim closed As Boolean = False
        Dim periodic As Boolean = False
        swCurve.GetEndParams(startParam, endParam, closed, periodic)

        ' A periodic curve can report an end parameter below its start when the arc crosses the
        ' parameter seam. Adding 2π makes the span positive; for example, start 5.5 and end 0.5
        ' becomes end about 6.783, a span of about 1.283 rad.
        If periodic AndAlso endParam < startParam Then
            endParam += 2 * Math.PI
        End If

        Dim circleStartPt3D() As Double = swCurve.Evaluate2(startParam, 0)
        Dim circleEndPt3D() As Double = swCurve.Evaluate2(endParam, 0)

        If circleStartPt3D Is Nothing OrElse circleEndPt3D Is Nothing Then Return
        If circleStartPt3D.Length < 3 OrElse circleEndPt3D.Length < 3 Then Return

        Dim swMathUtil As MathUtility = CType(MCContext.APPINSTANCE.SWInstance.GetMathUtility(), MathUtility)
        ' Only the first three values of each evaluation are copied, so CreatePoint receives
        ' exactly an x, y, z point.
        Dim startPt3D(2) As Double
        Dim endPt3D(2) As Double
        startPt3D(0) = circleStartPt3D(0)
        startPt3D(1) = circleStartPt3D(1)
        startPt3D(2) = circleStartPt3D(2)
        endPt3D(0) = circleEndPt3D(0)
        endPt3D(1) = circleEndPt3D(1)
        endPt3D(2) = circleEndPt3D(2)

        CalculateOrientationFlagsFromCurveEndpoints(swMathUtil, totalTransform, startPt3D, endPt3D, isHorizontal, isVertical)
    End Sub

    ''' <summary>
    ''' The parameter span must equal 2π within 1e-6, or the curve is never a full circle, whatever
    ''' its closed flag says. Once the span matches, the closed flag or end points within 1e-6 of
    ''' each other in model space decide. If evaluation fails, the closed flag alone decides.
    ''' </summary>
    Private Shared Function IsFullCircleCurve(ByRef swCurve As Curve) As Boolean
        If swCurve Is Nothing Then Return False

        Dim startParam As Double = 0.0
        Dim endParam As Double = 0.0
        Dim closed As Boolean = False
        Dim periodic As Boolean = False
        swCurve.GetEndParams(startParam, endParam, closed, periodic)

        If periodic AndAlso endParam < startParam Then
            endParam += 2 * Math.PI
        End If

        Dim tolerance As Double = 0.000001
        Dim endpointTolerance As Double = 0.000001
        Dim spansFullCircle As Boolean = Math.Abs((endParam - startParam) - (2 * Math.PI)) <= tolerance
        If Not spansFullCircle Then Return False

        Dim startPt3D() As Double = swCurve.Evaluate2(startParam, 0)
        Dim endPt3D() As Double = swCurve.Evaluate2(endParam, 0)
        If startPt3D Is Nothing OrElse endPt3D Is Nothing Then Return closed
        If startPt3D.Length < 3 OrElse endPt3D.Length < 3 Then Return closed

        Dim deltaX As Double = startPt3D(0) - endPt3D(0)
        Dim deltaY As Double = startPt3D(1) - endPt3D(1)
        Dim deltaZ As Double = startPt3D(2) - endPt3D(2)
        Dim closureDistance As Double = Math.Sqrt((deltaX * deltaX) + (deltaY * deltaY) + (deltaZ * deltaZ))
        Dim endpointsClose As Boolean = closureDistance <= endpointTolerance

        Return closed OrElse endpointsClose
    End Function

    Private Shared Sub CalculateCircularCurveExtremes(ByRef swView As View, ByRef swMathUtil As MathUtility, ByRef totalTransform As MathTransform,
                                                      ByRef swCurve As Curve, ByRef esqX As Double, ByRef dirX As Double, ByRef botY As Double, ByRef topY As Double)
        Dim startParam As Double
        Dim endParam As Double
        Dim closed As Boolean
        Dim periodic As Boolean
        ' GetEndParams is read before the full-circle test, but its values are only used on the
        ' arc path below.
        swCurve.GetEndParams(startParam, endParam, closed, periodic)

        If IsFullCircleCurve(swCurve) Then
            CalculateCircleExtremes(swView, swMathUtil, totalTransform, swCurve, esqX, dirX, botY, topY)
            Return
        End If

        If periodic AndAlso endParam < startParam Then
            endParam += 2 * Math.PI
        End If

        ' If either end point cannot be evaluated, the box collapses to all zeros at the sheet
        ' origin rather than returning a failure. The caller still receives True from
        ' GetMaxsPointsOfEdges.
        Dim circleStartPt3D() As Double = swCurve.Evaluate2(startParam, 0)
        Dim circleEndPt3D() As Double = swCurve.Evaluate2(endParam, 0)

        If circleStartPt3D Is Nothing OrElse circleEndPt3D Is Nothing OrElse circleStartPt3D.Length < 3 OrElse circleEndPt3D.Length < 3 Then
            esqX = 0.0
            dirX = 0.0
            botY = 0.0
            topY = 0.0
            Return
        End If

        Dim startPt3D(2) As Double
        Dim endPt3D(2) As Double
        startPt3D(0) = circleStartPt3D(0)
        startPt3D(1) = circleStartPt3D(1)
        startPt3D(2) = circleStartPt3D(2)
        endPt3D(0) = circleEndPt3D(0)
        endPt3D(1) = circleEndPt3D(1)
        endPt3D(2) = circleEndPt3D(2)

        ' The end point box is only the starting point. The loop below widens it with interior
        ' samples so that a bulge, such as the top of an arc, is included.
        CalculatePointsExtremes(swMathUtil, totalTransform, startPt3D, endPt3D, esqX, dirX, botY, topY)

        Dim sampleSteps As Integer = 24
        Dim paramSpan As Double = endParam - startParam

        ' Samples the 23 interior points at 1/24 steps of the parameter span; a quarter arc of π/2
        ' is sampled about every 0.065 rad. The box is the extreme of the samples, so it can fall
        ' slightly inside the true arc extent when a peak lies between two samples.
        For [step] As Integer = 1 To sampleSteps - 1
            Dim sampleParam As Double = startParam + (paramSpan * [step] / sampleSteps)
            Dim sampledPt3D() As Double = swCurve.Evaluate2(sampleParam, 0)
            If sampledPt3D Is Nothing OrElse sampledPt3D.Length < 3 Then Continue For

            Dim sampledPt3DFixed(2) As Double
            sampledPt3DFixed(0) = sampledPt3D(0)
            sampledPt3DFixed(1) = sampledPt3D(1)
            sampledPt3DFixed(2) = sampledPt3D(2)

            Dim sampledPtSheet As MathPoint = swMathUtil.CreatePoint(sampledPt3DFixed).MultiplyTransform(totalTransform)
            Dim sampledPtCoords() As Double = sampledPtSheet.ArrayData

            ' The running Min and Max start from the end point box, so the result always covers
            ' both end points and all samples that evaluated.
            esqX = Math.Min(esqX, sampledPtCoords(0))
            dirX = Math.Max(dirX, sampledPtCoords(0))
            botY = Math.Min(botY, sampledPtCoords(1))
            topY = Math.Max(topY, sampledPtCoords(1))
        Next
    End Sub

    ''' <summary>
    ''' Uses the exact analytic box of a full circle: the projected centre plus or minus the radius
    ''' on the sheet. CircleParams is read with the centre in its first three entries and the radius
    ''' at index 6.
    ''' </summary>
    Private Shared Sub CalculateCircleExtremes(ByRef swView As View, ByRef swMathUtil As MathUtility, ByRef totalTransform As MathTransform,
                                               ByRef swCurve As Curve, ByRef esqX As Double, ByRef dirX As Double, ByRef botY As Double, ByRef topY As Double)
        Dim circleParams() As Double = swCurve.CircleParams

        Dim centerPt3D(2) As Double
        centerPt3D(0) = circleParams(0)
        centerPt3D(1) = circleParams(1)
        centerPt3D(2) = circleParams(2)
        Dim radius As Double = circleParams(6)

        Dim centerPtRef As MathPoint = swMathUtil.CreatePoint(centerPt3D)
        Dim centerPtDw As MathPoint = centerPtRef.MultiplyTransform(totalTransform)
        Dim centerCoords() As Double = centerPtDw.ArrayData

        ' The radius is scaled by the view's own ratio rather than by the transform. For example,
        ' a 0.05 m radius in a 1:2 view gives 0.025; with a sheet centre at (0.2, 0.15) the box is
        ' 0.175 to 0.225 in X and 0.125 to 0.175 in Y.
        Dim sheetScale() As Double = swView.ScaleRatio
        Dim scaleRatio As Double = sheetScale(0) / sheetScale(1)

        Dim radiusInDw As Double = radius * scaleRatio

        esqX = centerCoords(0) - radiusInDw
        dirX = centerCoords(0) + radiusInDw
        botY = centerCoords(1) - radiusInDw
        topY = centerCoords(1) + radiusInDw

    End Sub

    ''' <summary>
    ''' DIMENSIONING: From each side of any given view in DRAWING, corresponding dimension will be added
    ''' </summary>
    ''' <param name="swModel"> Pass any model doc possible</param>
    ''' <param name="swView"> The view that wil be extreme dimensioned </param>
    ''' <param name="extraBottomOffset"> Optional extra distance for the bottom dimension line </param>
    ''' <param name="extraRightOffset"> Optional extra distance for the right dimension line </param>
    ''' <param name="minDimX">Optional minimum X position for dimensions</param>
    ''' <param name="maxDimX">Optional maximum X position for dimensions</param>
    ''' <param name="preferVerticalDimOnRight">If True, place vertical dimension on right side, otherwise on left side</param>
    Public Shared Sub AddExtremeDimensionsToView(ByRef swModel As ModelDoc2, ByRef swView As View,
                                                Optional extraBottomOffset As Double = 0.0, Optional extraRightOffset As Double = 0.0,
                                                Optional minDimX As Double = Double.NaN, Optional maxDimX As Double = Double.NaN,
                                                Optional preferVerticalDimOnRight As Boolean? = Nothing)
        Dim swDim As Object

        ' Refreshing the display geometry first ensures the visible edges and the outline describe
        ' the current state of the view.
        If swModel Is Nothing OrElse swView Is Nothing Then Return

        swView.UpdateViewDisplayGeometry()

        Dim edgeLeft As Object = Nothing
        Dim edgeRight As Object = Nothing
        Dim edgeTop As Object = Nothing
        Dim edgeBottom As Object = Nothing

        GetExtremeDrawingViewEntities(swView, edgeLeft, edgeRight, edgeTop, edgeBottom)

        ' All four extremes are required, because each dimension needs a pair of edges. A view
        ' that yields fewer adds nothing.
        If edgeLeft Is Nothing OrElse edgeRight Is Nothing OrElse edgeTop Is Nothing OrElse edgeBottom Is Nothing Then Return

        CType(swModel, DrawingDoc).ActivateView(swView.Name)

        ' GetOutline gives the view box as minimum X, minimum Y, maximum X, maximum Y on the
        ' sheet. The dimension text positions are placed relative to it.
        Dim outline As Double() = swView.GetOutline()
        If outline Is Nothing OrElse outline.Length <> 4 Then Return

        Dim defaultMargin As Double = 0.010
        ' The overall width dimension sits centred below the view, 10 mm under its bottom plus any
        ' extra offset the caller asks for.
        Dim dimLocY As Double = outline(1) - defaultMargin - extraBottomOffset
        Dim dimLocX_Horizontal As Double = (outline(0) + outline(2)) / 2

        Dim dimLocY_Vertical As Double = (outline(1) + outline(3)) / 2
        ' With no preference given, the height dimension goes to the right, at outline(2) plus the
        ' margin and offset. For example, outline(2) 0.25 with offset 0.005 gives 0.265. When the
        ' preference is False it goes at outline(0) minus the same distance.
        Dim defaultPreferOnRight As Boolean = If(preferVerticalDimOnRight.HasValue, preferVerticalDimOnRight.Value, True)
        Dim dimLocX_LeftVertical As Double = outline(2) + defaultMargin + extraRightOffset
        Dim dimLocX_RightVertical As Double = outline(0) - defaultMargin - extraRightOffset
        Dim dimLocX_Vertical As Double = If(defaultPreferOnRight, dimLocX_LeftVertical, dimLocX_RightVertical)

        ' The maximum is applied before the minimum, so if the two bounds conflict the minimum
        ' wins. For example, 0.265 clamped by maxDimX 0.26 becomes 0.26.
        If Not Double.IsNaN(maxDimX) Then
            dimLocX_Vertical = Math.Min(dimLocX_Vertical, maxDimX)
        End If
        If Not Double.IsNaN(minDimX) Then
            dimLocX_Vertical = Math.Max(dimLocX_Vertical, minDimX)
        End If

        ' The select data carries the view, so the model edges are selected as entities of this
        ' drawing view.
        Dim swSelData As SelectData = CType(CType(swModel, ModelDoc2).SelectionManager, SelectionMgr).CreateSelectData
        swSelData.View = swView
        CType(swModel, ModelDoc2).ClearSelection2(True)

        ' The two extreme edges are appended to an empty selection, and AddHorizontalDimension2
        ' dimensions between exactly that pair. The selection is cleared afterwards so the
        ' vertical pair starts fresh.
        If Not SelectExtremeReferenceEntity(edgeLeft, swView, "left", True, swSelData) Then Exit Sub
        If Not SelectExtremeReferenceEntity(edgeRight, swView, "right", True, swSelData) Then Exit Sub
        swDim = CType(swModel, ModelDoc2).AddHorizontalDimension2(dimLocX_Horizontal, dimLocY, 0)
        CType(swModel, ModelDoc2).ClearSelection2(True)


        ' The top and bottom edges form the second pair, for the overall height.
        If Not SelectExtremeReferenceEntity(edgeTop, swView, "bottom", True, swSelData) Then Exit Sub
        If Not SelectExtremeReferenceEntity(edgeBottom, swView, "top", True, swSelData) Then Exit Sub
        swDim = CType(swModel, ModelDoc2).AddVerticalDimension2(dimLocX_Vertical, dimLocY_Vertical, 0)
        CType(swModel, ModelDoc2).ClearSelection2(True)
    End Sub

    ''' <summary>
    ''' Tries late-bound selection calls from the richest signature down: Select4 with data, Select4
    ''' without, Select2 with and without, then plain Select. The first call that does not throw
    ''' decides the result, even when it returns False, so later variants run only after an
    ''' exception. The result is False only if the object is Nothing or every call throws.
    ''' </summary>
    Private Shared Function SelectDrawingEntity(ByRef drawingObject As Object, append As Boolean, ByRef selData As SelectData) As Boolean
        If drawingObject Is Nothing Then Return False

        Try
            Return CType(CallByName(drawingObject, "Select4", CallType.Method, append, selData), Boolean)
        Catch
        End Try

        Try
            Return CType(CallByName(drawingObject, "Select4", CallType.Method, append, Nothing), Boolean)
        Catch
        End Try

        Try
            Return CType(CallByName(drawingObject, "Select2", CallType.Method, append, selData), Boolean)
        Catch
        End Try

        Try
            Return CType(CallByName(drawingObject, "Select2", CallType.Method, append, Nothing), Boolean)
        Catch
        End Try

        Try
            Return CType(CallByName(drawingObject, "Select", CallType.Method, append), Boolean)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses late binding so that any object exposing GetCurve can be tested. Objects without it, or
    ''' any failure during the call, count as not circular.
    ''' </summary>
    Private Shared Function IsCircularDrawingObject(ByRef drawingObject As Object) As Boolean
        If drawingObject Is Nothing Then Return False

        Try
            Dim swCurve As Curve = CType(CallByName(drawingObject, "GetCurve", CallType.Method), Curve)
            Return swCurve IsNot Nothing AndAlso swCurve.IsCircle
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False for Nothing; otherwise the result comes from SelectDrawingEntity with the same
    ''' append flag and select data.
    ''' </summary>
    Private Shared Function SelectExtremeReferenceEntity(ByRef drawingObject As Object,
                                                         ByRef swView As View,
                                                         side As String,
                                                         append As Boolean,
                                                         ByRef selData As SelectData) As Boolean
        If drawingObject Is Nothing Then Return False

        Return SelectDrawingEntity(drawingObject, append, selData)
    End Function
    ''' <summary>
    ''' Dimensions each axis-aligned bend line of a flat pattern view against the view's extremes.
    ''' Vertical bends get a horizontal dimension to the left extreme edge, stacked downward below
    ''' the view. Horizontal bends get a vertical dimension to the top extreme edge, stacked
    ''' rightward beside the view. The out parameters report how many of each were added and the
    ''' horizontal spacing used, so a caller can place further annotations clear of them.
    ''' </summary>
    Public Shared Sub AddFlatPatternBendLineDimensions(ByRef swModel As ModelDoc2, ByRef swView As View,
                                                        Optional ByRef outVerticalDimCount As Integer = 0,
                                                        Optional ByRef outHorizontalDimCount As Integer = 0,
                                                        Optional ByRef outHorizontalDimsPlacedOnRight As Boolean = True,
                                                        Optional ByRef outHorizontalDimSpacingStep As Double = 0.006,
                                                        Optional minDimX As Double = Double.NaN, Optional maxDimX As Double = Double.NaN)
        If swModel Is Nothing OrElse swView Is Nothing Then Return

        swView.UpdateViewDisplayGeometry()

        Dim edgeLeft As Object = Nothing
        Dim edgeRight As Object = Nothing
        Dim edgeTop As Object = Nothing
        Dim edgeBottom As Object = Nothing

        GetExtremeDrawingViewEntities(swView, edgeLeft, edgeRight, edgeTop, edgeBottom)
        ' Only the left and top extremes are needed, because every bend dimension is measured from
        ' one of these two edges.
        If edgeLeft Is Nothing OrElse edgeTop Is Nothing Then Return

        Dim swBendLinesArray As Object = swView.GetBendLines()
        If swBendLinesArray Is Nothing Then Return

        CType(swModel, DrawingDoc).ActivateView(swView.Name)

        Dim outline As Double() = swView.GetOutline()
        If outline Is Nothing OrElse outline.Length <> 4 Then Return

        Dim defaultMargin As Double = 0.010
        Dim horizontalDimLocY As Double = outline(1) - defaultMargin
        Dim verticalDimLocX As Double = outline(2) + defaultMargin

        Dim swSelData As SelectData = CType(CType(swModel, ModelDoc2).SelectionManager, SelectionMgr).CreateSelectData()
        swSelData.View = swView

        Dim swViewTransform As MathTransform = swView.ModelToViewTransform
        Dim swMathUtils As MathUtility = MCContext.APPINSTANCE.SWInstance.IGetMathUtility()

        Dim verticalDimCounter As Integer = 0
        Dim horizontalDimCounter As Integer = 0
        ' The outputs are reset before any work, so an early return below this point still reports
        ' zero dimensions and a 7 mm step.
        outVerticalDimCount = 0
        outHorizontalDimCount = 0
        outHorizontalDimsPlacedOnRight = True
        outHorizontalDimSpacingStep = 0.007
        Dim verticalReferences As New List(Of Double)()
        Dim horizontalReferences As New List(Of Double)()
        Dim verticalSegments As New List(Of SketchSegment)()
        Dim verticalSegmentXs As New List(Of Double)()
        Dim horizontalSegments As New List(Of SketchSegment)()
        Dim horizontalSegmentYs As New List(Of Double)()

        ' Only straight sketch line segments among the bend lines are considered; other segment
        ' types and non-segment objects are skipped.
        For Each swBend As Object In swBendLinesArray
            Dim swSketchSegment As SketchSegment = TryCast(swBend, SketchSegment)
            If swSketchSegment Is Nothing Then Continue For

            Dim segmentName As String = swSketchSegment.GetName()
            Dim segmentType As swSketchSegmentType_e = CType(swSketchSegment.GetType(), swSketchSegmentType_e)
            If segmentType <> swSketchSegmentType_e.swSketchLINE Then Continue For

            Dim swSketchLine As SketchLine = TryCast(swSketchSegment, SketchLine)

            If swSketchLine Is Nothing Then Continue For

            Dim swCurve As Curve = TryCast(swSketchSegment.GetCurve(), Curve)
            If swCurve Is Nothing Then Continue For

            Dim startParam As Double
            Dim endParam As Double
            Dim closed As Boolean
            Dim periodic As Boolean
            swCurve.GetEndParams(startParam, endParam, closed, periodic)

            ' End points come from evaluating the curve at its end parameters. Only x, y and z are
            ' passed to CreatePoint, and the points are then projected with the same model-to-view
            ' transform used for the extremes.
            Dim startPtModel() As Double = swCurve.Evaluate2(startParam, 0)
            Dim endPtModel() As Double = swCurve.Evaluate2(endParam, 0)
            Dim startPtCoords() As Double = swMathUtils.CreatePoint(New Double() {startPtModel(0), startPtModel(1), startPtModel(2)}).MultiplyTransform(swViewTransform).ArrayData
            Dim endPtCoords() As Double = swMathUtils.CreatePoint(New Double() {endPtModel(0), endPtModel(1), endPtModel(2)}).MultiplyTransform(swViewTransform).ArrayData

            Dim sheetDeltaX As Double = Math.Abs(endPtCoords(0) - startPtCoords(0))
            Dim sheetDeltaY As Double = Math.Abs(endPtCoords(1) - startPtCoords(1))


            Dim isHorizontalSheet As Boolean = False
            Dim isVerticalSheet As Boolean = False

            ' Orientation uses the sheet coordinates of the end points with a 1e-6 tolerance, so only
            ' exactly axis-aligned bends qualify and slanted ones are ignored.
            If sheetDeltaX < 1e-06 And sheetDeltaY > 1e-06 Then
                isVerticalSheet = True
            ElseIf sheetDeltaY < 1e-06 And sheetDeltaX > 1e-06 Then
                isHorizontalSheet = True
            End If


            ' Use the sheet orientation for the actual dimension type
            Dim isHorizontalDrawing As Boolean = isHorizontalSheet
            Dim isVerticalDrawing As Boolean = isVerticalSheet

            ' Each bend is keyed by its mid coordinate on the sheet: X for vertical bends and Y
            ' for horizontal ones. Bends within 1e-7 of one already kept are dropped, so collinear
            ' bend lines are dimensioned only once.
            If isVerticalDrawing Then
                Dim currentV As Double = (startPtCoords(0) + endPtCoords(0)) / 2
                If Not HasCloseReference(verticalReferences, currentV, 0.0000001) Then
                    verticalReferences.Add(currentV)
                    verticalSegments.Add(swSketchSegment)
                    verticalSegmentXs.Add(currentV)
                End If
            ElseIf isHorizontalDrawing Then
                Dim currentH As Double = (startPtCoords(1) + endPtCoords(1)) / 2
                If Not HasCloseReference(horizontalReferences, currentH, 0.0000001) Then
                    horizontalReferences.Add(currentH)
                    horizontalSegments.Add(swSketchSegment)
                    horizontalSegmentYs.Add(currentH)
                End If
            End If
        Next


        outHorizontalDimsPlacedOnRight = True
        Dim configuredStep As Double = 0.007
        ' Without maxDimX the horizontal step stays 7 mm. With it, the room between the first
        ' dimension line and maxDimX is shared among the horizontal bends. For example, 0.26 to
        ' 0.28 with four bends gives 0.005. If maxDimX is left of the start, the room and the step
        ' are 0.
        If Not Double.IsNaN(maxDimX) AndAlso horizontalSegments.Count > 0 Then
            Dim availableShift As Double = Math.Max(0.0, maxDimX - verticalDimLocX)
            Dim spacingCount As Integer = horizontalSegments.Count
            Dim maxStepByArea As Double = availableShift / spacingCount
            configuredStep = Math.Min(0.007, maxStepByArea)
        End If
        outHorizontalDimSpacingStep = configuredStep

        ' The list indexes line up with verticalSegmentXs, because both lists are appended
        ' together for each kept bend.
        For index As Integer = 0 To verticalSegments.Count - 1
            Dim bendSegment As SketchSegment = verticalSegments(index)

            swModel.ClearSelection2(True)
            ' The return value of Select4 is not checked; only a failed selection of the reference
            ' edge stops a dimension from being added.
            bendSegment.Select4(True, swSelData)


            If SelectDrawingEntity(edgeLeft, True, swSelData) Then
                ' Each successful dimension is placed 7 mm lower than the previous one. For
                ' example, with the outline bottom at 0.05 the first goes at 0.04 and the second
                ' at 0.033. A failed selection does not advance the counter, so there are no gaps.
                Dim maxLeftPointY As Double = horizontalDimLocY - (verticalDimCounter * 0.007)
                Dim viewCenterX As Double = (outline(0) + outline(2)) / 2

                Dim swDim As DisplayDimension = swModel.AddHorizontalDimension2(viewCenterX, maxLeftPointY, 0)
                If swDim IsNot Nothing AndAlso index < verticalSegmentXs.Count Then
                    Dim swAnnotation As Annotation = swDim.GetAnnotation()
                    If swAnnotation IsNot Nothing Then
                        Dim dimPosition As Object = swAnnotation.GetPosition()
                        ' If the dimension text lands at or within 5 mm of the view's left edge,
                        ' it is moved to the midpoint between the left edge and the bend, kept at
                        ' least 2 mm inside the outline. dimPosition is an Object, so its Length
                        ' and indexing are resolved by late binding.
                        Dim targetX As Double = (outline(0) + verticalSegmentXs(index)) / 2
                        targetX = Math.Max(outline(0) + 0.002, Math.Min(targetX, outline(2) - 0.002))
                        If dimPosition IsNot Nothing AndAlso dimPosition.Length >= 2 AndAlso dimPosition(0) < outline(0) + 0.005 Then
                            swAnnotation.SetPosition(targetX, maxLeftPointY, 0)
                        End If
                    End If
                End If
                verticalDimCounter += 1
                outVerticalDimCount = verticalDimCounter
            End If


        Next

        For index As Integer = 0 To horizontalSegments.Count - 1
            Dim bendSegment As SketchSegment = horizontalSegments(index)

            swModel.ClearSelection2(True)

            bendSegment.Select4(True, swSelData)
            If SelectDrawingEntity(edgeTop, True, swSelData) Then
                ' Each successful dimension moves one step further right, capped at maxDimX when
                ' given. With a zero step, or once the cap is reached, later dimensions share the
                ' same X.
                Dim horizontalDimLeftOffset As Double = verticalDimLocX + (horizontalDimCounter * configuredStep)
                If Not Double.IsNaN(maxDimX) Then
                    horizontalDimLeftOffset = Math.Min(horizontalDimLeftOffset, maxDimX)
                End If
                Dim viewCenterY As Double = (outline(1) + outline(3)) / 2
                Dim horizontalDim As DisplayDimension = swModel.AddVerticalDimension2(horizontalDimLeftOffset, viewCenterY, 0)
                If horizontalDim IsNot Nothing AndAlso index < horizontalSegmentYs.Count Then
                    Dim horizontalAnnotation As Annotation = horizontalDim.GetAnnotation()
                    If horizontalAnnotation IsNot Nothing Then
                        Dim horizontalPos As Object = horizontalAnnotation.GetPosition()
                        ' Mirrors the vertical case: text at or within 5 mm of the view's bottom
                        ' is moved to the midpoint between the bottom and the bend's Y, at least 2
                        ' mm inside the outline, keeping its computed X.
                        Dim targetY As Double = (outline(1) + horizontalSegmentYs(index)) / 2
                        targetY = Math.Max(outline(1) + 0.002, Math.Min(targetY, outline(3) - 0.002))
                        If horizontalPos IsNot Nothing AndAlso horizontalPos.Length >= 2 AndAlso horizontalPos(1) < outline(1) + 0.005 Then
                            horizontalAnnotation.SetPosition(horizontalDimLeftOffset, targetY, 0)
                        End If
                    End If
                End If
                horizontalDimCounter += 1
                outHorizontalDimCount = horizontalDimCounter
            End If


        Next


        ' Leaves nothing selected, so later selection-based calls on the model start from an empty
        ' selection.
        swModel.ClearSelection2(True)
    End Sub

    ''' <summary>
    ''' Linear scan with an inclusive tolerance; the first close value returns True, and an empty
    ''' list returns False.
    ''' </summary>
    Private Shared Function HasCloseReference(ByRef values As List(Of Double), target As Double, tolerance As Double) As Boolean
        For Each value As Double In values
            If Math.Abs(value - target) <= tolerance Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the sheet X midway between the sketch line's end points, projected through the given
    ''' transform. The 0.0 returned for missing inputs cannot be told apart from a real midpoint at
    ''' sheet X 0.
    ''' </summary>
    Private Shared Function GetSketchSegmentMidXInView(ByRef sketchLine As SketchLine, ByRef swMathUtils As MathUtility,
                                                      ByRef swModelToViewXForm As MathTransform) As Double

        If sketchLine Is Nothing OrElse swMathUtils Is Nothing OrElse swModelToViewXForm Is Nothing Then
            Return 0.0
        End If

        Dim startPoint As SketchPoint = sketchLine.GetStartPoint2()
        Dim endPoint As SketchPoint = sketchLine.GetEndPoint2()
        If startPoint Is Nothing OrElse endPoint Is Nothing Then Return 0.0

        Dim swStartPt As MathPoint = swMathUtils.CreatePoint(New Double() {startPoint.X, startPoint.Y, startPoint.Z})
        Dim swEndPt As MathPoint = swMathUtils.CreatePoint(New Double() {endPoint.X, endPoint.Y, endPoint.Z})
        If swStartPt Is Nothing OrElse swEndPt Is Nothing Then Return 0.0

        swStartPt = swStartPt.MultiplyTransform(swModelToViewXForm)
        swEndPt = swEndPt.MultiplyTransform(swModelToViewXForm)

        Dim startPtDt As Object = swStartPt.ArrayData
        Dim endPtDt As Object = swEndPt.ArrayData

        ' Calculate the midpoint of the line
        Return (startPtDt(0) + endPtDt(0)) / 2
    End Function


    Public Shared Function ComputeFitToSheetScale(views As IEnumerable(Of View), usableWidth As Double, usableHeight As Double,
                                                  Optional safetyMargin As Double = 0.01, Optional scaleStep As Double = 0.05,
                                                  Optional minX As Double = Double.NaN, Optional maxX As Double = Double.NaN,
                                                  Optional minY As Double = Double.NaN, Optional maxY As Double = Double.NaN,
                                                  Optional minGapBetweenViews As Double = 0.002) As Double

        ' Nothing entries are dropped. With no views left, or none that can be measured, the
        ' function returns 1.0 without changing any view.
        Dim safeViews As List(Of View) = views.Where(Function(v) v IsNot Nothing).ToList()
        If safeViews.Count = 0 Then Return 1.0

        If scaleStep <= 0 Then scaleStep = 0.01

        Dim naturalWidths As New List(Of Double)
        Dim naturalHeights As New List(Of Double)

        ' Dividing each outline by the view's current scale gives its size at scale 1, so views
        ' already at different scales can be compared. A non-positive scale is treated as 1.
        For Each v In safeViews
            v.UpdateViewDisplayGeometry()
            Dim outline As Double() = v.GetOutline
            If outline Is Nothing OrElse outline.Length < 4 Then Continue For

            Dim curScale As Double = v.ScaleDecimal
            If curScale <= 0 Then curScale = 1.0
            naturalWidths.Add((outline(2) - outline(0)) / curScale)
            naturalHeights.Add((outline(3) - outline(1)) / curScale)
        Next

        If naturalWidths.Count = 0 Then Return 1.0

        ' The views are sized as if they sit side by side in one row: their natural widths are
        ' summed and the tallest height is used, inside the area reduced by the margin on every
        ' side.
        Dim availableWidth As Double = usableWidth - (safetyMargin * 2)
        Dim availableHeight As Double = usableHeight - (safetyMargin * 2)
        If availableWidth <= 0 OrElse availableHeight <= 0 Then Return 1.0

        Dim totalNaturalWidth As Double = naturalWidths.Sum()
        Dim maxNaturalHeight As Double = naturalHeights.Max()

        Dim scaleX As Double = availableWidth / totalNaturalWidth
        Dim scaleY As Double = availableHeight / maxNaturalHeight
        ' Worked case: an area of 0.4 by 0.28 with a 0.01 margin leaves 0.38 by 0.26. Widths 0.5
        ' and 0.3 sum to 0.8, giving 0.475, and a tallest height of 0.4 gives 0.65. The smaller,
        ' 0.475, rounds down to 0.45 with a 0.05 step.
        Dim optimalScale As Double = Math.Min(scaleX, scaleY)

        If optimalScale <= 0 Then Return scaleStep

        Dim candidateScale As Double = Math.Floor(optimalScale / scaleStep) * scaleStep
        If candidateScale <= 0 Then candidateScale = scaleStep

        ' Each candidate is applied to every view and re-measured, because the real outlines
        ' depend on placement and scale. The first scale that keeps all views inside the bounds
        ' and apart wins. The views keep the scale last applied, including when the loop runs out
        ' and only the step value is returned.
        While candidateScale >= scaleStep
            For Each v In safeViews
                v.ScaleDecimal = candidateScale
                v.UpdateViewDisplayGeometry()
            Next

            Dim outlines As New List(Of Double())
            Dim allMeasurable As Boolean = True
            For Each v In safeViews
                Dim outline() As Double = v.GetOutline
                If outline Is Nothing OrElse outline.Length < 4 Then
                    allMeasurable = False
                    Exit For
                End If
                outlines.Add(outline)
            Next

            ' A view whose outline cannot be read rejects the candidate, even though that view was
            ' skipped when estimating the starting scale.
            If allMeasurable AndAlso IsInsideBounds(outlines, minX, maxX, minY, maxY, safetyMargin) AndAlso Not HasAnyOverlap(outlines, minGapBetweenViews) Then
                Return candidateScale
            End If

            candidateScale -= scaleStep
        End While

        Return scaleStep
    End Function

    ''' <summary>
    ''' A NaN bound turns off the test for that side. Each active bound is pulled inward by the
    ''' safety margin; for example, minX 0.01 with margin 0.01 requires the left edge to be at least
    ''' 0.02.
    ''' </summary>
    Private Shared Function IsInsideBounds(outlines As List(Of Double()), minX As Double, maxX As Double, minY As Double,
                                           maxY As Double, safetyMargin As Double) As Boolean
        For Each outline In outlines
            If Not Double.IsNaN(minX) AndAlso outline(0) < minX + safetyMargin Then Return False
            If Not Double.IsNaN(maxX) AndAlso outline(2) > maxX - safetyMargin Then Return False
            If Not Double.IsNaN(minY) AndAlso outline(1) < minY + safetyMargin Then Return False
            If Not Double.IsNaN(maxY) AndAlso outline(3) > maxY - safetyMargin Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares each unordered pair once, n(n−1)/2 tests in all, and stops at the first overlapping
    ''' pair. Fewer than two outlines never overlap.
    ''' </summary>
    Private Shared Function HasAnyOverlap(outlines As List(Of Double()), minGapBetweenViews As Double) As Boolean
        For i As Integer = 0 To outlines.Count - 2
            For j As Integer = i + 1 To outlines.Count - 1
                If RectanglesOverlap(outlines(i), outlines(j), minGapBetweenViews) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Two boxes count as apart only if one ends at least minGap before the other begins on some
    ''' axis. For example, a right edge at 0.10 and the next left edge at 0.101 with a 0.002 gap are
    ''' not separated on X, so they count as overlapping when their Y ranges also meet.
    ''' </summary>
    Private Shared Function RectanglesOverlap(a() As Double, b() As Double, minGap As Double) As Boolean
        Dim separatedOnX As Boolean = a(2) <= b(0) - minGap OrElse b(2) <= a(0) - minGap
        Dim separatedOnY As Boolean = a(3) <= b(1) - minGap OrElse b(3) <= a(1) - minGap
        Return Not separatedOnX AndAlso Not separatedOnY
    End Function

End Class
