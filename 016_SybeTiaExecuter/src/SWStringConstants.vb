''' <summary>
''' Type names that SelectByID2 takes for an object kind.
''' </summary>
Public Class SWStringConstants
    Public Class Labels
        Public Const DrawingView As String = "DRAWINGVIEW"
        Public Const DisplayDimension As String = "DIMENSION"
    End Class
End Class
