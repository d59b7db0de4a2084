' Exposes the profile view generator through the IMCETool interface. Callers pass in the
' SolidWorks application with Load, supply a configuration through SetCurrentConfig and then
' trigger Execute. Execute requires an active drawing and hands all the work to
' PVGSFunctions.ProcessSelectedDrawingView with its own console. It always finishes that console,
' whether the run ends normally, early or by an exception.
Imports System.Runtime.InteropServices
Imports SybeTia.Decoder.Models.SW
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Fixed COM identity of the tool class.
''' </summary>
<Guid("C0DAFDD9-1916-4213-996D-9BAC910EF099")> _
Friend Class ProfileViewsGenerator
    Implements CCLib.Interface.IMCETool
    Private Property _currentConfig As CCLib.Models.MCEToolConfig
    Private Property _toolData As CLib.Models.Tool
    Private Property ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Private Property ConfigView As New toolSettingsMenu(Me)
    Private Property SwApp As SldWorks

    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Get
            Return _toolData
        End Get
        Set(value As CLib.Models.Tool)
            ' Any title supplied with the tool data is replaced by the localized title.
            value.Title = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator.TITLE
            _toolData = value
        End Set
    End Property
    Public Sub Load(SwApp As SldWorks) Implements CCLib.Interface.IMCETool.Load
        Me.SwApp = SwApp
    End Sub

    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        ConsoleView.Reset()
        Try
            Dim swDrawDoc As ModelDoc2 = SWFunctions.ModelDoc_getDoc(SwApp, swDocumentTypes_e.swDocDRAWING)
            If swDrawDoc Is Nothing Then
                ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocDRAWING), Color.Red)
                ' Jumping to finish_tool skips the processing but still finishes the console.
                GoTo finish_tool
            End If
            PVGSFunctions.ProcessSelectedDrawingView(SwApp, swDrawDoc, ConsoleView)
        Catch ex As Exception
            ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
finish_tool:
        ConsoleView.Finish()
    End Sub

    Public Sub SetCurrentConfig(config As CCLib.Models.MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig
        Me._currentConfig = config
        ' The integer setting is divided by 1000 into a Shared field of PVGSheetView, so the
        ' default 5 becomes 0.005; the new value applies to every sheet view created afterwards.
        PVGSheetView.ADDED_MARGIN_PADDING = CInt(_currentConfig.GetPropertyValue("ADDED_MARGIN_PADDING", False)) / 1000#
    End Sub

    Public Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ProfileViewsGenerator
    End Function

    Public Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return ConsoleView
    End Function

    ''' <summary>
    ''' The default configuration holds one integer property, ADDED_MARGIN_PADDING = 5, which is the
    ''' value SetCurrentConfig reads.
    ''' </summary>
    Public Function GetDefaultConfig() As CCLib.Models.MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        Return New CCLib.Models.MCEToolConfig() With {
            .Name = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of CCLib.Models.MCProperty) From {
                New CCLib.Models.MCProperty With {
                    .Name = "ADDED_MARGIN_PADDING",
                    .Value = 5,
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber
                }
            }
        }
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return Nothing
    End Function
    Public Function GetConfigView(configs As List(Of CCLib.Models.MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        ConfigView.SetCfgs(configs)
        Return ConfigView
    End Function
End Class
