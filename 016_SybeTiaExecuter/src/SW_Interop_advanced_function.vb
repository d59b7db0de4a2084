' Two SolidWorks export tools, SaveSTL and SaveXT, write the active part or assembly to a file,
' and a small class pairs a title with a custom-property type. Each tool expects the host to call
' Load with the SolidWorks application, then SetCurrentConfig, and then Execute. Execute checks
' the active document, resolves the output path and calls SaveAs, reporting each stage to its
' progress console. OUTPUT_FILE_PATH is the state shared between SetCurrentConfig and Execute: a
' configured path is reused on every run, while a path picked in a dialog lasts only one run.
' SaveAs receives no format argument, so the file written follows from the chosen path.
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Linq
Imports SybeTia.CCLib.Helpers

''' <summary>
''' The fixed Guid gives this tool a stable COM identity; SaveXT carries a different one.
''' </summary>
<Guid("596DC10E-8882-4716-8D73-CE4F018CD296")>
Friend Class SaveSTL
    Implements IMCETool

    ''' <summary>
    ''' The settings menu receives Me so it can call back into this tool. Extension here only shapes
    ''' the save dialog filter, not the default configuration.
    ''' </summary>
    Public Sub New()
        Me._ConfigView = New toolSettingsMenu(Me)
        Me.Extension = ".STL"
        Me._ConsoleView = New MCEProgressConsole(5)
    End Sub


    Public Property _ConfigView As toolSettingsMenu

    ''' <summary>
    ''' Each call hands the given configurations to the one menu built in the constructor, so every
    ''' caller gets the same view object.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        Me._ConfigView.SetCfgs(cfgs)
        Return Me._ConfigView
    End Function

    Public Property _ConsoleView As MCEProgressConsole

    Private _ToolData As Tool
    ''' <summary>
    ''' The setter overwrites the incoming Tool's Title with the localized SaveSTL title, so any
    ''' title set by the caller is lost; a Nothing value throws on that assignment.
    ''' </summary>
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return Me._ToolData
        End Get
        Set(value As Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTL.TITLE
            Me._ToolData = value
        End Set
    End Property

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTL
    End Function

    ''' <summary>
    ''' The default holds one property, OUTPUT_FILE_PATH, which is empty and limited to the .stl
    ''' extension. With this default, Execute always falls back to the save dialog.
    ''' </summary>
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "OUTPUT_FILE_PATH",
                    .Type = [Const].MCPropertyType_e.SaveFilePath,
                    .Dependencies = {".stl"}.ToList,
                    .DependencyLogic = [Const].MCPropertyDependencyLogic_e.FilePathAllowedExtension,
                    .Value = ""
                }
            }
        }
    End Function


    Private CurrentConfig As MCEToolConfig
    ''' <summary>
    ''' Holds either the path from SetCurrentConfig or, for a single run, the path picked in the
    ''' dialog.
    ''' </summary>
    Private OUTPUT_FILE_PATH As String
    Dim Extension As String

    ''' <summary>
    ''' Every path through this method starts with Reset and ends at the finish label with Finish,
    ''' including the early GoTo and caught exceptions, so the console is always closed once per
    ''' run.
    ''' </summary>
    Public Sub Execute() Implements IMCETool.Execute
        Me._ConsoleView.Reset()
        Try
            Dim SwDoc As ModelDoc2 = swApplication.ActiveDoc
            Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)

            ' OrElse stops at Nothing before GetType is read. The non-short-circuit And is safe
            ' because both sides only read GetType. Example: a drawing is neither assembly nor
            ' part, so both Not terms are True and the run ends with the red message.
            If SwDoc Is Nothing OrElse ((Not (SwDoc.GetType() = swDocumentTypes_e.swDocASSEMBLY)) And (Not (SwDoc.GetType() = swDocumentTypes_e.swDocPART))) Then
                Me._ConsoleView.AddMessage(
            ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(
            {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Color.Red)
                ' Jumps past the rest of the Try straight to Finish; no export is attempted.
                GoTo finish
            Else
                Dim currentName As String = SwDoc.GetPathName()
                ' A document that was never saved has an empty path name, so there is no directory
                ' to seed the dialog with and the run only reports it.
                If currentName <> "" Then

                    Me._ConsoleView.AddStep()
                    Dim fileInfo As New FileInfo(currentName)

                    Dim operationCanceled As Boolean = False
                    Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTL.VERIFYING_FILE_LOCATION_TITLE)
                    Me._ConsoleView.AddStep()
                    Dim isTemporaryValue As Boolean = False
                    ' A null, empty or all-space path such as "   " counts as not configured and
                    ' triggers the dialog; isTemporaryValue marks the picked path for clearing
                    ' afterwards.
                    If String.IsNullOrEmpty(OUTPUT_FILE_PATH) OrElse String.IsNullOrWhiteSpace(OUTPUT_FILE_PATH) Then
                        isTemporaryValue = True
                        ' With Extension ".STL" and a localized file title T, the filter becomes "
                        ' .STL T (*.STL)|*.STL": the text before the bar is shown, and the part
                        ' after it filters the files.
                        Dim sfd = New SaveFileDialog With {.InitialDirectory = fileInfo.DirectoryName,
                            .Filter = " " & Extension & $" {LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_TITLE} (*" & Extension & ")|*" & Extension & ""}

                        If sfd.ShowDialog() = DialogResult.OK Then
                            OUTPUT_FILE_PATH = sfd.FileName
                        Else
                            ' OUTPUT_FILE_PATH stays empty here, so a cancelled run leaves no path
                            ' behind for the next run.
                            operationCanceled = True
                        End If

                    End If

                    If Not operationCanceled Then

                        Me._ConsoleView.AddStep()
                        ' TARGET_NAME is the placeholder that InjectPropertyValues fills with the
                        ' output path in the progress message.
                        Dim props As New Dictionary(Of String, String) From {
                            {"TARGET_NAME", OUTPUT_FILE_PATH}
                        }
                        Me._ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, props))

                        Dim saveErrors As Integer = 0
                        Dim saveWarnings As Integer = 0
                        Try
                            ' saveErrors and saveWarnings are filled by reference. The silent
                            ' option keeps SolidWorks from raising prompts during the export. A
                            ' False result is reported with both codes, and a True result adds no
                            ' message before Finish.
                            If Not SwDoc.Extension.SaveAs(OUTPUT_FILE_PATH, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, Nothing, saveErrors, saveWarnings) Then
                                Me._ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError($"SaveAs returned errors {saveErrors}, warnings {saveWarnings}"), Color.Red)
                            End If
                        Finally
                            ' A path picked in the dialog is cleared after the export, so the next
                            ' run asks again. A path that came from the configuration is kept. If
                            ' SaveAs throws, the picked path is still cleared.
                            If isTemporaryValue Then OUTPUT_FILE_PATH = String.Empty
                        End Try

                    Else
                        Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTL.OPERATION_CANCELED_TITLE, Color.Red)

                    End If

                Else
                    Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTL.PROJECT_WAS_NEVER_SAVED_TITLE, Color.Red)

                End If
            End If
        Catch ex As Exception
            ' Any exception, including one from SaveAs after the Finally has run, ends up here as
            ' a red message, and execution still reaches Finish.
            Me._ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
finish:
        Me._ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Only Load sets this field. If Execute runs before Load, reading ActiveDoc throws and the
    ''' Catch reports it.
    ''' </summary>
    Private swApplication As SldWorks
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApplication = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    ''' <summary>
    ''' The tool offers only a settings view and a console view, so there is no main view to return.
    ''' </summary>
    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces the stored path with the configuration's value on every call, so a path picked
    ''' during an earlier run never outlives it. A Nothing config throws here.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        OUTPUT_FILE_PATH = CStr(CurrentConfig.GetPropertyValue("OUTPUT_FILE_PATH", False))
    End Sub
End Class


''' <summary>
''' Same flow as SaveSTL, but with the .X_T dialog filter, a default limited to .x_t, and the SaveXT
''' localized texts.
''' </summary>
<Guid("0DB4F2BF-76F5-4661-B610-E6A42B2C86DD")>
Friend Class SaveXT
    Implements IMCETool

    Public Sub New()
        Me._ConfigView = New toolSettingsMenu(Me)
        ' Only the dialog filter uses this value; it yields " .X_T T (*.X_T)|*.X_T" for a file
        ' title T.
        Me.Extension = ".X_T"
        Me._ConsoleView = New MCEProgressConsole(5)
    End Sub


    Public Property _ConfigView As toolSettingsMenu

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        Me._ConfigView.SetCfgs(cfgs)
        Return Me._ConfigView
    End Function

    Public Property _ConsoleView As MCEProgressConsole

    Private _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return Me._ToolData
        End Get
        Set(value As Tool)
            ' As in SaveSTL, any title the caller set is replaced by the localized SaveXT title.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveXT.TITLE
            Me._ToolData = value
        End Set
    End Property

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveXT
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "OUTPUT_FILE_PATH",
                    .Type = [Const].MCPropertyType_e.SaveFilePath,
                    .Dependencies = {".x_t"}.ToList,
                    .DependencyLogic = [Const].MCPropertyDependencyLogic_e.FilePathAllowedExtension,
                    .Value = ""
                }
            }
        }
    End Function


    Private CurrentConfig As MCEToolConfig
    Private OUTPUT_FILE_PATH As String
    Dim Extension As String

    Public Sub Execute() Implements IMCETool.Execute
        Me._ConsoleView.Reset()
        Try

            Dim SwDoc As ModelDoc2 = swApplication.ActiveDoc
            Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)

            ' OrElse guards against Nothing before GetType is read; anything other than a part or
            ' an assembly is refused.
            If SwDoc Is Nothing OrElse ((Not (SwDoc.GetType() = swDocumentTypes_e.swDocASSEMBLY)) And (Not (SwDoc.GetType() = swDocumentTypes_e.swDocPART))) Then
                Me._ConsoleView.AddMessage(
            ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(
            {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Color.Red)
                GoTo finish
            Else
                Dim currentName As String = SwDoc.GetPathName()
                ' An unsaved document has an empty path, so the run stops with the never-saved
                ' message.
                If currentName <> "" Then

                    Me._ConsoleView.AddStep()
                    Dim fileInfo As New FileInfo(currentName)

                    Dim operationCanceled As Boolean = False
                    Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveXT.VERIFYING_FILE_LOCATION_TITLE)
                    Me._ConsoleView.AddStep()
                    Dim isTemporaryValue As Boolean = False
                    ' A missing or all-space configured path makes this run ask for a file and
                    ' mark it temporary.
                    If String.IsNullOrEmpty(OUTPUT_FILE_PATH) OrElse String.IsNullOrWhiteSpace(OUTPUT_FILE_PATH) Then
                        isTemporaryValue = True
                        Dim sfd = New SaveFileDialog With {.InitialDirectory = fileInfo.DirectoryName,
                            .Filter = " " & Extension & $" {LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_TITLE} (*" & Extension & ")|*" & Extension & ""}

                        If sfd.ShowDialog() = DialogResult.OK Then
                            OUTPUT_FILE_PATH = sfd.FileName
                        Else
                            operationCanceled = True
                        End If

                    End If

                    If Not operationCanceled Then

                        Me._ConsoleView.AddStep()
                        Dim props As New Dictionary(Of String, String) From {
                            {"TARGET_NAME", OUTPUT_FILE_PATH}
                        }
                        Me._ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, props))

                        Dim saveErrors As Integer = 0
                        Dim saveWarnings As Integer = 0
                        Try
                            ' The extension of the chosen path is the only thing that tells SaveAs
                            ' which kind of file to write.
                            If Not SwDoc.Extension.SaveAs(OUTPUT_FILE_PATH, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, Nothing, saveErrors, saveWarnings) Then
                                Me._ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError($"SaveAs returned errors {saveErrors}, warnings {saveWarnings}"), Color.Red)
                            End If
                        Finally
                            ' Mirrors the cleanup in SaveSTL: only a dialog-chosen path is
                            ' dropped.
                            If isTemporaryValue Then OUTPUT_FILE_PATH = String.Empty
                        End Try

                    Else
                        Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveXT.OPERATION_CANCELED_TITLE, Color.Red)

                    End If

                Else
                    Me._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveXT.PROJECT_WAS_NEVER_SAVED_TITLE, Color.Red)

                End If
            End If
        Catch ex As Exception
            Me._ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
finish:
        Me._ConsoleView.Finish()
    End Sub

    Private swApplication As SldWorks
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApplication = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' The configured value replaces whatever Execute left in the field; an empty value makes
        ' the next run open the dialog.
        OUTPUT_FILE_PATH = CStr(CurrentConfig.GetPropertyValue("OUTPUT_FILE_PATH", False))
    End Sub
End Class

''' <summary>
''' Pairs a display title with a SolidWorks custom-property type.
''' </summary>
Public Class CustomInfoObjType
    Public Property Title As String
    Public Property Value As swCustomInfoType_e

    ''' <summary>
    ''' Returning Title means any string conversion, such as a list control showing its items,
    ''' displays the title rather than the class name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Title
    End Function
End Class
