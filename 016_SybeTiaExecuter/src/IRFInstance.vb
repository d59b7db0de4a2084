Imports Newtonsoft.Json

Public Class IRFInstance
    Private _outputFolder As String
    ''' <summary>
    ''' Shared across every IRFInstance.
    ''' </summary>
    Public Shared Property _ConsoleView As MCEProgressConsole
    Const TagsFileName As String = "mce_ife_tags.json"


    ''' <summary>
    ''' Gets or sets the file path where copied files are stored.
    ''' </summary>
    Public Property OutputFolder As String
        Get
            Return _outputFolder
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                Throw New ArgumentException("OutputFolder cannot be empty.")
            End If

            ' Optional: Check if the directory exists, if not, create it.
            If Not System.IO.Directory.Exists(value) Then
                System.IO.Directory.CreateDirectory(value)
            End If

            ' Stores the absolute path, so later folder lookups do not depend on the process's
            ' current directory.
            _outputFolder = System.IO.Path.GetFullPath(value)
        End Set
    End Property

    Sub New(folderPath As String)
        OutputFolder = folderPath
    End Sub

    ''' <summary>
    ''' Returns a list of all .reg files in the current OutputFolder.
    ''' </summary>
    Public Function ListRegFiles() As List(Of String)
        If String.IsNullOrEmpty(OutputFolder) Then
            Throw New InvalidOperationException("OutputFolder is not set.")
        End If

        ' Returns full paths of all .reg files found in the OutputFolder directory.
        Return System.IO.Directory.GetFiles(OutputFolder, "*.reg", System.IO.SearchOption.TopDirectoryOnly).ToList()
    End Function

    Public Function ReadRegs() As List(Of IRFTarget)
        Dim RegList As New List(Of IRFTarget)

        ' Cache the result of ListRegFiles to avoid multiple string list calls if needed
        For Each r In ListRegFiles()

            ' Attempt to read metadata for this file
            Dim meta As IRFTarget = Nothing
            meta = IRFRegMetadata.ReadMetadata(r)

            ' Create the IRFTarget object
            Dim newReg As New IRFTarget() With {
            .IsChecked = False,
            .FilePath = r,
            .LinkedTags = If(meta IsNot Nothing, meta.LinkedTags, New List(Of Guid))
        }

            ' If metadata was missing or corrupt, silently write the default metadata to repair it
            If meta Is Nothing Then
                ' Listing files therefore writes to them when metadata is missing or unreadable.
                IRFRegMetadata.WriteMetadata(r, newReg)
            End If

            ' Add the result to the final list
            RegList.Add(newReg)
        Next

        Return RegList
    End Function




    Private Function GetTagsFilePath() As String
        Return IO.Path.Combine(OutputFolder, TagsFileName)
    End Function

    Public Function ReadTags() As List(Of IRFTag)
        Dim tagsFilePath As String = GetTagsFilePath()
        If Not IO.File.Exists(tagsFilePath) Then
            Return New List(Of IRFTag)()
        End If

        Dim tempCopy As String = IO.Path.GetTempFileName()
        IO.File.Copy(tagsFilePath, tempCopy, True)

        Dim json As String = IO.File.ReadAllText(tempCopy)
        ' The copy is deleted before parsing, so bad JSON leaves no temp file behind.
        IO.File.Delete(tempCopy)

        Try
            ' Newtonsoft returns Nothing for empty or "null" content, so callers can receive
            ' Nothing, not an empty list.
            Return JsonConvert.DeserializeObject(Of List(Of IRFTag))(json)
        Catch ex As Exception
            Throw New IO.InvalidDataException("Tags file is corrupted or invalid JSON.", ex)
        End Try
    End Function


    Public Sub SaveTags(tags As List(Of IRFTag))
        Try
            Dim tagsFilePath As String = GetTagsFilePath()
            ' The temporary file lies beside the tags file, so that it can replace it on any volume.
            Dim tempFile As String = tagsFilePath & ".tmp"
            Dim json As String = JsonConvert.SerializeObject(tags)


            ' A .tmp left by an earlier failed save is overwritten here.
            System.IO.File.WriteAllText(tempFile, json)

            If System.IO.File.Exists(tagsFilePath) Then
                ' Passing Nothing keeps no backup of the previous tags file.
                System.IO.File.Replace(tempFile, tagsFilePath, Nothing)
            Else
                System.IO.File.Move(tempFile, tagsFilePath)
            End If

            ' Sets Hidden as the only attribute, clearing any others such as ReadOnly.
            System.IO.File.SetAttributes(tagsFilePath, System.IO.FileAttributes.Hidden)
        Catch ex As Exception
            ' _ConsoleView is shared by all instances; the failure is shown there when it is set.
            _ConsoleView?.AddMessage(ex.Message, System.Drawing.Color.Red)
        End Try
    End Sub

End Class
