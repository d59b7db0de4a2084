' Writes quantity and sequential reference custom properties into the parts and cut-list bodies
' that the user checks in a component tree of the active SolidWorks assembly. Load builds the tree
' from the current document, SetCurrentConfig copies eight configuration values into fields, and
' Execute validates those fields, decodes one root-assembly value, counts the work for the
' progress console and starts TraverseProcessNodes. That traversal recurses through assembly
' nodes, writes part-level properties on each part's referenced configuration, then hands the part
' to ProcessPartBodies for its cut-list bodies. Both share the TotalTreatments and
' CompletedTreatments counters that drive the X-of-Y progress messages.
Imports System.Runtime.InteropServices

Imports SybeTia.CCLib
Imports SybeTia.CCLib.[Interface]
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.solidworksapi
Imports SybeTia.CLib.Models.Locales

Imports SybeTia.Decoder
Imports SybeTia.Decoder.Helper
Imports SybeTia.Decoder.Interfaces
Imports SybeTia.Decoder.Models

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("8F7C7652-CE37-4C96-BC7B-56097B073304")>
Public Class PartsCountToProperties
    Implements IMCETool

#Region "VARIABLES"


#Region "CONFIG"
    ''' <summary>
    ''' Filled by SetCurrentConfig and checked in Execute, so SetCurrentConfig must run before
    ''' Execute or every check fails on Nothing.
    ''' </summary>
    Private Part_Quantity_Property_Name As String
    Private Root_Assembly_Property_Name As String
    Private Root_Assembly_Property_Value_Code As String
    ''' <summary>
    ''' Not read from the configuration: Execute decodes it from Root_Assembly_Property_Value_Code
    ''' once per run, and every processed part then receives the same value.
    ''' </summary>
    Private Root_Assembly_Property_Value As String
    Private Part_Sequential_Ref_Property_Name As String
    Private Part_Sequential_Ref_Mask_Value As String
    Private Body_Sequential_Ref_Property_Name As String
    Private Body_Sequential_Ref_Mask_Value As String
    Private Body_Quantity_Property_Name As String

#End Region


#Region "SW"
    ''' <summary>
    ''' Created lazily in Load the first time a non-null application is passed, then reused to build
    ''' the decoder data in Execute.
    ''' </summary>
    Private mcd_sw_Version As SWVersion

    Private currentSwApp As SldWorks
#End Region


    Private currentConfig As MCEToolConfig
#End Region


#Region "PROPERTIES"


#Region "_ConsoleView"
    Public WithEvents _ConsoleView As New MCEProgressConsole(5)
#End Region

#Region "_MainView"
    ''' <summary>
    ''' The tree is limited to part, sheet metal, solid body and weldment component types; its
    ''' checked nodes decide what Execute touches.
    ''' </summary>
    Public WithEvents _MainView As New ucSWTreeView(_ConsoleView, {SWTreeViewCompType_e.Part, SWTreeViewCompType_e.SheetMetal, SWTreeViewCompType_e.SolidBody, SWTreeViewCompType_e.Weldment}.ToList(), False)
#End Region


#End Region

#Region "INTERFACE"
    Private _ToolData As CLib.Models.Tool

    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The incoming title is always overwritten with the localized title before the value
            ' is stored.
            value.Title = CType(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties, CLib.Models.Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function


    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        ' The eight property names here must match the keys read in SetCurrentConfig and passed to
        ' AddInvalidConfigMessage, otherwise values load as missing and error titles fall back to
        ' the raw key.
        Dim ret As New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
        With ret
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "QUANTITY_PROPERTY_NAME",
                    .Type = MCPropertyType_e.Text,
                    .Value = "AutoQty"
                }, New MCProperty With {
                    .Name = "ROOT_ASSEMBLY_PROPERTY_NAME",
                    .Type = MCPropertyType_e.Text,
                    .Value = "QtyIn"
                }, New MCProperty With {
                    .Name = "ROOT_ASSEMBLY_PROPERTY_VALUE_CODE",
                    .Type = MCPropertyType_e.Text,
                    .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Assembly}.ToList(),
                        .Value = $"<SW{DecoderManager.SeparatorCharString}DOC{DecoderManager.SeparatorCharString}Name>-<SW{DecoderManager.SeparatorCharString}DOC{DecoderManager.SeparatorCharString}CFG{DecoderManager.SeparatorCharString}NAME>"
                },
                New MCProperty With {
                    .Name = "PART_SEQUENTIAL_REF_PROPERTY_NAME",
                    .Type = MCPropertyType_e.Text,
                    .Value = "COMPANY_Ref"
                },
                New MCProperty With {
                    .Name = "PART_SEQUENTIAL_REF_MASK_VALUE",
                    .Type = MCPropertyType_e.Text,
                    .Value = "@@@"
                },
                    New MCProperty With {
                        .Name = "BODY_SEQUENTIAL_REF_PROPERTY_NAME",
                        .Type = MCPropertyType_e.Text,
                        .Value = "COMPANY_BodyRef"
                    },
                    New MCProperty With {
                        .Name = "BODY_SEQUENTIAL_REF_MASK_VALUE",
                        .Type = MCPropertyType_e.Text,
                        .Value = "000"
                    },
                    New MCProperty With {
                        .Name = "BODY_QUANTITY_PROPERTY_NAME",
                        .Type = MCPropertyType_e.Text,
                        .Value = "TotalQty"
                    }
                }
        End With
        Return ret
    End Function
#End Region


#Region "PRIVATE METHODS"

    Private Sub AddProgressMessage(targetName As String)
        Dim extraValues As New Dictionary(Of String, String) From {
    {"TARGET_NAME", targetName}
}

        _ConsoleView.AddMessage(
        LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, extraValues))
    End Sub

    ''' <summary>
    ''' Increments the shared counter before formatting, so the first call reports 1 of
    ''' TotalTreatments; it also advances the console's progress step.
    ''' </summary>
    Private Sub AddCompletedProgressMessage()
        CompletedTreatments += 1

        Dim extraValues As New Dictionary(Of String, String) From {
            {"COMPLETED", CompletedTreatments.ToString()},
            {"TOTAL", TotalTreatments.ToString()}
        }

        _ConsoleView.AddMessage(
        LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties.PROGRESS_X_OF_Y_COMPLETED_CONSOLE_MESSAGE, extraValues))
        _ConsoleView.AddStep()
    End Sub

    Private Function IsRequiredTextValid(value As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(value)
    End Function

    ''' <summary>
    ''' Resolves the localized title of the property from the current configuration when it exists,
    ''' falling back to the raw key. Mask errors use the dedicated locale message only when that
    ''' message is non-blank; otherwise the generic "'title' invalid" line is written.
    ''' </summary>
    Private Sub AddInvalidConfigMessage(configPropertyName As String, isMask As Boolean)
        Dim locale As CLib.Models.Locales.SECTIONS.TOOLS.TOOLS.MCToolPartsCountToPropertiesLocale = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties
        Dim propertyTitle As String = configPropertyName
        If currentConfig IsNot Nothing Then
            Dim prop As MCProperty = currentConfig.Properties.FirstOrDefault(Function(p) p.Name = configPropertyName)
            If prop IsNot Nothing Then
                prop.RefreshTitle(locale)
                propertyTitle = prop.Title
            End If
        End If

        Dim invalidTitle As String = LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE
        If isMask AndAlso Not String.IsNullOrWhiteSpace(locale.INVALID_MASK_ERROR_CONSOLE_MESSAGE) Then
            Dim extraValues As New Dictionary(Of String, String) From {
                    {"PROPERTY", propertyTitle}
                }

            _ConsoleView.AddMessage(
                LocalesManager.InjectPropertyValues(locale.INVALID_MASK_ERROR_CONSOLE_MESSAGE, extraValues),
                Drawing.Color.Red)
            Exit Sub
        End If

        _ConsoleView.AddMessage($"'{propertyTitle}' {invalidTitle}", Drawing.Color.Red)
    End Sub

    ''' <summary>
    ''' Shared between Execute, which resets and counts them, and AddCompletedProgressMessage, which
    ''' increments the completed count.
    ''' </summary>
    Dim TotalTreatments As Integer
    Dim CompletedTreatments As Integer
    ''' <summary>
    ''' Assembly nodes only recurse into their children; any other node is processed when it or one
    ''' of its children is checked. Exit Sub here ends only the current node, so the parent's loop
    ''' continues with the next sibling.
    ''' </summary>
    Public Sub TraverseProcessNodes(ByRef treeNode As SWTreeViewNode, ByRef OriginalDOC As IMCD_SW_Assembly)
        If treeNode Is Nothing Then Exit Sub

        If treeNode.Type = SWTreeViewCompType_e.Assembly Then
            For Each node As SWTreeViewNode In treeNode.Childs
                TraverseProcessNodes(node, OriginalDOC)
            Next
        Else
            'current Doc Tree in the node
            AddProgressMessage(treeNode.Name)

            'check if this treeNode and its children are selected
            If treeNode.IsChecked OrElse treeNode.Childs.Any(Function(n) n.IsChecked) Then
                '############ TRANSLATE ASSEMBLY INSTANCES ID TO PART AND BODY IDS
                Dim currentSWComponent As Component2 = CType(treeNode.ReferenceInstance, Component2)
                If currentSWComponent Is Nothing Then
                    Dim extraValues As New Dictionary(Of String, String) From {
                    {"TARGET_NAME", treeNode.Name}}
                    _ConsoleView.AddMessage(
        LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties.INVALID_COMPONENT_REFERENCE_ERROR_CONSOLE_MESSAGE, extraValues), Drawing.Color.Red)
                    Exit Sub
                End If


                '######################################### Open PartDoc -------------------
                Dim modelDoc As ModelDoc2 = currentSWComponent.GetModelDoc2
                If modelDoc IsNot Nothing Then
                    ' The component may use a configuration other than the one active in its
                    ' document; switching first makes the properties below land on the referenced
                    ' configuration.
                    If modelDoc.ConfigurationManager.ActiveConfiguration.Name <> currentSWComponent.ReferencedConfiguration Then
                        modelDoc.ShowConfiguration2(currentSWComponent.ReferencedConfiguration)
                    End If

                    ' The node Id is formatted with the part mask through ToString, so the mask
                    ' acts as a numeric format string.
                    Dim PartSequental As String = treeNode.Id.ToString(Part_Sequential_Ref_Mask_Value)
                    ' DeleteAndAdd removes any existing property of the same name before adding,
                    ' so earlier values and types are replaced on each run.
                    modelDoc.ConfigurationManager.ActiveConfiguration.CustomPropertyManager.Add3(Part_Sequential_Ref_Property_Name, swCustomInfoType_e.swCustomInfoText, PartSequental, swCustomPropertyAddOption_e.swCustomPropertyDeleteAndAdd)
                    modelDoc.ConfigurationManager.ActiveConfiguration.CustomPropertyManager.Add3(Part_Quantity_Property_Name, swCustomInfoType_e.swCustomInfoNumber, CStr(treeNode.GlobalQuantity), swCustomPropertyAddOption_e.swCustomPropertyDeleteAndAdd)
                    modelDoc.ConfigurationManager.ActiveConfiguration.CustomPropertyManager.Add3(Root_Assembly_Property_Name, swCustomInfoType_e.swCustomInfoText, Root_Assembly_Property_Value, swCustomPropertyAddOption_e.swCustomPropertyDeleteAndAdd)

                    ' A part whose model document is Nothing is skipped without a completed
                    ' message, so the final count can stay below the total.
                    AddCompletedProgressMessage()
                    ProcessPartBodies(modelDoc, treeNode, PartSequental)

                End If
            End If
        End If

    End Sub

    Public Sub ProcessPartBodies(ByRef swModel As ModelDoc2, ByRef treeNode As SWTreeViewNode, ParentPartMaskedValue As String)
        ' Each cut-list body feature is matched by name to a checked child of the part node; the
        ' first match wins and features with no checked match are logged and skipped.
        Dim featureList As List(Of Feature) = SWFunctions.PartDoc_GetCutlistBodyFeatures(swModel, True, False)
        Dim currentConfigName As String = swModel.ConfigurationManager.ActiveConfiguration.Name

        _ConsoleView.AddMessage($"features count: {featureList.Count} | treenodeChilds {treeNode.Childs.Count}")
        For Each bodyFeature In featureList

            Dim node = treeNode.Childs.Where(Function(n) n.IsChecked AndAlso n.Name = bodyFeature.Name).FirstOrDefault()
            If node Is Nothing Then
                _ConsoleView.AddMessage($"node instance for {bodyFeature.Name} not found")
                Continue For
            End If
            ' Only solid body, sheet metal and weldment nodes are written; any other type is
            ' skipped with no message and no progress step.
            Select Case node.Type
                Case SWTreeViewCompType_e.SolidBody, SWTreeViewCompType_e.SheetMetal, SWTreeViewCompType_e.Weldment
                    Dim extraValues As New Dictionary(Of String, String) From {
                        {"TARGET_NAME", node.Name}
                    }
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties.PROCESSING_BODY_CONSOLE_MESSAGE, extraValues))
                    If bodyFeature Is Nothing Then
                        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties.INVALID_BODY_REFERENCE_ERROR_CONSOLE_MESSAGE, extraValues), Drawing.Color.Red)
                        Continue For
                    End If


                    ' With a numeric Id, mask "000" turns 7 into "007".
                    Dim bodySequental As String = node.Id.ToString(Body_Sequential_Ref_Mask_Value)

                    Dim cp As CustomPropertyManager = Nothing
                    ' Above major version 31 the property manager is reached through the
                    ' ICutListItem cast; otherwise the feature's own CustomPropertyManager is
                    ' used.
                    If MCContext.APPINSTANCE.SWVersion.Major > 31 Then
                        cp = CType(bodyFeature, ICutListItem).CustomPropertyManager
                    Else
                        cp = bodyFeature.CustomPropertyManager
                    End If

                    ' When the body reference property is not editable for the active
                    ' configuration, both writes switch to OnlyIfNew so existing values are kept;
                    ' otherwise ReplaceValue overwrites them.
                    Dim allowParamInheritance As Boolean = cp.IsCustomPropertyEditable(Body_Sequential_Ref_Property_Name, currentConfigName)
                    Dim addOp As swCustomPropertyAddOption_e = swCustomPropertyAddOption_e.swCustomPropertyReplaceValue
                    If Not allowParamInheritance Then
                        addOp = swCustomPropertyAddOption_e.swCustomPropertyOnlyIfNew
                    End If

                    cp.Add3(Body_Sequential_Ref_Property_Name, swCustomInfoType_e.swCustomInfoText, bodySequental, addOp)
                    cp.Add3(Body_Quantity_Property_Name, swCustomInfoType_e.swCustomInfoNumber, node.GlobalQuantity.ToString(), addOp)

                    _ConsoleView.AddMessage($"finished  {node.Name}")
                    AddCompletedProgressMessage()
            End Select
        Next
    End Sub

#End Region


#Region "PUBLIC METHODS"

    Public Sub Execute() Implements IMCETool.Execute

#Region "VALIDATIONS"

        ' Every field is checked before stopping, so one run reports all invalid settings at once
        ' rather than only the first.
        Dim allConfigValuesOk As Boolean = True
        'Validate each Texto 
        If Not IsRequiredTextValid(Part_Quantity_Property_Name) Then
            AddInvalidConfigMessage("QUANTITY_PROPERTY_NAME", False)
            allConfigValuesOk = False
        End If
        If Not IsRequiredTextValid(Root_Assembly_Property_Name) Then
            AddInvalidConfigMessage("ROOT_ASSEMBLY_PROPERTY_NAME", False)
            allConfigValuesOk = False
        End If
        If Not IsRequiredTextValid(Root_Assembly_Property_Value_Code) Then
            AddInvalidConfigMessage("ROOT_ASSEMBLY_PROPERTY_VALUE_CODE", False)
            allConfigValuesOk = False
        End If
        If Not IsRequiredTextValid(Part_Sequential_Ref_Property_Name) Then
            AddInvalidConfigMessage("PART_SEQUENTIAL_REF_PROPERTY_NAME", False)
            allConfigValuesOk = False
        End If
        ' Mask fields are validated by SequentialMaskedIdentification instead of the plain
        ' non-blank test and report the mask-specific message.
        If Not SequentialMaskedIdentification.IsMaskValid(Part_Sequential_Ref_Mask_Value) Then
            AddInvalidConfigMessage("PART_SEQUENTIAL_REF_MASK_VALUE", True)
            allConfigValuesOk = False
        End If
        If Not IsRequiredTextValid(Body_Sequential_Ref_Property_Name) Then
            AddInvalidConfigMessage("BODY_SEQUENTIAL_REF_PROPERTY_NAME", False)
            allConfigValuesOk = False
        End If
        If Not SequentialMaskedIdentification.IsMaskValid(Body_Sequential_Ref_Mask_Value) Then
            AddInvalidConfigMessage("BODY_SEQUENTIAL_REF_MASK_VALUE", True)
            allConfigValuesOk = False
        End If

        If Not IsRequiredTextValid(Body_Quantity_Property_Name) Then
            AddInvalidConfigMessage("BODY_QUANTITY_PROPERTY_NAME", False)
            allConfigValuesOk = False
        End If


#End Region

        If allConfigValuesOk Then


#Region "OPEN SW DOC"
            ' Only an assembly document is accepted; any other document type falls to the error
            ' message in the Else branch.
            Dim swDoc As ModelDoc2 = SWFunctions.ModelDoc_getDoc(currentSwApp, swDocumentTypes_e.swDocASSEMBLY)

            If swDoc IsNot Nothing Then
#End Region


                Try
                    Dim treeNode As SWTreeViewNode = _MainView.GetSelectedNodesTree

                    If treeNode Is Nothing Then
                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountToProperties.INVALID_ROOT_NODE_ERROR_CONSOLE_MESSAGE, Drawing.Color.Red)
                        ' This early exit calls Finish itself because it skips the Finish at the
                        ' end of Execute.
                        _ConsoleView.Finish()
                        Exit Sub
                    End If


#Region "LOAD AND SET PROPERTIES' ROOT VALUE"
                    ' The root assembly is wrapped in decoder models so the configured code can be
                    ' resolved against its name and configuration.
                    Dim swAssemblyMCD As IMCD_SW_Assembly = CType(MCD_ObjectHelper.GenerateDoc(swDoc, Nothing, 1), IMCD_SW_Assembly)
                    Dim mcdSWData = New MCD_SW(mcd_sw_Version, swAssemblyMCD, Nothing, Nothing)
                    Dim mcdInstance As New MCDInstance_Model(mcdSWData, swAssemblyMCD, Nothing)
                    Root_Assembly_Property_Value = MCD_ObjectHelper.Get_Decoded_Value(Root_Assembly_Property_Value_Code, mcdInstance)
#End Region

                    ' Counters are reset on every run; the console is reset only when there is
                    ' work, so a zero total leaves its previous state.
                    Me.TotalTreatments = 0
                    ucSWTreeView.CountTotalTreatments(treeNode, TotalTreatments, True)
                    Me.CompletedTreatments = 0
                    If TotalTreatments > 0 Then _ConsoleView.Reset(TotalTreatments)

                    '############ TRANSLATE ASSEMBLY INSTANCES ID TO PART AND BODY IDS
                    TraverseProcessNodes(treeNode, swAssemblyMCD)

                Catch ex As Exception
                    ' Any exception stops the traversal at that point; properties already written
                    ' stay written and Finish still runs below.
                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Drawing.Color.Red)
                End Try

            Else
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocASSEMBLY), Drawing.Color.Red)
            End If

        End If


        _ConsoleView.Finish()

    End Sub

    Dim WithEvents swModel As ModelDoc2

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.currentSwApp = SwApp

        ' The tool itself is passed, and the returned document becomes the source of the component
        ' tree and the WithEvents field.
        swModel = SWFunctions.ModelDoc_getDoc(SwApp, Me)

        _MainView.BuildTree(Me.swModel, False)

        If mcd_sw_Version Is Nothing Then

            If currentSwApp IsNot Nothing Then
                mcd_sw_Version = New SWVersion(SwApp)
            End If

        End If
    End Sub


    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function


    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function


    ''' <summary>
    ''' Only copies values; validation waits for Execute.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        Me.currentConfig = config

        'IMPORT PROPERTY VALUES TO LOCAL VARIABLES
        Part_Quantity_Property_Name = CStr(config.GetPropertyValue("QUANTITY_PROPERTY_NAME", False))
        Root_Assembly_Property_Name = CStr(config.GetPropertyValue("ROOT_ASSEMBLY_PROPERTY_NAME", False))
        Part_Sequential_Ref_Mask_Value = CStr(config.GetPropertyValue("PART_SEQUENTIAL_REF_MASK_VALUE", False))
        Part_Sequential_Ref_Property_Name = CStr(config.GetPropertyValue("PART_SEQUENTIAL_REF_PROPERTY_NAME", False))
        Root_Assembly_Property_Value_Code = CStr(config.GetPropertyValue("ROOT_ASSEMBLY_PROPERTY_VALUE_CODE", False))
        Body_Sequential_Ref_Mask_Value = CStr(config.GetPropertyValue("BODY_SEQUENTIAL_REF_MASK_VALUE", False))
        Body_Sequential_Ref_Property_Name = CStr(config.GetPropertyValue("BODY_SEQUENTIAL_REF_PROPERTY_NAME", False))
        Body_Quantity_Property_Name = CStr(config.GetPropertyValue("BODY_QUANTITY_PROPERTY_NAME", False))
    End Sub


#End Region

End Class
