Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SybeTia.Decoder
Imports SybeTia.Decoder.Helper
Imports SybeTia.Decoder.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Exports the planar faces selected in the active part or assembly as DXF or DWG, one file per
''' component and configuration (or one per face), named by a decoder code.
''' </summary>
<Guid("60AF71C7-5E27-4C07-A1FC-E0E5EA8545DD")>
Public Class ExportFacesToDXFOrDWG
    Implements IMCETool

    Private swApp As SldWorks
    Private CurrentConfig As MCEToolConfig
    Public Property _ConsoleView As New MCEProgressConsole(5)
    Public Property _ConfigView As New toolSettingsMenu(Me)
    Public Property _MainView As ucExportFacesToDXFOrDWGMainView

    Private DWG_OUTPUT_NAME_CODE As String
    Private OUTPUT_FOLDER_PATH As String
    Private EXPORT_DWG_EXTENSION As String
    Private EXPORT_SINGLEFILE_ENABLED As Boolean
    Private USE_LEGACY_METHOD_MULTIFILE As Boolean

    Public Sub New()
        _MainView = New ucExportFacesToDXFOrDWGMainView(Me)
    End Sub

    Private _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportFacesToDXFOrDWG.TITLE
            _ToolData = value
        End Set
    End Property

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportFacesToDXFOrDWG
    End Function

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {.Name = NameOf(DWG_OUTPUT_NAME_CODE), .Type = MCPropertyType_e.Text, .Value = $"<SW{DecoderManager.SeparatorCharString}DOC{DecoderManager.SeparatorCharString}Name>",
                    .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Part}.ToList},
                New MCProperty With {.Name = NameOf(OUTPUT_FOLDER_PATH), .Type = MCPropertyType_e.FolderPath, .Value = ""},
                New MCProperty With {
                    .Name = NameOf(EXPORT_DWG_EXTENSION),
                    .Type = MCPropertyType_e.Option,
                    .Options = New List(Of MCProperty) From {
                        New MCProperty With {.Name = "EXPORT_DWG_EXTENSION_DWG_OPT", .Type = MCPropertyType_e.Text, .Value = "DWG"},
                        New MCProperty With {.Name = "EXPORT_DWG_EXTENSION_DXF_OPT", .Type = MCPropertyType_e.Text, .Value = "DXF"}
                    },
                    .Value = .Options.Where(Function(prop) prop.Name = "EXPORT_DWG_EXTENSION_DXF_OPT").First
                },
                New MCProperty With {.Name = NameOf(EXPORT_SINGLEFILE_ENABLED), .Type = MCPropertyType_e.Boolean, .Value = True},
                New MCProperty With {.Name = NameOf(USE_LEGACY_METHOD_MULTIFILE), .Type = MCPropertyType_e.Boolean, .Value = False}
            }
        }
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        DWG_OUTPUT_NAME_CODE = CStr(config.GetPropertyValue(NameOf(DWG_OUTPUT_NAME_CODE), True))
        OUTPUT_FOLDER_PATH = CStr(config.GetPropertyValue(NameOf(OUTPUT_FOLDER_PATH), True))
        EXPORT_DWG_EXTENSION = CStr(config.GetPropertyValue(NameOf(EXPORT_DWG_EXTENSION), True))
        EXPORT_SINGLEFILE_ENABLED = CBool(config.GetPropertyValue(NameOf(EXPORT_SINGLEFILE_ENABLED), True))
        USE_LEGACY_METHOD_MULTIFILE = CBool(config.GetPropertyValue(NameOf(USE_LEGACY_METHOD_MULTIFILE), True))
    End Sub

    Private Sub Message(text As String, Optional target As String = "", Optional color As Color = Nothing)
        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(text, New Dictionary(Of String, String) From {{"TARGET_NAME", target}}), color)
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        Dim locale = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportFacesToDXFOrDWG
        _ConsoleView.Reset()
        Dim swModel As ModelDoc2 = swApp?.ActiveDoc
        If swModel Is Nothing OrElse (swModel.GetType <> swDocumentTypes_e.swDocPART AndAlso swModel.GetType <> swDocumentTypes_e.swDocASSEMBLY) Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY), Color.Red)
            _ConsoleView.Finish()
            Exit Sub
        End If
        Try
            If swModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                Message(locale.RESOLVING_LIGHTWEIGHT_COMPONENTS_MESSAGE)
                If CType(swModel, AssemblyDoc).ResolveAllLightWeightComponents(False) = 0 Then
                    Message(locale.RESOLVED_LIGHTWEIGHT_COMPONENTS_SUCCESS_MESSAGE)
                Else
                    Message(locale.RESOLVE_LIGHTWEIGHT_COMPONENTS_PARTIAL_WARNING_MESSAGE, , Color.Orange)
                End If
            End If

            Dim targets = GetTargets(swModel, locale)
            If targets.Count = 0 Then
                Message(locale.NO_TARGET_COMPONENTS_FOUND_MESSAGE, , Color.Red)
            Else
                Message(locale.TOTAL_TARGET_COMPONENTS_MESSAGE, targets.Count.ToString)
                _ConsoleView.Reset(targets.Count)
                For Each target In targets
                    ExportTarget(swModel, target, locale)
                    _ConsoleView.AddStep()
                Next
                ' Opening a component's document activates it, so the original one is activated
                ' again at the end.
                Message(locale.ACTIVATING_ORIGINAL_DOCUMENT_MESSAGE, swModel.GetTitle)
                Dim errors As Integer
                If swApp.ActivateDoc3(swModel.GetTitle, False, swRebuildOnActivation_e.swDontRebuildActiveDoc, errors) Is Nothing Then
                    Message(locale.ACTIVATING_ORIGINAL_DOCUMENT_FAILED_MESSAGE, swModel.GetTitle, Color.Red)
                End If
            End If
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Groups the selected planar faces by the component (path and configuration) they belong to.
    ''' In a part the part itself is the only target.
    ''' </summary>
    Private Function GetTargets(swModel As ModelDoc2, locale As Object) As List(Of EFaceComponentTarget)
        Dim targets As New List(Of EFaceComponentTarget)
        Dim swSelMgr As SelectionMgr = swModel.SelectionManager
        Dim selCount As Integer = swSelMgr.GetSelectedObjectCount2(-1)
        Message(locale.PROCESSING_SELECTED_ENTITIES_MESSAGE, selCount.ToString)
        If selCount = 0 Then
            Message(locale.NO_SELECTED_ENTITIES_MESSAGE, , Color.Red)
            Return targets
        End If

        For i As Integer = 1 To selCount
            Dim face As Face2 = TryCast(swSelMgr.GetSelectedObject6(i, -1), Face2)
            If face Is Nothing Then
                Message(locale.SELECTION_INDEX_NOT_A_FACE_MESSAGE, i.ToString, Color.Orange)
                Continue For
            End If
            If face.GetBody Is Nothing Then
                Message(locale.SELECTION_INDEX_FACE_INSTANCE_LOST_MESSAGE, i.ToString, Color.Orange)
                Continue For
            End If
            Dim swSurface As Surface = face.GetSurface
            If swSurface Is Nothing Then
                Message(locale.SELECTION_INDEX_SURFACE_NOT_FOUND_MESSAGE, i.ToString, Color.Orange)
                Continue For
            End If
            If Not swSurface.IsPlane Then
                Message(locale.SELECTION_INDEX_FACE_NOT_PLANAR_MESSAGE, i.ToString, Color.Orange)
                Continue For
            End If

            Dim swComp As Component2 = Nothing
            Dim compDoc As ModelDoc2 = swModel
            If swModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                swComp = swSelMgr.GetSelectedObjectsComponent4(i, -1)
                If swComp Is Nothing Then
                    Message(locale.SELECTION_INDEX_COMPONENT_NOT_FOUND_MESSAGE, i.ToString, Color.Orange)
                    Continue For
                End If
                compDoc = swComp.GetModelDoc2
                If compDoc Is Nothing OrElse compDoc.GetType <> swDocumentTypes_e.swDocPART Then
                    Message(locale.SELECTION_INDEX_COMPONENT_DOC_INVALID_MESSAGE, swComp.Name2, Color.Orange)
                    Continue For
                End If
            End If

            Dim compPath As String = compDoc.GetPathName
            Dim compConfig As String = If(swComp IsNot Nothing, swComp.ReferencedConfiguration, compDoc.ConfigurationManager.ActiveConfiguration.Name)
            Dim target = targets.FirstOrDefault(Function(t) t.ComponentPath = compPath AndAlso t.ComponentConfiguration = compConfig)
            If target Is Nothing Then
                target = New EFaceComponentTarget With {.SWComponent = swComp, .ComponentPath = compPath, .ComponentConfiguration = compConfig}
                targets.Add(target)
                Message(locale.NEW_COMPONENT_TARGET_DETECTED_MESSAGE, $"{compPath} ({compConfig})")
            End If
            If Not target.FaceIds.Contains(face.GetFaceId) Then target.FaceIds.Add(face.GetFaceId)
            Message(locale.FACE_ADDED_TO_TARGET_MESSAGE, face.GetFaceId.ToString)
        Next
        Message(locale.PROCESSING_SELECTED_FACES_COMPLETED_MESSAGE)
        Return targets
    End Function

    ''' <summary>
    ''' Opens the component's document in its configuration, selects its faces by id and writes
    ''' them out.
    ''' </summary>
    Private Sub ExportTarget(swModel As ModelDoc2, target As EFaceComponentTarget, locale As Object)
        Message(locale.PROCESSING_TARGET_MESSAGE, target.ComponentPath)
        Dim swPartDoc As ModelDoc2 = swModel
        If target.SWComponent IsNot Nothing Then
            Message(locale.OPENING_COMPONENT_DOCUMENT_MESSAGE, target.ComponentPath)
            Dim errors, warnings As Integer
            swPartDoc = swApp.OpenDoc6(target.ComponentPath, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, "", errors, warnings)
            If swPartDoc Is Nothing Then
                Message(locale.OPEN_COMPONENT_DOCUMENT_ERROR_MESSAGE, target.ComponentPath, Color.Red)
                Exit Sub
            End If
        End If
        Try
            If swPartDoc.GetType <> swDocumentTypes_e.swDocPART Then
                Message(locale.INVALID_TARGET_DOCUMENT_TYPE_MESSAGE, target.ComponentPath, Color.Red)
                Exit Sub
            End If
            Message(locale.SWITCHING_CONFIGURATION_MESSAGE, target.ComponentConfiguration)
            swPartDoc.ShowConfiguration2(target.ComponentConfiguration)

            Message(locale.SELECTING_FACES_FOR_EXPORT_MESSAGE, target.FaceIds.Count.ToString)
            Dim swPart As PartDoc = swPartDoc
            Dim bodies As Object = swPart.GetBodies2(swBodyType_e.swSolidBody, False)
            If bodies Is Nothing Then
                Message(locale.NO_BODIES_FOUND_FOR_COMPONENT_MESSAGE, target.ComponentPath, Color.Red)
                Exit Sub
            End If
            Dim faces As New List(Of Face2)
            For Each body As Body2 In bodies
                For Each face As Face2 In If(body.GetFaces, New Object() {})
                    If target.FaceIds.Contains(face.GetFaceId) Then faces.Add(face)
                Next
            Next
            If faces.Count = 0 Then
                Message(locale.NO_MATCHED_FACES_FOR_EXPORT_MESSAGE, target.ComponentPath, Color.Red)
                Exit Sub
            End If

            Message(locale.CALCULATING_EXPORT_OPTIONS_MESSAGE)
            ' The legacy multi-file way selects and writes one face at a time; otherwise one call
            ' writes all the faces, in one file or one per face as EXPORT_SINGLEFILE_ENABLED says.
            Dim groups As List(Of List(Of Face2)) = If(Not EXPORT_SINGLEFILE_ENABLED AndAlso USE_LEGACY_METHOD_MULTIFILE,
                faces.Select(Function(f) New List(Of Face2) From {f}).ToList, New List(Of List(Of Face2)) From {faces})

            Message(locale.RESOLVING_OUTPUT_PATH_MESSAGE)
            Dim instance As New MCDInstance_Model(New MCD_SW(New CCLib.Models.solidworksapi.SWVersion(swApp), MCD_ObjectHelper.GenerateDoc(swPartDoc, Nothing, 1)), New MCD_MC(MCD_ObjectHelper.GenerateDoc(swModel, Nothing, 1)), New MCD_SYS)
            Dim fileName As String = MCD_ObjectHelper.Get_Decoded_Value(DWG_OUTPUT_NAME_CODE, instance)
            If String.IsNullOrWhiteSpace(fileName) Then fileName = IO.Path.GetFileNameWithoutExtension(target.ComponentPath)
            Dim folderPath As String = If(String.IsNullOrEmpty(OUTPUT_FOLDER_PATH), IO.Path.GetDirectoryName(target.ComponentPath), OUTPUT_FOLDER_PATH)
            If Not IO.Directory.Exists(folderPath) Then
                Message(locale.CREATING_OUTPUT_FOLDER_MESSAGE, folderPath)
                IO.Directory.CreateDirectory(folderPath)
            End If

            For g As Integer = 0 To groups.Count - 1
                Dim filePath As String = IO.Path.Combine(folderPath, $"{fileName}{If(groups.Count > 1, $"-{g + 1}", "")}.{EXPORT_DWG_EXTENSION}")
                swPartDoc.ClearSelection2(True)
                For Each face In groups(g)
                    face.Select4(True, Nothing)
                Next
                Message(locale.EXPORTING_COMPONENT_MESSAGE, filePath)
                If swPart.ExportToDWG2(filePath, swPartDoc.GetPathName, swExportToDWG_e.swExportToDWG_ExportSelectedFacesOrLoops, EXPORT_SINGLEFILE_ENABLED OrElse USE_LEGACY_METHOD_MULTIFILE, Nothing, False, False, 0, Nothing) Then
                    Message(locale.EXPORT_COMPONENT_SUCCESS_MESSAGE, filePath, Color.Green)
                Else
                    Message(locale.EXPORT_COMPONENT_ERROR_MESSAGE, filePath, Color.Red)
                End If
            Next
            swPartDoc.ClearSelection2(True)
        Finally
            If target.SWComponent IsNot Nothing Then
                Message(locale.CLOSING_COMPONENT_DOCUMENT_MESSAGE, target.ComponentPath)
                swApp.CloseDoc(target.ComponentPath)
            End If
        End Try
    End Sub

End Class
