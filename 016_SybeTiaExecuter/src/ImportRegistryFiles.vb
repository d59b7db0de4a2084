' Adapts a main view's import routine to the IMCETool contract: it creates a settings menu, a
' progress console and the main view, and hands each to the host through the Get...View methods.
' The host pushes the active configuration through SetCurrentConfig, which forwards the
' FILES_STORAGE_PATH folder to the main view. Execute then runs the main view's import while
' reporting progress and errors to the shared console. GetDefaultConfig creates that same
' property, pointing to a folder under the application data directory.
Imports SybeTia.CCLib
Imports SybeTia.CLib.Models
Imports System.IO

<System.Runtime.InteropServices.Guid("AF48F7C8-EE32-43DD-BEE9-D8E10F84F7ED")>
Friend Class ImportRegistryFiles
    Implements CCLib.Interface.IMCETool

    ' --- CONFIGURATION CONSTRUCT ---
    Public Property _ConfigView As New toolSettingsMenu(Me)

    ''' <summary>
    ''' Gives the configuration list to the settings menu before returning it, so the menu is
    ''' refreshed each time the host asks for it.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of CCLib.Models.MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        Me._ConfigView.SetCfgs(cfgs)

        Return _ConfigView
    End Function

    Public Property currentConfig As CCLib.Models.MCEToolConfig
    ' --- CONFIGURATION CONSTRUCT [END] ---

    ' --- CONSOLE VIEW ---
    Public Property _ConsoleView As New MCEProgressConsole(5)
    ' --- CONSOLE VIEW [END] ---

    ' --- MAIN VIEW ---
    Public Property _MainView As New ucImportRegistryFiles(_ConsoleView)
    ' --- MAIN VIEW [END] ---


    ' --- Custom Tool Feats ---
    Private _ToolData As CLib.Models.Tool

    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Set(value As CLib.Models.Tool)
            ' Overwrites the caller's Title with the localized one before storing it, so the
            ' object passed in is changed as well.
            value.Title = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.TITLE

            Me._ToolData = value
        End Set
        Get
            Return Me._ToolData
        End Get
    End Property
    ' --- Custom Tool Feats [END] ---

    Public Sub Load(SwApp As SolidWorks.Interop.sldworks.SldWorks) Implements CCLib.Interface.IMCETool.Load
        Me._MainView.Load()
    End Sub

    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute

        ' Clearing the console first keeps messages from an earlier run out of this one.
        Me._ConsoleView.Reset()

        Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE, Nothing)

        ' Any exception from the import becomes a red console message instead of propagating, so
        ' Finish below still runs.
        Try
            Me._MainView.ExecuteImport()
        Catch ex As Exception
            Me._ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

        Me._ConsoleView.Finish()
    End Sub

    Public Sub SetCurrentConfig(config As Models.MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig
        Me.currentConfig = config

        ' Reads the property under the same key that GetDefaultConfig creates, so the two names
        ' must change together.
        Me._MainView.CFG_OUTPUT_FOLDER_STORAGE_PATH_CHANGE(config.GetPropertyValue("FILES_STORAGE_PATH", False))
    End Sub

    Public Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles
    End Function

    Public Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return Me._ConsoleView
    End Function

    Public Function GetDefaultConfig() As CCLib.Models.MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        Return New CCLib.Models.MCEToolConfig() With {
           .Name = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
           .Properties = New List(Of CCLib.Models.MCProperty) From
              {
                New CCLib.Models.MCProperty() With {.Name = "FILES_STORAGE_PATH", .Type = CCLib.Const.MCPropertyType_e.FolderPath, .Value = Path.Combine(CCLib.Helpers.CGenerals.AppDataFolder, "MCE-ImportRegistryFiles")}
               }
           }
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return Me._MainView
    End Function

End Class
