' Strips display states, and optionally material properties (appearances), from the active
' SolidWorks part or from every component of the active assembly. The host hands over the SldWorks
' instance through Load and copies the two Boolean flags from a saved configuration through
' SetCurrentConfig before calling Execute. Execute reports to a shared progress console and turns
' the scope flag into a configuration option once. It then sends a part straight to
' RemovePartMaterialProperties, or sends the assembly's root component into the recursive
' TraverseComponent, and rebuilds the model at the end. The nested DDSFunctions class holds the
' shared helpers, which go from a model down to its bodies, faces and features.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models.Locales
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("EC4A8BAD-7552-4537-8DF0-DA1901B57DE9")>
Public Class DeleteDisplayStates
    Implements IMCETool

    Dim _swApp As SldWorks


    ''' <summary>
    ''' One console instance serves every run. Execute resets it at the start and finishes it on
    ''' every exit path, and TraverseComponent writes into it by reference.
    ''' </summary>
    Public _ConsoleView As New MCEProgressConsole(5)
    Private _ToolData As SybeTia.CLib.Models.Tool

    ''' <summary>
    ''' These defaults match GetDefaultConfig, but SetCurrentConfig replaces both. A configuration
    ''' that lacks a property falls back to False there, even for this flag.
    ''' </summary>
    Public Property REMOVE_FROM_ALL_CONFIGURATIONS As Boolean = True
    Public Property REMOVE_MATERIALS_ENABLED As Boolean = False

    Public Property CurrentConfig As MCEToolConfig
    Public Property ToolData As SybeTia.CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As SybeTia.CLib.Models.Tool)
            ' The incoming Tool always has its Title replaced with the localized tool title before
            ' it is stored, so the value must not be Nothing.
            value.Title = CType(SybeTia.CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStates, SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    ''' <summary>
    ''' The settings view keeps a reference to this tool, and GetConfigView refreshes its
    ''' configuration list on every request.
    ''' </summary>
    Public Property _ConfigView As New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = SybeTia.CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of SybeTia.CCLib.Models.MCProperty) From
            {
                New SybeTia.CCLib.Models.MCProperty With {.Type = CCLib.Const.MCPropertyType_e.Boolean, .Name = "REMOVE_FROM_ALL_CONFIGURATIONS", .Value = True},
                New SybeTia.CCLib.Models.MCProperty With {.Type = CCLib.Const.MCPropertyType_e.Boolean, .Name = "REMOVE_MATERIALS_ENABLED", .Value = False}
            }
        }
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        ' The tool has no main view, so the host receives Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes the display states of the active part, or of every part of the active assembly,
    ''' and the appearances too when REMOVE_MATERIALS_ENABLED is on.
    ''' </summary>
    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        ' Before Load runs, _swApp is Nothing. The null-conditional access then yields Nothing,
        ' and the run ends in the unsupported-document branch below.
        Dim swModel As ModelDoc2 = _swApp?.ActiveDoc
        If swModel Is Nothing OrElse (swModel.GetType <> swDocumentTypes_e.swDocPART AndAlso swModel.GetType <> swDocumentTypes_e.swDocASSEMBLY) Then
            _ConsoleView.AddMessage(SybeTia.CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY), Color.Red)
            _ConsoleView.Finish()
            Exit Sub
        End If
        ' The scope is computed once and passed unchanged to every helper, so all removals in one
        ' run use the same configuration option.
        Dim configOpts = DDSFunctions.GetConfigurationOptions(REMOVE_FROM_ALL_CONFIGURATIONS)
        _ConsoleView.AddMessage(SybeTia.CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStates.REMOVING_DISPLAY_STATES_MESSAGE)
        Try
            If swModel.GetType = swDocumentTypes_e.swDocPART Then
                DDSFunctions.RemovePartMaterialProperties(swModel, configOpts, REMOVE_MATERIALS_ENABLED)
            Else
                ' Traversal starts at level 0 from the active configuration's root component, with
                ' a fresh path list so that deduplication covers only this run.
                DDSFunctions.TraverseComponent(swModel.GetActiveConfiguration.GetRootComponent3(True), configOpts, REMOVE_MATERIALS_ENABLED, 0, _ConsoleView, New List(Of String))
            End If
            _ConsoleView.AddMessage(SybeTia.CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_CONSOLE_MESSAGE, Color.Blue)
            ' The rebuild runs only if removal succeeded. Any exception from traversal or rebuild
            ' is reported in red, and Finish is still reached after the Try block.
            swModel.EditRebuild3()
            _ConsoleView.AddMessage(SybeTia.CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_FINISHED_CONSOLE_MESSAGE, Color.Blue)
        Catch ex As Exception
            _ConsoleView.AddMessage(SybeTia.CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()
    End Sub

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        _swApp = SwApp

    End Sub

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' The Object value from the configuration is converted with CBool, with False as the
        ' fallback when the property is absent.
        REMOVE_FROM_ALL_CONFIGURATIONS = CBool(config.GetPropertyValue("REMOVE_FROM_ALL_CONFIGURATIONS", False))
        REMOVE_MATERIALS_ENABLED = CBool(config.GetPropertyValue("REMOVE_MATERIALS_ENABLED", False))
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteDisplayStates
    End Function

Public NotInheritable Class DDSFunctions

    ''' <summary>
    ''' This is a depth-first walk. AlreadyDoneFiles is shared across all recursion levels and keyed
    ''' by file path, so a file used by several instances is processed once. For example, with two
    ''' instances of the same part, the second instance logs its path and returns at the Contains
    ''' check.
    ''' </summary>
    Public Shared Sub TraverseComponent(swComp As Component2, ByRef configOpts As swInConfigurationOpts_e, REMOVE_MATERIALS_ENABLED As Boolean, nLevel As Long, ByRef _ConsoleView As MCEProgressConsole, ByRef AlreadyDoneFiles As List(Of String))
        Dim vChildComp As Object
        Dim sSpace As String

        For i = 0 To nLevel - 1
            sSpace = sSpace & "  "
        Next i

        Dim componentPath = swComp.GetPathName()
        _ConsoleView.AddMessage(componentPath)
        ' The path is logged before this check, so repeated instances still appear in the console
        ' even though they are skipped.
        If AlreadyDoneFiles.Contains(componentPath) Then Exit Sub
        AlreadyDoneFiles.Add(componentPath)

        RemoveCompAppearance(swComp, configOpts, REMOVE_MATERIALS_ENABLED)


        vChildComp = swComp.GetChildren
        ' A leaf component can return Nothing or an empty array; both end the recursion here.
        If vChildComp Is Nothing Then Exit Sub
        If UBound(vChildComp) < 0 Then Exit Sub

        For Each Child In vChildComp
            Call TraverseComponent(Child, configOpts, REMOVE_MATERIALS_ENABLED, nLevel + 1, _ConsoleView, AlreadyDoneFiles)
        Next

        ' This runs after each component's children are done, so a collection is forced once for
        ' every component that has children.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Public Shared Sub RemoveCompAppearance(ByRef swComp As Component2, ByRef configOpts As swInConfigurationOpts_e, REMOVE_MATERIALS_ENABLED As Boolean)
        ' Only part components reach the part-level cleanup, which also removes their display
        ' states. Other component types get at most the component-level removal below, applied to
        ' all of their configuration names.
        If swComp.GetType() = swDocumentTypes_e.swDocPART Then
            Dim compModel As ModelDoc2 = swComp.GetModelDoc2()
            RemovePartMaterialProperties(compModel, configOpts, REMOVE_MATERIALS_ENABLED)
        End If

        If REMOVE_MATERIALS_ENABLED Then swComp.RemoveMaterialProperty2(configOpts, swComp.GetConfigurationNames)

    End Sub


    Public Shared Sub RemovePartMaterialProperties(ByRef swModel As ModelDoc2, ByRef configOpts As swInConfigurationOpts_e, REMOVE_MATERIALS_ENABLED As Boolean)
        If swModel Is Nothing Then Exit Sub
        ' The ModelDoc2 is treated as a PartDoc, so callers pass only part documents. Both Execute
        ' and RemoveCompAppearance check the type first.
        Dim swPart As PartDoc = swModel

        If REMOVE_MATERIALS_ENABLED Then
            swModel.Extension.RemoveMaterialProperty(configOpts, Nothing)
            Dim partBodies = swPart.GetBodies2(swBodyType_e.swAllBodies, False)
            RemoveMaterialPropertiesFromBodies(partBodies, True, configOpts)
            Dim partFeatures = swModel.FeatureManager.GetFeatures(False)
            RemoveMaterialPropertiesFromFeatures(partFeatures, configOpts)
        End If

        ' Display states are removed whatever the materials flag is set to, after any material
        ' removal.
        swPart.RemoveAllDisplayStates()
    End Sub
    ''' <summary>
    ''' Each body's visibility is recorded before removal, and a body that was hidden is hidden
    ''' again afterwards. This keeps the cleanup from changing which bodies are shown.
    ''' </summary>
    Public Shared Sub RemoveMaterialPropertiesFromBodies(ByRef bodies As Object, removeFromFaces As Boolean, configOpts As swInConfigurationOpts_e)
        If bodies Is Nothing Then Exit Sub

        For Each body As Body2 In bodies
            Dim visible = body.Visible
            body.RemoveMaterialProperty(configOpts, Nothing)
            If removeFromFaces Then
                Dim faces As Object = body.GetFaces()
                RemoveMaterialPropertiesFromFaces(faces, configOpts)
            End If

            If Not visible Then body.HideBody(True)
        Next body
    End Sub
    Public Shared Sub RemoveMaterialPropertiesFromFaces(ByRef faces As Object, configOpts As swInConfigurationOpts_e)
        If faces Is Nothing Then Exit Sub

        For Each face As Face2 In faces
            ' Each face of the body is cleared in the same configuration scope as the body itself.
            face.RemoveMaterialProperty2(configOpts, Nothing)
        Next

    End Sub
    Public Shared Sub RemoveMaterialPropertiesFromFeatures(ByRef features As Object, configOpts As swInConfigurationOpts_e)
        'Remove material from features 
        If UBound(features) > 0 Then
            ' Every feature returned by the FeatureManager is cleared in the chosen scope.
            For Each ffdd As Feature In features
                ffdd.RemoveMaterialProperty2(configOpts, Nothing)
            Next
        End If
    End Sub
    Public Shared Function GetConfigurationOptions(allConfigs As Boolean) As swInConfigurationOpts_e
        Dim configOpts As swInConfigurationOpts_e
        ' True maps to all configurations, and False maps to the active configuration only.
        If allConfigs Then configOpts = swInConfigurationOpts_e.swAllConfiguration Else configOpts = swInConfigurationOpts_e.swThisConfiguration
        Return configOpts
    End Function
End Class
End Class
