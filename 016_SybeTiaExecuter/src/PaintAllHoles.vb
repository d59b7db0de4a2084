' Connects the hole-painting tool to the host's IMCETool contract. The host passes in the
' SolidWorks application through Load, supplies a configuration through SetCurrentConfig, and
' triggers Execute. The actual painting is delegated to UserControlPaintHoles, and
' MCEProgressConsole collects status messages. The console, main view and settings menu are each
' created once per tool instance, and every getter returns those same objects. Load must run
' before Execute, because Execute reads the active document from the stored application.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Fixed COM class identifier. Changing it makes this a different COM class for anything that looks
''' it up by this GUID.
''' </summary>
<Guid("F567988F-D900-42F1-9893-54DD8CCD5AD7")>
Public Class PaintAllHoles
    Implements [Interface].IMCETool

    ''' <summary>
    ''' Assigned only in Load; Execute dereferences it.
    ''' </summary>
    Private swApplication As SldWorks


    Public Property _ConsoleView As New MCEProgressConsole(maxVal:=5)
    ''' <summary>
    ''' The main view is constructed with the same console instance that Execute resets and writes
    ''' to.
    ''' </summary>
    Public Property _MainView As New UserControlPaintHoles(_ConsoleView)
    Dim CurrentConfig As Models.MCEToolConfig

    Public Function GetLocale() As Object Implements [Interface].IMCETool.GetLocale
        Return Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles
    End Function

    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements [Interface].IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' Mutates the incoming object, replacing whatever title it carried with the current
            ' locale's tool title.
            value.Title = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.TITLE
            _ToolData = value
        End Set
    End Property


    Public Property _ConfigView As New toolSettingsMenu(Me)
    ''' <summary>
    ''' Passes the configurations to the settings menu, which holds a reference to this tool, and
    ''' returns the same menu instance on every call.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of Models.MCEToolConfig)) As Object Implements [Interface].IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function
    Public Function GetDefaultConfig() As Models.MCEToolConfig Implements [Interface].IMCETool.GetDefaultConfig
        ' Builds a new default on each call with two properties. The first is an auto-load file
        ' path, empty by default and tied to ".json". The second is an APPLY_TYPE option with
        ' choices numbered 2 for selected and 1 for all. Its Value holds the "apply to selected"
        ' option object itself, not the number 2.
        Return New Models.MCEToolConfig With {
                                            .Name = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
                                            .Properties = New List(Of Models.MCProperty) From
                                            {
                                                New Models.MCProperty With
                                                {
                                                    .Name = "AUTO_LOAD_CONFIG_PATH",
                                                    .Type = [Const].MCPropertyType_e.OpenFilePath,
                                                    .Value = "",
                                                    .Dependencies = New List(Of String) From {".json"},
                                                    .DependencyLogic = [Const].MCPropertyDependencyLogic_e.AND
                                                },
                                                New Models.MCProperty With
                                                {
                                                    .Name = "APPLY_TYPE",
                                                    .Type = [Const].MCPropertyType_e.Option,
                                                    .Options = New List(Of Models.MCProperty) From
                                                    {
                                                        New Models.MCProperty With {.Name = "APPLY_TYPE_APPLY_TO_SELECTED", .Type = [Const].MCPropertyType_e.IntNumber, .Value = 2},
                                                        New Models.MCProperty With {.Name = "APPLY_TYPE_APPLY_TO_ALL", .Type = [Const].MCPropertyType_e.IntNumber, .Value = 1}
                                                    },
                                                    .Value = .Options.Where(
                                                        Function(prop) prop.Name = "APPLY_TYPE_APPLY_TO_SELECTED").First
                                                }
                                            }
                                        }
    End Function

    Public Sub Execute() Implements [Interface].IMCETool.Execute
        Dim swModel As ModelDoc2 = swApplication.ActiveDoc
        _ConsoleView.Reset()

        ' The literals 1 and 2 match the part and assembly types named in the error message. With
        ' no document or any other type open, Apply is skipped and only a red message is logged.
        If swModel Is Nothing OrElse (swModel.GetType <> 1 AndAlso swModel.GetType <> 2) Then
            _ConsoleView.AddMessage(Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(New swDocumentTypes_e() {swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART}), Color.Red)
        Else
            ' Exceptions from Apply become a red console message instead of reaching the host, so
            ' Finish below still runs.
            Try
                _MainView.Apply()
            Catch ex As Exception
                _ConsoleView.AddMessage(Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
            End Try
        End If


        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Must be called before Execute. It stores the application and lets the main view initialise
    ''' against it.
    ''' </summary>
    Public Sub Load(SwApp As SldWorks) Implements [Interface].IMCETool.Load
        swApplication = SwApp
        _MainView.InitLoad(swApplication)
    End Sub

    Public Function GetConsoleView() As Object Implements [Interface].IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements [Interface].IMCETool.GetMainView
        Return _MainView
    End Function

    Public Sub SetCurrentConfig(config As Models.MCEToolConfig) Implements [Interface].IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' The APPLY_TYPE value goes through CInt into ApplyType_e. A value CInt cannot convert
        ' throws, and nothing in this method catches it.
        _MainView.CFG_APPLY_TO_TYPE_CHANGE(CType(CInt(CurrentConfig.GetPropertyValue("APPLY_TYPE", True)), UserControlPaintHoles.ApplyType_e))
        ' The auto-load path is read with False and passed on as a string, so an empty path
        ' reaches the view unchanged.
        _MainView.CFG_AUTO_LOAD_CONFIG_PATH_CHANGE(CStr(CurrentConfig.GetPropertyValue("AUTO_LOAD_CONFIG_PATH", False)))
    End Sub
End Class
