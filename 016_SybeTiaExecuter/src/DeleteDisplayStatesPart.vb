' Removes every display state from the active part and rebuilds it. Execute fetches the part
' through SWFunctions.ModelDoc_getDoc, reports an error when that returns Nothing, and otherwise
' runs the removal and the rebuild with a console message around each step. The default
' configuration has no properties, and SetCurrentConfig only stores what it is given.
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.Locales
Imports SybeTia.CCLib.Models.Locales.SECTIONS.TOOLS
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<System.Runtime.InteropServices.Guid("74043EB8-BD60-43EB-A9C6-50469F43F4A0")>
Public Class DeleteDisplayStatesPart

    Implements IMCETool

    Dim swApp As SldWorks

    Public Property _ConsoleView As New MCEProgressConsole(5)
    Public Property CurrentConfig As MCEToolConfig
    Dim _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Set(value As Tool)
            ' Any incoming title is overwritten with the localized one before the tool data is
            ' stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStatesPart.TITLE
            _ToolData = value
        End Set
        Get
            Return _ToolData
        End Get
    End Property

    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)

        Return _ConfigView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }

    End Function


    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        Dim swPart As PartDoc
        Dim Doc = SWFunctions.ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocPART)

        _ConsoleView.Reset()

        ' Only a Nothing result counts as an error; the part type is passed to ModelDoc_getDoc and
        ' not checked again here.
        If Doc Is Nothing Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocPART}), Color.Red)
        Else
            swPart = Doc
            ' remove all display states
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStatesPart.REMOVING_DISPLAY_STATES_MESSAGE)
            swPart.RemoveAllDisplayStates()

            ' rebuild model
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_CONSOLE_MESSAGE)
            ' No save follows the rebuild, unlike DeleteDisplayStatesAssembly, which saves each
            ' part it changes.
            swPart.EditRebuild3()
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_FINISHED_CONSOLE_MESSAGE)
        End If
        ' Runs on both branches, so the error path also completes the console.
        _ConsoleView.Finish()
    End Sub

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStatesPart
    End Function
End Class
