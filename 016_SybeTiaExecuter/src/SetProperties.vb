' Implements a SolidWorks tool that works on the active assembly and exposes its settings,
' progress console and main view to the host through IMCETool. The host passes in the SolidWorks
' application through Load and the chosen configuration through SetCurrentConfig. Load passes both
' on to the main view, but only when the active document is an assembly. Execute checks again for
' an assembly, sizes the shared progress console by component count and hands control to the main
' view. The main view and this class write to the same console instance.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.Const
Imports SybeTia.CCLib.Models.Locales.SECTIONS.TOOLS
Imports SybeTia.CLib
Imports SybeTia.CLib.Models
Imports SybeTia.CLib.Models.Const
Imports SybeTia.CLib.Models.Const.MCL.ACTION_RESULTS
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("599716ED-1E5B-4E8D-9425-B6796523B955")>
Class SetProperties
    Implements IMCETool
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Private swApplication As SldWorks
    Private CurrentConfig As MCEToolConfig
    ''' <summary>
    ''' Declared before _MainView because VB runs field initializers in declaration order, so the
    ''' console exists when it is passed to the main view's constructor.
    ''' </summary>
    Public Property _ConsoleView As New MCEProgressConsole(5)
    Public Property _MainView As New SetPropertiesMenu(_ConsoleView)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function


    Private _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Replaces any title the caller set with the localized title, and changes the passed
            ' Tool object itself.
            value.Title = DirectCast(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties, MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()

        Dim assyDoc As AssemblyDoc = SWFunctions.ModelDoc_getDoc(swApplication, swDocumentTypes_e.swDocASSEMBLY)

        If assyDoc Is Nothing Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocASSEMBLY), Color.Red)
            ' This early return skips Finish, so the console is only reset and shows the error.
            Return
        End If

        Try

            ' False counts components at every level, not just top-level ones, so nested
            ' subassembly parts also count toward the progress total.
            _ConsoleView.Reset(assyDoc.GetComponentCount(False))

            _MainView.Start()
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try


        ' Runs whether Start succeeded or threw, because the exception is caught above.
        _ConsoleView.Finish()
    End Sub

    Public Sub Load(SwApp As SolidWorks.Interop.sldworks.SldWorks) Implements IMCETool.Load
        swApplication = SwApp
        If swApplication IsNot Nothing Then
            Dim SwModel As ModelDoc2 = swApplication.ActiveDoc
            If SwModel IsNot Nothing Then
                If SwModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                    ' Passes CurrentConfig as it is now, which is Nothing unless SetCurrentConfig
                    ' ran before Load.
                    _MainView.InitLoad(swApplication, CurrentConfig)

                End If
            End If
        End If
    End Sub

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        _MainView.SetCurrentConfig(config)
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        ' The default configuration holds only an empty list of excluded folder paths.
        Dim exclusionFoldersProp As New MCProperty With {.Name = "EXCLUDED_FOLDERS", .Type = MCPropertyType_e.FolderPath, .IsList = True, .Value = New List(Of String)}
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {exclusionFoldersProp}}
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function
End Class
