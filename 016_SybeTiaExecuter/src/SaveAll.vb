Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models.Locales
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports SybeTia.Packages.SW

''' <summary>
''' The fixed GUID gives this class a stable COM identity, so keep it unchanged.
''' </summary>
<Guid("3B4EA0F9-1FD8-4FE0-B0FC-3E9EC0384856")>
Public Class SaveAll
    Implements IMCETool


    ''' <summary>
    ''' A single console instance lives as long as the tool: GetConsoleView hands it out, and
    ''' Execute resets and fills it, so a view obtained earlier shows every later run.
    ''' </summary>
    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    ''' <summary>
    ''' Assigned only by Load. Execute reads it with ?., so before Load the document list is Nothing
    ''' and the run reports zero saved and zero failed.
    ''' </summary>
    Private swApplication As SldWorks

    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The title comes from the locale active when ToolData is assigned. A later locale
            ' change does not update it.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.TITLE
            _ToolData = value
        End Set
    End Property

    ''' <summary>
    ''' The settings menu gets this tool instance. GetConfigView reuses this same view and only
    ''' swaps its configuration list on each call.
    ''' </summary>
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function


    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll
    End Function
    ''' <summary>
    ''' Stays False until a configuration is applied through SetCurrentConfig.
    ''' </summary>
    Dim SHOW_ERROR As Boolean = False
    ''' <summary>
    ''' Its SHOW_ERROR default of False matches both the field's initial value and the fallback used
    ''' in SetCurrentConfig.
    ''' </summary>
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "SHOW_ERROR",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                }
            }
        }
    End Function
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        swApplication = SwApp
    End Sub
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig

        ' The configuration is kept, and SHOW_ERROR is read from it with False as the fallback, so
        ' a configuration without that property hides failure messages.
        CurrentConfig = config

        'Config File Setup
        SHOW_ERROR = CurrentConfig.GetPropertyValue("SHOW_ERROR", False) 'Just in case the global var has been wrongly modify

    End Sub

    Private CurrentConfig As MCEToolConfig

    ''' <summary>
    ''' Saves every open document and counts the saved and the failed ones. Each failure is named
    ''' only when SHOW_ERROR is on.
    ''' </summary>
    Public Sub Execute() Implements IMCETool.Execute
        ' The console is cleared first because the count-based reset below runs only when a
        ' document list exists.
        _ConsoleView.Reset()
        Dim docs As Object = swApplication?.GetDocuments
        Dim saved As Integer = 0
        Dim failed As Integer = 0
        If docs IsNot Nothing Then
            ' UBound gives the last index, so three open documents give UBound 2 and a step total
            ' of 3.
            _ConsoleView.Reset(UBound(docs) + 1)
            For Each swModel As ModelDoc2 In docs
                ' The title fills the TARGET_NAME placeholder in the locale message templates.
                Dim vars As New Dictionary(Of String, String) From {{"TARGET_NAME", swModel.GetTitle}}
                Dim errors, warnings As Integer
                Dim ok As Boolean
                Try
                    ' The save is silent, and any exception counts as a failed save, so one bad
                    ' document does not stop the loop. The error and warning codes are not read
                    ' afterwards.
                    ok = swModel.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent, errors, warnings)
                Catch ex As Exception
                    ok = False
                End Try
                If ok Then
                    saved += 1
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.SAVE_SUCCESS_CONSOLE_MESSAGE, vars), Color.Gray)
                Else
                    failed += 1
                    ' The failure is counted even when its message is hidden, so the final totals
                    ' still include it.
                    If SHOW_ERROR Then _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.SAVE_ERROR_CONSOLE_MESSAGE, vars), Color.Red)
                End If
                ' A step is added for every document, saved or not, so progress reaches the total
                ' set above.
                _ConsoleView.AddStep()
            Next
        End If
        ' Both totals are printed even when no documents were open.
        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.SAVED_DOCUMENTS_COUNT_MESSAGE} {saved}")
        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.SAVED_ERROR_DOCUMENTS_COUNT_MESSAGE} {failed}")
        ' With no documents or no failures, failed is 0 and the green no-errors message is shown.
        If failed > 0 Then
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.SOME_DOCUMENTS_FAILED_WHEN_SAVING, Color.Red)
        Else
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAll.NO_ERRORS_FOUND_WHEN_SAVING, Color.Green)
        End If
        ' Finish ends the run only after the summary lines are written.
        _ConsoleView.Finish()
    End Sub
End Class
