''' <summary>
''' Bundles a SolidWorks Component2 with two strings and a list of integer face IDs.
''' </summary>
Public Class EFaceComponentTarget
    Public Property SWComponent As SolidWorks.Interop.sldworks.Component2
    Public Property ComponentPath As String
    Public Property ComponentConfiguration As String
    Public Property FaceIds As Generic.List(Of Integer)
    Public Sub New()
        ' Starting empty lets callers add IDs without a null check, though the public setter can
        ' still replace it.
        FaceIds = New Generic.List(Of Integer)
    End Sub
End Class
