' Opens the folder that contains the active document, or the folder of its first selected
' component, through a shared helper. Execute resolves the file path and reports a never-saved
' document. Otherwise it passes the folder to the helper and catches only the helper's failures.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


<Guid("B94EC29C-08DE-4CA1-80F1-31A4F72459B6")>
Public Class OpenComponentFolder
    Implements CCLib.Interface.IMCETool

    Dim swApplication As SldWorks
    ''' <summary>
    ''' Progress console returned by GetConsoleView and reset at the start of each Execute.
    ''' </summary>
    Public Property _ConsoleView As New MCEProgressConsole(5)
    Public Overloads Property _ConfigView As New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenComponentFolder
    End Function

    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The incoming tool record's title is replaced with the localized title before the
            ' record is stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenComponentFolder.TITLE
            _ToolData = value
        End Set
    End Property

    ''' <summary>
    ''' Must be called before Execute; without it the application is Nothing and Execute reports
    ''' that no document is available.
    ''' </summary>
    Public Sub Load(SwApp As SldWorks) Implements CCLib.Interface.IMCETool.Load
        swApplication = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        Return New MCEToolConfig() With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the folder of the component selected in the active document, or of the document
    ''' itself when none is selected.
    ''' </summary>
    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        _ConsoleView.Reset()
        ' The null-conditional keeps a missing application from throwing; that case is then
        ' handled as no document.
        Dim swModel As ModelDoc2 = swApplication?.ActiveDoc
        If swModel Is Nothing Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING), Color.Red)
        Else
            Dim filePath As String = swModel.GetPathName
            ' Index 1 is the first selected object; when it is not a component, the document's own
            ' path is kept.
            Dim swComp As Component2 = CType(swModel.SelectionManager, SelectionMgr).GetSelectedObjectsComponent4(1, -1)
            If swComp IsNot Nothing Then filePath = swComp.GetPathName
            ' A never-saved document has an empty path.
            If String.IsNullOrEmpty(filePath) Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenComponentFolder.DOCUMENT_NEVER_SAVED_ERROR_CONSOLE_MESSAGE, Color.Red)
            Else
                ' TARGET_NAME in the localized text is replaced with the full file path, not the
                ' folder.
                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenComponentFolder.OPENING_THE_DOCUMENT_CONSOLE_MESSAGE, New Dictionary(Of String, String) From {{"TARGET_NAME", filePath}}))
                Try
                    ' GetDirectoryName drops the file name, so "D:\Proj\Part.sldprt" opens
                    ' "D:\Proj".
                    CGenerals.openProcessUrlOrPath(IO.Path.GetDirectoryName(filePath))
                Catch ex As Exception
                    ' Only failures while opening the folder are caught here; the earlier steps
                    ' are outside this Try.
                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
                End Try
            End If
        End If
        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' The tool has no settings, so the selected configuration is ignored.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig

    End Sub
End Class
