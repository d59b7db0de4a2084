' Splits a multibody part into one configuration per solid body, where each configuration keeps
' only its own body. Execute first walks the bodies. For each one it creates a uniquely named
' configuration and a Delete Body feature, and records both names in two lists filled in the same
' order. A second pass shows each new configuration in turn. In that configuration only, it
' suppresses the Delete Body feature at the matching list index and unsuppresses all the others.
' The originally active configuration is then reactivated, and progress and errors are written to
' the shared progress console.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
<Guid("A4BC4CEE-9E65-4C86-B906-90CB0E2D2E86")>
Public Class OneBodyPerConfig
    Implements CCLib.Interface.IMCETool


    Dim swApplication As SldWorks
    ''' <summary>
    ''' Progress console shared by Execute and GetConsoleView; Execute resets it at the start and
    ''' resizes it once the body count is known.
    ''' </summary>
    Public Property _ConsoleView As New MCEProgressConsole(5)

    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The incoming tool record's title is replaced with the localized title before the
            ' record is stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.TITLE
            _ToolData = value
        End Set
    End Property

    Public Overloads Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function
    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        'code inserita per generare un body separato per ogni config attiva
        Dim newCFGnames As New List(Of String)
        Dim newFEAturesnames As New List(Of String)

        _ConsoleView.Reset()
        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
        ' The Else branch below treats Nothing here as "not a part document" and reports that the
        ' tool only works on parts.
        Dim oModel = ModelDoc_getDoc(swApplication, swDocumentTypes_e.swDocPART)
        Try
            If oModel IsNot Nothing Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)

                ' Captured before any configuration is added, so it can be reactivated at the end.
                Dim oldActiveCfg As String = oModel.ConfigurationManager.ActiveConfiguration.Name
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.DETECTED_ACTIVE_CONFIGURATION_NAME_CONSOLE_MESSAGE}: {oldActiveCfg}")


                Dim swPart As PartDoc = oModel

                ' Asks for all body types with the second argument False, so hidden bodies are
                ' included; the result is a COM array indexed from 0, or Nothing when the part has
                ' no bodies.
                Dim vBodies As Object = swPart.GetBodies2(CInt(swBodyType_e.swAllBodies), False)


                Dim swBody As Body2
                Dim CFGname As String
                Dim swNewCfg As Configuration
                Dim swFeat As Feature

                If vBodies Is Nothing Then
                    _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.NO_DETECTED_BODIES_ERROR_CONSOLE_MESSAGE, Color.Red)
                Else
                    ' The step total is sized from the body count: 3 bodies give (3+1)*(3+2) = 20.
                    _ConsoleView.Reset((UBound(vBodies) + 1) * (UBound(vBodies) + 2))

                    For bodyIndex As Integer = 0 To UBound(vBodies)
                        swBody = vBodies(bodyIndex)
                        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.ADDING_CONFIGURATION_TO_BODY_CONSOLE_MESSAGE}: {swBody.Name}")
                        CFGname = swBody.Name
                        ' '@' and '/' are stripped from the body name before it becomes a
                        ' configuration name, so "Cut/1" becomes "Cut1".
                        CFGname = CFGname.Replace("@", "")
                        CFGname = CFGname.Replace("/", "")
                        ' A configuration with this name may already exist, so a numbered suffix
                        ' is added until the name is free.
                        Dim baseCfgName As String = CFGname
                        Dim cfgSuffix As Integer = 1
                        Do While oModel.GetConfigurationByName(CFGname) IsNot Nothing
                            cfgSuffix += 1
                            ' Example: if "Boss1" and "Boss1_2" already exist, the loop moves past
                            ' "Boss1_2" and settles on "Boss1_3". Configurations created earlier
                            ' in this loop are checked too, so every entry of newCFGnames is
                            ' distinct, and the IndexOf pairing below relies on that.
                            CFGname = baseCfgName & "_" & cfgSuffix
                        Loop
                        swNewCfg = oModel.AddConfiguration3(CFGname, Nothing, Nothing, 0)
                        ' The configuration's own Name is recorded; its position in this list
                        ' matches the position of the Delete Body feature added in the same
                        ' iteration.
                        newCFGnames.Add(swNewCfg.Name)

                        ' Append is False, so the selection holds only this body when the Delete
                        ' Body feature is inserted next.
                        oModel.Extension.SelectByID2(swBody.Name, "SOLIDBODY", 0, 0, 0, False, 0, Nothing, 0)
                        ' Creates a feature that deletes the currently selected body; suppressing
                        ' it later brings that body back in a given configuration.
                        swFeat = oModel.FeatureManager.InsertDeleteBody

                        newFEAturesnames.Add(swFeat.Name)
                        _ConsoleView.AddStep()
                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.ADDING_CONFIGURATION_TO_BODY_SUCCESS_CONSOLE_MESSAGE)

                    Next

                    Dim shownCfgName As String
                    Dim featname As String
                    For Each shownCfgName In newCFGnames
                        ' The configuration must be shown first, because the suppression calls
                        ' below apply to this configuration only.
                        oModel.ShowConfiguration2(shownCfgName)
                        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.SUPRESSING_UNWANTED_BODIES_TO_CONFIGURATION_CONSOLE_MESSAGE}: {shownCfgName}")

                        For Each featname In newFEAturesnames
                            swFeat = swPart.FeatureByName(featname)
                            ' Configuration i pairs with feature i because both were added in the
                            ' same body iteration. Example with bodies A and B: in configuration
                            ' A, the feature deleting A is suppressed so A is kept, while the
                            ' feature deleting B stays active so B is removed.
                            If newCFGnames.IndexOf(shownCfgName) = newFEAturesnames.IndexOf(featname) Then
                                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.SUPRESSING_THE_BODY_CONSOLE_MESSAGE} {featname}")

                                swFeat.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing)
                            Else
                                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.UNSPRESSING_THE_BODY_CONSOLE_MESSAGE}  {featname}")

                                ' Every non-matching Delete Body feature stays active, so each
                                ' configuration ends with just its own body.
                                swFeat.SetSuppression2(swFeatureSuppressionAction_e.swUnSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing)
                            End If
                            _ConsoleView.AddStep()
                        Next featname

                    Next
                    _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig.ACTIVATING_THE_ORIGINAL_CONFIGURATION_CONSOLE_MESSAGE)

                    ' Restores the configuration that was active before Execute ran.
                    oModel.ShowConfiguration2(oldActiveCfg)
                End If

            Else
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART), Color.Red)

            End If
        Catch ex As Exception
            ' An exception from any COM call ends the run with a red message; configurations and
            ' features created before it stay in the model.
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)

        End Try
        _ConsoleView.Finish()

    End Sub
    ''' <summary>
    ''' Must be called before Execute, which looks up the document through this stored application.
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
    ''' The tool has no settings, so the selected configuration is ignored.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig

    End Sub
    Public Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.OneBodyPerConfig
    End Function
End Class
