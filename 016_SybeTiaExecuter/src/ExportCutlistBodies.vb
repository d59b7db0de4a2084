' Exports bodies of the parts checked in a SolidWorks tree view: whole parts and bodies to STEP,
' sheet-metal flat patterns to DWG/DXF, and sheet-metal bodies to PDF drawings that can be merged
' into one PDF per part. SetCurrentConfig fills the private settings fields, and Execute validates
' them and sets the STEP AP preference. Execute then walks the selected tree through
' TraverseProcessNodes, which opens each part and hands it to ProcessPartBodies. That method
' routes each cut-list folder or standalone body through ProcessPartBody to the STEP, DWG and PDF
' writers. Output names come from decoder codes, with the configured folder as fallback.
Imports System.IO
Imports SybeTia.CCLib.Models.Tools
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.solidworksapi
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Helpers.DecoderManager
Imports SybeTia.CLib.Models
Imports SybeTia.Decoder
Imports SybeTia.Decoder.Models
Imports SybeTia.Decoder.Helper
Imports SybeTia.Decoder.Interfaces
Imports SybeTia.Decoder.Models.SW
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Tool object driven through IMCETool: Load must run first so swApp and mcd_sw_Version exist, and
''' SetCurrentConfig must fill the settings fields before Execute reads them. The Guid attribute
''' gives the class a fixed COM identity.
''' </summary>
<Runtime.InteropServices.Guid("5BB7063F-A8DF-4F9D-BED1-A97BF105CBD1")>
Public Class ExportCutlistBodies
    Implements IMCETool

    ''' <summary>
    ''' Shared message and progress console for every step of a run; Execute resets it, and once the
    ''' number of treatments is known it resets it again with that total so later AddStep calls
    ''' advance progress against it.
    ''' </summary>
    Private _ConsoleView As New MCEProgressConsole(5)
    ''' <summary>
    ''' Created in Load only when still Nothing and a SolidWorks instance is present; every MCD_SW
    ''' built during a run receives this same object.
    ''' </summary>
    Public Property mcd_sw_Version As SWVersion
    ''' <summary>
    ''' Tree limited to parts, weldments, sheet-metal and solid bodies; Execute takes its checked
    ''' selection through GetSelectedNodesTree, and the traversal reads each node's IsChecked, Type,
    ''' Childs and ReferenceInstance.
    ''' </summary>
    Private _MainView As New ucSWTreeView(_ConsoleView,
                                          {
                    SWTreeViewCompType_e.Part,
                    SWTreeViewCompType_e.Weldment,
                    SWTreeViewCompType_e.SheetMetal,
                    SWTreeViewCompType_e.SolidBody
                    }.ToList,
                                          True)
    ''' <summary>
    ''' Settings menu bound to this tool; GetConfigView hands it the available configurations before
    ''' returning it.
    ''' </summary>
    Private _ConfigView As New toolSettingsMenu(Me)
    Private _ToolData As Tool
    ''' <summary>
    ''' Kept from SetCurrentConfig so validation messages can replace a property's code name with
    ''' its localized title.
    ''' </summary>
    Private _CurrentConfig As MCEToolConfig

    ''' <summary>
    ''' The settings fields below are loaded in SetCurrentConfig through NameOf, so each field name
    ''' doubles as the key of the matching property in GetDefaultConfig; renaming one side alone
    ''' leaves the field unloaded. OUTPUT_FOLDER_PATH is the fallback folder for every export and is
    ''' replaced by the root document's folder in Execute when empty.
    ''' </summary>
    Private OUTPUT_FOLDER_PATH As String
    ''' <summary>
    ''' The *_OUTPUT_NAME_CODE fields are decoder expressions resolved by
    ''' MCD_ObjectHelper.Get_Decoded_Value against the part or cut list being exported; the result
    ''' becomes the file name, or a full path when it carries an absolute folder.
    ''' </summary>
    Private DWG_SHEETMETAL_OUTPUT_NAME_CODE As String
    Private STEP_SHEETMETAL_OUTPUT_NAME_CODE As String
    Private PDF_SHEETMETAL_OUTPUT_NAME_CODE As String
    Private PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE As String
    Private STEP_WELDMENT_OUTPUT_NAME_CODE As String
    Private STEP_SOLIDBODY_OUTPUT_NAME_CODE As String
    Private STEP_PART_OUTPUT_NAME_CODE As String
    Private EXPORT_STEP_ENABLED As Boolean
    ''' <summary>
    ''' Written to the swStepAP user preference for the duration of a run and restored afterwards;
    ''' GetDefaultConfig offers 242, 214 and 203, with 214 as default.
    ''' </summary>
    Private STEP_SAVE_FORMAT As Integer
    Private EXPORT_STEP_EXTENSION As String
    Private EXPORT_DWG_ENABLED As Boolean
    Private EXPORT_DWG_EXTENSION As String
    Private EXPORT_PDF_SHEETMETAL_ENABLED As Boolean
    ''' <summary>
    ''' When set together with EXPORT_PDF_SHEETMETAL_ENABLED, the per-body PDFs of one part are
    ''' merged into a single file and then deleted.
    ''' </summary>
    Private EXPORT_PDF_SHEETMETAL_SINGLEFILE As Boolean
    Private PDF_DRAWING_TEMPLATE_PATH As String
    ''' <summary>
    ''' Name of the drawing custom property that receives the cut-list folder name, or the body name
    ''' with its index for standalone bodies.
    ''' </summary>
    Private CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME As String

    ''' <summary>
    ''' One PDF that SavePdfDocument wrote successfully; IndexTitle becomes its bookmark in the
    ''' merged file.
    ''' </summary>
    Public Class PdfExportItem
        Public Property FilePath As String
        Public Property IndexTitle As String
    End Class

    ''' <summary>
    ''' Sheet size and zone margins read from the drawing template; each usable size is the sheet
    ''' size minus the two opposite margins.
    ''' </summary>
    Private Class SheetProperties
        Public Property Width As Double
        Public Property Height As Double
        Public Property UsableWidth As Double
        Public Property UsableHeight As Double
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
    End Class

    ''' <summary>
    ''' Views placed on the PDF drawing; all three stay Nothing when the flat-pattern view could not
    ''' be inserted.
    ''' </summary>
    Private Class PdfViewsResult
        Public Property FlatPatternView As View
        Public Property FrontView As View
        Public Property TopView As View
    End Class

    ''' <summary>
    ''' Set by Execute before the traversal starts; when True, TraverseProcessNodes leaves each
    ''' processed part open, does not release its COM objects and does not reactivate the initial
    ''' document.
    ''' </summary>
    Dim isExecutingInPartDoc As Boolean = False

    ''' <summary>
    ''' Set in Load; used to activate, close and create documents and to read and write user
    ''' preferences.
    ''' </summary>
    Dim swApp As SldWorks

    ''' <summary>
    ''' Progress counters: TotalTreatments comes from ucSWTreeView.CountTotalTreatments at the start
    ''' of Execute, and CompletedTreatments is raised by AddCompletedProgressMessage.
    ''' </summary>
    Dim TotalTreatments As Integer
    Dim CompletedTreatments As Integer

    ' COMMON
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load

        ' Stored in the field because Execute and the traversal use the field, not a parameter.
        Me.swApp = SwApp


        ' The tree is built from the document ModelDoc_getDoc returns for this tool.
        Dim swModel As ModelDoc2 = SWFunctions.ModelDoc_getDoc(SwApp, Me)

        _MainView.BuildTree(swModel, False)

        ' Created only once, so a version set earlier survives later Load calls.
        If mcd_sw_Version Is Nothing AndAlso Not swApp Is Nothing Then
            mcd_sw_Version = New SWVersion(SwApp)
        End If

    End Sub

    ' COMMON and recursive
    Public Sub TraverseProcessNodes(ByRef treeNode As SWTreeViewNode, ByRef OriginalMcInstance As MCD_MC)

        ' Walks the selected tree depth first: folder nodes only recurse, and every other node is
        ' treated as a component whose part is activated, switched to the configuration the
        ' component references, rebuilt, optionally saved whole to STEP and then passed to
        ' ProcessPartBodies. A Nothing node ends that branch silently.
        If treeNode Is Nothing Then Return

        If treeNode.Type = SWTreeViewCompType_e.Folder Then
            For Each ChildNode In treeNode.Childs
                TraverseProcessNodes(ChildNode, OriginalMcInstance)
                ' Gracefully encourage garbage collection after each child (c# interop)
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Next

        Else ' Is a component
            ' Reported before the checked test, so unchecked components also appear in the
            ' console.
            AddProgressMessage(treeNode.Name)

            ' A component is processed when it is checked itself or has at least one checked
            ' child; a checked child alone exports bodies but not the whole-part STEP, which needs
            ' the node itself checked.
            If (Not treeNode.IsChecked AndAlso Not treeNode.Childs.Any(Function(f) f.IsChecked)) Then Return

            ' ReferenceInstance must hold the Component2; when it is Nothing the node is reported
            ' in red and skipped.
            Dim swComp As Component2 = treeNode.ReferenceInstance

            If swComp Is Nothing Then
                Dim message_args As New Dictionary(Of String, String) From {{"TARGET_NAME", treeNode.Name}}
                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.INVALID_COMPONENT_REFERENCE_ERROR_CONSOLE_MESSAGE, message_args), Color.Red)
                Return
            End If

            ' Set mode to PartDoc
            Dim swModel As ModelDoc2 = swComp.GetModelDoc2
            ' When GetModelDoc2 returns Nothing the component is passed over without a message.
            If swModel IsNot Nothing Then
                ' ByRef receivers for the error and warning codes of the activate and save calls
                ' below.
                Dim swErrs As Long = 0
                Dim swWarns As Long = 0

                ' Set Config
                swModel = swApp.ActivateDoc3(swModel.GetPathName, True, swOpenDocOptions_e.swOpenDocOptions_Silent, swErrs)
                ' ActivateDoc3 makes the part the active document; its configuration is switched
                ' only when it differs from the one the component references, and the rebuild that
                ' follows brings bodies and cut lists up to date for that configuration.
                If swModel.ConfigurationManager.ActiveConfiguration.Name <> swComp.ReferencedConfiguration Then
                    swModel.ShowConfiguration2(swComp.ReferencedConfiguration)
                End If

                swModel.ForceRebuild3(False)

                ' Part descriptor wrapped into an MCD_SW and an instance model tied to the run's
                ' root MC; this instance is what the whole-part name code is decoded against.
                Dim MCD_Part As MCD_SW_Part = MCD_ObjectHelper.GenerateDoc(swModel, Nothing, treeNode.ParentGlobalQuantity)
                Dim MCD_SW_ as New MCD_SW(mcd_sw_Version, MCD_Part, Nothing, Nothing)
                Dim MCD_AsInstance As New MCDInstance_Model(MCD_SW_, OriginalMcInstance, Nothing)

                ' Whole-part STEP is written only when the node itself is checked, not when only
                ' children are.
                If EXPORT_STEP_ENABLED AndAlso treeNode.IsChecked Then

                    Dim step_name As String = $"{MCD_ObjectHelper.Get_Decoded_Value(STEP_PART_OUTPUT_NAME_CODE, MCD_AsInstance)}.{EXPORT_STEP_EXTENSION}"
                    Dim folderPath As String = CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(step_name)
                    If step_name = $".{EXPORT_STEP_EXTENSION}" Then
                        step_name = $"{MCD_AsInstance.SW.DOC.Name}{step_name}"

                    End If
                    ' Without an absolute folder in the decoded name the configured
                    ' OUTPUT_FOLDER_PATH is used; for example "Bracket-Default.STEP" under
                    ' "D:\Out" gives "D:\Out\Bracket-Default.STEP", while a rooted name such as
                    ' "E:\Parts\Bracket.STEP" is returned unchanged by Path.Combine.
                    If folderPath = String.Empty Then
                        folderPath = OUTPUT_FOLDER_PATH
                    End If

                    Dim step_Path = System.IO.Path.Combine(folderPath, step_name)
                    ' Invalid characters are removed from the complete path, which is then used
                    ' both to create the folder and to save.
                    step_Path = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(step_Path)
                    Dim message_args As New Dictionary(Of String, String) From {{"TARGET_NAME", step_Path}}
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.EXPORTING_PART_STEP_CONSOLE_MESSAGE, message_args))

                    ' CreateDirectory does nothing when the folder exists and creates every
                    ' missing parent otherwise.
                    Directory.CreateDirectory(CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(step_Path))
                    ' SaveAs4 writes the whole part to step_Path; Execute has already set the
                    ' swStepAP preference for this run.
                    swModel.SaveAs4(step_Path, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, swErrs, swWarns)

                    ' Each whole-part STEP counts as one completed treatment.
                    AddCompletedProgressMessage()
                End If

                ' Every body is hidden and shown again and the part saved before its bodies are
                ' exported.
                HideAndShowAllPartBodies(swModel)

                ProcessPartBodies(swModel, treeNode, MCD_Part, OriginalMcInstance)

                ' Outside part-document mode the part is closed, both COM references to it are
                ' released, and the document the run started from is activated again before the
                ' next sibling is processed.
                If Not isExecutingInPartDoc Then
                    swApp.CloseDoc(swModel.GetPathName)
                    If swModel IsNot Nothing Then
                        If Not isExecutingInPartDoc Then
                            ' Ensure COM object is released
                            SWFunctions.FinalReleaseCom(MCD_Part.SwModel)
                            SWFunctions.FinalReleaseCom(swModel)
                            MCD_Part = Nothing
                            swModel = Nothing
                        End If
                    End If
                    swModel = swApp.ActivateDoc3(OriginalMcInstance.INITIALDOC.Path, False, swOpenDocOptions_e.swOpenDocOptions_Silent, swErrs)

                End If

            End If

        End If

    End Sub

    ' COMMON
    Public Sub ProcessPartBodies(ByRef swModel As ModelDoc2, ByRef treeNode As SWTreeViewNode, ByRef MCD_Part As IMCD_SW_Part, ByRef MCD_OriginalMC As MCD_MC)

        ' Collects the PDFs written for this part so they can be merged at the end. The cut-list
        ' lookup on the next line uses IIf, which evaluates both arguments, so
        ' PartDoc_GetCutlistBodyFeatures runs even for nodes flagged IsNonCutlistFolderPart and
        ' only its result is dropped.
        Dim pdfExportItems As New List(Of PdfExportItem)

        ' Iterate features of type SolidBodySheetMetal
        ' ONLY USED TO IDENTIFY SHEET-METAL FEATURES TO EXPORT THEIR FLAT-PATTERN
        Dim cutlistFeatures As List(Of Feature) = IIf(treeNode.IsNonCutlistFolderPart, New List(Of Feature), SWFunctions.PartDoc_GetCutlistBodyFeatures(swModel, True, False))

        ' Cut-list path: each cut-list folder is matched to a checked child node by name.
        ' Parts with no cut-list folders, or flagged as non-cut-list, use the
        ' standard-body path below.
        If cutlistFeatures.Count > 0 Then

            ' Folders without a matching checked child node of sheet-metal, weldment or solid-body
            ' type are skipped without a message.
            For Each swCutlistBodyFeature As Feature In cutlistFeatures

                ' Matching is by exact name; if several children share the name, FirstOrDefault
                ' takes the first checked one.
                Dim treeNodeBodyFolder As SWTreeViewNode = treeNode.Childs.FirstOrDefault(Function(f) _
                    f.IsChecked AndAlso f.Name = swCutlistBodyFeature.Name AndAlso Not f.IsNonCutlistFolderPart)

                If treeNodeBodyFolder Is Nothing Then Continue For

                Dim type As SWTreeViewCompType_e = treeNodeBodyFolder.Type
                If type <> SWTreeViewCompType_e.SheetMetal AndAlso type <> SWTreeViewCompType_e.Weldment AndAlso type <> SWTreeViewCompType_e.SolidBody Then Continue For

                Dim args As New Dictionary(Of String, String) From {{"TARGET_NAME", treeNodeBodyFolder.Name}}
                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.PROCESSING_BODY_CONSOLE_MESSAGE, args))

                If swCutlistBodyFeature Is Nothing Then
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.INVALID_BODY_REFERENCE_ERROR_CONSOLE_MESSAGE, args), Color.Red)
                    Continue For
                End If

                ' Cut-list descriptor built from the part descriptor and this folder feature; it
                ' is the only object in the MCD_SW, so cut-list tokens in the name codes resolve
                ' against this folder.
                Dim swCutlist As MCD_SW_CutList = MCD_ObjectHelper.GenerateCutList(MCD_Part, swCutlistBodyFeature, treeNodeBodyFolder.ParentGlobalQuantity)
                Dim MCD_SW_as As New MCD_SW(mcd_sw_Version, Nothing, Nothing, swCutlist)
                Dim MCD_AsInstance As New MCDInstance_Model(MCD_SW_as, MCD_OriginalMC, Nothing)

                ProcessPartBody(
                    swModel,
                    swCutlistBodyFeature,
                    MCD_AsInstance,
                    pdfExportItems
                )
            Next

        Else

            ' The index counts only bodies actually found; a checked child with no matching body
            ' is reported and skipped without advancing it. Example: checked A, B (missing), C
            ' gives A index 0 and C index 1.
            Dim bodyIndex As Integer = 0

            ' Standard bodies are matched to checked child nodes by body name; a name with no body
            ' is reported in red.
            Dim solidBodies As List(Of Body2) = SWFunctions.PartDoc_GetStandardBodies(swModel)

            For Each selectedNode In treeNode.Childs.Where(Function(node) node.IsChecked)

                Dim swSolidBody As Body2 = solidBodies.FirstOrDefault(Function(body) body.Name = selectedNode.Name)

                Dim args As New Dictionary(Of String, String) From {{"TARGET_NAME", selectedNode.Name}}

                If swSolidBody Is Nothing Then
                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.INVALID_BODY_REFERENCE_ERROR_CONSOLE_MESSAGE, args), Color.Red)
                    Continue For
                End If

                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.PROCESSING_BODY_CONSOLE_MESSAGE, args))

                ' Standalone bodies are decoded against the part itself, not a cut list;
                ' ProcessPartBody appends body name and index to the part code so their file names
                ' differ.
                Dim MCD_SW_as As New MCD_SW(mcd_sw_Version, MCD_Part, Nothing, Nothing)
                Dim MCD_AsInstance As New MCDInstance_Model(MCD_SW_as, MCD_OriginalMC, Nothing)

                ProcessPartBody(
                    swModel,
                    swSolidBody,
                    MCD_AsInstance,
                    pdfExportItems,
                    isNonCutlist:=True,
                    bodyIndex:=bodyIndex
                )

                ' Unlike the cut-list branch, each standalone body counts as one completed
                ' treatment.
                bodyIndex += 1
                AddCompletedProgressMessage()
            Next

        End If

        ' The merge runs once per part, after all its bodies, and only when at least one PDF was
        ' recorded; the merged name decodes against the part descriptor.
        If EXPORT_PDF_SHEETMETAL_ENABLED = True AndAlso EXPORT_PDF_SHEETMETAL_SINGLEFILE = True AndAlso pdfExportItems.Any() Then

            Dim MCD_SW_as As New MCD_SW(mcd_sw_Version, MCD_Part, Nothing, Nothing)
            Dim MCD_AsInstance As New MCDInstance_Model(MCD_SW_as, MCD_OriginalMC, Nothing)

            MergePdfExportsToSingleFile(pdfExportItems, MCD_AsInstance)
        End If
    End Sub

    ' COMMON Process part body to each step and dwg file
    Public Sub ProcessPartBody(
            ByRef swModel As ModelDoc2,
            ByRef bodyOrFeature As Object,
            ByRef MCD_Instance As MCDInstance_Model,
            ByRef pdfExportItems As List(Of PdfExportItem),
            Optional isNonCutlist As Boolean = False,
            Optional bodyIndex As Integer = 0)

        ' The SelectData created here is handed to the STEP writer for selecting the body.
        Dim swSelectionManager As SelectionMgr = swModel.SelectionManager
        Dim swModelExt As ModelDocExtension = swModel.Extension
        Dim swPart As PartDoc = swModel
        Dim swDataObj As SelectData = swSelectionManager.CreateSelectData

        Dim swBody As Body2
        Dim swCutList As Feature = Nothing


        ' The name code depends on the branch: standalone bodies use STEP_PART_OUTPUT_NAME_CODE
        ' with "_<body>_<index>" appended, cut-list folders use the code for their cut-list type.
        Dim effectiveStepCode As String = String.Empty
        Dim featureRootCutListType As swCutListType_e = Nothing

        ' Anything passed as a standalone body that is not a Body2 ends the call without output.
        If isNonCutlist Then
            swBody = TryCast(bodyOrFeature, Body2)
            If swBody Is Nothing Then Exit Sub

            ' The suffix is added to the code text before decoding. Example: code "<X>" for body
            ' "Boss-Extrude1" at index 2 becomes "<X>_Boss-Extrude1_2".
            effectiveStepCode = $"{STEP_PART_OUTPUT_NAME_CODE}_{swBody.Name}_{bodyIndex}"

        Else
            swCutList = TryCast(bodyOrFeature, Feature)

            If swCutList Is Nothing Then Exit Sub

            ' GetSpecificFeature2 of the cut-list feature gives its BodyFolder; a folder with no
            ' bodies ends the call before GetBodies is indexed.
            Dim swBodyFolder As BodyFolder = swCutList.GetSpecificFeature2
            If swBodyFolder.GetBodyCount <= 0 Then Exit Sub

            ' The numeric cut-list type picks the code: 2 selects the sheet-metal code, 3 the
            ' weldment code and 1 the solid-body code. Any other value leaves effectiveStepCode as
            ' String.Empty, which is decoded as is.
            featureRootCutListType = swBodyFolder.GetCutListType
            ' Get body type
            Select Case featureRootCutListType
                Case CType(2, swCutListType_e) : effectiveStepCode = STEP_SHEETMETAL_OUTPUT_NAME_CODE
                Case CType(3, swCutListType_e) : effectiveStepCode = STEP_WELDMENT_OUTPUT_NAME_CODE
                Case CType(1, swCutListType_e) : effectiveStepCode = STEP_SOLIDBODY_OUTPUT_NAME_CODE
            End Select

            ' Only the folder's first body is passed on to the writers.
            swBody = swBodyFolder.GetBodies(0)
        End If

        ' Each writer checks its own enabled flag, so all of them are called in turn and skip
        ' themselves when off.
        ProcessSaveBodyToStep(swModelExt, swBody, swCutList, swDataObj, MCD_Instance, effectiveStepCode)

        ' DWG/DXF is produced only for cut-list folders of type 2, the same value that selected
        ' the sheet-metal STEP code.
        If Not isNonCutlist AndAlso featureRootCutListType = CType(2, swCutListType_e) Then
            ProcessSaveBodyToDwg(swModel, swBody, swCutList, swDataObj, MCD_Instance)
        End If

        ' Called for every body; it returns at once unless PDF export is on and the body is sheet
        ' metal.
        ProcessSaveBodyToPdf(swModel, swBody, swCutList, MCD_Instance, pdfExportItems, isNonCutlist, bodyIndex)

    End Sub

    ''' <summary>
    ''' Saves the part through ModelDocExtension.SaveAs3 right after selecting the given body; the
    ''' file name comes from effectiveStepCode and falls back to the configured output folder like
    ''' the whole-part STEP. Here an empty decoded name is not replaced by the document name.
    ''' </summary>
    Private Sub ProcessSaveBodyToStep(ByRef swModelExt As ModelDocExtension, ByRef swBody As Body2, ByRef swCutList As Feature, ByRef swSelData As SelectData, ByRef MCD_Instance As MCDInstance_Model, effectiveStepCode As String)
        If EXPORT_STEP_ENABLED Then
            ' Select body
            swBody.Select2(False, swSelData)

            ' Save to step
            Dim bodyName As String = If(swCutList IsNot Nothing, swCutList.Name, swBody.Name)
            ' The console label uses the cut-list folder name when there is one, otherwise the
            ' body name.
            Dim message_args As New Dictionary(Of String, String) From {{"TARGET_NAME", bodyName}}
            _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.EXPORTING_STEP_CONSOLE_MESSAGE, message_args))

            Dim errs As Long = 0
            Dim warns As Long = 0

            Dim step_name As String = $"{MCD_ObjectHelper.Get_Decoded_Value(effectiveStepCode, MCD_Instance)}.{EXPORT_STEP_EXTENSION}"
            Dim folderPath As String = CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(step_name)
            If folderPath = String.Empty Then
                folderPath = OUTPUT_FOLDER_PATH
            End If
            Dim step_Path = System.IO.Path.Combine(folderPath, step_name)
            step_Path = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(step_Path)

            Directory.CreateDirectory(CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(step_Path))

            ' Nothing is passed for the export data and advanced-options arguments; error and
            ' warning codes land in errs and warns.
            swModelExt.SaveAs3(
                 step_Path,
                 swSaveAsVersion_e.swSaveAsCurrentVersion,
                 swSaveAsOptions_e.swSaveAsOptions_Silent,
                 Nothing,
                 Nothing,
                 errs,
                 warns)

        End If
    End Sub
    ''' <summary>
    ''' Exports a sheet-metal body's flat pattern with PartDoc.ExportToDWG2: it finds the body's
    ''' FlatPattern feature, unsuppresses its suppressed sub-features and the feature itself,
    ''' exports, then suppresses the flat-pattern feature again.
    ''' </summary>
    Private Sub ProcessSaveBodyToDwg(ByRef swModel As ModelDoc2, ByRef swBody As Body2, ByRef swCutList As Feature, ByRef swSelData As SelectData, ByRef MCD_Instance As MCDInstance_Model)

        Dim swPart As PartDoc = swModel

        ' Save dwg body
        If EXPORT_DWG_ENABLED Then
            Dim errs As Long = 0
            Dim warns As Long = 0
            ' Cleared first so the later Select2 calls start from an empty selection.
            swModel.ClearSelection2(True)

            Dim bodyName As String = If(swCutList IsNot Nothing, swCutList.Name, swBody.Name)
            Dim message_args As New Dictionary(Of String, String) From {{"TARGET_NAME", bodyName}}
            _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.EXPORTING_DWG_DXF_CONSOLE_MESSAGE, message_args))

            ' GetFeatures returns the body's features as an array; the loop stops at the first one
            ' whose type name is "FlatPattern".
            Dim vFeatures As Object = swBody.GetFeatures
            Dim swSMFeature As Feature
            For i = 0 To UBound(vFeatures)
                swSMFeature = vFeatures(i)
                If swSMFeature.GetTypeName = "FlatPattern" Then
                    Dim swSubFeat As Feature = swSMFeature.GetFirstSubFeature
                    While Not swSubFeat Is Nothing
                        ' Suppressed sub-features are unsuppressed one at a time: select,
                        ' unsuppress, clear, select again.
                        If swSubFeat.IsSuppressed = True Then
                            swSubFeat.Select2(False, 0)
                            swModel.EditUnsuppress2()
                            swModel.ClearSelection2(True)
                            swSubFeat.Select2(False, 0)
                        End If
                        swSubFeat = swSubFeat.GetNextSubFeature
                    End While
                    ' Exit For keeps swSMFeature on the flat pattern; every other feature is
                    ' released and set to Nothing, so after a full loop without a match
                    ' swSMFeature is Nothing and no file is written.
                    Exit For
                End If
                SWFunctions.ReleaseCom(swSMFeature)
                swSMFeature = Nothing
            Next

            ' The flat-pattern feature itself is unsuppressed and left selected before the export.
            If Not swSMFeature Is Nothing Then
                swSMFeature.Select2(False, 0&)
                swModel.EditUnsuppress2()

                swModel.ClearSelection2(True)
                swSMFeature.Select2(False, 0&)

                ' First criterion to select all entities
                Dim swExportToDwgData(11) As Integer
                ' Entries 0 and 2 are set to 1 and all others to 0; the loop below folds the set
                ' entries into one integer.
                swExportToDwgData(0) = 1
                swExportToDwgData(1) = 0
                swExportToDwgData(2) = 1
                swExportToDwgData(3) = 0
                swExportToDwgData(4) = 0
                swExportToDwgData(5) = 0
                swExportToDwgData(6) = 0
                swExportToDwgData(7) = 0
                swExportToDwgData(8) = 0
                swExportToDwgData(9) = 0
                swExportToDwgData(10) = 0
                swExportToDwgData(11) = 0

                ' Each set entry adds 2 raised to its index, since iCounter times 1 is iCounter.
                ' With entries 0 and 2 set: 2^0 + 2^2 = 1 + 4 = 5, the value passed to
                ' ExportToDWG2.
                Dim kFactorToRegistryInteger As Long = 0
                For iCounter = 0 To 11
                    If (swExportToDwgData(iCounter) = 1) Then
                        kFactorToRegistryInteger += 2 ^ (iCounter * swExportToDwgData(iCounter))
                    End If
                Next
                ' Third criterion - DWG attributes (Defaults.)
                Dim dwgEraseAttributes(11) As Double
                ' Twelve zeros passed as the export's numeric array argument.
                For iCounter = 0 To 11
                    dwgEraseAttributes(iCounter) = 0
                Next

                ' Same naming rule as the STEP export: decoded code plus extension, configured
                ' output folder when no absolute folder is present, invalid characters removed,
                ' folder created. step_name holds the DWG/DXF name here.
                Dim step_name As String = $"{MCD_ObjectHelper.Get_Decoded_Value(DWG_SHEETMETAL_OUTPUT_NAME_CODE, MCD_Instance)}.{EXPORT_DWG_EXTENSION}"
                Dim folderPath As String = CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(step_name)
                If folderPath = String.Empty Then
                    folderPath = OUTPUT_FOLDER_PATH
                End If
                Dim dwgPath As String = System.IO.Path.Combine(folderPath, step_name)
                dwgPath = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(dwgPath)

                Directory.CreateDirectory(CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(dwgPath))
                ' The model's own path is given as the source, and the extension in dwgPath (DWG
                ' or DXF from the settings) names the output file.
                swPart.ExportToDWG2(dwgPath, swModel.GetPathName, 1, True, dwgEraseAttributes,
                               False, False, kFactorToRegistryInteger, Nothing)

                ' The flat pattern is suppressed again after the export, then the PartDoc and
                ' feature references are released.
                swSMFeature.Select2(False, 0)
                swModel.EditSuppress2()
                SWFunctions.ReleaseCom(swPart)
                SWFunctions.ReleaseCom(swSMFeature)
                swPart = Nothing
                swSMFeature = Nothing
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.EXPORT_FINISHED_CONSOLE_MESSAGE)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a one-sheet drawing from the PDF template for a sheet-metal body: flat pattern, front
    ''' and top views in three equal columns, one fitted scale, extreme dimensions, cut-list
    ''' properties, then saved as SLDDRW and PDF. Bodies that are not sheet metal, or PDF export
    ''' being off, produce nothing.
    ''' </summary>
    Private Sub ProcessSaveBodyToPdf(
        ByRef swModel As ModelDoc2,
        ByRef swBody As Body2,
        ByRef swCutList As Feature,
        ByRef MCD_Instance As MCDInstance_Model,
        ByRef pdfExportItems As List(Of PdfExportItem),
        Optional isNonCutlist As Boolean = False,
        Optional bodyIndex As Integer = 0)

        If EXPORT_PDF_SHEETMETAL_ENABLED AndAlso swBody.IsSheetMetal Then

            Dim isSingleFileExport As Boolean = EXPORT_PDF_SHEETMETAL_SINGLEFILE

            ' Bookmark title for the merged PDF; an empty decoded code falls back to the body name
            ' for standalone bodies and to the cut-list folder name otherwise.
            Dim pdfIndexTitle = MCD_ObjectHelper.Get_Decoded_Value(PDF_SHEETMETAL_OUTPUT_NAME_CODE, MCD_Instance)
            If String.IsNullOrWhiteSpace(pdfIndexTitle) Then
                pdfIndexTitle = If(isNonCutlist, swBody.Name, swCutList.Name)
            End If

            ' New drawing from the configured template, whose existence Execute checked; the same
            ' object is used as ModelDoc2 and as DrawingDoc.
            Dim swDrawDoc As ModelDoc2 = swApp.INewDocument2(PDF_DRAWING_TEMPLATE_PATH, 0, 0, 0)
            Dim swDrawing As DrawingDoc = swDrawDoc

            Dim topMargin, bottomMargin, leftMargin, rightMargin As Double
            ' The returned SheetProperties carries the same margins as the ByRef variables and is
            ' what the layout below reads.
            Dim sheetProps As SheetProperties = PrepareDrawingDocument(
                swModel, swDrawing, topMargin, bottomMargin, leftMargin, rightMargin)

            ' The usable width is split into three equal columns for flat pattern, front and top
            ' views. Example: width 0.297 with 0.01 margins leaves 0.277, columns about 0.0923
            ' wide with centers near 0.0562, 0.1485 and 0.2408; height 0.210 with 0.01 margins
            ' puts verticalCenter at 0.01 + 0.095 = 0.105.
            Dim sectionWidth As Double = sheetProps.UsableWidth / 3
            Dim verticalCenter As Double = sheetProps.TopMargin + (sheetProps.UsableHeight / 2)
            Dim leftSectionCenter As Double = sheetProps.LeftMargin + sectionWidth / 2
            Dim middleSectionCenter As Double = sheetProps.LeftMargin + sectionWidth + sectionWidth / 2
            Dim rightSectionCenter As Double = sheetProps.LeftMargin + 2 * sectionWidth + sectionWidth / 2

            Dim viewsResult As PdfViewsResult = CreatePdfViews(
                swDrawing, swModel, swBody, leftSectionCenter, middleSectionCenter, rightSectionCenter, verticalCenter)
            Dim swFlatView As View = viewsResult.FlatPatternView
            Dim swFrontView As View = viewsResult.FrontView
            Dim swTopView As View = viewsResult.TopView

            ' Without a flat pattern the drawing is closed and no PDF is written for this body.
            If swFlatView Is Nothing Then
                swApp.CloseDoc(swDrawing.GetPathName)
                Return
            End If

            ' Front and top may be Nothing; they are filtered out before the scale computation and
            ' skipped when the scale is applied.
            Dim listOfViews As New List(Of View)
            listOfViews.Add(swFlatView)
            listOfViews.Add(swFrontView)
            listOfViews.Add(swTopView)

            ' One scale for all views, computed from their outlines, the usable sheet size and the
            ' margin bounds, so the three views share a scale.
            Dim pdfScaleFactor As Double = ECBFunctions.ComputeFitToSheetScale(
                listOfViews.Where(Function(v) v IsNot Nothing),
                sheetProps.UsableWidth,
                sheetProps.UsableHeight,
                0.005,
                0.02,
                sheetProps.LeftMargin,
                sheetProps.Width - sheetProps.RightMargin,
                sheetProps.BottomMargin,
                sheetProps.Height - sheetProps.TopMargin,
                0.002)

            ' The scale is set on every view that exists, with a geometry update after each.
            swFlatView.ScaleDecimal = pdfScaleFactor
            swFlatView.UpdateViewDisplayGeometry()
            If swFrontView IsNot Nothing Then
                swFrontView.ScaleDecimal = pdfScaleFactor
                swFrontView.UpdateViewDisplayGeometry()
            End If
            If swTopView IsNot Nothing Then
                swTopView.ScaleDecimal = pdfScaleFactor
                swTopView.UpdateViewDisplayGeometry()
            End If

            ' Geometry is refreshed again for every view before GetOutline reads the view bounds
            ' below.
            swFlatView.UpdateViewDisplayGeometry()
            If swFrontView IsNot Nothing Then
                swFrontView.UpdateViewDisplayGeometry()
            End If
            If swTopView IsNot Nothing Then
                swTopView.UpdateViewDisplayGeometry()
            End If

            ' Each outline has four values, of which index 0 and 2 are used as left and right x
            ' bounds; leftOutline holds the top view's outline.
            Dim flatOutline() As Double = swFlatView.GetOutline()
            Dim frontOutline() As Double = If(swFrontView IsNot Nothing, swFrontView.GetOutline(), Nothing)
            Dim leftOutline() As Double = If(swTopView IsNot Nothing, swTopView.GetOutline(), Nothing)

            ' Flat-pattern dimensions may reach up to 0.003 left of the front view's left edge;
            ' without a front outline the limit is the sheet width minus the right margin.
            Dim flatMaxDimX As Double = If(frontOutline IsNot Nothing AndAlso frontOutline.Length = 4,
                frontOutline(0) - 0.003,
                sheetProps.Width - sheetProps.RightMargin)

            ' Front and top views get their extreme dimensions before the flat pattern.
            ApplyMainViewsExtremeDimensions(swDrawDoc,
                swFrontView, swTopView,
                flatOutline, frontOutline, leftOutline,
                sheetProps.Width, sheetProps.RightMargin, sheetProps.LeftMargin)

            ' Both counts start at zero and are passed ByRef; at zero ApplyFlatPatternDimensions
            ' reserves no extra space.
            Dim flatPatternVerticalBendDimCount As Integer = Nothing
            Dim flatPatternHorizontalBendDimCount As Integer = Nothing
            ApplyFlatPatternDimensions(swDrawDoc, swFlatView, flatOutline,
                sheetProps.LeftMargin, flatMaxDimX,
                flatPatternVerticalBendDimCount, flatPatternHorizontalBendDimCount)

            ' Final pass of PDF auto arrange dimensions
            SWFunctions.DrawingDoc_AutoArrangeDimensions(swFlatView, swDrawDoc, 0.02)
            ' Views that are Nothing are still passed to the arrange helper along with the others.
            SWFunctions.DrawingDoc_AutoArrangeDimensions(swFrontView, swDrawDoc, 0.02)
            SWFunctions.DrawingDoc_AutoArrangeDimensions(swTopView, swDrawDoc, 0.02)

            ' Standalone bodies get "<body name>_<index>" in the folder-name property, for example
            ' "Boss-Extrude1_0".
            CopyCustomProperties(swDrawDoc, swCutList, $"{swBody.Name}_{bodyIndex}", isNonCutlist)

            ' The file base name is decoded again from the same code as the title, without the
            ' body-name fallback.
            Dim pdfTargetName As String = MCD_ObjectHelper.Get_Decoded_Value(PDF_SHEETMETAL_OUTPUT_NAME_CODE, MCD_Instance)
            ' The ".txt" suffix only gives the helper a file name to split; the files written end
            ' in .PDF and .SLDDRW.
            Dim folderPath As String = CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty($"{pdfTargetName}.txt")
            If folderPath = String.Empty Then
                folderPath = OUTPUT_FOLDER_PATH
            End If
            ' PDF and drawing paths share the decoded base name and each gets its own
            ' invalid-character cleanup.
            Dim slddrwFilePath As String = Path.Combine(folderPath, pdfTargetName)
            Dim pdfPath As String = $"{slddrwFilePath}.PDF"
            Dim drawingPath As String = $"{slddrwFilePath}.SLDDRW"
            slddrwFilePath = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(slddrwFilePath)
            pdfPath = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(pdfPath)
            drawingPath = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(drawingPath)

            ' The folder is created from the PDF path; the drawing is saved into the same folder.
            Directory.CreateDirectory(CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(pdfPath))
            SavePdfDocument(swDrawDoc, pdfPath, drawingPath, pdfExportItems, pdfIndexTitle)

        End If
    End Sub

    ''' <summary>
    ''' Reads the current sheet's size and zone margins, taking index 0 as top, 1 as bottom, 3 as
    ''' left and 2 as right; the margins are returned ByRef and also copied into the result.
    ''' </summary>
    Private Function PrepareDrawingDocument(
        ByRef swModel As ModelDoc2,
        ByRef swDrawing As DrawingDoc,
        ByRef topMargin As Double,
        ByRef bottomMargin As Double,
        ByRef leftMargin As Double,
        ByRef rightMargin As Double) As SheetProperties

        Dim swDrawingSheet As Sheet = swDrawing.IGetCurrentSheet
        Dim sheetWidth, sheetHeight As Double

        swDrawingSheet.GetSize(sheetWidth, sheetHeight)
        ' The part model's selection is cleared before any views are inserted.
        swModel.ClearSelection2(True)

        topMargin = swDrawingSheet.GetZoneMargin(0)
        bottomMargin = swDrawingSheet.GetZoneMargin(1)
        leftMargin = swDrawingSheet.GetZoneMargin(3)
        rightMargin = swDrawingSheet.GetZoneMargin(2)

        ' Example: a 0.420 by 0.297 sheet with 0.01 on every side gives usable 0.400 by 0.277.
        Return New SheetProperties With {
            .Width = sheetWidth,
            .Height = sheetHeight,
            .UsableWidth = sheetWidth - leftMargin - rightMargin,
            .UsableHeight = sheetHeight - topMargin - bottomMargin,
            .TopMargin = topMargin,
            .BottomMargin = bottomMargin,
            .LeftMargin = leftMargin,
            .RightMargin = rightMargin
        }

    End Function

    ''' <summary>
    ''' Inserts the flat pattern in the left column, then the "*Front" and "*Top" views of the body
    ''' in the middle and right columns, all on the same vertical center.
    ''' </summary>
    Private Function CreatePdfViews(
        ByRef swDrawing As DrawingDoc,
        ByRef swModel As ModelDoc2,
        ByRef swBody As Body2,
        ByRef leftSectionCenter As Double,
        ByRef middleSectionCenter As Double,
        ByRef rightSectionCenter As Double,
        ByRef verticalCenter As Double) As PdfViewsResult

        Dim swFlatPattern As View = ECBFunctions.InsertFlatPatternView(
            swDrawing,
            swModel,
            swBody,
            leftSectionCenter,
            verticalCenter,
            0.0)

        ' Without a flat pattern the drawing is closed by its title and an empty result is
        ' returned; front and top are never inserted.
        If swFlatPattern Is Nothing Then
            swApp.CloseDoc(CType(swDrawing, ModelDoc2).GetTitle)
            Return New PdfViewsResult()
        End If

        ' Front and top inserts are not checked here; either can be Nothing and the caller handles
        ' that.
        Dim swFrontView As View = ECBFunctions.InsertBodyView(
            swDrawing,
            swModel,
            swBody,
            "*Front",
            middleSectionCenter,
            verticalCenter,
            0.0)

        ' swLeftView holds the "*Top" view and is returned as TopView.
        Dim swLeftView As View = ECBFunctions.InsertBodyView(
            swDrawing,
            swModel,
            swBody,
            "*Top",
            rightSectionCenter,
            verticalCenter,
            0.0)

        Return New PdfViewsResult With {
            .FlatPatternView = swFlatPattern,
            .FrontView = swFrontView,
            .TopView = swLeftView
        }
    End Function

    ''' <summary>
    ''' Adds extreme dimensions to the front and top views, each confined to an x range bounded by
    ''' the neighbouring views' outlines with a 0.003 gap, or by the sheet margins when an outline
    ''' is missing.
    ''' </summary>
    Private Sub ApplyMainViewsExtremeDimensions(
        ByRef swDrawDoc As ModelDoc2,
        ByRef frontView As View,
        ByRef topView As View,
        ByRef flatOutline() As Double,
        ByRef frontOutline() As Double,
        ByRef leftOutline() As Double,
        ByRef sheetWidth As Double,
        ByRef rightMargin As Double,
        ByRef leftMargin As Double)

        Dim frontViewMinDimY As Double = If(frontOutline IsNot Nothing AndAlso frontOutline.Length = 4,
        frontOutline(0), Nothing)

        ' The front view's range starts 0.003 right of the flat-pattern outline, or at the left
        ' margin without one.
        Dim flatMinDimX As Double = If(flatOutline IsNot Nothing AndAlso flatOutline.Length = 4,
            flatOutline(2) + 0.003, leftMargin)

        ' It ends 0.003 left of the top view's outline, or at sheet width minus right margin.
        Dim leftMaxDimY As Double = If(leftOutline IsNot Nothing AndAlso leftOutline.Length = 4,
            leftOutline(0) - 0.003, sheetWidth - rightMargin)

        ' The top view's range starts 0.003 right of the front view and runs to sheet width minus
        ' right margin.
        Dim topMinDimX As Double = If(frontOutline IsNot Nothing AndAlso frontOutline.Length = 4,
            frontOutline(2) + 0.003, leftMargin)

        ' Views that were not created get no dimensions.
        If frontView IsNot Nothing Then
            ECBFunctions.AddExtremeDimensionsToView(swDrawDoc, frontView, 0.0, 0.0, flatMinDimX, leftMaxDimY, Nothing)
        End If

        If topView IsNot Nothing Then
            ECBFunctions.AddExtremeDimensionsToView(swDrawDoc, topView, 0.0, 0.0, topMinDimX, sheetWidth - rightMargin, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Adds extreme dimensions to the flat pattern within leftMargin to flatMaxDimX, reserving
    ''' extra space that grows with the bend-dimension counts.
    ''' </summary>
    Private Sub ApplyFlatPatternDimensions(
        ByRef swDrawDoc As ModelDoc2,
        ByRef swView As View,
        ByRef flatOutline() As Double,
        ByRef leftMargin As Double,
        ByRef flatMaxDimX As Double,
        ByRef flatPatternVerticalBendDimCount As Integer,
        ByRef flatPatternHorizontalBendDimCount As Integer)

        ' Each bend dimension reserves 0.006 on top of a 0.008 base, and none are reserved at
        ' zero. Example: 3 gives 3 * 0.006 + 0.008 = 0.026.
        Dim availableFlatPatternHeightForDim As Double = If(flatPatternVerticalBendDimCount > 0,
            (flatPatternVerticalBendDimCount * 0.006) + 0.008, 0.0)

        Dim availableFlatPatternWidthForDim As Double = If(flatPatternHorizontalBendDimCount > 0,
            (flatPatternHorizontalBendDimCount * 0.006) + 0.008, 0.0)

        ECBFunctions.AddExtremeDimensionsToView(
            swDrawDoc,
            swView,
            availableFlatPatternHeightForDim,
            availableFlatPatternWidthForDim,
            leftMargin,
            flatMaxDimX,
            True)

    End Sub

    ''' <summary>
    ''' Replaces the drawing's custom properties with those of the cut-list folder and writes the
    ''' folder-identification property.
    ''' </summary>
    Private Sub CopyCustomProperties(ByRef swDrawDoc As ModelDoc2, ByRef swCutList As Feature, ImportedBodyName As String, isNonCutlist As Boolean)

        Dim swDrawCustPropMgr As CustomPropertyManager = swDrawDoc.Extension.CustomPropertyManager("")
        Dim swCutListCustPropNames = swDrawCustPropMgr.GetNames

        ' Every existing drawing property, template ones included, is deleted first.
        If swCutListCustPropNames IsNot Nothing Then
            For Each cutListPropName In swCutListCustPropNames
                swDrawCustPropMgr.Delete2(cutListPropName)
            Next
        End If

        If Not isNonCutlist AndAlso swCutList IsNot Nothing Then
            Dim cutListNames As Object = swCutList.CustomPropertyManager.GetNames
            If cutListNames IsNot Nothing Then
                For Each cutListPropName In cutListNames
                    Dim cutListPropValue As String = ""
                    Dim resolvedValue As String = ""
                    Dim wasResolved As Boolean = False

                    ' Properties whose type is unknown are not copied.
                    Dim swPropType As swCustomInfoType_e = swCutList.CustomPropertyManager.GetType2(cutListPropName)
                    If swPropType <> swCustomInfoType_e.swCustomInfoUnknown Then
                        Dim linkToProperty As Boolean = False
                        ' Get6 returns both the raw and the resolved value; the resolved text is
                        ' used when wasResolved, so expressions arrive as their evaluated result.
                        swCutList.CustomPropertyManager.Get6(cutListPropName, False, cutListPropValue, resolvedValue, wasResolved, linkToProperty)

                        Dim propValue As String = If(wasResolved, resolvedValue, cutListPropValue)
                        ' DeleteAndAdd replaces an existing entry of the same name with the
                        ' cut-list type and value.
                        swDrawCustPropMgr.Add3(cutListPropName, swPropType, propValue, CInt(swCustomPropAddOption_e.swCustomPropertyDeleteAndAdd))
                    End If
                Next
            End If

            ' Written last, so the folder name overrides any copied property with the same name.
            swDrawCustPropMgr.Add3(CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME, swCustomInfoType_e.swCustomInfoText, swCutList.Name, CInt(swCustomPropAddOption_e.swCustomPropertyReplaceValue))

        Else
            ' Standalone bodies, or a missing cut list, get ImportedBodyName in that property.
            swDrawCustPropMgr.Add3(CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME, swCustomInfoType_e.swCustomInfoText, ImportedBodyName, CInt(swCustomPropAddOption_e.swCustomPropertyReplaceValue))
        End If

    End Sub

    ''' <summary>
    ''' Saves the drawing as SLDDRW and PDF with the current sheet only, records the PDF for merging
    ''' only when the PDF save returns True, and closes the drawing on every path.
    ''' </summary>
    Private Sub SavePdfDocument(ByRef swDrawDoc As ModelDoc2, ByRef pdfFilePath As String, ByRef slddrwFilePath As String, ByRef pdfExportItems As List(Of PdfExportItem), ByRef pdfIndexTitle As String)
        Dim exportPdfData As ExportPdfData = swApp.GetExportFileData(swExportDataFileType_e.swExportPdfData)

        ' Without PDF export data neither file is saved.
        If exportPdfData Is Nothing Then
            swApp.CloseDoc(swDrawDoc.GetPathName)
            Return
        End If

        ' Rebuilt before saving so the added views and dimensions are current.
        swDrawDoc.ForceRebuild3(False)
        exportPdfData.SetSheets(swExportDataSheetsToExport_e.swExportData_ExportCurrentSheet, Nothing)

        Dim err As Long
        Dim warns As Long

        Dim message_args As New Dictionary(Of String, String) From {{"TARGET_NAME", pdfFilePath}}
        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.PDF_EXPORT_TARGET_PREPARED_CONSOLE_MESSAGE, message_args))
        ' The SLDDRW is saved first, after which the drawing's path is this file, the one CloseDoc
        ' uses below.
        swDrawDoc.SaveAs4(slddrwFilePath, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, err,
                          warns)

        If swDrawDoc.Extension.SaveAs(pdfFilePath, swSaveAsVersion_e.swSaveAsCurrentVersion, swSaveAsOptions_e.swSaveAsOptions_Silent, exportPdfData, err, warns) Then
            pdfExportItems.Add(New PdfExportItem With {.FilePath = pdfFilePath, .IndexTitle = pdfIndexTitle})
        End If

        swApp.CloseDoc(swDrawDoc.GetPathName)
    End Sub

    ' COMMON
    Public Sub Execute() Implements IMCETool.Execute

        ' Validates the settings, reporting every problem before giving up, then runs the export
        ' over the selected tree. The console is finished after either outcome, and garbage
        ' collection runs in Finally.
        Try

            _ConsoleView.Reset()
            Dim valid As Boolean = True

            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CONFIGURATIONS_DATA_CONSOLE_MESSAGE)

            ' At least one of the three export formats must be on.
            If Not EXPORT_STEP_ENABLED AndAlso
                Not EXPORT_DWG_ENABLED AndAlso
                Not EXPORT_PDF_SHEETMETAL_ENABLED Then
                _ConsoleView.AddMessage(
                    LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.NO_EXPORT_FORMAT_SELECTED_ERROR_CONSOLE_MESSAGE,
                    Color.Red)
                valid = False
            End If

            ' Required values are checked only for enabled formats; empty, Nothing or whitespace
            ' counts as missing.
            If EXPORT_DWG_ENABLED Then
                If Not IsRequiredTextValid(DWG_SHEETMETAL_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(DWG_SHEETMETAL_OUTPUT_NAME_CODE))
                    valid = False
                End If

                If Not IsRequiredTextValid(EXPORT_DWG_EXTENSION) Then
                    AddInvalidConfigMessage(NameOf(EXPORT_DWG_EXTENSION))
                    valid = False
                End If
            End If

            ' All four STEP name codes are required when STEP is on, whatever body types the tree
            ' holds.
            If EXPORT_STEP_ENABLED Then
                If Not IsRequiredTextValid(STEP_SHEETMETAL_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(STEP_SHEETMETAL_OUTPUT_NAME_CODE))
                    valid = False
                End If

                If Not IsRequiredTextValid(STEP_WELDMENT_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(STEP_WELDMENT_OUTPUT_NAME_CODE))
                    valid = False
                End If

                If Not IsRequiredTextValid(STEP_SOLIDBODY_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(STEP_SOLIDBODY_OUTPUT_NAME_CODE))
                    valid = False
                End If

                If Not IsRequiredTextValid(STEP_PART_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(STEP_PART_OUTPUT_NAME_CODE))
                    valid = False
                End If

                If Not IsRequiredTextValid(EXPORT_STEP_EXTENSION) Then
                    AddInvalidConfigMessage(NameOf(EXPORT_STEP_EXTENSION))
                    valid = False
                End If
            End If

            ' The template path must be non-blank and exist; a missing file is reported with the
            ' property's localized title when the config has one.
            If EXPORT_PDF_SHEETMETAL_ENABLED Then
                If Not IsRequiredTextValid(PDF_DRAWING_TEMPLATE_PATH) Then
                    AddInvalidConfigMessage(NameOf(PDF_DRAWING_TEMPLATE_PATH))
                    valid = False
                ElseIf Not IO.File.Exists(PDF_DRAWING_TEMPLATE_PATH) Then
                    Dim propertyTitle As String = NameOf(PDF_DRAWING_TEMPLATE_PATH)
                    Dim config_property = _CurrentConfig?.Properties.FirstOrDefault(Function(p) p.Name = NameOf(PDF_DRAWING_TEMPLATE_PATH))
                    If config_property IsNot Nothing Then
                        config_property.RefreshTitle(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies)
                        propertyTitle = config_property.Title
                    End If
                    _ConsoleView.AddMessage($"'{propertyTitle}' {LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_DOESNT_EXIST_MESSAGE}", Color.Red)
                    valid = False
                End If

                If Not IsRequiredTextValid(PDF_SHEETMETAL_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(PDF_SHEETMETAL_OUTPUT_NAME_CODE))
                    valid = False
                End If

                ' The merged-file name code is required only when merging is on.
                If EXPORT_PDF_SHEETMETAL_SINGLEFILE AndAlso
                   Not IsRequiredTextValid(PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE) Then
                    AddInvalidConfigMessage(NameOf(PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE))
                    valid = False
                End If
            End If


            If valid Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CONFIGURATIONS_DATA_SUCCEED_CONSOLE_MESSAGE)


                ' Without a document the run reports that the tool needs a SolidWorks document and
                ' does nothing else.
                Dim swModel As ModelDoc2 = SWFunctions.ModelDoc_getDoc(swApp, Me)

                If swModel IsNot Nothing Then

                    ' The previous STEP AP preference is saved here and restored after the inner
                    ' Try, so it comes back even when processing throws.
                    Dim prevSaveVers As Integer = 0
                    If EXPORT_STEP_ENABLED Then
                        prevSaveVers = swApp.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP)
                        swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP, STEP_SAVE_FORMAT)
                    End If

                    Try

                        '--------------------------------------------------------------------------------------------

                        ' Get tree root nodes
                        Dim tree As SWTreeViewNode = _MainView.GetSelectedNodesTree()

                        ' Exit Try jumps past End Try, so the preference restore and the release
                        ' below still run.
                        If tree Is Nothing Then
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.INVALID_ROOT_NODE_ERROR_CONSOLE_MESSAGE, Color.Red)
                            Exit Try
                        End If

                        ' Root document descriptor with quantity 1; its MC is passed to every node
                        ' as the root instance.
                        Dim MCD_OriginalMC As IMCD_SW_Doc = MCD_ObjectHelper.GenerateDoc(swModel, Nothing, 1)

                        Dim swDocType As swDocumentTypes_e = MCD_ObjectHelper.GetDocType(swModel)
                        ' Must be set before the traversal, which reads it for every component.
                        isExecutingInPartDoc = (swDocType = swDocumentTypes_e.swDocPART)

                        Dim MCD_SW_ as New MCD_SW(mcd_sw_Version, MCD_OriginalMC, Nothing, Nothing)
                        Dim MCD_AsInstance As New MCDInstance_Model(MCD_SW_, MCD_OriginalMC, Nothing)

                        ' Console progress is sized to the counted treatments when there are any.
                        TotalTreatments = 0
                        ucSWTreeView.CountTotalTreatments(tree, TotalTreatments, True)
                        CompletedTreatments = 0
                        If TotalTreatments > 0 Then
                            _ConsoleView.Reset(TotalTreatments)
                        End If

                        ' An empty output folder is replaced by the root document's folder; the
                        ' field keeps it until SetCurrentConfig loads again.
                        If String.IsNullOrEmpty(OUTPUT_FOLDER_PATH) Then OUTPUT_FOLDER_PATH = MCD_OriginalMC.FolderPath

                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.STARTING_TREE_PROCESS_CONSOLE_MESSAGE)

                        TraverseProcessNodes(tree, MCD_AsInstance.MC)

                        ' The root document is rebuilt after every part has been processed.
                        swModel.ForceRebuild3(False)

                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_FINISHED)

                    Catch ex As Exception
                        _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
                    End Try

                    ' Restores the user's STEP AP setting read before the run.
                    If EXPORT_STEP_ENABLED Then
                        swApp.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swStepAP, prevSaveVers)
                    End If

                    '---------------------------------------------------------------------------
                    ' Unload current model doc
                    If swModel IsNot Nothing Then
                        ' Final release of the root model reference.
                        SWFunctions.FinalReleaseCom(swModel)
                        swModel = Nothing
                    End If
                Else
                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(Me), Color.Red)
                End If

            End If

            ' Runs whether or not validation passed.
            _ConsoleView.Finish()

        Finally
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub
    ''' <summary>
    ''' Merges the recorded PDFs, in the order they were saved, into one file with one bookmark per
    ''' source pointing at its first page, then deletes the source PDFs in Finally whether or not
    ''' the merge succeeded.
    ''' </summary>
    Private Sub MergePdfExportsToSingleFile(ByRef pdfExportItems As List(Of PdfExportItem), ByRef partInstance As MCDInstance_Model)

        If pdfExportItems Is Nothing OrElse pdfExportItems.Any() = False Then Return

        Dim pdfIndexTitle = MCD_ObjectHelper.Get_Decoded_Value(PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE, partInstance)
        If String.IsNullOrWhiteSpace(pdfIndexTitle) Then
            pdfIndexTitle = $"{partInstance.SW.DOC.Name}-SheetMetal"
        End If

        Dim pdf_name As String = $"{pdfIndexTitle}.PDF"
        ' Same folder rule as the other exports: absolute folder from the name, otherwise the
        ' configured output folder.
        Dim targetPDF As String = CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(pdf_name)
        If targetPDF = String.Empty Then
            targetPDF = OUTPUT_FOLDER_PATH
        End If
        targetPDF = Path.Combine(targetPDF, pdf_name)
        targetPDF = CLib.Helpers.FolderHelper.RemoveInvalidPathCharacters(targetPDF)

        Directory.CreateDirectory(CLib.Helpers.FolderHelper.GetAbsoluteFolderPathOrEmpty(targetPDF))
        Dim outputPdf As New PdfSharp.Pdf.PdfDocument()
        Try
            For Each item In pdfExportItems

                ' Entries with no path, or whose file no longer exists, are skipped.
                If item Is Nothing OrElse String.IsNullOrWhiteSpace(item.FilePath) Then Continue For

                If Not IO.File.Exists(item.FilePath) Then Continue For

                ' Opened in Import mode, which PdfSharp requires for pages that are added to
                ' another document.
                Using inputPdf = PdfSharp.Pdf.IO.PdfReader.Open(item.FilePath, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                    If inputPdf Is Nothing OrElse inputPdf.PageCount = 0 Then Continue For

                    Dim firstImportedPage As PdfSharp.Pdf.PdfPage = Nothing

                    ' Example: A with 2 pages then B with 1 page gives a 3-page file with bookmark
                    ' A on page 1 and B on page 3.
                    For pageIndex = 0 To inputPdf.PageCount - 1
                        Dim importedPage = outputPdf.AddPage(inputPdf.Pages(pageIndex))
                        If firstImportedPage Is Nothing Then
                            firstImportedPage = importedPage
                        End If
                    Next

                    If firstImportedPage IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(item.IndexTitle) Then
                        outputPdf.Outlines.Add(item.IndexTitle, firstImportedPage, True)
                    End If
                End Using
            Next

            ' The file is saved only when at least one page was imported; otherwise nothing is
            ' written and no message appears.
            If outputPdf.PageCount > 0 Then
                outputPdf.Save(targetPDF)
                Dim message_args As New Dictionary(Of String, String) From {
                    {"OUTPUT_FILE_PATH", targetPDF}
                }
                _ConsoleView.AddMessage(
                    LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.MERGED_PDF_CREATED_CONSOLE_MESSAGE, message_args))
            End If

        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        Finally
            ' After closing the output, each source PDF is deleted; delete errors are ignored so
            ' one locked file does not stop the rest.
            outputPdf.Close()

            For Each item In pdfExportItems
                If item Is Nothing OrElse String.IsNullOrWhiteSpace(item.FilePath) Then Continue For

                Try
                    If IO.File.Exists(item.FilePath) Then
                        IO.File.Delete(item.FilePath)
                    End If
                Catch
                End Try
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Console line naming the component being treated.
    ''' </summary>
    Private Sub AddProgressMessage(targetName As String)
        Dim message_args As New Dictionary(Of String, String) From {
            {"TARGET_NAME", targetName}
        }
        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, message_args))
    End Sub

    ''' <summary>
    ''' Raises the completed count, reports "completed of total" and advances the console progress
    ''' by one step.
    ''' </summary>
    Private Sub AddCompletedProgressMessage()
        CompletedTreatments += 1
        Dim message_args As New Dictionary(Of String, String) From {
            {"COMPLETED", CompletedTreatments.ToString},
            {"TOTAL", TotalTreatments.ToString}
        }
        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.PROGRESS_X_OF_Y_COMPLETED_CONSOLE_MESSAGE, message_args))
        _ConsoleView.AddStep()
    End Sub

    ''' <summary>
    ''' Empty, Nothing and whitespace-only values are all invalid.
    ''' </summary>
    Private Function IsRequiredTextValid(value As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(value)
    End Function

    ''' <summary>
    ''' Shows the localized title when the property exists in _CurrentConfig, otherwise the raw
    ''' field name.
    ''' </summary>
    Private Sub AddInvalidConfigMessage(configPropertyName As String)
        Dim propertyTitle As String = configPropertyName
        Dim config_property = _CurrentConfig?.Properties.FirstOrDefault(Function(p) p.Name = configPropertyName)
        If config_property IsNot Nothing Then
            config_property.RefreshTitle(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies)
            propertyTitle = config_property.Title
        End If
        Dim invalidTitle As String = LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE
        _ConsoleView.AddMessage($"'{propertyTitle}' {invalidTitle}", Color.Red)
    End Sub

    ''' <summary>
    ''' Keeps the config for later title lookups and loads every settings field by its NameOf key.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        _CurrentConfig = config
        ' Reloading here also overwrites a folder that Execute filled in from the document.
        OUTPUT_FOLDER_PATH = config.GetPropertyValue(NameOf(OUTPUT_FOLDER_PATH), False)
        DWG_SHEETMETAL_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(DWG_SHEETMETAL_OUTPUT_NAME_CODE), False)
        STEP_SHEETMETAL_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(STEP_SHEETMETAL_OUTPUT_NAME_CODE), False)
        PDF_SHEETMETAL_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(PDF_SHEETMETAL_OUTPUT_NAME_CODE), False)
        PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE), False)
        STEP_WELDMENT_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(STEP_WELDMENT_OUTPUT_NAME_CODE), False)
        STEP_SOLIDBODY_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(STEP_SOLIDBODY_OUTPUT_NAME_CODE), False)
        STEP_PART_OUTPUT_NAME_CODE = config.GetPropertyValue(NameOf(STEP_PART_OUTPUT_NAME_CODE), False)
        EXPORT_STEP_ENABLED = config.GetPropertyValue(NameOf(EXPORT_STEP_ENABLED), True)
        STEP_SAVE_FORMAT = config.GetPropertyValue(NameOf(STEP_SAVE_FORMAT), True)
        EXPORT_STEP_EXTENSION = config.GetPropertyValue(NameOf(EXPORT_STEP_EXTENSION), True)
        EXPORT_DWG_ENABLED = config.GetPropertyValue(NameOf(EXPORT_DWG_ENABLED), False)
        EXPORT_DWG_EXTENSION = config.GetPropertyValue(NameOf(EXPORT_DWG_EXTENSION), True)
        EXPORT_PDF_SHEETMETAL_ENABLED = config.GetPropertyValue(NameOf(EXPORT_PDF_SHEETMETAL_ENABLED), False)
        EXPORT_PDF_SHEETMETAL_SINGLEFILE = config.GetPropertyValue(NameOf(EXPORT_PDF_SHEETMETAL_SINGLEFILE), False)
        PDF_DRAWING_TEMPLATE_PATH = config.GetPropertyValue(NameOf(PDF_DRAWING_TEMPLATE_PATH), False)
        CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME = config.GetPropertyValue(NameOf(CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME), False)
    End Sub

    ' COMMON
    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies
    End Function

    ' COMMON
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    ' SPECIFIC Build config data for each case
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        ' Default configuration; property names come from NameOf, so they match the keys
        ' SetCurrentConfig reads.
        Dim cfg As New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }

        ' Name codes are built with SeparatorCharString between tokens; cut-list codes are limited
        ' through DecoderAllowedSWObjects to Cutlist, while the whole-part STEP and merged-PDF
        ' codes are limited to Part.
        cfg.Properties = New List(Of MCProperty) From {
            New MCProperty With {
                .Name = NameOf(OUTPUT_FOLDER_PATH),
                .Type = MCPropertyType_e.FolderPath,
                .Value = ""
            },
            New MCProperty With {
                .Name = NameOf(DWG_SHEETMETAL_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Material>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Sheet Metal Thickness>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PARENTDOC{SeparatorCharString}CFG{SeparatorCharString}PROP{SeparatorCharString}COMPANY_Ref>_<SW{SeparatorCharString}CUTLIST{SeparatorCharString}ITEM_NUMBER>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}TOTAL_QUANTITY>",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Cutlist}.ToList
            },
            New MCProperty With {
                .Name = NameOf(STEP_SHEETMETAL_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Material>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Description>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PARENTDOC{SeparatorCharString}CFG{SeparatorCharString}PROP{SeparatorCharString}COMPANY_Ref>_<SW{SeparatorCharString}CUTLIST{SeparatorCharString}ITEM_NUMBER>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}TOTAL_QUANTITY>",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Cutlist}.ToList
            },
            New MCProperty With {
                .Name = NameOf(PDF_SHEETMETAL_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Material>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Description>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PARENTDOC{SeparatorCharString}CFG{SeparatorCharString}PROP{SeparatorCharString}COMPANY_Ref>_<SW{SeparatorCharString}CUTLIST{SeparatorCharString}ITEM_NUMBER>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}TOTAL_QUANTITY>",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Cutlist}.ToList
            },
            New MCProperty With {
                .Name = NameOf(PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}DOC{SeparatorCharString}NAME>-<SW{SeparatorCharString}DOC{SeparatorCharString}CFG{SeparatorCharString}NAME>-SheetMetal",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Part}.ToList
            },
            New MCProperty With {
                .Name = NameOf(STEP_WELDMENT_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Material>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Description>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PARENTDOC{SeparatorCharString}CFG{SeparatorCharString}PROP{SeparatorCharString}COMPANY_Ref>_<SW{SeparatorCharString}CUTLIST{SeparatorCharString}ITEM_NUMBER>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}TOTAL_QUANTITY>",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Cutlist}.ToList
            },
            New MCProperty With {
                .Name = NameOf(STEP_SOLIDBODY_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Material>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PROP{SeparatorCharString}Description>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}PARENTDOC{SeparatorCharString}CFG{SeparatorCharString}PROP{SeparatorCharString}COMPANY_Ref>_<SW{SeparatorCharString}CUTLIST{SeparatorCharString}ITEM_NUMBER>+<SW{SeparatorCharString}CUTLIST{SeparatorCharString}TOTAL_QUANTITY>",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Cutlist}.ToList
            },
            New MCProperty With {
                .Name = NameOf(STEP_PART_OUTPUT_NAME_CODE),
                .Type = MCPropertyType_e.Text,
                .Value = $"<SW{SeparatorCharString}DOC{SeparatorCharString}NAME>-<SW{SeparatorCharString}DOC{SeparatorCharString}CFG{SeparatorCharString}NAME>",
                .DecoderAllowedSWObjects = {MCDAllowedSWObjectInstanceBlock_e.Part}.ToList
            },
            New MCProperty With {
                .Name = NameOf(EXPORT_STEP_ENABLED),
                .Type = MCPropertyType_e.Boolean,
                .Value = True
            },
            New MCProperty With {
                .Name = NameOf(STEP_SAVE_FORMAT),
                .Type = MCPropertyType_e.Option,
                .Options = New List(Of MCProperty) From {
                    New MCProperty With {
                        .Name = "STEP_SAVE_FORMAT_AP242_OPT",
                        .Type = MCPropertyType_e.IntNumber,
                        .Value = 242
                    },
                    New MCProperty With {
                        .Name = "STEP_SAVE_FORMAT_AP214_OPT",
                        .Type = MCPropertyType_e.IntNumber,
                        .Value = 214
                    },
                    New MCProperty With {
                        .Name = "STEP_SAVE_FORMAT_AP203_OPT",
                        .Type = MCPropertyType_e.IntNumber,
                        .Value = 203
                    }
                },
            .Value = .Options.Where(Function(prop) prop.Name = "STEP_SAVE_FORMAT_AP214_OPT").First
            },
            New MCProperty With {
                .Name = NameOf(EXPORT_STEP_EXTENSION),
                .Type = MCPropertyType_e.Option,
                .Options = New List(Of MCProperty) From {
                    New MCProperty With {
                        .Name = "EXPORT_STEP_EXTENSION_STP_OPT",
                        .Type = MCPropertyType_e.Text,
                        .Value = "STP"
                    },
                    New MCProperty With {
                        .Name = "EXPORT_STEP_EXTENSION_STEP_OPT",
                        .Type = MCPropertyType_e.Text,
                        .Value = "STEP"
                    }
                },
                .Value = .Options.Where(Function(prop) prop.Name = "EXPORT_STEP_EXTENSION_STEP_OPT").First
            },
            New MCProperty With {
                .Name = NameOf(EXPORT_DWG_ENABLED),
                .Type = MCPropertyType_e.Boolean,
                .Value = True
            },
            New MCProperty With {
                .Name = NameOf(EXPORT_DWG_EXTENSION),
                .Type = MCPropertyType_e.Option,
                .Options = New List(Of MCProperty) From {
                    New MCProperty With {
                        .Name = "EXPORT_DWG_EXTENSION_DWG_OPT",
                        .Type = MCPropertyType_e.Text,
                        .Value = "DWG"
                    },
                    New MCProperty With {
                        .Name = "EXPORT_DWG_EXTENSION_DXF_OPT",
                        .Type = MCPropertyType_e.Text,
                        .Value = "DXF"
                    }
                },
                .Value = .Options.Where(Function(prop) prop.Name = "EXPORT_DWG_EXTENSION_DWG_OPT").First
            },
            New MCProperty With {
                .Name = NameOf(EXPORT_PDF_SHEETMETAL_ENABLED),
                .Type = MCPropertyType_e.Boolean,
                .Value = False
            },
            New MCProperty With {
                .Name = NameOf(EXPORT_PDF_SHEETMETAL_SINGLEFILE),
                .Type = MCPropertyType_e.Boolean,
                .Value = False
            },
            New MCProperty With {
                .Name = NameOf(PDF_DRAWING_TEMPLATE_PATH),
                .Type = MCPropertyType_e.OpenFilePath,
                .Value = "",
                .DependencyLogic = MCPropertyDependencyLogic_e.Or,
                .Dependencies = {".drwdot"}.ToList
            },
            New MCProperty With {
                .Name = NameOf(CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME),
                .Type = MCPropertyType_e.Text,
                .Value = "CUTLIST_FOLDER_NAME"
            }
        }

        ' Option properties take one of their option entries as value (AP214 with 214, STEP, DWG);
        ' PDF export and merging start off, the template path lists ".drwdot" as its dependency,
        ' and the folder-name property defaults to CUTLIST_FOLDER_NAME.
        Return cfg

    End Function

    ''' <summary>
    ''' Hides and shows every body of the part, then saves it silently; any exception is reported in
    ''' orange-red and the traversal carries on.
    ''' </summary>
    Private Sub HideAndShowAllPartBodies(ByRef swModel As ModelDoc2)
        Dim swErr As Long
        Dim swWarn As Long

        Try
            Dim swPart As PartDoc = swModel
            ' GetBodies2 returns Nothing when the part has no bodies, which ends the call without
            ' saving.
            Dim vBodies As Object = swPart.GetBodies2(CInt(swBodyType_e.swAllBodies), False)
            If vBodies Is Nothing Then Exit Sub

            For i = 0 To UBound(vBodies)
                Dim swBody As Body2 = vBodies(i)
                If Not swBody Is Nothing Then
                    ' Hidden and shown back to back, so each body ends visible.
                    swBody.HideBody(True)
                    swBody.HideBody(False)
                End If
                SWFunctions.ReleaseCom(swBody)
                swBody = Nothing
            Next i

            SWFunctions.ReleaseCom(swPart)
            swPart = Nothing

            ' Saved after every body has been shown again, writing to the part's own file.
            swModel.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent, swErr, swWarn)
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.OrangeRed)
        End Try
    End Sub

    ''' <summary>
    ''' The tree view the host displays and the run reads its selection from.
    ''' </summary>
    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

    ''' <summary>
    ''' The configurations are pushed into the menu before it is returned.
    ''' </summary>
    Public Function GetConfigView(configs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(configs)
        Return _ConfigView
    End Function


    ''' <summary>
    ''' The setter overwrites the incoming tool's Title with the localized title before storing it.
    ''' </summary>
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportCutlistBodies.TITLE
            _ToolData = value
        End Set
    End Property

End Class
