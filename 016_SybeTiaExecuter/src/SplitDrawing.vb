' Splits the open drawing into one file per sheet. For each sheet, the drawing file is copied into
' an output folder, the copy is opened silently, every other sheet is deleted, and the copy is
' saved and closed. Progress and errors go to a progress console. The host calls Load to supply
' the SolidWorks application and SetCurrentConfig to fill OUTPUT_FOLDER before Execute runs. If
' the folder is blank, Execute asks for one with a folder dialog.
Imports System.IO
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("6411B2DB-DF79-4F85-9227-0E7001CA50B7")>
Public Class SplitDrawing
    Implements IMCETool

    ''' <summary>
    ''' Built with a reference to this tool; GetConfigView hands it the configuration list before
    ''' returning it.
    ''' </summary>
    Public Property _ConfigView As New toolSettingsMenu(Me)

    ''' <summary>
    ''' Assigned only by Load, so Load must run before Execute.
    ''' </summary>
    Private swApp As SldWorks
    Private CurrentConfig As MCEToolConfig
    ''' <summary>
    ''' Set by SetCurrentConfig, but Execute can replace it with the dialog's choice and append a
    ''' backslash. Either change stays in the field for later runs until a configuration is set
    ''' again.
    ''' </summary>
    Private OUTPUT_FOLDER As String

    'Import the settings menu to the code
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    ' Declare the progress console screen
    Public Property _ConsoleView As New MCEProgressConsole(5)

    Private _ToolData As SybeTia.CLib.Models.Tool

    Public Property ToolData As SybeTia.CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As SybeTia.CLib.Models.Tool)
            ' Overwrites the incoming object's title with the localized one before storing it, so
            ' the caller's object is changed.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.TITLE
            _ToolData = value
        End Set
    End Property

    ' Declare the locale model to use
    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing
    End Function

    'Set Default configuration
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        ' The only default property is an empty OUTPUT_FOLDER, so the first run with the defaults
        ' opens the folder dialog.
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty() With {
                    .Name = "OUTPUT_FOLDER",
                    .Type = MCPropertyType_e.FolderPath,
                    .Value = ""
                }
                }
            }
    End Function

    'Main tool function
    Public Sub Execute() Implements IMCETool.Execute

        Dim Drw As ModelDoc2
        Dim SwDraw As DrawingDoc
        Dim DrawPath As String
        Dim NewDrawPAth As String
        Dim uniqueDraw As String
        Dim Sheets
        Dim Errors As Long
        Dim Warnings As Long

        ' Checking if a doc is open
        Drw = SWFunctions.ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocDRAWING)
        ' Clears earlier output before any check, so messages from a previous run don't mix with
        ' this one.
        _ConsoleView.Reset()
        If Drw Is Nothing Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocDRAWING), Color.Red)
            Exit Sub
        End If

        ' Despite its name, this flag is True only when the dialog is dismissed or returns a blank
        ' path. That case skips all work and reports a cancellation.
        Dim CheckFileExists As Boolean = False

        ' Set the target folder in the FolderBrowseDialog
        If String.IsNullOrEmpty(OUTPUT_FOLDER) OrElse String.IsNullOrWhiteSpace(OUTPUT_FOLDER) Then
            Dim folderBrowser As New FolderBrowserDialog()
            If folderBrowser.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(folderBrowser.SelectedPath) Then
                OUTPUT_FOLDER = folderBrowser.SelectedPath
            Else
                CheckFileExists = True
            End If
        End If

        If Not CheckFileExists Then

            'Error and sanity Checks

            If String.IsNullOrEmpty(OUTPUT_FOLDER) OrElse String.IsNullOrWhiteSpace(OUTPUT_FOLDER) Then
                _ConsoleView.AddMessage($"'{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.CONFIG_OUTPUT_FOLDER_TITLE}' {LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}", Color.Red)
                Exit Sub
            End If

            ' Ensures the folder ends with a separator so plain concatenation builds a valid path,
            ' for example "C:\Out" becomes "C:\Out\".
            If Right(OUTPUT_FOLDER, 1) <> "\" Then
                OUTPUT_FOLDER = OUTPUT_FOLDER & "\"
            End If

            If Not Directory.Exists(OUTPUT_FOLDER) Then
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.FOLDER_DOESNT_EXIST_ERROR_CONSOLE_MESSAGE}: " & vbNewLine & OUTPUT_FOLDER, Color.Red)
                Exit Sub
            End If

            Try

                ' Get Doc Info
                SwDraw = Drw
                ' The path and sheet names are read before the drawing is closed below, because
                ' both drive every copy in the loop.
                DrawPath = Drw.GetPathName

                'Get Sheets
                Sheets = SwDraw.GetSheetNames

                ' Close Original Doc
                swApp.CloseDoc(DrawPath)

                ' Create the Sheet<->newDrawing
                _ConsoleView.Reset(UBound(Sheets) + 1)

                ' The progress total is reset to the sheet count. With sheets "A", "B", "C",
                ' UBound is 2, so the loop runs for indices 0 to 2 and the total is 3.
                For i = 0 To UBound(Sheets)

                    ' The sheet to keep in this iteration's copy; every other sheet gets removed
                    ' from it.
                    uniqueDraw = Sheets(i)
                    Dim TrgtMsg As New Dictionary(Of String, String) From {
                        {"TARGET_NAME", uniqueDraw}
                    }
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, TrgtMsg))

                    ' Get base name without sheet
                    Dim pureName = Path.GetFileName(DrawPath)
                    ' A text compare with a count of -1 removes every occurrence of ".SLDDRW"
                    ' regardless of case. For example, "Frame.slddrw" becomes "Frame", so the
                    ' sheet "A" yields "C:\Out\Frame-A.SLDDRW".
                    pureName = Replace(pureName, ".SLDDRW", "", 1, -1, CompareMethod.Text)

                    ' Compose the new name preserving original name and adding sheet name
                    ' Target: OriginalBaseName + "-" + SheetName + ".SLDDRW"
                    NewDrawPAth = OUTPUT_FOLDER & pureName & "-" & uniqueDraw & ".SLDDRW"

                    '<Put the Copy in the folder>
                    System.IO.File.Copy(DrawPath, NewDrawPAth, True)
                    ' The copy overwrites any existing file of the same name. This check catches
                    ' the case where the file is still absent afterwards.
                    If Not System.IO.File.Exists(NewDrawPAth) Then
                        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.COPYING_FILE_ERROR_CONSOLE_MESSAGE}: {NewDrawPAth}")
                    Else

                        '<Open the file that I will modify>
                        '<As copy>
                        Drw = swApp.OpenDoc6(NewDrawPAth, swDocumentTypes_e.swDocDRAWING, swOpenDocOptions_e.swOpenDocOptions_Silent, "", Errors, Warnings)
                        ' If opening fails, editing is skipped and the loop moves to the next
                        ' sheet.
                        If Errors <> 0 Then
                            _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.OPENING_DRAWING_FILE_ERROR_CONSOLE_MESSAGE} : {NewDrawPAth} ({Errors})")
                        Else
                            SwDraw = Drw

                            For Each sh As String In Sheets
                                If uniqueDraw <> sh Then
                                    ' Re-activates the kept sheet on each pass, so the selection
                                    ' and deletion act only on another sheet.
                                    SwDraw.ActivateSheet(uniqueDraw)

                                    ' Select If Not shet
                                    Drw.Extension.SelectByID2(sh, "SHEET", 0, 0, 0, False, 0, Nothing, 0)

                                    ' DeleteSelect sheet
                                    Drw.DeleteSelection(True)

                                End If
                            Next
                            '<Save the file>
                            Drw.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent + swSaveAsOptions_e.swSaveAsOptions_Copy, Errors, Warnings)
                            ' Errors now holds the save result, so the success message below
                            ' depends only on the save, while the copy is closed either way.
                            If Errors <> 0 Then
                                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.SAVING_DRAWING_FILE_ERROR_CONSOLE_MESSAGE} : {NewDrawPAth} ({Errors})")
                            End If
                            swApp.CloseDoc(NewDrawPAth)

                            If Errors = 0 Then _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.CREATING_DRAWING_FILE_SUCCESS_CONSOLE_MESSAGE}: {NewDrawPAth}")
                        End If
                    End If

                    ' Every sheet ends with a finished message and one progress step, even when
                    ' its copy failed.
                    _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_FINISHED}")
                    _ConsoleView.AddStep()
                Next i

            Catch ex As Exception
                ' An exception ends the whole loop, so later sheets are left unprocessed and the
                ' original drawing stays closed.
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message))
            End Try
        Else
            ' Reached only when the folder dialog was cancelled or gave a blank path.
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SplitDrawing.OPERATION_CANCELED_ERROR_CONSOLE_MESSAGE, Color.Red)
        End If

    End Sub

    'Function to load / retrieve the SWApp class from SolidWorks
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        ' This tool has no main view, only the configuration and console views.
        Return Nothing
    End Function

    'Set the current configuration in use
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' Re-reads the folder on every configuration change, discarding any folder chosen earlier
        ' through the dialog.
        OUTPUT_FOLDER = CurrentConfig.GetPropertyValue("OUTPUT_FOLDER", False)
    End Sub
End Class
