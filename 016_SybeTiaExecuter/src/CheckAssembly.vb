' Runs a body check on the active part or assembly and reports it through the tool host's IMCETool
' contract. Load stores the SolidWorks application object. Execute uses that object to read the
' active document, checks the document type and passes it to the UserControlCheckAssembly grid.
' The Get methods return views this class created once and keeps between runs. Load must run
' before Execute. Progress and errors go to one MCEProgressConsole, which Execute resets at the
' start of each run and finishes even after an exception.
Imports System.Collections.Generic
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SybeTia.CCLib

<Guid("3AE7A475-BB8C-42BB-AB36-EB4AEC144B5D")>
Public Class CheckAssembly
    Implements IMCETool

    Public Property MainView As UserControlCheckAssembly = New UserControlCheckAssembly
    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Private swApp As SolidWorks.Interop.sldworks.SldWorks


    ''' <summary>
    ''' The setter replaces the incoming Title with the localized tool title before storing the
    ''' Tool, so any title set by the caller is lost.
    ''' </summary>
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.CheckAssembly.TITLE
            _ToolData = value
        End Set
    End Property
    Private _ToolData As Tool
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    ''' <summary>
    ''' Passes the configuration list to the one settings menu this tool created and returns that
    ''' same instance on every call.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
        Try
            ' With no open document ActiveDoc yields Nothing, so the GetType call below throws and
            ' the catch reports it as a generic exception message.
            Dim SWDoc As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.ActiveDoc
            ' Only part and assembly documents pass this test; drawings and any other type get the
            ' shared not-available message and the check does not start.
            If SWDoc.GetType() <> SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY AndAlso SWDoc.GetType() <> SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART, SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY))
            Else
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
                _ConsoleView.AddStep()
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.CheckAssembly.STARTING_CHECK_CONSOLE_MESSAGE)
                MainView.Start(swApp, SWDoc)
            End If
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message))
        End Try
        _ConsoleView.Finish()
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return MainView
    End Function

    Public Sub Load(SwApp As SolidWorks.Interop.sldworks.SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub

    ''' <summary>
    ''' The body is empty, so the chosen configuration has no effect on Execute.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.CheckAssembly
    End Function
End Class
