' Describes a registry file and the tag Guids linked to it. Only LinkedTags and DisplayText reach
' the JSON; the path, file name and check state stay runtime-only.
Imports System.IO
Imports Newtonsoft.Json

Public Class IRFTarget
    <JsonIgnore>
    Private Property _filePath As String = String.Empty

    <JsonIgnore>
    Public Property IsChecked As Boolean = False

    <JsonIgnore>
    Public Property FileName As String = String.Empty

    <JsonIgnore>
    Public Property FilePath As String
        Get
            Return _filePath
        End Get
        Set(value As String)
            _filePath = value
            ' Keeps FileName in step with the path, so C:\x\Fix.reg yields Fix.
            FileName = Path.GetFileNameWithoutExtension(_filePath)
        End Set
    End Property

    Public Property LinkedTags As List(Of Guid) = New List(Of Guid)

    Public ReadOnly Property DisplayText As String
        Get
            Return $"{FileName}"
        End Get
    End Property
End Class
