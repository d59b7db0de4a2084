' Plug-in tool behind the IMCETool interface that gives the host a console view, a main editor
' view and a settings view, with the actual work done by UserControlEditor. The host passes a
' config to SetCurrentConfig, which forwards the chosen XML file path and backup folder to the
' editor. Execute then asks the editor to save and reports progress and any exception to the
' console. GetDefaultConfig creates the two properties that SetCurrentConfig later reads by name.
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks

<Guid("C46BEA5C-8434-4B6E-92C1-3C48D3C60CE0")>
Public Class MaterialsAndEdgeBandsEditor
    Implements IMCETool

    ''' <summary>
    ''' Declared before _MainView because the editor is constructed with this console, and member
    ''' initializers run in declaration order.
    ''' </summary>
    Public Property _ConsoleView As New MCEProgressConsole(5)
    Public Property _MainView As New UserControlEditor(_ConsoleView)
    Dim CurrentConfig As MCEToolConfig
    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The setter overwrites the incoming Title with the localized tool title, changing the
            ' passed object before storing it.
            value.Title = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.TITLE
            _ToolData = value
        End Set
    End Property
    ''' <summary>
    ''' Built with a reference to this tool; GetConfigView hands it the current config list on every
    ''' request.
    ''' </summary>
    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Sub Load(swAppInstance As SldWorks) Implements IMCETool.Load

    End Sub

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_FOR_SAVING_FILE_LOCATION_CONSOLE_MESSAGE)
        ' Save errors are caught so Finish still runs and the console is closed out even when
        ' saving fails.
        Try
            _MainView.Save()
        Catch ex As Exception
            _ConsoleView.AddMessage(Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()
    End Sub

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' The property names here must match those created in GetDefaultConfig.
        _MainView.CFG_SELECTED_FILE_PATH_CHANGE(config.GetPropertyValue("SELECTED_FILE_PATH", False))
        _MainView.CFG_SELECTED_BACKUP_FOLDER_CHANGE(config.GetPropertyValue("BACKUP_FILES_FOLDER_PATH", False))
    End Sub

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        ' The default has an empty save path limited to .xml files and a backup folder that starts
        ' as the system temp directory.
        Dim config As New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
        With config
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "SELECTED_FILE_PATH",
                    .Type = MCPropertyType_e.SaveFilePath,
                    .Value = "",
                    .DependencyLogic = MCPropertyDependencyLogic_e.FilePathAllowedExtension,
                    .Dependencies = {".xml"}.ToList
                },
                New MCProperty With {
                    .Name = "BACKUP_FILES_FOLDER_PATH",
                    .Type = MCPropertyType_e.FolderPath,
                    .Value = IO.Path.GetTempPath()
                }
                                    }
        End With
        Return config
    End Function
End Class
