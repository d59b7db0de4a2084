' Saves the active SolidWorks part or assembly under the next name in an indexed sequence of
' files. InitLoad picks the document type and working folder, asking for a folder when the
' document is unsaved, and collects the conforming file names found there;
' CFG_SELECTED_FOLDER_PATH_CHANGE rescans when the folder changes. The radio buttons choose the
' save mode, and Save takes the highest collected name, parses its letter, version and variant,
' advances them and calls SaveAs3. The prefix setters must run before InitLoad, and InitLoad
' before Save, because every step works through the form's shared fields.
Imports SybeTia.CCLib.Helpers
Imports SybeTia.Core.Constants
Imports SybeTia.Executer.CCLib.Helpers.Extensions
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Public Class SaveAsIndexingMenu
    ''' <summary>
    ''' Stays Undefined until a radio button is checked; with Undefined, saveProcess changes none of
    ''' the parsed numbers and saves under the parsed name.
    ''' </summary>
    Public Enum SaveProcessTypes_e
        Undefined = 0
        Design = 1
        DesignVariant = 2
    End Enum
    Private swApp As SldWorks
    Private swModel As ModelDoc2
    Private PART_CHAR As String
    Private ASSEMBLY_CHAR As String

    Dim docType As String
    Dim docName As String
    Dim docID As String
    Dim docVersion As Integer
    Dim docVariant As Integer
    Dim nErrors As Long
    Dim nWarnings As Long
    Dim isFileErrorDetected As Boolean
    Dim SELECTED_FOLDER_PATH As String
    Dim fileName As String
    Dim FileExtension As String
    Dim FolderPath As String
    Dim PathAux As String
    Dim result As Integer
    Dim objShell
    Dim objFolder
    ''' <summary>
    ''' Holds only the names whose folder code matches docName; files with other name lengths or a
    ''' mismatched code are left out.
    ''' </summary>
    Dim filesCollection As Collection
    Dim fileNameAUX
    Dim msgBoxResult As Integer
    Dim targetType As Integer
    Dim MIN_FOLDER_NAME_LENGTH As Integer = 3
    ''' <summary>
    ''' The console created here is replaced by the one passed to the constructor.
    ''' </summary>
    Private Property ConsoleView As New MCEProgressConsole(5)

    Dim CurrentSaveProcessType As SaveProcessTypes_e = SaveProcessTypes_e.Undefined
    Public Sub New(ConsoleView As MCEProgressConsole)

        ' This call is required by the designer.
        InitializeComponent()
        Me.ConsoleView = ConsoleView
        rbNewDesign.UseCompatibleTextRendering = False
        rbNewDesign.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.NEW_DESIGN_ACTION_TITLE
        rbNewVariant.UseCompatibleTextRendering = False
        rbNewVariant.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.NEW_VARIANT_ACTION_TITLE

    End Sub
    Public Sub Save()
        saveProcess(CurrentSaveProcessType)
    End Sub
    ''' <summary>
    ''' Reads the letter at position 5 and the digits from position 6 into the ByRef arguments, for
    ''' example "PABCB0123" on a part gives letter "B" and version 123, and "AABCC01203" on an
    ''' assembly gives letter "C", version 12 and variant 3. Arguments stay untouched when the
    ''' length or digits do not fit, and the result is True in every case.
    ''' </summary>
    Private Function convertName(inputString As String, ByRef docID As String, ByRef docVersion As Integer, ByRef docVariant As Integer) As Boolean

        If Len(inputString) = 9 Or Len(inputString) = 10 Then
            docID = Mid(inputString, 5, 1)
            If IsNumeric(Mid(inputString, 6, 4)) = True Then
                ' A 10-character name on a part still reaches the part branch, which reads four
                ' digits from position 6.
                If Len(inputString) = 10 And swModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                    targetType = swDocumentTypes_e.swDocASSEMBLY
                    docVersion = CInt(Mid(inputString, 6, 3))
                    docVariant = CInt(Mid(inputString, 9, 2))
                ElseIf swModel.GetType = swDocumentTypes_e.swDocPART Then
                    targetType = swDocumentTypes_e.swDocPART
                    docVersion = CInt(Mid(inputString, 6, 4))
                End If
            End If

        End If

        Return True
    End Function

    Function RemoveFileExtension(ByVal fileName As String) As String
        Dim extIndex As Integer
        ' Searches from the end, so "a.b.c" gives "a.b"; a name with no dot is returned unchanged.
        extIndex = InStrRev(fileName, ".", , vbBinaryCompare)
        If extIndex > 0 Then
            Return Strings.Left(fileName, extIndex - 1)
        Else
            Return fileName
        End If
    End Function
    Private Sub saveProcess(action As SaveProcessTypes_e)
        ' With no collected file the sequence continues from the document's own title.
        If filesCollection.Count = 0 Then
            fileName = RemoveFileExtension(swModel.GetTitle)
        Else
            ' The last name in order, as Dir returns them on Windows; elsewhere Dir keeps no order.
            fileName = RemoveFileExtension(filesCollection.Cast(Of String).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase).Last())
        End If
        convertName(fileName, docID, docVersion, docVariant)
        If action = SaveProcessTypes_e.Design Then
            ' At the top version the letter moves on and numbering restarts, for example part
            ' "B9999" becomes "C0001" and "Z9999" wraps to "A0001".
            If docType = PART_CHAR And docVersion = 9999 Then
                docID = IIf(docID = "Z", "A", Chr(Asc(docID) + 1))
                docVersion = 0
            ElseIf docType = ASSEMBLY_CHAR And docVersion = 999 Then
                docID = IIf(docID = "Z", "A", Chr(Asc(docID) + 1))
                docVersion = 0
            End If
            ' Every new design resets the variant, so an assembly "C012" with any variant becomes
            ' "C013" with variant "00".
            docVersion = docVersion + 1
            docVariant = 0

        ElseIf action = SaveProcessTypes_e.DesignVariant Then
            ' Parts have no variant, so this mode leaves a part's numbers as parsed.
            If docType = ASSEMBLY_CHAR Then
                ' Variant 99 wraps so the next one is 01; otherwise 03 becomes 04.
                docVariant = IIf(docVariant = 99, 0, docVariant)
                docVariant = docVariant + 1
            End If
        End If

        ' Assemblies use a three-digit version plus a two-digit variant, parts a four-digit
        ' version and no variant, which gives the 10- and 9-character names convertName expects.
        Dim docvf_s As String = IIf(docType = ASSEMBLY_CHAR, Format(docVersion, "000"), Format(docVersion, "0000"))
        Dim docvr_S As String = IIf(docType = ASSEMBLY_CHAR, Format(docVariant, "00"), "")
        If swModel.SaveAs3(FolderPath & _
                           docType & _
                           docName & _
                           docID & _
                           docvf_s & _
                           docvr_S & _
                           FileExtension, swSaveAsVersion_e.swSaveAsCurrentVersion, 0) <> 0 Then

        End If

    End Sub
    Public Sub CFG_SELECTED_FOLDER_PATH_CHANGE(NewValue As String)
        ' The rescan runs only on a real change, so setting the same folder keeps the current
        ' collection.
        If Not FolderPath = NewValue Then
            filesCollection = New Collection
            FolderPath = NewValue
            ' FolderPath ends with a separator, so this takes the last three characters of the folder
            ' name. For example, "C:\Work\XYZ\" gives "XYZ".
            docName = Mid(FolderPath, Len(FolderPath) - 3, 3)

            result = -1
            ' Uses the extension taken in InitLoad, so only files of the active document's type
            ' are listed.
            fileNameAUX = Dir(FolderPath & "*" & FileExtension, vbNormal)
            isFileErrorDetected = False

            Do While fileNameAUX <> ""
                ' A 9-character part name or 10-character assembly name plus a seven-character
                ' extension with its dot gives these lengths.
                If Len(fileNameAUX) = 16 Or Len(fileNameAUX) = 17 Then
                    If Not Mid(fileNameAUX, 2, 3) = docName Then
                        isFileErrorDetected = True
                        ' result starts at -1, so the user is asked only at the first mismatch;
                        ' after Yes, later mismatches are skipped without asking.
                        If result = -1 Then
                            result = swApp.SendMsgToUser2(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.ASKING_PERMISSION_TO_CONTINUE_DETECTED_IRREGULARITY_QUESTION, swMessageBoxIcon_e.swMbQuestion, swMessageBoxBtn_e.swMbYesNo)
                            If result = swMessageBoxResult_e.swMbHitNo Then
                                ' Answering No ends the scan, keeping only the files already
                                ' collected.
                                Exit Do
                            End If
                        End If
                    End If

                    If Not isFileErrorDetected Then
                        filesCollection.Add(fileNameAUX)
                    Else
                        ' The flag covers only the current file, so the next one is judged afresh.
                        isFileErrorDetected = False
                    End If
                End If


                ' Dir with no arguments returns the next match of the pattern given before, and ""
                ' when none remain.
                fileNameAUX = Dir()
            Loop
        End If

    End Sub
    Public Sub CFG_ASSEMBLY_CHAR_CHANGE(NewValue As String)
        ASSEMBLY_CHAR = NewValue
    End Sub
    Public Sub CFG_PART_CHAR_CHANGE(NewValue As String)
        PART_CHAR = NewValue
    End Sub
    Public Sub saveFileMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' docType copies PART_CHAR or ASSEMBLY_CHAR at this moment, so the CFG setters must have run
    ''' first.
    ''' </summary>
    Public Sub InitLoad(SwApp As SldWorks)

        Me.swApp = SwApp
        Me.swModel = SwApp.ActiveDoc
        filesCollection = New Collection

        ' Drawings and a missing document are rejected with a console message, leaving the folder
        ' and type fields unset.
        If swModel Is Nothing = True OrElse swModel.GetType = swDocumentTypes_e.swDocDRAWING Then
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY), Color.Red)
            Exit Sub
        End If

        swModel = SwApp.ActiveDoc
        If swModel.GetType = swDocumentTypes_e.swDocPART Then
            docType = PART_CHAR
            ' A part cannot take a variant, so that choice is disabled.
            Me.rbNewVariant.Enabled = False
        ElseIf swModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
            docType = ASSEMBLY_CHAR
        End If
        PathAux = swModel.GetPathName
        objShell = CreateObject("shell.application")

        Dim fBrowser As New FolderBrowserDialog
        If PathAux = "" Then
            fBrowser.Description = $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.SELECT_THE_FOLDER_TITLE} ({MIN_FOLDER_NAME_LENGTH} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.CHARACTERS_TITLE})"
            ' The dialog reopens while the chosen folder name is too short; Cancel leaves
            ' FolderPath as it was.
            Do While fBrowser.ShowDialog() = vbOK
                objFolder = New System.IO.DirectoryInfo(fBrowser.SelectedPath)

                If objFolder.Name.Length >= 3 Then
                    FolderPath = objFolder.FullName & IO.Path.DirectorySeparatorChar
                    ' This branch takes the first three letters in upper case, while the
                    ' saved-document branch takes the last three characters as they are.
                    docName = UCase(objFolder.Name.ToString.Substring(0, 3))
                    Exit Do
                Else
                    ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.THE_FOLDER_NEEDS_AT_LEAST} {MIN_FOLDER_NAME_LENGTH} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.CHARACTERS_TITLE}", Nothing)
                End If
            Loop
        Else
            ' Keeps everything after the last dot, with the dot put back.
            FileExtension = "." & Strings.Right(PathAux, Len(PathAux) - InStrRev(PathAux, ".", , vbBinaryCompare))
            ' Cuts after the last separator, so FolderPath keeps its trailing separator.
            FolderPath = Strings.Left(PathAux, InStrRev(PathAux, IO.Path.DirectorySeparatorChar, , vbBinaryCompare))
            docName = Mid(FolderPath, Len(FolderPath) - 3, 3)
            result = -1
            fileNameAUX = Dir(FolderPath & "*" & FileExtension, vbNormal)
            isFileErrorDetected = False

            Do While fileNameAUX <> ""

                If Len(fileNameAUX) = 16 Or Len(fileNameAUX) = 17 Then
                    If Not Mid(fileNameAUX, 2, 3) = docName Then
                        isFileErrorDetected = True
                        If result = -1 Then
                            result = SwApp.SendMsgToUser2(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.ASKING_PERMISSION_TO_CONTINUE_DETECTED_IRREGULARITY_QUESTION, swMessageBoxIcon_e.swMbQuestion, swMessageBoxBtn_e.swMbYesNo)
                            If result = swMessageBoxResult_e.swMbHitNo Then
                                fileNameAUX = ""
                            End If
                        End If
                    End If

                    If Not isFileErrorDetected Then
                        filesCollection.Add(fileNameAUX)
                    Else
                        isFileErrorDetected = False
                    End If
                End If
                fileNameAUX = Dir()
            Loop
        End If

    End Sub

    Private Sub rbNewDesign_CheckedChanged(sender As Object, e As EventArgs) Handles rbNewDesign.CheckedChanged
        updateNewSaveProcessType()
    End Sub

    Private Sub rbNewVariant_CheckedChanged(sender As Object, e As EventArgs) Handles rbNewVariant.CheckedChanged
        updateNewSaveProcessType()
    End Sub
    Sub updateNewSaveProcessType()
        ' Checking either radio button fires both handlers, and both read the buttons' current
        ' state, so the result is the same whichever fires last.
        CurrentSaveProcessType = IIf(rbNewDesign.Checked, SaveProcessTypes_e.Design, IIf(rbNewVariant.Checked, SaveProcessTypes_e.DesignVariant, SaveProcessTypes_e.Undefined))
    End Sub

    Private Sub FlowLayoutPanel1_Paint(sender As Object, e As PaintEventArgs) Handles FlowLayoutPanel1.Paint

    End Sub
End Class
