' Connects a save-as-with-indexing view to the tool host and keeps its settings in step with the
' selected configuration. The configuration holds a character for assemblies, a character for
' parts and a target folder. SetCurrentConfig reads these and pushes them into the main view.
' Execute only asks that view to save, and it reports any exception on the progress console that
' the view also writes to. Load passes the SolidWorks application to the view when one is given.
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models.Locales
Imports SybeTia.Packages
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices



<Guid("78719915-BDEC-4C7D-AFC0-BF7E3917482F")>
Class SaveAsIndexing
    Implements IMCETool

    Private swApplication As SldWorks
    Private swModel As ModelDoc2
    Dim PART_CHAR As String
    Dim ASSEMBLY_CHAR As String

    Dim SELECTED_FOLDER_PATH As String

    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    ''' <summary>
    ''' The main view receives the same console instance, so its messages appear in this tool's
    ''' progress output.
    ''' </summary>
    Public Property _MainView As SaveAsIndexingMenu = New SaveAsIndexingMenu(_ConsoleView)

    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function


    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing.TITLE
            _ToolData = value
        End Set
    End Property

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function
    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveAsIndexing
    End Function
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        ' Defaults are "S" for assemblies, "C" for parts and an empty folder path.
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "ASSEMBLY_CHAR_TYPE",
                    .Type = MCPropertyType_e.Text,
                    .Value = "S"
                },
                New MCProperty With {
                    .Name = "PART_CHAR_TYPE",
                    .Type = MCPropertyType_e.Text,
                    .Value = "C"
                },
                New MCProperty With {
                    .Name = "SELECTED_FOLDER_PATH",
                    .Type = MCPropertyType_e.FolderPath,
                    .Value = ""
                }
            }
        }
    End Function
    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()

        Try
            ' Any exception from the view's save is logged in red instead of escaping, and Finish
            ' runs in both cases.
            _MainView.Save()
        Catch ex As Exception
            _ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

        _ConsoleView.Finish()
    End Sub

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function



    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' CChar keeps only the first character of the setting, e.g. "SX" is stored as "S".
        PART_CHAR = CChar(CurrentConfig.GetPropertyValue("PART_CHAR_TYPE", False))
        ASSEMBLY_CHAR = CChar(CurrentConfig.GetPropertyValue("ASSEMBLY_CHAR_TYPE", False))
        SELECTED_FOLDER_PATH = CurrentConfig.GetPropertyValue("SELECTED_FOLDER_PATH", False)

        ' The view is updated only after all three fields are read, so it receives the values of
        ' the same configuration.
        _MainView.CFG_SELECTED_FOLDER_PATH_CHANGE(SELECTED_FOLDER_PATH)
        _MainView.CFG_PART_CHAR_CHANGE(PART_CHAR)
        _MainView.CFG_ASSEMBLY_CHAR_CHANGE(ASSEMBLY_CHAR)

    End Sub

    Private CurrentConfig As MCEToolConfig

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        swApplication = SwApp
        ' View initialization is skipped when no application is passed, while the field still
        ' records the value.
        If SwApp IsNot Nothing Then
            _MainView.InitLoad(SwApp)
        End If

    End Sub
End Class
