' Removes display states from every part reached through the active assembly's component tree,
' saving each part as it goes. Execute checks that an assembly is active, sizes the progress bar
' from the component count, logs the active configuration and hands the root component to
' TraverseComponent. It then rebuilds the assembly once. TraverseComponent recurses depth first
' and changes only children whose loaded model is a part, so neither the assembly nor subassembly
' documents are modified. The tool has no settings: its default configuration carries only a name,
' and SetCurrentConfig ignores its argument.
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.Locales
Imports SybeTia.CCLib.Models.Locales.SECTIONS.TOOLS
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<System.Runtime.InteropServices.Guid("26CD9FA7-4E42-40DF-8F50-9D95D8449FCB")>
Public Class DeleteDisplayStatesAssembly
    Implements IMCETool

    Dim swApp As SldWorks
    Public _ConsoleView As New MCEProgressConsole(5)
    Dim _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Set(value As Tool)
            ' Any incoming title is overwritten with the localized one before the tool data is
            ' stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStatesAssembly.TITLE
            _ToolData = value
        End Set
        Get
            Return _ToolData
        End Get
    End Property
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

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


    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function
    Public Sub Execute() Implements IMCETool.Execute
        Dim Doc = SWFunctions.ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocASSEMBLY)
        Dim swAsmDoc As AssemblyDoc = Doc
        _ConsoleView.Reset(10)

        ' Either condition ends the run with an error message, and Finish is called before Exit
        ' Sub so the console is still completed.
        If Doc Is Nothing OrElse Doc.GetType <> swDocumentTypes_e.swDocASSEMBLY Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocASSEMBLY}), Color.Red)
            _ConsoleView.Finish()
            Exit Sub
        End If

        ' The progress total is taken from the component count, replacing the 10 set above.
        _ConsoleView.Reset(swAsmDoc.GetComponentCount(False))
        _ConsoleView.AddStep()

        ' feature manager
        Dim swFeatMgr As FeatureManager = Doc.FeatureManager

        ' root component
        Dim swRootComp As Component2

        ' configuration
        Dim swConf As Configuration

        swConf = Doc.GetActiveConfiguration
        ' The root component stands for the assembly itself, and its children are the top-level
        ' components.
        swRootComp = swConf.GetRootComponent3(True)

        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStatesAssembly.DOCUMENT_ACTIVE_CONFIGURATION_MESSAGE}: '{swConf.Name}'")

        TraverseComponent(swRootComp, 1)

        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_CONSOLE_MESSAGE, Color.Blue)
        _ConsoleView.AddStep()

        Doc.EditRebuild3()

        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_FINISHED_CONSOLE_MESSAGE, Color.Blue)

        _ConsoleView.Finish()


    End Sub

    Sub TraverseComponent(swComp As Component2, nLevel As Long)
        Dim swChildComp As Component2
        Dim vChildComp As Object
        Dim swModel As ModelDoc2
        Dim swPart As PartDoc
        Dim sPadStr As String
        Dim i As Long

        For i = 0 To nLevel - 1
            sPadStr = sPadStr & "  "
        Next i

        ' Only children are processed, so the component passed in, including the root, is never
        ' cleaned itself.
        vChildComp = swComp.GetChildren

        If Not vChildComp Is Nothing Then
            For i = 0 To UBound(vChildComp)
                swChildComp = vChildComp(i)
                swModel = swChildComp.GetModelDoc2
                If Not swModel Is Nothing Then
                    Dim Vars As New Dictionary(Of String, String) From {{"TARGET_NAME", swModel.GetPathName}}
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, Vars), Color.Gray)
                    ' Only parts are changed; subassemblies are just descended into through the
                    ' recursive call below.
                    If swModel.GetType = swDocumentTypes_e.swDocPART Then
                        swPart = swModel
                        If Not swPart Is Nothing Then
                            swPart.RemoveAllDisplayStates()
                            ' Each part is saved silently right after its display states are
                            ' removed, while the assembly itself is only rebuilt. A part used by
                            ' several instances is processed and saved once per instance.
                            swModel.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent, 0, 0)
                        End If
                    End If
                End If
                ' The recursion runs for every child, including those without a loaded model.
                TraverseComponent(swChildComp, nLevel + 1)
            Next i
        End If


    End Sub

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub

    ''' <summary>
    ''' Has no body; no setting affects this tool.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStatesAssembly
    End Function
End Class
