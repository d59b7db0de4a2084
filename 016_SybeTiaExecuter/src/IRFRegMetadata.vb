' Keeps an IRFTarget as a single JSON comment line inside a registry-export file and reads it
' back. The line starts with a fixed prefix beginning with a semicolon, which registry files treat
' as a comment. ReadMetadata returns the object from the first prefixed line it finds.
' WriteMetadata drops every prefixed line and inserts one fresh line second in the file.
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json

Public Class IRFRegMetadata
    Public Property Tags As List(Of IRFTag) = New List(Of IRFTag)
    Private Const MetadataPrefix As String = "; SYBETIA_IRF_DATA:"

    Private Sub New()
    End Sub

    Public Shared Function ReadMetadata(filePath As String) As IRFTarget
        If Not System.IO.File.Exists(filePath) Then Return Nothing
        For Each line As String In System.IO.File.ReadLines(filePath)
            Dim trimmedLine As String = line.Trim()

            If trimmedLine.StartsWith(MetadataPrefix) Then
                Dim jsonString As String = trimmedLine.Substring(MetadataPrefix.Length).Trim()
                Try
                    Dim jsonObject As IRFTarget = JsonConvert.DeserializeObject(Of IRFTarget)(jsonString)
                    Return jsonObject

                Catch ex As Exception
                    ' A malformed first metadata line ends the search, so later prefixed lines are
                    ' never tried.
                    Return Nothing
                End Try
            End If
        Next
        Return Nothing
    End Function

    Public Shared Sub WriteMetadata(filePath As String, jsonObject As IRFTarget)
        Dim allLines As List(Of String) = If(File.Exists(filePath), File.ReadAllLines(filePath).ToList(), New List(Of String)())
        If allLines.Count = 0 Then
            allLines.Add("Windows Registry Editor Version 5.00")
            allLines.Add("")
        End If

        Dim jsonString As String = JsonConvert.SerializeObject(jsonObject, Formatting.None)
        allLines = allLines.Where(Function(l) Not l.Trim().StartsWith(MetadataPrefix)).ToList()
        ' Index 1 places the metadata directly below the header line.
        allLines.Insert(1, $"{MetadataPrefix} {jsonString}")

        File.WriteAllLines(filePath, allLines, System.Text.Encoding.Unicode)
    End Sub
End Class
