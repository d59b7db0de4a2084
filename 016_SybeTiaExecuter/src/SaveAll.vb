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


    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5) Implements IMCETool._ConsoleView
    Private swApplication As SldWorks

    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements IMCETool._ToolData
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

    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me) Implements IMCETool._ConfigView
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
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "SHOW_ERROR",
                    .Type = MCPropertyType_e.Number,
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

        CurrentConfig = config

        'Config File Setup
        SHOW_ERROR = CurrentConfig.GetPropertyValue("SHOW_ERROR", False) 'Just in case the global var has been wrongly modify

    End Sub

    Private CurrentConfig As MCEToolConfig
End Class
