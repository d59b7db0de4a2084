' Finds hole-wizard features in the active SolidWorks document, sorts them into a colored category
' tree, and paints the faces of those holes with the chosen colors. InitLoad or initialLoad fills
' detectedDocHoles by walking the component tree with TraverseComponent in "list-feature" mode.
' LoadCategoriesData, or LoadConfig for a JSON file, then builds DisplayCategoriesData from those
' holes, and LoadNodes mirrors it into TreeViewCategoryHoles. Apply puts the holes to paint into
' tmpHoleList, walks the tree again in "paint-feature-faces" mode, and then in
' "sup-unsup-transformed" mode so mirror and pattern features take up the new colors. Node Tags
' hold category or hole Ids, which link tree selection and color edits back to the data.
Imports System.IO
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.SWLib
Imports Newtonsoft.Json
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class UserControlPaintHoles

    ''' <summary>
    ''' Chooses what Apply does: All paints every root category, Selected paints the tree selection,
    ''' and Undefined, the default, only logs a message.
    ''' </summary>
    Public Enum ApplyType_e
        Undefined = 0
        All = 1
        Selected = 2
    End Enum
    Private Enum FaceType_e
        Outer = 0
        BlindHole = 1
        ThroughHole = 2
        ContainsCutouts = 3
    End Enum
    ''' <summary>
    ''' Holes targeted by the current paint pass. PaintFacesWithAssociatedHoleFeature reads it, so
    ''' it must be assigned before any "paint-feature-faces" traversal.
    ''' </summary>
    Private tmpHoleList As List(Of Hole)
    ''' <summary>
    ''' Root categories shown in the tree. LoadCategoriesData and LoadConfig each replace the whole
    ''' list, and Id lookups search it recursively.
    ''' </summary>
    Private DisplayCategoriesData As List(Of Category)
    ''' <summary>
    ''' Rebuilt from empty by ListAllFeatures. A feature is added at most once per name returned by
    ''' GetNameForSelection.
    ''' </summary>
    Private detectedDocHoles As List(Of Hole) ' all holes detected in document
    Private doneChilds As List(Of String) 'array for used childs
    ''' <summary>
    ''' Compared with GetTypeName2 to recognise hole-wizard features while listing.
    ''' </summary>
    Private Const HOLE_WZR_TYPE As String = "HoleWzd"
    ''' <summary>
    ''' Built from the first three entries of the model's (or root component's) material property
    ''' array, used as the red, green and blue arguments.
    ''' </summary>
    Private defaultBodyColor As Color
    Private swApp As SldWorks
    ''' <summary>
    ''' Path of the JSON configuration to auto-load. An empty string means no custom file has been
    ''' given.
    ''' </summary>
    Private customPath As String = ""
    ''' <summary>
    ''' Set to True when a non-empty path arrives, which makes InitLoad use customAutoLoad instead
    ''' of the built-in categories.
    ''' </summary>
    Private customAutoLoadEnabled As Boolean = False
    ''' <summary>
    ''' Starts as True so the first InitLoad that finds an open document loads data. It is cleared
    ''' after a load and set again whenever the path changes.
    ''' </summary>
    Private customPathChanged As Boolean = True
    Private ApplyType As ApplyType_e = ApplyType_e.Undefined

    Private ConsoleView As MCEProgressConsole
    ''' <summary>
    ''' Keeps the console that receives every progress, success and error message from this control.
    ''' </summary>
    Public Sub New(ConsoleView As MCEProgressConsole)
        InitializeComponent()
        Me.ConsoleView = ConsoleView

    End Sub


    ''' <summary>
    ''' Loads only if the path changed since the last load and a document is active. If there is no
    ''' active document the flag stays set, so a later call tries again. Otherwise a repeated call
    ''' does nothing, which keeps the tree and any colors edited in it.
    ''' </summary>
    Public Sub InitLoad(SwApp As SldWorks)
        Me.swApp = SwApp
        'do initial load
        If customPathChanged Then
            If Not customAutoLoadEnabled Then
                If SwApp.ActiveDoc IsNot Nothing Then
                    initialLoad()
                    customPathChanged = False
                End If
            Else
                If SwApp.ActiveDoc IsNot Nothing Then
                    customAutoLoad()
                    customPathChanged = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a value that differs from the stored path marks a reload; sending the same path twice
    ''' makes the second call do nothing. An empty value clears the path but leaves
    ''' customAutoLoadEnabled as it was.
    ''' </summary>
    Public Sub CFG_AUTO_LOAD_CONFIG_PATH_CHANGE(NewValue As String)
        If NewValue <> customPath Then
            customPathChanged = True
            customPath = NewValue
            If NewValue <> "" Then
                customAutoLoadEnabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the mode that Apply reads on its next call. Nothing is painted here.
    ''' </summary>
    Public Sub CFG_APPLY_TO_TYPE_CHANGE(NewValue As ApplyType_e)
        ApplyType = NewValue
    End Sub
    ''' <summary>
    ''' Fills captions from the current locale. UseCompatibleTextRendering = False makes these
    ''' controls draw text with GDI (TextRenderer) rather than GDI+.
    ''' </summary>
    Private Sub FormPaintHoles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelCurrentColor.UseCompatibleTextRendering = False
        ButtonExport.UseCompatibleTextRendering = False
        ButtonImport.UseCompatibleTextRendering = False
        LabelCurrentColor.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.CURRENT_COLOR_TITLE
        ButtonExport.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.EXPORT_TITLE
        ButtonImport.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.IMPORT_TITLE
        gbColors.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.COLORS_TITLE
        GroupBoxCurrentPaletteColor.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.CURRENT_PALETTE_COLOR_TITLE

        GroupBoxPaletteColor.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.PALETTE_COLOR_TITLE
    End Sub

    ''' <summary>
    ''' Builds the default categories first, because LoadConfig fills holes from detectedDocHoles,
    ''' which initialLoad populates. If reading or parsing the file throws, the defaults built just
    ''' before remain in the tree and the error goes to the console.
    ''' </summary>
    Public Sub customAutoLoad()
        Try

            initialLoad()
            LoadConfig(customPath)

        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters: ListAllFeatures must fill detectedDocHoles before LoadCategoriesData
    ''' filters it by type. Any failure, for example with no active document, is logged in red
    ''' rather than thrown.
    ''' </summary>
    Public Sub initialLoad()

        Try
            ListAllFeatures()
            LoadCategoriesData()
        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the built-in two-level hierarchy. The top-level groups have no color or types here,
    ''' and their child categories each carry a color and a list of hole-wizard type codes. Each
    ''' child's Holes list is filtered from detectedDocHoles as the list is built, so it reflects
    ''' the document as it was at the last ListAllFeatures.
    ''' </summary>
    Public Sub LoadCategoriesData()
        ' The codes are swWzdHoleTypes_e values cast from integers. A detected hole goes into
        ' every category whose list contains its Type, so a code listed under two categories would
        ' show that hole twice in the tree.
        DisplayCategoriesData = New List(Of Category) From {
            New Category With {
               .Title = "Slot",
               .Categories = New List(Of Category) From {
                    New Category With {
                        .Title = "Counterbore Slot",
                        .Color = Color.Blue,
                        .associatedTypes = New List(Of swWzdHoleTypes_e) From {
                            CType(57, swWzdHoleTypes_e), CType(58, swWzdHoleTypes_e), CType(59, swWzdHoleTypes_e), CType(60, swWzdHoleTypes_e),
                            CType(61, swWzdHoleTypes_e), CType(62, swWzdHoleTypes_e), CType(63, swWzdHoleTypes_e), CType(64, swWzdHoleTypes_e),
                            CType(65, swWzdHoleTypes_e), CType(66, swWzdHoleTypes_e), CType(67, swWzdHoleTypes_e), CType(68, swWzdHoleTypes_e)},
                        .Holes = GetHolesFolderedByType(.associatedTypes)
                    },
                    New Category With {
                       .Title = "Countersink Slot",
                       .Color = Color.Green,
                       .associatedTypes = New List(Of swWzdHoleTypes_e) From {
                            CType(71, swWzdHoleTypes_e), CType(78, swWzdHoleTypes_e), CType(76, swWzdHoleTypes_e), CType(77, swWzdHoleTypes_e),
                            CType(90, swWzdHoleTypes_e), CType(79, swWzdHoleTypes_e), CType(69, swWzdHoleTypes_e), CType(70, swWzdHoleTypes_e),
                            CType(72, swWzdHoleTypes_e), CType(73, swWzdHoleTypes_e), CType(74, swWzdHoleTypes_e), CType(75, swWzdHoleTypes_e)},
                       .Holes = GetHolesFolderedByType(.associatedTypes)
                    }
                }
           },
           New Category With {
            .Title = "Hole",
            .Categories = New List(Of Category) From {
                    New Category With {
                       .Title = "Counterbore hole",
                       .Color = Color.Yellow,
                       .associatedTypes = New List(Of swWzdHoleTypes_e) From {
                            CType(10, swWzdHoleTypes_e), CType(11, swWzdHoleTypes_e), CType(12, swWzdHoleTypes_e), CType(13, swWzdHoleTypes_e),
                            CType(2, swWzdHoleTypes_e), CType(7, swWzdHoleTypes_e), CType(14, swWzdHoleTypes_e), CType(15, swWzdHoleTypes_e),
                            CType(16, swWzdHoleTypes_e), CType(17, swWzdHoleTypes_e), CType(18, swWzdHoleTypes_e), CType(19, swWzdHoleTypes_e),
                            CType(20, swWzdHoleTypes_e), CType(21, swWzdHoleTypes_e), CType(4, swWzdHoleTypes_e), CType(9, swWzdHoleTypes_e)},
                       .Holes = GetHolesFolderedByType(.associatedTypes)
                    },
                    New Category With {
                        .Title = "Countersink hole",
                        .Color = Color.Red,
                        .associatedTypes = New List(Of swWzdHoleTypes_e) From {
                            CType(24, swWzdHoleTypes_e), CType(43, swWzdHoleTypes_e), CType(29, swWzdHoleTypes_e), CType(30, swWzdHoleTypes_e),
                            CType(45, swWzdHoleTypes_e), CType(44, swWzdHoleTypes_e), CType(3, swWzdHoleTypes_e), CType(8, swWzdHoleTypes_e),
                            CType(22, swWzdHoleTypes_e), CType(23, swWzdHoleTypes_e), CType(25, swWzdHoleTypes_e), CType(26, swWzdHoleTypes_e),
                            CType(27, swWzdHoleTypes_e), CType(28, swWzdHoleTypes_e), CType(0, swWzdHoleTypes_e), CType(5, swWzdHoleTypes_e)},
                        .Holes = GetHolesFolderedByType(.associatedTypes)
                    },
                    New Category With {
                        .Title = "Tapped hole",
                        .Color = Color.Orange,
                        .associatedTypes = New List(Of swWzdHoleTypes_e) From {
                            CType(31, swWzdHoleTypes_e), CType(46, swWzdHoleTypes_e), CType(47, swWzdHoleTypes_e), CType(32, swWzdHoleTypes_e),
                            CType(56, swWzdHoleTypes_e), CType(1, swWzdHoleTypes_e), CType(6, swWzdHoleTypes_e), CType(33, swWzdHoleTypes_e),
                            CType(48, swWzdHoleTypes_e), CType(50, swWzdHoleTypes_e), CType(49, swWzdHoleTypes_e), CType(51, swWzdHoleTypes_e),
                            CType(34, swWzdHoleTypes_e), CType(35, swWzdHoleTypes_e), CType(36, swWzdHoleTypes_e), CType(52, swWzdHoleTypes_e),
                            CType(54, swWzdHoleTypes_e), CType(53, swWzdHoleTypes_e), CType(55, swWzdHoleTypes_e)},
                        .Holes = GetHolesFolderedByType(.associatedTypes)
                    },
                    New Category With {
                        .Title = "Pipe Tapped hole",
                        .Color = Color.Pink,
                        .associatedTypes = New List(Of swWzdHoleTypes_e) From {
                            CType(37, swWzdHoleTypes_e), CType(38, swWzdHoleTypes_e), CType(39, swWzdHoleTypes_e),
                            CType(40, swWzdHoleTypes_e), CType(41, swWzdHoleTypes_e), CType(42, swWzdHoleTypes_e)},
                        .Holes = GetHolesFolderedByType(.associatedTypes)
                    }
            }
           }
            }

        ' LoadNodes is an Async function with no Await, so it runs to completion synchronously
        ' here.
        LoadNodes()
    End Sub
    ''' <summary>
    ''' Keeps the detected holes whose Type equals any listed code, and Distinct drops repeats by
    ''' Hole equality. An empty type list gives an empty result, and an unloaded detectedDocHoles
    ''' throws.
    ''' </summary>
    Public Function GetHolesFolderedByType(associatedTypes As List(Of swWzdHoleTypes_e)) As List(Of Hole)
        Return detectedDocHoles.Where(Function(hole) associatedTypes.Any(Function(type) type = hole.Type)).Distinct().ToList
    End Function
    ''' <summary>
    ''' Recursively sets white or black text on a node and all its descendants so the text stays
    ''' readable on each node's BackColor.
    ''' </summary>
    Public Sub ApplyCorrectForeColorToNodes(node As TreeNode)
        node.ForeColor = If(isColorDark(node.BackColor), Color.White, Color.Black)
        For Each childNode As TreeNode In node.Nodes
            ApplyCorrectForeColorToNodes(childNode)
        Next
    End Sub
    ''' <summary>
    ''' Weighted luminance from 0 to 1, with dark meaning below 0.45. For Color.Blue (0,0,255) the
    ''' value is 0.114, so it is dark and gets white text. For Color.Orange (255,165,0) the value is
    ''' (76.2+96.9)/255 ≈ 0.68, so it gets black text.
    ''' </summary>
    Public Function isColorDark(ByVal color As Color) As Boolean
        Return ((0.299 * color.R + 0.587 * color.G + 0.114 * color.B) / 255) < 0.45
    End Function
    ''' <summary>
    ''' Returns nodes for objCat's child categories, not for objCat itself. Each child node holds
    ''' its own subcategory nodes first and then its hole nodes. A child with neither subcategories
    ''' nor holes gets no node, so empty leaves are hidden.
    ''' </summary>
    Public Function ListNodes(objCat As Category) As TreeNode()

        Dim Cats As New List(Of TreeNode)
        For Each i In objCat.Categories
            Dim CatNode As TreeNode

            'list childs
            Dim ChildNodes() As TreeNode = (New List(Of TreeNode)).ToArray()
            If i.Categories.Count > 0 Or i.Holes.Count > 0 Then
                If i.Categories.Count > 0 Then
                    ChildNodes = ListNodes(i)
                End If
                If i.Holes.Count > 0 Then
                    ' Passes the subcategory nodes in so that the hole nodes come after them under
                    ' the same parent.
                    ChildNodes = ListNodesFromCategoryHoles(i.Holes, i.Color, ChildNodes)
                End If

                CatNode = New TreeNode(i.Title, ChildNodes)

                ' Both Name and Tag carry the Id. The selection and color handlers read the Tag
                ' back to find the category.
                CatNode.Name = i.Id
                CatNode.Text = i.Title
                CatNode.BackColor = i.Color
                CatNode.Tag = i.Id
                Cats.Add(CatNode)
            End If

        Next
        Return Cats.ToArray()
    End Function
    ''' <summary>
    ''' Appends one node per hole to the given nodes and returns the combined array. The input array
    ''' is copied into a list and not modified.
    ''' </summary>
    Public Function ListNodesFromCategoryHoles(holes As List(Of Hole), defaultColor As Color, currentTreeNode As TreeNode()) As TreeNode()
        Dim arrayOfNodes As List(Of TreeNode) = currentTreeNode.ToList
        For Each hole In holes
            Dim node As TreeNode = New TreeNode()
            node.Name = hole.Id
            node.Text = hole.Title
            ' Overwrites the hole's own color with its category's color.
            ' PaintFacesWithAssociatedHoleFeature later paints with hole.Color, so every rebuild
            ' of the tree resets the holes to their category colors.
            hole.Color = defaultColor
            node.BackColor = hole.Color
            node.Tag = hole.Id
            arrayOfNodes.Add(node)
        Next
        Return arrayOfNodes.ToArray()
    End Function
    ''' <summary>
    ''' Requires an active document. It takes the root component of the active configuration,
    ''' records the body color, and collects hole-wizard features from every component. The Finally
    ''' block restores the FeatureManager tree even when detection throws.
    ''' </summary>
    Public Sub ListAllFeatures()

        detectedDocHoles = New List(Of Hole)
        Dim swModel As ModelDoc2 = swApp.ActiveDoc
        Dim fMngr As FeatureManager = swModel.FeatureManager
        Dim swComp As Component2 = CType(swModel.GetActiveConfiguration, SolidWorks.Interop.sldworks.Configuration).GetRootComponent3(True)

        ' Disable Feature Tree during detection process
        fMngr.EnableFeatureTree = False
        Try

            ' The model's material values are tried first. When it returns none, the root
            ' component's values are used.
            Dim vMaterialPropVals As Object = swModel.MaterialPropertyValues
            If vMaterialPropVals Is Nothing Then
                vMaterialPropVals = swComp.MaterialPropertyValues
            End If
            defaultBodyColor = Color.FromArgb(vMaterialPropVals(0), vMaterialPropVals(1), vMaterialPropVals(2))

            ' Level 1 marks the root. The traversal handles a component before its children.
            TraverseComponent(swComp, 1, "list-feature")

        Finally
            ' Enable Feature Tree just after the detection process
            fMngr.EnableFeatureTree = True
        End Try

    End Sub
    ''' <summary>
    ''' Runs after a paint pass so that mirrored and patterned copies of holes are regenerated with
    ''' the new face colors. Unlike the other passes, it leaves the feature tree enabled.
    ''' </summary>
    Public Sub SupressAndUnpressAllTransformed()
        Dim swModel As ModelDoc2 = swApp.ActiveDoc
        Dim fMngr As FeatureManager = swModel.FeatureManager
        Dim swComp As Component2 = CType(swModel.GetActiveConfiguration, SolidWorks.Interop.sldworks.Configuration).GetRootComponent3(True)
        ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, Nothing)
        TraverseComponent(swComp, 1, "sup-unsup-transformed")

    End Sub
    ''' <summary>
    ''' Walks a component's features. When the component returns no first feature, it falls back to
    ''' the features of its model. Each new hole-wizard feature is stored together with the material
    ''' values of its first face, or the model's values when the face has none.
    ''' </summary>
    Public Sub ListCompFeatures(swComp As Component2)

        Dim swFeature As Feature
        swFeature = swComp.FirstFeature()
        Dim swModel As ModelDoc2 = swComp.GetModelDoc2()
        If swFeature Is Nothing AndAlso swModel IsNot Nothing Then
            swFeature = swModel.FirstFeature()

        End If
        While Not swFeature Is Nothing

            If swFeature.GetTypeName2 = HOLE_WZR_TYPE Then
                ' Skips a feature whose selection name is already recorded, so the same feature
                ' reached again during traversal is not added twice.
                If Not detectedDocHoles.Any(Function(hole) hole.FeatureNameForSelecion = swFeature.GetNameForSelection("FACE")) Then
                    Dim vFaces As Object = swFeature.GetFaces()
                    Dim swFace As Face2
                    Dim vMaterialPropVals As Object
                    If Not vFaces Is Nothing Then

                        ' Only the first face is sampled, and its appearance is taken as the
                        ' hole's original lighting values.
                        swFace = vFaces(0)
                        If Not swFace Is Nothing Then
                            vMaterialPropVals = swFace.MaterialPropertyValues
                        End If

                    End If
                    ' Also covers a feature that returned no faces, since the variable then stays
                    ' Nothing.
                    If vMaterialPropVals Is Nothing Then
                        vMaterialPropVals = swModel.MaterialPropertyValues
                    End If
                    detectedDocHoles.Add(New Hole(swFeature, vMaterialPropVals))
                End If

            End If


            swFeature = swFeature.GetNextFeature()

        End While


    End Sub
    ''' <summary>
    ''' For every face of every body in the component, this finds the owning feature and compares
    ''' its selection name with tmpHoleList. Matching faces are selected one at a time and given the
    ''' hole's color. The component's model is then saved and rebuilt. ApplyPaintAllHoles traverses
    ''' once per root category, so a model can be saved several times in one Apply.
    ''' </summary>
    Public Sub PaintFacesWithAssociatedHoleFeature(swComp As Component2)
        Dim swModel As ModelDoc2 = swComp.GetModelDoc2()
        Dim nWarnings As Integer
        Dim nErrors As Integer
        ConsoleView.AddMessage(
            LocalesManager.InjectPropertyValues(
                LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS,
                New Dictionary(Of String, String) From {{"TARGET_NAME", swComp.GetPathName}}
            ),
            Nothing
        )


        Dim bodyCount As Long
        Dim face As Face2
        Dim feature As Feature
        ' When the component returns no bodies, nothing is painted, saved or rebuilt for it.
        Dim arr As Object = swComp.GetBodies3(0, Nothing)
        If Not arr Is Nothing Then
            For bodyCount = 0 To (UBound(arr))
                face = CType(arr(bodyCount), Body2).GetFirstFace
                Do While Not face Is Nothing
                    'Get name for selection
                    feature = face.GetFeature
                    Dim selectedObj As String = feature.GetNameForSelection("FACE")

                    ' A new SelectData is made for each face, from the selection manager of the
                    ' component's own model.
                    Dim selectionData As SelectData = CType(swModel.SelectionManager, SelectionMgr).CreateSelectData
                    If tmpHoleList.Any(Function(hole) hole.FeatureNameForSelecion = selectedObj) Then
                        CType(face, Entity).Select4(False, selectionData)
                        ' If several holes share the selection name, the first one in tmpHoleList
                        ' sets the color.
                        Dim hole = tmpHoleList.Where(Function(h) h.FeatureNameForSelecion = selectedObj).First
                        ' RGB packs the color as R + G*256 + B*65536; for Orange (255,165,0) that
                        ' is 255 + 42240 = 42495. Entries 3 to 8 of the stored array fill the
                        ' ambient, diffuse, specular, shininess, transparency and emission
                        ' arguments, so the original lighting is kept.
                        swModel.SelectedFaceProperties(RGB(hole.Color.R, hole.Color.G, hole.Color.B), hole.vFaceProp(3), hole.vFaceProp(4), hole.vFaceProp(5), hole.vFaceProp(6), hole.vFaceProp(7), hole.vFaceProp(8), False, "")


                        ' Clears the selection so the next call to SelectedFaceProperties affects
                        ' only the next selected face.
                        swModel.ClearSelection2(True)
                    End If

                    face = face.GetNextFace
                Loop
            Next
            swModel.Save3(1, nErrors, nWarnings)
            swModel.EditRebuild3()
        End If
    End Sub
    ''' <summary>
    ''' For mirror features, pattern features and features whose definition is
    ''' DerivedPartFeatureData, this turns on PropagateVisualProperty and writes the definition
    ''' back. It then suppresses and unsuppresses the feature so the copies regenerate with the
    ''' source's appearance. Other features are left alone. The model is saved at the end if there
    ''' is one.
    ''' </summary>
    Public Sub SupressAndUnpressFeature(swComp As Component2)

        Dim swFeature As Feature
        swFeature = swComp.FirstFeature()
        Dim swModel As ModelDoc2 = swComp.GetModelDoc2()
        If swFeature Is Nothing AndAlso swModel IsNot Nothing Then
            swFeature = swModel.FirstFeature()

        End If
        While Not swFeature Is Nothing
            Dim objType As String
            objType = swFeature.GetTypeName2.ToUpper
            If swFeature IsNot Nothing Then
                Dim myDef = swFeature.GetDefinition()
                If myDef IsNot Nothing Then
                    Dim bRet2 As Boolean = True
                    Dim swMirrorSolidFeatureData As MirrorSolidFeatureData = TryCast(myDef, MirrorSolidFeatureData)
                    Dim swMirrorPatternFeatureData As MirrorPatternFeatureData = TryCast(myDef, MirrorPatternFeatureData)
                    Dim swCurveDrivenPatternFeatureData As CurveDrivenPatternFeatureData = TryCast(myDef, CurveDrivenPatternFeatureData)
                    Dim swSketchDrivenPatternFeatureData As SketchPatternFeatureData = TryCast(myDef, SketchPatternFeatureData)
                    Dim swTableDrivenPatternFeatureData As TablePatternFeatureData = TryCast(myDef, TablePatternFeatureData)
                    Dim swLinearPatternFeatureData As LinearPatternFeatureData = TryCast(myDef, LinearPatternFeatureData)
                    Dim swFillPatternFeatureData As FillPatternFeatureData = TryCast(myDef, FillPatternFeatureData)
                    ' Declared As Object, so the property assignment and the ModifyDefinition call
                    ' on it are late-bound and resolved at run time.
                    Dim swHoleSeriesFeatureData As Object = TryCast(myDef, DerivedPartFeatureData)
                    Dim swCircPatternFeatureData As CircularPatternFeatureData = TryCast(myDef, CircularPatternFeatureData)

                    ' The casts are tested in order and only the first match is modified. bRet2
                    ' records whether any cast matched.
                    If swMirrorSolidFeatureData IsNot Nothing Then
                        swMirrorSolidFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swMirrorSolidFeatureData, swModel, Nothing)

                    ElseIf swMirrorPatternFeatureData IsNot Nothing Then
                        swMirrorPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swMirrorPatternFeatureData, swModel, Nothing)

                    ElseIf swCurveDrivenPatternFeatureData IsNot Nothing Then
                        swCurveDrivenPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swCurveDrivenPatternFeatureData, swModel, Nothing)

                    ElseIf swSketchDrivenPatternFeatureData IsNot Nothing Then
                        swSketchDrivenPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swSketchDrivenPatternFeatureData, swModel, Nothing)

                    ElseIf swTableDrivenPatternFeatureData IsNot Nothing Then
                        swTableDrivenPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swTableDrivenPatternFeatureData, swModel, Nothing)

                    ElseIf swLinearPatternFeatureData IsNot Nothing Then
                        swLinearPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swLinearPatternFeatureData, swModel, Nothing)

                    ElseIf swFillPatternFeatureData IsNot Nothing Then
                        swFillPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swFillPatternFeatureData, swModel, Nothing)

                    ElseIf swHoleSeriesFeatureData IsNot Nothing Then
                        swHoleSeriesFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swHoleSeriesFeatureData, swModel, Nothing)

                    ElseIf swCircPatternFeatureData IsNot Nothing Then
                        swCircPatternFeatureData.PropagateVisualProperty = True
                        swFeature.ModifyDefinition(swCircPatternFeatureData, swModel, Nothing)
                    Else
                        bRet2 = False
                    End If
                    If bRet2 = True Then

                        ' The feature is selected again before unsuppressing. The selection is
                        ' cleared afterwards so that nothing stays selected for later features.
                        swFeature.Select2(False, 0)

                        swModel.EditSuppress2()

                        swFeature.Select2(False, 0)
                        swModel.EditUnsuppress2()
                        swModel.ClearSelection2(True)
                    End If

                End If
            End If


            swFeature = swFeature.GetNextFeature()

        End While
        Dim nWarnings As Integer
        Dim nErrors As Integer
        If swModel IsNot Nothing Then swModel.Save3(1, nErrors, nWarnings)
    End Sub
    'Recursive function
    Public Sub TraverseComponent(swComp As Component2, nLevel As Long, target As String)
        ' Visits the component tree depth-first, running the action chosen by target on a
        ' component before recursing into its children. An unrecognised target string only walks
        ' the tree.
        Dim vChildComp As Object
        Dim swChildComp As Component2
        Dim n As Long
        Dim sPadStr As String

        For n = 0 To nLevel - 1
            sPadStr = sPadStr & "  "
        Next n
        'list-feature
        'sup-unsup-transformed
        'paint-feature-faces

        Dim TargetListFeatures As Boolean = target = "list-feature"
        ' The target strings are matched exactly and are case-sensitive. The three callers pass
        ' "list-feature", "sup-unsup-transformed" or "paint-feature-faces".
        Dim TargetSupressAndUnsuppress As Boolean = target = "sup-unsup-transformed"
        Dim TargetPaintFacesWithAssociatedHoleFeature As Boolean = target = "paint-feature-faces"

        If TargetListFeatures Then
            ListCompFeatures(swComp)
        End If
        If TargetSupressAndUnsuppress Then
            SupressAndUnpressFeature(swComp)
        End If
        If TargetPaintFacesWithAssociatedHoleFeature Then
            PaintFacesWithAssociatedHoleFeature(swComp)
        End If



        ' A component without children returns Nothing, which ends the recursion at that branch.
        vChildComp = swComp.GetChildren

        If Not vChildComp Is Nothing Then


            For n = 0 To UBound(vChildComp)
                swChildComp = vChildComp(n)

                ' The recursion depth equals the assembly nesting depth, and nLevel grows by one
                ' for each level.
                TraverseComponent(swChildComp, nLevel + 1, target)
            Next n
        End If

    End Sub

    ''' <summary>
    ''' Resolves the selected node's Tag first as a category Id and then as a hole Id. A category
    ''' gives all holes from GetHoles, and a hole gives a one-item list. Returns True only after a
    ''' paint traversal has run, which lets ApplySelected decide whether to refresh transformed
    ''' features.
    ''' </summary>
    Private Function ApplyPaintAllSelectedHoles() As Boolean
        If TreeViewCategoryHoles.SelectedNode IsNot Nothing Then
            Dim currentSelectedNode As TreeNode = TreeViewCategoryHoles.SelectedNode
            Dim SelectedId As String = TryCast(currentSelectedNode.Tag, String)
            If SelectedId IsNot Nothing Then
                Dim SelectedType As String = String.Empty
                ' Categories are searched before holes, so an Id shared by a category and a hole
                ' resolves to the category.
                Dim detectedCategory As Category = getCategoryById(DisplayCategoriesData, SelectedId)
                If detectedCategory IsNot Nothing Then
                    SelectedType = $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.CATEGORY_OR_CATEGORIES_TITLE} {detectedCategory.Title}"
                    tmpHoleList = detectedCategory.GetHoles()
                Else
                    Dim detectedHole = getHoleById(DisplayCategoriesData, SelectedId)
                    If detectedHole IsNot Nothing Then
                        SelectedType = detectedHole.Title
                        tmpHoleList = New List(Of Hole) From {detectedHole}
                    End If
                End If

                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.PROCESSING_TITLE} : {SelectedType}", Nothing)

                If tmpHoleList IsNot Nothing AndAlso tmpHoleList.Count > 0 Then
                    ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.DETECTED_HOLES_COUNT_CONSOLE_MESSAGE}: {tmpHoleList.Count} 
                                        ({SelectedType})", Nothing)
                    Dim swModel As ModelDoc2 = swApp.ActiveDoc
                    Dim fMngr As FeatureManager = swModel.FeatureManager
                    Dim swComp As Component2 = CType(swModel.GetActiveConfiguration, SolidWorks.Interop.sldworks.Configuration).GetRootComponent3(True)
                    ' The FeatureManager tree is disabled while painting and restored in Finally,
                    ' matching ListAllFeatures.
                    fMngr.EnableFeatureTree = False
                    Try
                        TraverseComponent(swComp, 1, "paint-feature-faces")
                    Finally
                        fMngr.EnableFeatureTree = True
                    End Try
                    Return True
                Else
                    ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.NO_DETECTED_HOLES_ERROR_CONSOLE_MESSAGE, Color.Red)
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Runs one full paint traversal for each root category that has holes, setting tmpHoleList
    ''' before each pass. The progress console gets one step per root category. Returns True if at
    ''' least one category had holes.
    ''' </summary>
    Private Function ApplyPaintAllHoles() As Boolean
        Dim holesFound As Boolean = False
        ' The step total is the number of root categories. With the built-in data there are two
        ' (Slot and Hole), so two AddStep calls complete the bar, including steps for categories
        ' with no holes.
        ConsoleView.Reset(DisplayCategoriesData.Count)
        ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.PROCESSING_TITLE} {DisplayCategoriesData.Count} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.CATEGORY_OR_CATEGORIES_TITLE}..", Nothing)
        For Each category In DisplayCategoriesData
            tmpHoleList = category.GetHoles()
            If tmpHoleList IsNot Nothing AndAlso tmpHoleList.Count > 0 Then
                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.DETECTED_HOLES_COUNT_CONSOLE_MESSAGE}: {tmpHoleList.Count} 
                                        ({LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.CATEGORY_OR_CATEGORIES_TITLE}: {category.Title})", Nothing)
                Dim swModel As ModelDoc2 = swApp.ActiveDoc
                Dim fMngr As FeatureManager = swModel.FeatureManager
                Dim swComp As Component2 = CType(swModel.GetActiveConfiguration, SolidWorks.Interop.sldworks.Configuration).GetRootComponent3(True)
                ' Clears any selection left from tree browsing before painting starts.
                swModel.ClearSelection2(True)
                fMngr.EnableFeatureTree = False
                Try
                    TraverseComponent(swComp, 1, "paint-feature-faces")
                Finally
                    fMngr.EnableFeatureTree = True
                End Try
                holesFound = True
            End If
            ConsoleView.AddStep()
        Next
        If Not holesFound Then
            ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.NO_DETECTED_HOLES_ERROR_CONSOLE_MESSAGE, Color.Red)
        End If
        Return holesFound
    End Function


    ''' <summary>
    ''' A node with a string Tag selects its features in the document. Otherwise the color button is
    ''' hidden because there is nothing to recolor.
    ''' </summary>
    Private Sub TreeViewCategoryHoles_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewCategoryHoles.AfterSelect
        If TreeViewCategoryHoles.SelectedNode IsNot Nothing Then
            Dim SelectedNode As TreeNode = TreeViewCategoryHoles.SelectedNode
            Dim NodeId As String = TryCast(SelectedNode.Tag, String)

            If NodeId IsNot Nothing Then
                SelectAllFeaturesByNodeId(NodeId)
            Else
                buttonChangeColor.Visible = False
            End If
        Else
            buttonChangeColor.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Hides the color button first, so it stays hidden if the lookup throws. It then clears the
    ''' document selection and selects either the whole category or the single hole. On success the
    ''' button shows the item's color and keeps its Id in Tag.
    ''' </summary>
    Private Sub SelectAllFeaturesByNodeId(id As String)
        Try
            UpateCurrenColorSectionStatus(False, "", Color.Transparent)
            Dim swDoc As ModelDoc2 = swApp.ActiveDoc

            swDoc.ClearSelection2(True)
            Dim category As Category = getCategoryById(DisplayCategoriesData, id)

            If category IsNot Nothing Then
                category.SelectAll()
                UpateCurrenColorSectionStatus(True, category.Id, category.Color)
            Else
                Dim hole As Hole = getHoleById(DisplayCategoriesData, id)
                hole.SelectHole()
                If hole Is Nothing Then
                    ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.NO_CATEGORY_OR_HOLE_FOUND_ERROR_CONSOLE_MESSAGE, Color.Red)
                Else
                    UpateCurrenColorSectionStatus(True, hole.Id, hole.Color)
                End If


            End If

        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)

        End Try
    End Sub

    ''' <summary>
    ''' The Id stored in the button's Tag is compared with the selected node's Tag by
    ''' buttonChangeColor_Click before any color is changed.
    ''' </summary>
    Public Sub UpateCurrenColorSectionStatus(enabled As Boolean, id As String, color As Color)
        buttonChangeColor.Visible = enabled
        buttonChangeColor.Tag = id
        buttonChangeColor.BackColor = color
    End Sub

    ''' <summary>
    ''' Pre-order depth-first search: each category is checked itself, then its subtree, before its
    ''' next sibling. Returns the first match, or Nothing when the Id is absent.
    ''' </summary>
    Private Function getCategoryById(listOfCategories As List(Of Category), searchingID As String) As Category
        Dim targetCategoryId As Category = Nothing
        For Each category In listOfCategories
            If category.Id = searchingID Then
                Return category
            Else
                If category.Categories.Count > 0 Then
                    targetCategoryId = getCategoryById(category.Categories, searchingID)
                    If targetCategoryId IsNot Nothing Then
                        Return targetCategoryId
                    End If
                End If
            End If
        Next

        Return targetCategoryId
    End Function

    ''' <summary>
    ''' Checks a category's direct holes before its subcategories, and a whole subtree before the
    ''' next sibling. Returns the first hole with the Id, or Nothing.
    ''' </summary>
    Private Function getHoleById(listOfCategories As List(Of Category), searchingID As String) As Hole
        Dim targetHole As Hole = Nothing
        For Each category In listOfCategories
            If category.Holes.Any(Function(hole) hole.Id = searchingID) Then
                Return category.Holes.Where(Function(hole) hole.Id = searchingID).First
            Else
                If category.Categories.Count > 0 Then
                    targetHole = getHoleById(category.Categories, searchingID)
                    If targetHole IsNot Nothing Then
                        Return targetHole
                    End If
                End If
            End If
        Next

        Return targetHole
    End Function


    ''' <summary>
    ''' Dispatches on ApplyType, which is set through CFG_APPLY_TO_TYPE_CHANGE. Each branch logs
    ''' which mode is running.
    ''' </summary>
    Public Sub Apply()
        Select Case ApplyType
            Case ApplyType_e.All
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.APPLYING_COLOR_TO_ALL_HOLES_CONSOLE_MESSAGE, Nothing)
                ApplyAll()
            Case ApplyType_e.Selected
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.APPLYING_COLOR_TO_SELECTED_HOLES_CONSOLE_MESSAGE, Nothing)
                ApplySelected()
            Case Else
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.NO_APPLICATION_DEFINED_CONSOLE_MESSAGE, Nothing)
        End Select
    End Sub
    ''' <summary>
    ''' Transformed features are refreshed only when painting found holes. Exceptions from either
    ''' step are logged, not thrown.
    ''' </summary>
    Private Sub ApplyAll()
        Try
            If ApplyPaintAllHoles() Then
                SupressAndUnpressAllTransformed()
            Else
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.ERROR_OCCURED_WHEN_APPLYING_FINAL_TREATMENT_WASNT_DONE_ERROR_CONSOLE_MESSAGE, Nothing)
            End If
        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ApplyAll, but limited to the category or hole selected in the tree.
    ''' </summary>
    Private Sub ApplySelected()
        Try
            If ApplyPaintAllSelectedHoles() Then
                SupressAndUnpressAllTransformed()
            Else
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.ERROR_OCCURED_WHEN_APPLYING_FINAL_TREATMENT_WASNT_DONE_ERROR_CONSOLE_MESSAGE, Nothing)
            End If
        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
    End Sub
    Private Sub buttonApplySelected_Click(sender As Object, e As EventArgs)


    End Sub
    ''' <summary>
    ''' Copies by a Json.NET round trip, so only members that Json.NET serializes and restores
    ''' survive in the copy.
    ''' </summary>
    Public Function DeepCopy(Of T)(obj As T) As T
        Dim json As String = JsonConvert.SerializeObject(obj)
        Return JsonConvert.DeserializeObject(Of T)(json)
    End Function
    ''' <summary>
    ''' Recolors only the tree nodes. The matching data is updated separately through
    ''' SetCategoryAndAllChildsColor, SetCategoryColor or SetColor.
    ''' </summary>
    Public Sub applyToallNodesChildsColor(Node As TreeNode, Color As Color)
        Node.BackColor = Color
        For Each CNode As TreeNode In Node.Nodes
            applyToallNodesChildsColor(CNode, Color)
        Next
    End Sub
    ''' <summary>
    ''' Works on a deep copy so that clearing holes for export leaves DisplayCategoriesData and the
    ''' tree unchanged.
    ''' </summary>
    Public Function getCategoryWithEmptyHoles() As List(Of Category)
        Dim listcat As List(Of Category) = DeepCopy(DisplayCategoriesData)

        Dim emptyHoles As List(Of Category) = New List(Of Category)
        For Each c In listcat


            emptyHoles.Add(getEmptyCategory(c))
        Next


        Return emptyHoles
    End Function
    ''' <summary>
    ''' Empties the Holes of the category passed in, so callers must pass a copy. It returns a
    ''' further copy whose subcategories are built recursively the same way, which gives a hole-free
    ''' tree for export.
    ''' </summary>
    Public Function getEmptyCategory(category As Category)
        category.SetHoles(New List(Of Hole))
        Dim emptyCategory As Category = DeepCopy(category)
        ' The copied children are replaced by the recursively emptied ones built below.
        emptyCategory.Categories = New List(Of Category)
        For Each c In category.Categories
            emptyCategory.Categories.Add(getEmptyCategory(c))
        Next
        Return emptyCategory
    End Function
    ''' <summary>
    ''' Refills holes from detectedDocHoles by each category's type codes, recursively through all
    ''' subcategories. This is how an imported file, which stores no holes, is bound to the current
    ''' document.
    ''' </summary>
    Public Sub LoadCategoryHoles(Category As Category)
        Category.SetHoles(GetHolesFolderedByType(Category.associatedTypes))
        For Each Ccat In Category.Categories
            LoadCategoryHoles(Ccat)
        Next
    End Sub
    ''' <summary>
    ''' Any read or parse error from LoadConfig is shown in the console, and the current tree is
    ''' kept.
    ''' </summary>
    Private Sub ButtonImport_Click(sender As Object, e As EventArgs) Handles ButtonImport.Click
        Dim openFileDialog As New OpenFileDialog()

        ' Set the filter to show only JSON files
        openFileDialog.Filter = "JSON files (*.json)|*.json|All files (*.*)|*.*"
        openFileDialog.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.OPEN_JSON_FILE_TITLE


        If openFileDialog.ShowDialog() = DialogResult.OK Then
            ' Attempt to load the JSON file
            Try


                LoadConfig(openFileDialog.FileName)

                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.LOAD_JSON_FILE_SUCCESS_CONSOLE_MESSAGE, Nothing)
            Catch ex As Exception
                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.LOAD_JSON_FILE_ERROR_CONSOLE_MESSAGE}: {ex.Message}", Nothing)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Needs detectedDocHoles to be filled already. It reads and deserializes the file before
    ''' touching DisplayCategoriesData, then replaces the list, refills the holes and rebuilds the
    ''' tree. Colors, titles and type codes come from the file.
    ''' </summary>
    Public Sub LoadConfig(filePath As String)
        Dim jsonContent As String = File.ReadAllText(filePath)

        Dim categories As List(Of Category) = JsonConvert.DeserializeObject(Of List(Of Category))(jsonContent)
        DisplayCategoriesData = New List(Of Category)
        For Each cat In categories
            DisplayCategoriesData.Add(cat)
        Next
        For Each cat In DisplayCategoriesData
            LoadCategoryHoles(cat)
        Next

        LoadNodes()

    End Sub
    ''' <summary>
    ''' Saves the categories as indented JSON with their holes removed. Holes belong to one document
    ''' and are found again by type on import.
    ''' </summary>
    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        ' Create a SaveFileDialog
        Dim saveFileDialog As New SaveFileDialog()

        ' Set the filter to show only JSON files
        saveFileDialog.Filter = "JSON files (*.json)|*.json|All files (*.*)|*.*"
        saveFileDialog.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.SAVE_JSON_FILE_TITLE

        ' Show the dialog and check if the user selected a file
        If saveFileDialog.ShowDialog() = DialogResult.OK Then
            ' Save the JSON content to the selected file
            Dim jsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings()
            jsonSerializerSettings.Formatting = Formatting.Indented

            Try
                Dim jsonContent As String = JsonConvert.SerializeObject(getCategoryWithEmptyHoles(), jsonSerializerSettings)
                File.WriteAllText(saveFileDialog.FileName, jsonContent)

                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.SAVE_JSON_FILE_SUCCESS_CONSOLE_MESSAGE, Nothing)
            Catch ex As Exception
                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.SAVE_JSON_FILE_ERROR_CONSOLE_MESSAGE}: {ex.Message}", Nothing)
            End Try
        End If
    End Sub


    Private Sub GroupBoxCurrentConfiguration_Enter(sender As Object, e As EventArgs) Handles GroupBoxCurrentPaletteColor.Enter

    End Sub


    ''' <summary>
    ''' Acts only when the button's Id still matches the selected node. For a category, the user
    ''' chooses between recoloring all descendants (Yes) and only the category itself (No). A hole
    ''' is recolored along with its node. The text colors are refreshed at the end in every case.
    ''' </summary>
    Private Sub buttonChangeColor_Click(sender As Object, e As EventArgs) Handles buttonChangeColor.Click
        Dim CurrentID As String = TryCast(buttonChangeColor.Tag, String)
        Dim SelectedNode As TreeNode = TreeViewCategoryHoles.SelectedNode
        If CurrentID IsNot Nothing Then
            If SelectedNode IsNot Nothing Then
                Dim NodeId As String = TryCast(SelectedNode.Tag, String)
                If NodeId = CurrentID Then
                    Dim colorDialog As New ColorDialog()

                    ' Optionally, set initial color
                    colorDialog.AllowFullOpen = False
                    colorDialog.ShowHelp = True
                    colorDialog.Color = buttonChangeColor.BackColor

                    ' Show the dialog and check the result
                    If colorDialog.ShowDialog() = DialogResult.OK Then
                        Dim category As Category = getCategoryById(DisplayCategoriesData, CurrentID)
                        Dim hole As Hole
                        Dim newColor As Color = Color.Transparent

                        If category IsNot Nothing Then
                            Dim result = swApp.SendMsgToUser2(LocalesManager.CurrentLocale.SECTIONS.TOOLS.PaintAllHoles.ASKING_PERMISSION_TO_APPLY_THE_COLOR_TO_ALL_DESCENDANTS_TO_CATEGORY_QUESTION, swMessageBoxIcon_e.swMbQuestion, swMessageBoxBtn_e.swMbYesNo)
                            ' A result of 0 skips both branches, so the category keeps its color.
                            If result <> 0 Then
                                If result = swMessageBoxResult_e.swMbHitYes Then
                                    category.SetCategoryAndAllChildsColor(colorDialog.Color)
                                    applyToallNodesChildsColor(SelectedNode, colorDialog.Color)

                                    buttonChangeColor.BackColor = SelectedNode.BackColor

                                ElseIf result = swMessageBoxResult_e.swMbHitNo Then
                                    category.SetCategoryColor(colorDialog.Color)
                                    SelectedNode.BackColor = colorDialog.Color
                                    buttonChangeColor.BackColor = SelectedNode.BackColor
                                End If

                            End If

                        Else
                            hole = getHoleById(DisplayCategoriesData, CurrentID)
                            If hole IsNot Nothing Then
                                hole.SetColor(colorDialog.Color)
                                applyToallNodesChildsColor(SelectedNode, colorDialog.Color)
                                buttonChangeColor.BackColor = SelectedNode.BackColor
                            End If
                        End If

                    End If
                End If
            End If
        End If
        RepaintNodeForeColor()
    End Sub
    ''' <summary>
    ''' Contains no Await, so the caller gets a completed task and the text colors are already
    ''' applied when it returns.
    ''' </summary>
    Async Function RepaintNodeForeColor() As Task
        For Each UINode As TreeNode In TreeViewCategoryHoles.Nodes
            ApplyCorrectForeColorToNodes(UINode)
        Next
    End Function
    ''' <summary>
    ''' Clears and rebuilds the whole tree from DisplayCategoriesData. Root categories get a node
    ''' even when they are empty, unlike subcategories in ListNodes. A root's own holes come after
    ''' its subcategory nodes.
    ''' </summary>
    Async Function LoadNodes() As Task
        Try
            TreeViewCategoryHoles.Nodes.Clear()
            Dim TreeView_Nodes As List(Of TreeNode) = New List(Of TreeNode)

            For Each cat In DisplayCategoriesData
                Dim CatNode As TreeNode = Nothing
                If cat.Categories.Count > 0 Or cat.Holes.Count > 0 Then
                    CatNode = New TreeNode(cat.Title, ListNodesFromCategoryHoles(cat.Holes, cat.Color, ListNodes(cat)))
                End If

                ' An empty root still gets a plain node so that it appears in the tree and can be
                ' selected.
                If CatNode Is Nothing Then
                    CatNode = New TreeNode()
                End If
                CatNode.Name = cat.Id
                CatNode.Text = cat.Title
                CatNode.BackColor = cat.Color
                CatNode.Tag = cat.Id
                TreeView_Nodes.Add(CatNode)
            Next
            TreeViewCategoryHoles.Nodes.AddRange(TreeView_Nodes.ToArray())
            RepaintNodeForeColor()
        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
    End Function

End Class
