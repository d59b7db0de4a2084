''' <summary>
''' Holds one named component of a table row, with instance, configuration and SolidWorks component.
''' </summary>
Public Class BBGTableRowComponent
    Public Property Name As String = String.Empty
    Public Property TrimmedName As String = String.Empty
    Public Property Instance As Integer = 1
    Public Property Configuration As String = String.Empty
    Public Property SwComp As SolidWorks.Interop.sldworks.Component2 = Nothing
End Class
