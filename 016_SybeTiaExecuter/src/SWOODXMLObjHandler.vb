' Loads an XML file into a SWOODMat object at construction and lets the user write that object
' back out through a save dialog. The constructor stores the path and console, seeds targetObject
' with an empty SWOODMat, then calls readFile, which replaces it only when parsing succeeds. Load
' and save failures go to the console instead of being thrown.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports SybeTia.CCLib

Class SWOODXMLObjHandler
    Public Property targetObject As SWOODMat
    Private xmlFilePath As String = Nothing
    Private ConsoleView As MCEProgressConsole
    Sub New(ByVal FilePath As String, ConsoleView As MCEProgressConsole)
        ' Must be set before readFile runs, because load errors are reported through it.
        Me.ConsoleView = ConsoleView
        xmlFilePath = FilePath
        ' Acts as the fallback object when readFile fails.
        targetObject = New SWOODMat()
        readFile()
    End Sub
    Public Sub readFile()
        Try
            Dim SWMat As SWOODMat = XMLParseHelpers.ParseXML(Of SWOODMat)(File.ReadAllText(xmlFilePath))
            targetObject = SWMat
        Catch ex As Exception
            ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.FILE_LOAD_ERROR_CONSOLE_MESSAGE}  " & ex.Message, Drawing.Color.Red)
        End Try
    End Sub
    Public Sub saveFile()
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.Filter = "XML FIle (*.xml)|*.xml"
        saveFileDialog.Title = "XML File"

        ' A cancelled dialog or blank name skips saving without any console message.
        If saveFileDialog.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(saveFileDialog.FileName) Then
            Dim filePath As String = saveFileDialog.FileName
            Try
                ' Serialize targetObject to XML
                Dim settings As New XmlWriterSettings() With {
                    .Indent = True,
                    .IndentChars = "  "
                }

                ' Uses the runtime type, so a subclass assigned to targetObject is written with
                ' its own members.
                Dim serializer As New XmlSerializer(targetObject.GetType())
                Using writer As XmlWriter = XmlWriter.Create(filePath, settings)
                    serializer.Serialize(writer, targetObject)
                    writer.Close()
                End Using

                ' Success message
                ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.FILE_SAVING_SUCCESS_MESSAGE)
            Catch ex As Exception
                ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.FILE_SAVING_ERROR_MESSAGE}: {ex.Message}")
            End Try
        End If
    End Sub
End Class
