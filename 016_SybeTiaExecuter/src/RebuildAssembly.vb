' Tool with no settings and no main view: its default configuration carries only a name,
' SetCurrentConfig ignores what it receives, and Load just stores the SolidWorks application for
' later use.
Imports SybeTia.CCLib.[Interface]
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models

Imports SolidWorks.Interop.sldworks

Imports System.Runtime.InteropServices


<Guid("4BB13FB6-0BB2-4C44-8D0D-9E56C22757EE")>
Partial Public Class RebuildAssembly
    Implements IMCETool
    ''' <summary>
    ''' Kept from Load for Execute.
    ''' </summary>
    Private currentSwApp As SldWorks


    Public WithEvents _ConsoleView As New MCEProgressConsole(5)


    Private _ToolData As CLib.Models.Tool

    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' Whatever title the caller supplies is replaced by the localized title before
            ' storing.
            value.Title = CType(LocalesManager.CurrentLocale.SECTIONS.TOOLS.RebuildAssembly, CLib.Models.Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Property _ConfigView As New toolSettingsMenu(Me)


    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function


    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.RebuildAssembly
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        ' The configuration has a name but no properties, so the settings menu has nothing to
        ' edit.
        Return New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
    End Function

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.currentSwApp = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        ' Returns Nothing, so the tool offers no main view to its host.
        Return Nothing
    End Function


    ''' <summary>
    ''' Left empty because the tool reads no configuration values.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig

    End Sub
End Class
