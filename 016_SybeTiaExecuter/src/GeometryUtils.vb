''' <summary>
''' Extension helpers that order lists of MCVector points. SortByAngle orders points by their Atan2
''' angle around a center, ascending by default, or by the negated angle when clockwise is set. For
''' example, with center (0,0), point (1,0) at 0 comes before (0,1) at π/2. SortViewUsableInfoList
''' sorts by ascending X, by descending Y, or by X then descending Y, depending on the ignore flags.
''' It returns the input list itself when the list is Nothing, has fewer than two points, or both
''' flags are set.
''' </summary>
Public Module GeometryUtils
    ' Extension method para ordenar por ángulo
    <Runtime.CompilerServices.Extension()>
    Public Function SortByAngle(points As List(Of CLib.Models.MCVector), center As CLib.Models.MCVector, Optional clockwise As Boolean = False) As List(Of CLib.Models.MCVector)
        Dim pc = center
        Return If(clockwise,
                  points.OrderBy(Function(p) -Math.Atan2(p.Y - pc.Y, p.X - pc.X)).ToList,
                  points.OrderBy(Function(p) Math.Atan2(p.Y - pc.Y, p.X - pc.X)).ToList)

    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function SortViewUsableInfoList(points As List(Of CLib.Models.MCVector), Optional ignoreXAxis As Boolean = False, Optional ignoreYAxis As Boolean = False) As List(Of CLib.Models.MCVector)
        If points Is Nothing OrElse points.Count < 2 Then Return points

        If (ignoreXAxis AndAlso Not ignoreYAxis) Then
            Return points.OrderBy(Function(p) p.X).ToList
        ElseIf (ignoreYAxis AndAlso Not ignoreXAxis) Then
            Return points.OrderByDescending(Function(p) p.Y).ToList
        ElseIf Not (ignoreYAxis AndAlso ignoreXAxis) Then
            Return points.OrderBy(Function(p) p.X).ThenByDescending(Function(p) p.Y).ToList
        End If

        Return points
    End Function

End Module
