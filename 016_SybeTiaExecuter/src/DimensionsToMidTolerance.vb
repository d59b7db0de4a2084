' Runs as a host-loaded tool that, on an open part, adds a uniquely named child configuration and
' shifts qualifying toleranced dimensions to the middle of their tolerance band. Execute drives
' the whole flow: it checks the document and builds the configuration. It then logs mass
' properties, passes each feature's display dimensions through ProcessDimension and then
' SetDimensionToMidTolerance, rebuilds, and logs mass properties again for comparison. The host
' reaches the tool through its IMCETool members, which hand out the settings view, the console
' view, the locale section and a default configuration with no properties. Load must run before
' Execute, because Execute reads swApp.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("CE119A6E-A491-4192-8321-7F2AFA92AC01")> Class DimensionsToMidTolerance
    Implements IMCETool

    Public Property _ConfigView As New toolSettingsMenu(Me)


    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function
    Public Property swApp As SldWorks
    Public Property currentConfig As MCEToolConfig
    Public Property _ConsoleView As New MCEProgressConsole(5)

    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Setting ToolData replaces the incoming Title with the localized tool title, so a
            ' title set by the caller is not kept.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetDimensionsToMidTolerance.TITLE
            _ToolData = value
        End Set
    End Property

    Dim _ToolData As Tool
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
        ' The tool goes on only when this result is non-null; the later reassignment from
        ' swApp.ActiveDoc means the work is done on the active document.
        Dim swModel As ModelDoc2 = SWFunctions.ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocPART)
        Try
            If Not swModel Is Nothing Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
                swModel = swApp.ActiveDoc
                Dim swConfig As Configuration = swModel.GetActiveConfiguration
                Dim swConfigMgr As ConfigurationManager = swModel.ConfigurationManager
                Const NEW_CONFIG_NAME As String = " - Mid-Tolerance"
                Dim newConfigName As String = swConfig.Name & NEW_CONFIG_NAME
                Dim cfgname As String = String.Empty
                Dim allConfigNames() As String
                allConfigNames = swModel.GetConfigurationNames
                Dim _endloop As Boolean = False
                Dim iCount As Integer = 0
                ' Tries names until one is free. If the active configuration is "Default" and
                ' "Default - Mid-Tolerance" already exists, the first pass tries that name and the
                ' second tries "Default - Mid-Tolerance2". A counter of 1 adds nothing to the
                ' name.
                Do Until _endloop
                    iCount += 1
                    cfgname = String.Format("{0}{1}", newConfigName, IIf(iCount > 1, iCount, String.Empty))
                    _endloop = Not allConfigNames.Contains(cfgname)
                Loop
                ' The new configuration is parented to the active one. The dimension changes below
                ' use swThisConfiguration, so they land in whichever configuration is active at
                ' that point.
                swConfigMgr.AddConfiguration2(cfgname, "Mid-Tolerance", "Mid-Tolerance",
                                  swConfigurationOptions2_e.swConfigOption_UseAlternateName, swConfig.Name, "Mid-Tolerance", True)

                Dim swFeature As Feature
                swFeature = swModel.FirstFeature

                Dim swDisplayDim As DisplayDimension
                Dim swDim As Dimension
                Const FEATURE_PROCESS_STEP As Integer = 2
                ' The progress range is sized from the part's feature count times
                ' FEATURE_PROCESS_STEP.
                Dim totalNumberOfSteps As Integer = swModel.GetFeatureCount * FEATURE_PROCESS_STEP
                _ConsoleView.Reset(totalNumberOfSteps)
                Dim data As New Dictionary(Of String, String) From {
                    {"TARGET_NAME", swFeature.Name}
                }

                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, data))
                _ConsoleView.AddMessage("  Nominal Tolerance:")
                ' Mass properties are logged before any dimension changes, so they can be compared
                ' with the report printed after the rebuild.
                ProcessMassProps(_ConsoleView, swApp, swModel)
                Do Until swFeature Is Nothing
                    _ConsoleView.AddStep()
                    data = New Dictionary(Of String, String) From {
                        {"TARGET_NAME", swFeature.Name}
                    }
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, data))
                    swDisplayDim = swFeature.GetFirstDisplayDimension
                    ' ProcessDimension runs before SetDimensionToMidTolerance, so the value and
                    ' tolerances it logs are still the nominal ones.
                    Do Until swDisplayDim Is Nothing
                        swDim = swDisplayDim.GetDimension
                        ProcessDimension(_ConsoleView, swApp, swModel, swDim)
                        SetDimensionToMidTolerance(_ConsoleView, swApp, swModel, swDim)
                        swDisplayDim = swFeature.GetNextDisplayDimension(swDisplayDim)
                    Loop
                    swFeature = swFeature.GetNextFeature
                Loop
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_CONSOLE_MESSAGE}")
                ' The rebuild applies the changed dimension values to the geometry before the
                ' second mass-property report reads it.
                swModel.ForceRebuild3(False)
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_FINISHED_CONSOLE_MESSAGE}")
                _ConsoleView.AddMessage("  Middle Tolerance:")
                ProcessMassProps(_ConsoleView, swApp, swModel)
                _ConsoleView.AddMessage("  -----------------------------")

            Else
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART), Color.Red)
            End If
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()
    End Sub
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        currentConfig = config
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetDimensionsToMidTolerance
    End Function
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty)}
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

End Class
