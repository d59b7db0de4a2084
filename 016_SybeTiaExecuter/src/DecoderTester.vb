' Implements a SolidWorks tool that shows a preview tree of the active document in a user control.
' The console and the main view are created once per tool instance, and the view is given the
' console so both write to the same place. Execute resets the console, asks the view to rebuild
' from the active document, and finishes the console. The stored configuration carries only a
' name.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports SybeTia.Decoder
Imports SybeTia.Decoder.Helper
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' The GuidAttribute fixes the type's GUID across builds.
''' </summary>
<Guid("5B9DCBAA-4ECB-4DF7-A946-3CFE203809E7")>
Friend Class DecoderTester
    Implements CCLib.Interface.IMCETool

    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Property swApp As SldWorks
    Public Property currentConfig As CCLib.Models.MCEToolConfig

    Public Property _ConsoleView As New MCEProgressConsole(5)

    ''' <summary>
    ''' Property initializers run in declaration order, so _ConsoleView already exists here; placing
    ''' this line above it would pass Nothing.
    ''' </summary>
    Public Property _MainView As New ucDecoderTester(_ConsoleView)

    Private _ToolData As Tool

    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return Me._ToolData
        End Get
        Set(value As Tool)
            ' The Tool object passed in is changed: its Title is replaced with the localized one.
            value.Title = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester.TITLE
            Me._ToolData = value
        End Set
    End Property

    Public Sub Load(SwApp As SldWorks) Implements CCLib.Interface.IMCETool.Load
        Me.swApp = SwApp
    End Sub

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        Me.currentConfig = config
    End Sub

    Public Overloads Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester
    End Function

    Public Overloads Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetDefaultConfig() As CCLib.Models.MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New CCLib.Models.MCEToolConfig With {
            .Name = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return _MainView
    End Function

    ''' <summary>
    ''' Builds the preview tree of the active document, with its selected sheet or cut-list.
    ''' </summary>
    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        ' The null-conditional access means that when Load has not run, swModel is Nothing and an
        ' error message is shown instead of an exception.
        Dim swModel As ModelDoc2 = swApp?.ActiveDoc
        If swModel Is Nothing Then
            ' The message names parts, assemblies and drawings as the accepted types, and any of
            ' them goes on to Rebuild.
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING), Color.Red)
        Else
            _MainView.Rebuild(swApp, swModel)
        End If
        ' Finish runs on both paths.
        _ConsoleView.Finish()
    End Sub

End Class
