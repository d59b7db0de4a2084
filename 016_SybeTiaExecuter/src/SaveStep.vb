' Exports the active part or assembly to a STEP file, using a chosen AP format and extension.
' GetDefaultConfig describes the settings and SetCurrentConfig copies them into fields. Execute
' reads those fields, so configuration and Load must come first. Execute checks the document type
' and that the document has been saved, then takes the output path from the configuration or from
' a save dialog. It switches the application's STEP AP preference to the chosen format around a
' SaveAs call and writes the previous value back afterwards, with messages and progress going to
' the shared console view.
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models.Locales.SECTIONS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Runtime.InteropServices.Guid("FE8DF96C-AA01-49C8-B602-9D70A3048702")>
Class SaveSTEP : Implements IMCETool

    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)

    Dim swApp As SldWorks

    Dim CurrentConfig As MCEToolConfig
    ''' <summary>
    ''' AP number from the chosen option (214 or 203 in the default configuration), written into the
    ''' swStepAP user preference during export.
    ''' </summary>
    Dim SAVE_FORMAT As Integer
    ''' <summary>
    ''' Extension with a leading dot, used only to build the save dialog filter.
    ''' </summary>
    Dim FILE_EXTENSION As String
    ''' <summary>
    ''' Fixed path from the configuration; when it is blank, Execute fills it from a dialog and
    ''' empties it again after the export.
    ''' </summary>
    Dim OUTPUT_FILE_PATH As String
    Private _ToolData As SybeTia.CLib.Models.Tool
    Public Property ToolData As SybeTia.CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As SybeTia.CLib.Models.Tool)
            ' The incoming tool's title is replaced with the localized title before the tool is
            ' stored.
            value.Title = CType(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTEP, SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTEP
    End Function

    ''' <summary>
    ''' Three settings: the AP format option defaults to AP214, the extension option defaults to
    ''' STEP, and the output path starts empty and accepts only .step and .stp.
    ''' </summary>
    Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "SAVE_FORMAT",
                    .Type = MCPropertyType_e.Option,
                    .Options = New List(Of MCProperty) From {
                        New MCProperty With {.Name = "SAVE_FORMAT_AP214_OPT", .Type = MCPropertyType_e.IntNumber, .Value = 214},
                        New MCProperty With {.Name = "SAVE_FORMAT_AP203_OPT", .Type = MCPropertyType_e.IntNumber, .Value = 203}
                    },
                    .Value = .Options.Where(Function(ByVal prop) prop.Name = "SAVE_FORMAT_AP214_OPT").First
                },
                New MCProperty With {
                    .Name = "FILE_EXTENSION",
                    .Type = MCPropertyType_e.Option,
                    .Options = New List(Of MCProperty) From {
                        New MCProperty With {.Name = "FILE_EXTENSION_STP_OPT", .Type = MCPropertyType_e.TEXT, .Value = "STP"},
                        New MCProperty With {.Name = "FILE_EXTENSION_STEP_OPT", .Type = MCPropertyType_e.TEXT, .Value = "STEP"}
                    },
                    .Value = .Options.Where(Function(ByVal prop) prop.Name = "FILE_EXTENSION_STEP_OPT").First
                },
                 New MCProperty With {
                    .Name = "OUTPUT_FILE_PATH",
                    .Type = MCPropertyType_e.SaveFilePath,
                    .Dependencies = {".step", ".stp"}.ToList,
                    .DependencyLogic = MCPropertyDependencyLogic_e.FilePathAllowedExtension,
                    .Value = ""
                }
            }
        }


    End Function


    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config

        SAVE_FORMAT = CurrentConfig.GetPropertyValue("SAVE_FORMAT", True)
        ' The dot is prepended here, so "STEP" becomes ".STEP" and the dialog filter in Execute
        ' can use it directly.
        FILE_EXTENSION = $".{CStr(CurrentConfig.GetPropertyValue("FILE_EXTENSION", True))}"
        OUTPUT_FILE_PATH = CStr(CurrentConfig.GetPropertyValue("OUTPUT_FILE_PATH", False))
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        Try
            Dim swdoc As ModelDoc2 = swApp.ActiveDoc
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
            ' Document types 1 and 2 are part and assembly in swDocumentTypes_e, matching the
            ' message. Any other type, or no open document, ends the run with that message.
            If swdoc Is Nothing OrElse (Not swdoc.GetType() = 2 And Not swdoc.GetType() = 1) Then
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Color.Red)
            Else
                Dim filePath As String = swdoc.GetPathName
                ' A document that was never saved has no path, so there is no folder to open the
                ' dialog in, and the export is refused.
                If filePath <> "" Then
                    _ConsoleView.AddStep()
                    Dim fileInfo As New IO.FileInfo(filePath)
                    Dim directoryPath As String = fileInfo.DirectoryName

                    Dim ExportConfirmation As Boolean = False


                    _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTEP.VERIFYING_FILE_LOCATION_TITLE)
                    _ConsoleView.AddStep()
                    Dim FileOptionFlag As Boolean = False
                    ' IsNullOrWhiteSpace already covers the null and empty cases, so a blank path
                    ' sends the user to the dialog.
                    If String.IsNullOrEmpty(OUTPUT_FILE_PATH) OrElse String.IsNullOrWhiteSpace(OUTPUT_FILE_PATH) Then
                        FileOptionFlag = True

                        Dim saveFileDialog As New SaveFileDialog
                        saveFileDialog.InitialDirectory = directoryPath
                        saveFileDialog.Filter = " " & FILE_EXTENSION & " AP" & SAVE_FORMAT & $" {LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_TITLE} (*" & FILE_EXTENSION & ")|*" & FILE_EXTENSION & ""
                        If saveFileDialog.ShowDialog() = DialogResult.OK Then
                            OUTPUT_FILE_PATH = saveFileDialog.FileName
                        Else
                            ' Despite its name, True here means the user cancelled the dialog, and
                            ' the export is skipped.
                            ExportConfirmation = True
                        End If
                    End If

                    If Not ExportConfirmation Then
                        _ConsoleView.AddStep()
                        Dim CustomPropertiesDict = New Dictionary(Of String, String) From {{"TARGET_NAME", OUTPUT_FILE_PATH}}
                        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, CustomPropertiesDict))
                        ' The current preference is read first so it can be written back after the
                        ' export attempt.
                        Dim OriginalConfiguration As Integer = swApp.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP)
                        If swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP, SAVE_FORMAT) Then
                            Dim saveErrors, saveWarnings As Integer
                            ' SaveAs chooses the output format from the extension of
                            ' OUTPUT_FILE_PATH, and the STEP export uses the swStepAP value just
                            ' set. A False result or any nonzero error code is reported with the
                            ' swFileSaveError_e name of that code.
                            If Not swdoc.Extension.SaveAs(OUTPUT_FILE_PATH, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, Nothing, saveErrors, saveWarnings) OrElse saveErrors <> 0 Then
                                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(CType(saveErrors, swFileSaveError_e).ToString()), Color.Red)
                            End If
                        Else
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTEP.SETTING_SELECTED_FORMAT_ERROR_CONSOLE_MESSAGE, Color.Red)
                        End If
                        ' This runs even when setting the preference failed, writing back the
                        ' value read before the change.
                        swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP, OriginalConfiguration)
                        If FileOptionFlag Then
                            ' A path chosen in the dialog is not kept, so the next run asks for a
                            ' path again.
                            OUTPUT_FILE_PATH = String.Empty
                        End If
                    Else
                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTEP.OPERATION_CANCELED_TITLE, Color.Red)
                    End If
                Else
                    _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTEP.PROJECT_WAS_NEVER_SAVED_TITLE, Color.Red)
                End If
            End If
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()
    End Sub
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function
End Class
