' A named tag with a random Guid, displayed as its name followed by the Guid in parentheses.
Imports Newtonsoft.Json

<Serializable>
Public Class IRFTag
    Public Property Name As String = "New Tag"
    Public Property ID As Guid = Guid.NewGuid
    Public ReadOnly Property DisplayText As String
        Get
            Dim idText As String = ID.ToString()
            Return $"{Name} ({idText})"
        End Get
    End Property
End Class
