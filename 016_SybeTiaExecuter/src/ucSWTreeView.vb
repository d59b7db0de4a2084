' Windows Forms user control that reads a SolidWorks model's component hierarchy into a tree of
' SWTreeViewNode objects, shows it in a checkable TreeView and hands back the checked subset.
' BuildTree walks the model into the unfiltered _sourceTreeNodesData. ApplyAllowedNodeTypesFilter
' then clones a type-filtered copy into TreeNodesData, and RebuildTreeViewFromData renders that
' copy with each TreeNode's Tag pointing at its data node. Checks come from the tree or from the
' per-type checkboxes, and the _isUpdating flags stop programmatic changes from re-entering those
' handlers. GetSelectedNodesTree and GetSelectedNodes return a pruned copy with sequential Ids.
' The control must have loaded, which builds the filter menu, before BuildTree is called.
Imports SybeTia.CCLib.Helpers
Imports Newtonsoft.Json
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Public Class ucSWTreeView

    Private Property _ConsoleView As MCEProgressConsole
    ''' <summary>
    ''' Set while UpdateCheckboxStates assigns CheckState, so the checkbox CheckStateChanged
    ''' handlers ignore those changes and only react to user clicks.
    ''' </summary>
    Private _isUpdatingCheckboxes As Boolean = False
    ''' <summary>
    ''' Set while node checks are changed in code, so tvFiles_BeforeCheck lets those changes through
    ''' instead of cancelling and re-applying them.
    ''' </summary>
    Private _isUpdatingTreeNodes As Boolean = False
    ''' <summary>
    ''' Set while SyncFilterMenuWithAllowedTypes sets menu checkmarks, so OnFilterMenuCheckedChanged
    ''' does not re-filter the tree for each item it sets.
    ''' </summary>
    Private _isUpdatingFilterMenu As Boolean = False
    Private WithEvents _mouseThrottleCursorTimer As New Timer()
    ''' <summary>
    ''' UTC moment before which further mouse check clicks are ignored; each accepted click moves it
    ''' MouseCheckThrottleMs into the future.
    ''' </summary>
    Private _mouseThrottleUntil As DateTime = DateTime.MinValue
    Private Const MouseCheckThrottleMs As Integer = 300
    Private _filterMenu As ContextMenuStrip
    Private WithEvents _menuFilterAssembly As ToolStripMenuItem
    Private WithEvents _menuFilterPart As ToolStripMenuItem
    Private WithEvents _menuFilterSheetMetal As ToolStripMenuItem
    Private WithEvents _menuFilterWeldments As ToolStripMenuItem
    Private WithEvents _menuFilterSolidBody As ToolStripMenuItem

    ' Variables para rastrear el estado previo de los checkboxes triestado
    Private _prevAssemblyState As CheckState = CheckState.Unchecked
    Private _prevPartState As CheckState = CheckState.Unchecked
    Private _prevSheetMetalState As CheckState = CheckState.Unchecked
    Private _prevWeldmentsState As CheckState = CheckState.Unchecked
    Private _prevSolidBodyState As CheckState = CheckState.Unchecked
    ''' <summary>
    ''' The node types currently shown; it starts as a copy of StartupAllowedNodeTypes and changes
    ''' as the user ticks items in the filter menu.
    ''' </summary>
    Private SWAllowedNodeTypes As New List(Of SWTreeViewCompType_e)
    ''' <summary>
    ''' Full, unfiltered tree from the last traversal; TreeNodesData is always a filtered clone of
    ''' it, so refiltering never needs SolidWorks again.
    ''' </summary>
    Private _sourceTreeNodesData As SWTreeViewNode
    ''' <summary>
    ''' Each pair holds a filtered clone as Key and its source node as Value, so check states set on
    ''' clones can be copied back before the next refilter.
    ''' </summary>
    Private ReadOnly _clonedSourcePairs As New List(Of KeyValuePair(Of SWTreeViewNode, SWTreeViewNode))
    ''' <summary>
    ''' Type of the traversed root node; HideUnsedNodesTypesOptions never hides the checkbox for
    ''' this type, even when it is filtered out.
    ''' </summary>
    Private _rootNodeType As SWTreeViewCompType_e = SWTreeViewCompType_e.Assembly
    Private IsPartsOnly As Boolean = False
    ''' <summary>
    ''' Node types fixed at construction; the filter menu only offers these, and BuildTree resets
    ''' the working filter to them.
    ''' </summary>
    Private ReadOnly StartupAllowedNodeTypes As New List(Of SWTreeViewCompType_e)
    Private Property ListBodiesInNonCutListParts As Boolean = False


    ''' <summary>
    ''' With NodeTypeConfig omitted every SWTreeViewCompType_e value is allowed;
    ''' IncludeNonCutlistBodies makes ProcessPart list plain bodies for parts that return no
    ''' cut-list folders.
    ''' </summary>
    Public Sub New(ByRef ConsoleView As MCEProgressConsole, Optional NodeTypeConfig As List(Of SWTreeViewCompType_e) = Nothing, Optional IncludeNonCutlistBodies As Boolean = False)

        ' Esta llamada es requerida por el diseñador.
        InitializeComponent()

        _ConsoleView = ConsoleView
        ListBodiesInNonCutListParts = IncludeNonCutlistBodies

        ' Si se proporciona NodeTypeConfig, filtrar solo esos tipos
        If NodeTypeConfig Is Nothing Then
            ' Enum.GetValues returns every member of the enum, so the default configuration allows
            ' all node types.
            StartupAllowedNodeTypes = [Enum].GetValues(GetType(SWTreeViewCompType_e)).Cast(Of SWTreeViewCompType_e).ToList()
        Else
            StartupAllowedNodeTypes = NodeTypeConfig
        End If

        ' If assemblies are not allowed, then we are dealing with parts only.
        IsPartsOnly = Not StartupAllowedNodeTypes.Contains(SWTreeViewCompType_e.Assembly)
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().


    End Sub


    Private Sub ucSWTreeView_Load() Handles MyBase.Load
        ' Turning compatible rendering off makes the count labels draw with TextRenderer (GDI)
        ' rather than GDI+.
        lblAssemblyCount.UseCompatibleTextRendering = False
        lblPartCount.UseCompatibleTextRendering = False
        lblSheetMetalCount.UseCompatibleTextRendering = False
        lblSolidBodyCount.UseCompatibleTextRendering = False
        lblWeldmentsCount.UseCompatibleTextRendering = False
        ' Each group box title falls back to the designer text when the current locale has no
        ' entry.
        gbFastSelection.Text = GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.FAST_SELECTION_GROUPBOX_TITLE, gbFastSelection.Text)
        gbTree.Text = GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.TREEVIEW_GROUPBOX_TITLE, gbTree.Text)
        gbComponentCount.Text = GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.SELECTED_COUNTS_GROUPBOX_TITLE, gbComponentCount.Text)
        ' Starting interval only; StartMouseThrottleCursorFeedback sets the remaining wait before
        ' each start.
        _mouseThrottleCursorTimer.Interval = MouseCheckThrottleMs
        ' The filter menu is created here, so it does not exist until the control loads;
        ' btnFilter_Click and SyncFilterMenuWithAllowedTypes guard against that.
        InitializeFilterMenu()
    End Sub

    ''' <summary>
    ''' Null, empty or whitespace-only locale entries are treated as missing and replaced by the
    ''' fallback.
    ''' </summary>
    Private Function GetLocaleText(value As String, fallback As String) As String
        If String.IsNullOrWhiteSpace(value) Then
            Return fallback
        End If
        Return value
    End Function

    ''' <summary>
    ''' Builds the type filter menu with one checkable item per node type, iconed from
    ''' imgNodeSWIcons, and resets the working filter to the startup types.
    ''' </summary>
    Private Sub InitializeFilterMenu()
        _filterMenu = New ContextMenuStrip
        _filterMenu.ImageList = imgNodeSWIcons

        _menuFilterAssembly = New ToolStripMenuItem(GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.FILTER_ASSEMBLY_MENU_TITLE, "Assembly")) With {
            .CheckOnClick = True
        }
        ' ImageKey is looked up by name in imgNodeSWIcons through the menu's ImageList; a key not
        ' in the list shows no icon.
        _menuFilterAssembly.ImageKey = "sw_assembly.png"
        _menuFilterPart = New ToolStripMenuItem(GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.FILTER_PART_MENU_TITLE, "Part")) With {
            .CheckOnClick = True
        }
        _menuFilterPart.ImageKey = "sw_part.png"
        _menuFilterSheetMetal = New ToolStripMenuItem(GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.FILTER_SHEETMETAL_MENU_TITLE, "SheetMetal")) With {
            .CheckOnClick = True
        }
        _menuFilterSheetMetal.ImageKey = "sw_cutlist_sheetmetal.png"
        _menuFilterWeldments = New ToolStripMenuItem(GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.FILTER_WELDMENTS_MENU_TITLE, "Weldments")) With {
            .CheckOnClick = True
        }
        _menuFilterWeldments.ImageKey = "sw_cutlist_weldments.png"
        _menuFilterSolidBody = New ToolStripMenuItem(GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.FILTER_SOLIDBODY_MENU_TITLE, "SolidBody")) With {
            .CheckOnClick = True
        }
        _menuFilterSolidBody.ImageKey = "sw_cutlist_solidbody.png"

        ' Initialize all types as allowed by default
        SWAllowedNodeTypes = StartupAllowedNodeTypes.ToList()

        ' Show only types allowed in startup config
        _menuFilterAssembly.Visible = StartupAllowedNodeTypes.Contains(SWTreeViewCompType_e.Assembly)
        _menuFilterPart.Visible = StartupAllowedNodeTypes.Contains(SWTreeViewCompType_e.Part)
        _menuFilterSheetMetal.Visible = StartupAllowedNodeTypes.Contains(SWTreeViewCompType_e.SheetMetal)
        _menuFilterWeldments.Visible = StartupAllowedNodeTypes.Contains(SWTreeViewCompType_e.Weldment)
        _menuFilterSolidBody.Visible = StartupAllowedNodeTypes.Contains(SWTreeViewCompType_e.SolidBody)

        ' Items for types outside the startup set are added but invisible, so the user can never
        ' switch those types back on.
        _filterMenu.Items.Add(_menuFilterAssembly)
        _filterMenu.Items.Add(_menuFilterPart)
        _filterMenu.Items.Add(_menuFilterSheetMetal)
        _filterMenu.Items.Add(_menuFilterWeldments)
        _filterMenu.Items.Add(_menuFilterSolidBody)
    End Sub

    ''' <summary>
    ''' Copies the working filter into the menu checkmarks; used before the menu is shown and after
    ''' BuildTree resets the filter.
    ''' </summary>
    Private Sub SyncFilterMenuWithAllowedTypes()
        If _filterMenu Is Nothing Then Return

        _isUpdatingFilterMenu = True
        Try
            _menuFilterAssembly.Checked = SWAllowedNodeTypes.Contains(SWTreeViewCompType_e.Assembly)
            _menuFilterPart.Checked = SWAllowedNodeTypes.Contains(SWTreeViewCompType_e.Part)
            _menuFilterSheetMetal.Checked = SWAllowedNodeTypes.Contains(SWTreeViewCompType_e.SheetMetal)
            _menuFilterWeldments.Checked = SWAllowedNodeTypes.Contains(SWTreeViewCompType_e.Weldment)
            _menuFilterSolidBody.Checked = SWAllowedNodeTypes.Contains(SWTreeViewCompType_e.SolidBody)
        Finally
            _isUpdatingFilterMenu = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the working filter from the menu checkmarks and re-applies it; every single item
    ''' click triggers a full refilter and redraw.
    ''' </summary>
    Private Sub RefreshAllowedTypesFromFilterMenu()
        SWAllowedNodeTypes.Clear()

        If _menuFilterAssembly.Checked Then SWAllowedNodeTypes.Add(SWTreeViewCompType_e.Assembly)
        If _menuFilterPart.Checked Then SWAllowedNodeTypes.Add(SWTreeViewCompType_e.Part)
        If _menuFilterSheetMetal.Checked Then SWAllowedNodeTypes.Add(SWTreeViewCompType_e.SheetMetal)
        If _menuFilterWeldments.Checked Then SWAllowedNodeTypes.Add(SWTreeViewCompType_e.Weldment)
        If _menuFilterSolidBody.Checked Then SWAllowedNodeTypes.Add(SWTreeViewCompType_e.SolidBody)

        ApplyAllowedNodeTypesFilter()
    End Sub

    ''' <summary>
    ''' Produces TreeNodesData from the source tree with the current type filter and redraws,
    ''' keeping the user's checks across filter changes.
    ''' </summary>
    Private Sub ApplyAllowedNodeTypesFilter()
        HideUnsedNodesTypesOptions()

        ' Before any BuildTree there is no source tree, so an empty node is shown.
        If _sourceTreeNodesData Is Nothing Then
            Me.TreeNodesData = New SWTreeViewNode
            RebuildTreeViewFromData()
            Return
        End If

        ' Copy each clone's IsChecked back to its source first; without this, checks made since
        ' the last filter would be lost when new clones are made from the sources.
        For Each pair In _clonedSourcePairs
            pair.Value.IsChecked = pair.Key.IsChecked
        Next
        _clonedSourcePairs.Clear()
        ' The root is always kept, so this list holds exactly the root clone; the Else branch only
        ' guards an empty result.
        Dim filteredRoots = CloneAndFilterNode(_sourceTreeNodesData, True)
        If filteredRoots.Count > 0 Then
            Me.TreeNodesData = filteredRoots(0)
        Else
            Me.TreeNodesData = New SWTreeViewNode()
        End If

        ' Filtering can move a node under a new parent, so global quantities are recomputed on the
        ' clone before drawing.
        UpdateGlobalQuantities(Me.TreeNodesData)
        RebuildTreeViewFromData()
    End Sub

    ''' <summary>
    ''' Returns a one-item list holding the clone when the node's type is allowed (or it is the
    ''' root), otherwise the node's filtered descendants, which the caller then adopts as direct
    ''' children.
    ''' </summary>
    Private Function CloneAndFilterNode(sourceNode As SWTreeViewNode, isRoot As Boolean) As List(Of SWTreeViewNode)
        Dim filteredChildren As New List(Of SWTreeViewNode)
        ' Children are filtered first so a skipped node can hand its surviving descendants up;
        ' e.g. Assembly > Part > SheetMetal with Part filtered out gives Assembly > SheetMetal.
        For Each childNode In sourceNode.Childs
            filteredChildren.AddRange(CloneAndFilterNode(childNode, False))
        Next

        Dim keepCurrent As Boolean
        If isRoot Then
            keepCurrent = True
        Else
            keepCurrent = SWAllowedNodeTypes.Contains(sourceNode.Type)
        End If

        If keepCurrent Then
            ' The clone shares ReferenceInstance with the source but gets its own Childs list, so
            ' changing the filtered tree's shape never alters the source tree.
            Dim currentNode As New SWTreeViewNode() With {
                .IsChecked = sourceNode.IsChecked,
                .Name = sourceNode.Name,
                .ReferenceInstance = sourceNode.ReferenceInstance,
                .Type = sourceNode.Type,
                .Quantity = sourceNode.Quantity,
                .ParentGlobalQuantity = sourceNode.ParentGlobalQuantity
            }

            For Each filteredChild In filteredChildren
                currentNode.Childs.Add(filteredChild)
            Next

            ' Recorded so ApplyAllowedNodeTypesFilter can copy this clone's check state back to
            ' the source on the next refilter.
            _clonedSourcePairs.Add(New KeyValuePair(Of SWTreeViewNode, SWTreeViewNode)(currentNode, sourceNode))
            Return New List(Of SWTreeViewNode) From {currentNode}
        End If

        Return filteredChildren
    End Function

    Private Sub OnFilterMenuCheckedChanged(sender As Object, e As EventArgs) Handles _menuFilterAssembly.CheckedChanged, _menuFilterPart.CheckedChanged, _menuFilterSheetMetal.CheckedChanged, _menuFilterWeldments.CheckedChanged, _menuFilterSolidBody.CheckedChanged
        If _isUpdatingFilterMenu Then Return
        RefreshAllowedTypesFromFilterMenu()
    End Sub

    <JsonIgnore>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property TreeNodesData As SWTreeViewNode = New SWTreeViewNode()

    ''' <summary>
    ''' Shows every type checkbox and count label, then hides those whose type is outside the
    ''' working filter, except the root type.
    ''' </summary>
    Private Sub HideUnsedNodesTypesOptions()

        ' Get all node types that are NOT in the AllowedNodeTypes list
        Dim HiddenNodeTypes As List(Of SWTreeViewCompType_e) = [Enum].GetValues(GetType(SWTreeViewCompType_e)).Cast(Of SWTreeViewCompType_e).Where(Function(type) Not SWAllowedNodeTypes.Contains(type)).ToList()
        ' Show all options first to start from a clean state
        cbAssembly.Visible = True
        lblAssemblyCount.Visible = True
        cbPart.Visible = True
        lblPartCount.Visible = True
        cbSheetMetal.Visible = True
        lblSheetMetalCount.Visible = True
        cbWeldments.Visible = True
        lblWeldmentsCount.Visible = True
        cbSolidBody.Visible = True
        lblSolidBodyCount.Visible = True


        ' Hide checkboxes and labels for unwanted node types
        For Each HiddenType In HiddenNodeTypes

            ' The root node is always shown, so its type keeps its checkbox even when filtered
            ' out.
            If HiddenType <> _rootNodeType Then
                ' There is no Assembly case, so this loop never hides the assembly checkbox and
                ' label.
                Select Case HiddenType
                    Case SWTreeViewCompType_e.Part
                        cbPart.Visible = False
                        lblPartCount.Visible = False
                    Case SWTreeViewCompType_e.SheetMetal
                        cbSheetMetal.Visible = False
                        lblSheetMetalCount.Visible = False
                    Case SWTreeViewCompType_e.Weldment
                        cbWeldments.Visible = False
                        lblWeldmentsCount.Visible = False
                    Case SWTreeViewCompType_e.SolidBody
                        cbSolidBody.Visible = False
                        lblSolidBodyCount.Visible = False

                End Select
            End If

        Next

    End Sub


    Private Property CurrentRootModelPath As String
    Private Property swModel As ModelDoc2


    ''' <summary>
    ''' Reads swRootModel into the source tree and shows it filtered; the same model path is skipped
    ''' unless ForceRebuild is True.
    ''' </summary>
    Public Sub BuildTree(swRootModel As ModelDoc2, Optional ForceRebuild As Boolean = False)
        ' Stored even when the rebuild is skipped, so btnRebuild_Click later rebuilds whatever
        ' model was passed last.
        swModel = swRootModel

        Try

            ' 1. Preparar estado para nueva carga
            Dim CurrentPath As String = String.Empty
            If swModel IsNot Nothing Then
                CurrentPath = swModel.GetPathName()
            End If

            ' Repeated calls for an already loaded document return here, keeping the user's checks
            ' and filter.
            If CurrentPath = CurrentRootModelPath AndAlso Not ForceRebuild Then
                Return
            End If

            CurrentRootModelPath = CurrentPath
            ' A new load resets the filter to the startup types and clears both trees and the view
            ' before any SolidWorks call that could fail.
            SWAllowedNodeTypes = StartupAllowedNodeTypes.ToList()
            SyncFilterMenuWithAllowedTypes()
            HideUnsedNodesTypesOptions()
            Me.TreeNodesData = New SWTreeViewNode()
            _sourceTreeNodesData = New SWTreeViewNode()
            tvFiles.Nodes.Clear()

            ' 2. Validar que tenemos un modelo activo
            If swRootModel Is Nothing Then
                ' With no model the control is left empty but consistent.
                Return
            End If

            ' 3. Resolver componentes lightweight (solo si es ensamblaje). Check is assembly (doctype: 2=asm, 1=part)
            If swRootModel.GetType() = 2 Then
                Dim swAsmDoc As AssemblyDoc = swRootModel
                Dim resolveErr As Integer = swAsmDoc.ResolveAllLightWeightComponents(False)
                ' A nonzero result aborts the load and reports in red; the control stays empty.
                If resolveErr <> 0 Then
                    Dim message As String = GetLocaleText(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SWTREEVIEW.ASSEMBLY_RESOLVE_ALL_LIGHTWEIGHT_COMPONENTS_ERROR_MESSAGE, LocalesManager.CurrentLocale.SECTIONS.TOOLS.ASSEMBLY_RESOLVE_ALL_LIGHTWEIGHT_COMPONENTS_ERROR_MESSAGE)
                    _ConsoleView.AddMessage(message, Color.Red)
                    Return
                End If
            End If

            ' 4. Obtener componente raíz y construir el árbol
            Dim swActCfg As Configuration = swRootModel.GetActiveConfiguration()
            Dim swRootComp As Component2 = swActCfg.GetRootComponent3(True)

            ' The root component fills _sourceTreeNodesData in place, starting at level 1.
            TraverseComponent(swRootComp, _sourceTreeNodesData, 1)
            _rootNodeType = _sourceTreeNodesData.Type

            ' 5. Pasar el árbol recorrido a la vista y calcular cantidades globales
            UpdateGlobalQuantities(_sourceTreeNodesData)
            ' The source tree's quantities are computed before cloning, and the filter then
            ' recomputes them on the clone it shows.
            ApplyAllowedNodeTypesFilter()

        Catch ex As Exception
            ' Any exception from the SolidWorks calls is reported to the console instead of being
            ' thrown to the caller.
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        Finally
            ' Limpieza final para evitar referencias bloqueantes
            GC.Collect()
            ' Runs on every path, including the early Returns, forcing a collection and waiting
            ' for finalizers after the model has been walked.
            GC.WaitForPendingFinalizers()
        End Try

    End Sub

    ''' <summary>
    ''' Fills treeNode from swComp and recurses into its children; a component that is hidden, has
    ''' no model document, is suppressed or is neither part nor assembly leaves treeNode without a
    ''' ReferenceInstance, which the parent reads as skip.
    ''' </summary>
    Public Sub TraverseComponent(ByRef swComp As Component2, ByRef treeNode As SWTreeViewNode, nLevel As Long)

        Dim vChildComp As Object
        Dim swChildComp As Component2
        Dim swCompModelDoc As ModelDoc2
        Dim swModDocT As swDocumentTypes_e
        Dim vInstanceCount As Integer

        ' No need to get name length or create strings with variable lengths for each component in the tree.
        Dim chkSpaces As String

        If swComp.IsHidden(True) Then Exit Sub

        ' GetModelDoc2 returns Nothing when the component's document is not loaded, and then
        ' nothing is filled.
        swCompModelDoc = swComp.GetModelDoc2


        If Not swCompModelDoc Is Nothing Then

            ' Activating the component's referenced configuration makes the active configuration
            ' name and the cut lists read below match this instance.
            swCompModelDoc.ShowConfiguration2(swComp.ReferencedConfiguration)
            swModDocT = swCompModelDoc.GetType

            Select Case swComp.GetSuppression2
                ' Suppressed components and those with a mismatched internal id are skipped along
                ' with their whole subtree.
                Case swComponentSuppressionState_e.swComponentSuppressed, swComponentSuppressionState_e.swComponentInternalIdMismatch
                    Exit Sub
                Case Else
                    Select Case swModDocT
                        Case swDocumentTypes_e.swDocPART
                            treeNode.Type = SWTreeViewCompType_e.Part
                            ' Cut-list (or body) children are added to a part before its name and
                            ' quantity are set; parts have no component children to walk below.
                            ProcessPart(swCompModelDoc, treeNode)
                        Case swDocumentTypes_e.swDocASSEMBLY
                            treeNode.Type = SWTreeViewCompType_e.Assembly
                        Case Else
                            Exit Sub
                    End Select

                    vInstanceCount = 1
                    ' Only the base name is kept; the instance number parsed from the component
                    ' name is not used.
                    chkSpaces = ParseComponentDisplayName(swComp.Name2, vInstanceCount)
                    ' The label is the base name followed by the active configuration in
                    ' parentheses, e.g. Bracket(Default).
                    treeNode.Name = String.Format("{0}({1})", chkSpaces, swCompModelDoc.ConfigurationManager.ActiveConfiguration.Name)
                    treeNode.ReferenceInstance = swComp
                    treeNode.Quantity = 1
                    ' GetChildren returns an array of Component2 objects, walked here with UBound.
                    vChildComp = swComp.GetChildren

                    If Not IsNothing(vChildComp) Then
                        For i As Long = 0 To UBound(vChildComp)
                            swChildComp = vChildComp(i)
                            Dim newchildTreeNode As New SWTreeViewNode
                            TraverseComponent(swChildComp, newchildTreeNode, nLevel + 1)
                            ' A child node kept nothing when it was skipped; it is attached only
                            ' if it has a component or still ended up with children.
                            If newchildTreeNode.ReferenceInstance IsNot Nothing OrElse newchildTreeNode.Childs.Count <> 0 Then
                                AddChildNodeByMode(treeNode, newchildTreeNode)
                            End If
                        Next
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Strips path segments and a trailing numeric instance suffix from a component name; instance
    ''' receives that number or 1.
    ''' </summary>
    Private Function ParseComponentDisplayName(fullName As String, ByRef instance As Integer) As String

        instance = 1

        ' Both separators are checked and the later one wins, e.g. SubAsm-1/Bracket-3 becomes
        ' Bracket-3.
        Dim LastSlash As Integer = Math.Max(fullName.LastIndexOf("/"c), fullName.LastIndexOf("\"c))
        Dim result As String = If(LastSlash >= 0, fullName.Substring(LastSlash + 1), fullName)
        Dim Dash As Integer = result.LastIndexOf("-"c)

        ' Dash > 0 ignores a leading dash, so a name starting with - is never emptied.
        If Dash > 0 Then
            Dim newInstance As Integer
            ' Only a numeric suffix is removed: Bracket-3 gives Bracket with instance 3, while
            ' Plate-A stays Plate-A with instance 1.
            If Integer.TryParse(result.Substring(Dash + 1), newInstance) Then
                instance = newInstance
                result = result.Substring(0, Dash)
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' Attaches a traversed child to its parent, flattening assemblies in parts-only mode and
    ''' merging repeated parts or assemblies.
    ''' </summary>
    Private Sub AddChildNodeByMode(parentNode As SWTreeViewNode, childNode As SWTreeViewNode)

        ' In parts-only mode no assembly node is kept: its children are attached to the parent
        ' instead, recursively through nested assemblies.
        If IsPartsOnly AndAlso childNode.Type = SWTreeViewCompType_e.Assembly Then
            For Each nestedChild As SWTreeViewNode In childNode.Childs
                AddChildNodeByMode(parentNode, nestedChild)
            Next
            Return
        End If

        ' Parts and assemblies can repeat under one parent, so they go through the merge; cut-list
        ' and body nodes are appended as they come.
        If childNode.Type = SWTreeViewCompType_e.Part OrElse childNode.Type = SWTreeViewCompType_e.Assembly Then
            MergeOrAddComponentChild(parentNode, childNode)
            Return
        End If

        parentNode.Childs.Add(childNode)

    End Sub

    ''' <summary>
    ''' Folds a repeated part or assembly into the sibling with the same type and merge key, adding
    ''' quantities; otherwise appends it.
    ''' </summary>
    Private Sub MergeOrAddComponentChild(parentNode As SWTreeViewNode, candidate As SWTreeViewNode)

        Dim candidateKey As String = GetComponentMergeKey(candidate)
        Dim existing As SWTreeViewNode = parentNode.Childs.FirstOrDefault(Function(c) c.Type = candidate.Type AndAlso GetComponentMergeKey(c) = candidateKey)

        If existing Is Nothing Then
            parentNode.Childs.Add(candidate)
            Return
        End If

        ' E.g. instances Bracket-1 and Bracket-2 of the same file and configuration under one
        ' parent become one node with Quantity 2.
        existing.Quantity += candidate.Quantity
        MergeComponentChildren(existing, candidate)

    End Sub

    ''' <summary>
    ''' Adds to target only the children of source that target lacks; matching children are skipped
    ''' and their quantities are not added.
    ''' </summary>
    Private Sub MergeComponentChildren(target As SWTreeViewNode, source As SWTreeViewNode)

        For Each sourceGrandChild As SWTreeViewNode In source.Childs
            ' Component children are matched by type and merge key, while cut-list and body
            ' children are matched by type and case-insensitive name.
            If sourceGrandChild.Type = SWTreeViewCompType_e.Part OrElse sourceGrandChild.Type = SWTreeViewCompType_e.Assembly Then
                Dim grandChildType = sourceGrandChild.Type
                Dim grandChildKey As String = GetComponentMergeKey(sourceGrandChild)
                If Not target.Childs.Any(Function(tc) tc.Type = grandChildType AndAlso GetComponentMergeKey(tc) = grandChildKey) Then
                    target.Childs.Add(sourceGrandChild)
                End If
            Else
                Dim sameType = sourceGrandChild.Type
                Dim sameName = sourceGrandChild.Name
                Dim exists As Boolean = target.Childs.Any(Function(tc) tc.Type = sameType AndAlso String.Equals(tc.Name, sameName, StringComparison.OrdinalIgnoreCase))
                If Not exists Then
                    target.Childs.Add(sourceGrandChild)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Key identifying the same document in the same configuration: file path and referenced
    ''' configuration for component nodes, or type and name otherwise.
    ''' </summary>
    Private Function GetComponentMergeKey(node As SWTreeViewNode) As String

        Dim comp As Component2 = TryCast(node.ReferenceInstance, Component2)
        If comp IsNot Nothing Then
            Return $"{comp.GetPathName()}|{comp.ReferencedConfiguration}"
        End If

        Return $"{node.Type}|{node.Name}"

    End Function

    ''' <summary>
    ''' Adds one child per unsuppressed cut-list folder of a solid body, sheet metal or weldment
    ''' type, and optionally every plain body when no cut-list folder is found.
    ''' </summary>
    Public Sub ProcessPart(ByRef swModel As ModelDoc2, ByRef treeNode As SWTreeViewNode)

        Dim swPart As PartDoc
        Dim swFeat As Feature
        Dim vBodies As Object
        Dim swBody As Body2

        swPart = swModel
        ' The returned features are read below as BodyFolder features through GetSpecificFeature2.
        Dim swCutListFeatures = SWFunctions.PartDoc_GetCutlistBodyFeatures(swPart, True, True)

        vBodies = swCutListFeatures
        ' Populate the treeview with a Part document's features.

        For Each swFeat In vBodies


            ' Suppressed folders are left out of the tree.
            If Not swFeat.IsSuppressed Then
                Dim swBodyFolder As BodyFolder
                ' Cast the Feature object to a BodyFolder object.
                swBodyFolder = swFeat.GetSpecificFeature2
                ' The body count becomes the node quantity, so a folder holding 4 identical bodies
                ' shows as x4 before parent multiplication.
                Dim Quantity = swBodyFolder.GetBodyCount()
                Dim BodyFolderType = swBodyFolder.GetCutListType()

                Dim CutListElement As New SWTreeViewNode With {.Name = swFeat.Name}
                CutListElement.Quantity = Quantity

                ' Get the type of the body folder.
                Select Case BodyFolderType
                    Case swCutListType_e.swSolidBodyCutList
                        CutListElement.Type = SWTreeViewCompType_e.SolidBody
                    ' Set the specific type (i.e. sheet metal, weldment, or solid body).
                    Case swCutListType_e.swSheetmetalCutlist
                        CutListElement.Type = SWTreeViewCompType_e.SheetMetal
                    Case swCutListType_e.swWeldmentCutlist
                        CutListElement.Type = SWTreeViewCompType_e.Weldment
                    Case Else
                        ' Folder types outside the three mapped kinds are skipped without adding a
                        ' node.
                        Continue For
                End Select

                treeNode.Childs.Add(CutListElement)

            End If

        Next

        ' Plain bodies are listed only when the option is on and no cut-list feature came back at
        ' all, including suppressed ones.
        If ListBodiesInNonCutListParts AndAlso vBodies.Count = 0 Then


            treeNode.IsNonCutlistFolderPart = True

            ' Each body becomes its own SolidBody node with quantity 1 and the body as its
            ' ReferenceInstance, and both the part and the bodies are marked as non-cut-list.
            Dim swSolidBodies = SWFunctions.PartDoc_GetStandardBodies(swModel)

            For Each swBody In swSolidBodies

                Dim bodyNode As New SWTreeViewNode With {.Name = swBody.Name, .Type = SWTreeViewCompType_e.SolidBody, .Quantity = 1, .ReferenceInstance = swBody, .IsNonCutlistFolderPart = True}
                treeNode.Childs.Add(bodyNode)
            Next

        End If


    End Sub

    ''' <summary>
    ''' Adds evaluationNode when its type is in the working filter, otherwise tries each of its
    ''' children the same way, so allowed descendants are attached directly to treeNode.
    ''' </summary>
    Public Sub AddIfAllowed(ByRef treeNode As SWTreeViewNode, evaluationNode As SWTreeViewNode)

        If SWAllowedNodeTypes.Contains(evaluationNode.Type) Then

            treeNode.Childs.Add(evaluationNode)

        Else
            'Its childs may be selectable

            For Each nestedEvaluationNode As SWTreeViewNode In evaluationNode.Childs
                AddIfAllowed(treeNode, nestedEvaluationNode)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the TreeView from SWTreeViewNode data structure
    ''' </summary>
    Public Sub RebuildTreeViewFromData()

        ' BeginUpdate suspends repainting while every node is recreated; the Finally always
        ' resumes it.
        tvFiles.BeginUpdate()
        Try
            ' Limpiar el TreeView
            tvFiles.Nodes.Clear()

            ' Returning here skips UpdateCheckboxStates, leaving the type checkboxes and count
            ' labels as they were.
            If TreeNodesData Is Nothing Then
                Return
            End If

            ' Crear nodos recursivamente desde los datos
            Dim rootNode As TreeNode = CreateTreeNodeFromData(TreeNodesData)
            ' TreeNodesData always gives exactly one root TreeNode, so the view has one top-level
            ' node.
            tvFiles.Nodes.Add(rootNode)

            ' Expandir todos los nodos
            tvFiles.ExpandAll()
        Finally
            tvFiles.EndUpdate()
        End Try

        ' Actualizar los checkboxes triestados
        UpdateCheckboxStates()

    End Sub

    ''' <summary>
    ''' Creates a TreeNode from SWTreeViewNode data recursively
    ''' </summary>
    Private Function CreateTreeNodeFromData(dataNode As SWTreeViewNode) As TreeNode

        Dim nodeName As String = dataNode.Name

        ' The suffix shows GlobalQuantity, the quantity after parent multiplication, not the
        ' node's own Quantity.
        nodeName = String.Format("{0} (x{1})", nodeName, dataNode.GlobalQuantity)

        ' The Tag link to the data node is what the check, count and selection code read later.
        Dim treeNode As New TreeNode(nodeName) With {
            .Tag = dataNode ' Almacenar referencia al objeto de datos
        }

        ' Asignar imagen según el tipo
        Dim imageIndex As Integer = CInt(dataNode.Type)
        ' The image index is the enum's integer value, used only when that index exists in the
        ' image list.
        If imageIndex >= 0 AndAlso imageIndex < imgNodeSWIcons.Images.Count Then
            treeNode.ImageIndex = imageIndex
            treeNode.SelectedImageIndex = imageIndex
        End If

        ' Crear nodos hijos recursivamente
        For Each childNode As SWTreeViewNode In dataNode.Childs
            treeNode.Nodes.Add(CreateTreeNodeFromData(childNode))
        Next

        Return treeNode
    End Function

    ''' <summary>
    ''' Toggles check state of all nodes of the same type when checkbox is clicked
    ''' </summary>
    Private Sub cbAssembly_CheckedStateChanged(sender As Object, e As EventArgs) Handles cbAssembly.CheckStateChanged
        ' Checkbox changes made by UpdateCheckboxStates are ignored; the saved previous state
        ' decides the action because a three-state checkbox would pass through Indeterminate on
        ' its own.
        If _isUpdatingCheckboxes Then Return

        ' Manejar el click y decidir el ciclo siguiente
        HandleCheckboxClick(cbAssembly, SWTreeViewCompType_e.Assembly, _prevAssemblyState)

        ' Actualizar el estado previo
        _prevAssemblyState = cbAssembly.CheckState
    End Sub

    ''' <summary>
    ''' Toggles check state of all nodes of the same type when checkbox is clicked
    ''' </summary>
    Private Sub cbPart_CheckedStateChanged(sender As Object, e As EventArgs) Handles cbPart.CheckStateChanged
        If _isUpdatingCheckboxes Then Return

        ' Manejar el click y decidir el ciclo siguiente
        HandleCheckboxClick(cbPart, SWTreeViewCompType_e.Part, _prevPartState)

        ' Actualizar el estado previo
        _prevPartState = cbPart.CheckState
    End Sub

    ''' <summary>
    ''' Toggles check state of all nodes of the same type when checkbox is clicked
    ''' </summary>
    Private Sub cbSheetMetal_CheckedStateChanged(sender As Object, e As EventArgs) Handles cbSheetMetal.CheckStateChanged
        If _isUpdatingCheckboxes Then Return

        ' Manejar el click y decidir el ciclo siguiente
        HandleCheckboxClick(cbSheetMetal, SWTreeViewCompType_e.SheetMetal, _prevSheetMetalState)

        ' Actualizar el estado previo
        _prevSheetMetalState = cbSheetMetal.CheckState
    End Sub

    ''' <summary>
    ''' Toggles check state of all nodes of the same type when checkbox is clicked
    ''' </summary>
    Private Sub cbWeldments_CheckedStateChanged(sender As Object, e As EventArgs) Handles cbWeldments.CheckStateChanged
        If _isUpdatingCheckboxes Then Return

        ' Manejar el click y decidir el ciclo siguiente
        HandleCheckboxClick(cbWeldments, SWTreeViewCompType_e.Weldment, _prevWeldmentsState)

        ' Actualizar el estado previo
        _prevWeldmentsState = cbWeldments.CheckState
    End Sub

    ''' <summary>
    ''' Toggles check state of all nodes of the same type when checkbox is clicked
    ''' </summary>
    Private Sub cbSolidBody_CheckedStateChanged(sender As Object, e As EventArgs) Handles cbSolidBody.CheckStateChanged
        If _isUpdatingCheckboxes Then Return

        ' Manejar el click y decidir el ciclo siguiente
        HandleCheckboxClick(cbSolidBody, SWTreeViewCompType_e.SolidBody, _prevSolidBodyState)

        ' Actualizar el estado previo
        _prevSolidBodyState = cbSolidBody.CheckState
    End Sub

    ''' <summary>
    ''' Decides whether a click on a type checkbox checks or unchecks all nodes of that type from
    ''' the state before the click: Unchecked leads to check all, Checked or Indeterminate to
    ''' uncheck all.
    ''' </summary>
    Private Sub HandleCheckboxClick(checkbox As CheckBox, nodeType As SWTreeViewCompType_e, previousState As CheckState)
        ' Triestado ciclo con Unchecked->Checked: Indeterminate->Checked->Unchecked
        Dim shouldCheck As Boolean = Nothing

        ' UpdateCheckboxStates then sets the checkbox from the real node counts, so the state the
        ' CheckBox cycled to by itself is overwritten.
        Select Case previousState
            Case CheckState.Unchecked ' Unchecked -> Checked
                shouldCheck = True
            Case CheckState.Checked ' Checked -> Unchecked
                shouldCheck = False
            Case CheckState.Indeterminate ' Indeterminate -> Unchecked
                shouldCheck = False
        End Select

        ' Establecer el estado deseado
        SetAllNodesOfType(nodeType, shouldCheck)
    End Sub


    ''' <summary>
    ''' Sets check state for all nodes of a specific type, preserving current structure
    ''' </summary>
    Private Sub SetAllNodesOfType(nodeType As SWTreeViewCompType_e, isChecked As Boolean)
        ' The flag makes tvFiles_BeforeCheck pass these programmatic node.Checked changes through.
        _isUpdatingTreeNodes = True
        tvFiles.BeginUpdate()

        Try
            ' Iterar sobre los nodos raíz y propagar el cambio a los hijos coincidentes
            For Each rootNode As TreeNode In tvFiles.Nodes
                ' Only nodes of the given type change; nodes of other types under them keep their
                ' state.
                SetNodeAndChildrenOfType(rootNode, nodeType, isChecked)
            Next

        Finally
            ' The checkbox states and labels are refreshed even if setting a node fails.
            tvFiles.EndUpdate()
            _isUpdatingTreeNodes = False

            ' Actualizar estados de checkboxes después de cambiar los nodos
            UpdateCheckboxStates()
        End Try
    End Sub

    ''' <summary>
    ''' Walks the whole subtree and sets each node whose data type is nodeType; the walk continues
    ''' below non-matching nodes too.
    ''' </summary>
    Private Sub SetNodeAndChildrenOfType(node As TreeNode, nodeType As SWTreeViewCompType_e, isChecked As Boolean)
        Dim compNode As SWTreeViewComp = TryCast(node.Tag, SWTreeViewComp)

        Select Case nodeType
            Case SWTreeViewCompType_e.Assembly, SWTreeViewCompType_e.Part
                If compNode IsNot Nothing AndAlso compNode.Type = nodeType Then
                    SetNodeCheckedState(node, isChecked)
                End If

                For Each childNode As TreeNode In node.Nodes
                    SetNodeAndChildrenOfType(childNode, nodeType, isChecked)
                Next
            Case Else
                If compNode IsNot Nothing AndAlso compNode.Type = nodeType Then
                    SetNodeCheckedState(node, isChecked)
                End If

                For Each childNode As TreeNode In node.Nodes
                    SetNodeAndChildrenOfType(childNode, nodeType, isChecked)
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Expande los nodos triestado para evitar que Checked propague a los hijos y viceversa.
    ''' En este método expand significa mover el estado checked/unchecked al nodo triestado, y dejar los hijos inalterados.
    ''' Los padres triestado se dejan por defecto a Indeterminate, y se calculan más adelante en UpdateCheckboxStates().
    ''' </summary>
    Private Sub tvFiles_BeforeCheck(sender As Object, e As TreeViewCancelEventArgs) Handles tvFiles.BeforeCheck
        ' Only handle user-initiated checks (mouse or keyboard clicks)
        If _isUpdatingTreeNodes Then
            Return
        End If

        ' User clicks are always cancelled and re-applied through ProcessNodeCheckChange, so
        ' descendants follow the clicked node.
        If e.Action = TreeViewAction.ByMouse Then
            e.Cancel = True

            Dim currentNow As DateTime = DateTime.UtcNow
            ' A mouse click inside the throttle window is dropped, and the wait cursor is kept for
            ' the time that remains.
            If currentNow < _mouseThrottleUntil Then
                StartMouseThrottleCursorFeedback()
                Return
            End If

            ' E.g. a click at T is accepted and one at T+120 ms is dropped, while one at T+300 ms
            ' or later is accepted again.
            _mouseThrottleUntil = currentNow.AddMilliseconds(MouseCheckThrottleMs)
            StartMouseThrottleCursorFeedback()

            Dim currentMouseComp As SWTreeViewComp = TryCast(e.Node.Tag, SWTreeViewComp)
            ' The new state is the inverse of the data node's IsChecked when the Tag holds a
            ' component, otherwise of the TreeNode's own Checked.
            Dim isCurrentlyMouseChecked As Boolean = If(currentMouseComp IsNot Nothing, currentMouseComp.IsChecked, e.Node.Checked)
            Dim nextMouseChecked As Boolean = Not isCurrentlyMouseChecked

            ProcessNodeCheckChange(e.Node, nextMouseChecked)
            Return
        End If

        If e.Action = TreeViewAction.ByKeyboard Then
            ' Keyboard toggles follow the same path but are not throttled.
            e.Cancel = True

            Dim currentComp As SWTreeViewComp = TryCast(e.Node.Tag, SWTreeViewComp)
            Dim isCurrentlyChecked As Boolean = If(currentComp IsNot Nothing, currentComp.IsChecked, e.Node.Checked)
            Dim newChecked As Boolean = Not isCurrentlyChecked

            ProcessNodeCheckChange(e.Node, newChecked)
        End If
    End Sub

    ''' <summary>
    ''' Calculates how much time is left to allow the next mouse-triggered check and
    ''' starts the timer that returns the cursor to its default state.
    ''' </summary>
    Private Sub StartMouseThrottleCursorFeedback()
        ' Ceiling rounds a fraction of a millisecond up, so the timer never fires just before the
        ' deadline.
        Dim remainingMs As Integer = CInt(Math.Ceiling((_mouseThrottleUntil - DateTime.UtcNow).TotalMilliseconds))

        ' Once the window is over the cursor returns to default and the timer is stopped.
        If remainingMs <= 0 Then
            Me.Cursor = Cursors.Default
            _mouseThrottleCursorTimer.Stop()
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        _mouseThrottleCursorTimer.Stop()
        ' The interval equals the time left, e.g. 180 for a click dropped 120 ms into a 300 ms
        ' window; Math.Max keeps it at least 1, which a Forms Timer requires.
        _mouseThrottleCursorTimer.Interval = Math.Max(1, remainingMs)
        _mouseThrottleCursorTimer.Start()
    End Sub

    ''' <summary>
    ''' When the wait window elapses, reset the cursor unless a new wait window is already active.
    ''' </summary>
    Private Sub MouseThrottleCursorTimer_Tick(sender As Object, e As EventArgs) Handles _mouseThrottleCursorTimer.Tick
        ' Stopping first makes the timer one-shot.
        _mouseThrottleCursorTimer.Stop()

        ' A later accepted click may have moved the deadline; in that case the timer restarts for
        ' the new remaining time instead of clearing the cursor.
        If DateTime.UtcNow >= _mouseThrottleUntil Then
            Me.Cursor = Cursors.Default
            Return
        End If

        StartMouseThrottleCursorFeedback()
    End Sub

    ''' <summary>
    ''' Processes a node check change by updating the node state and propagating to children.
    ''' </summary>
    Private Sub ProcessNodeCheckChange(node As TreeNode, isChecked As Boolean)
        ' Checks or unchecks the node and all its descendants; ancestors are left unchanged.
        _isUpdatingTreeNodes = True
        tvFiles.BeginUpdate()

        Try
            ' Update node state and all its descendants recursively
            SetNodeCheckedState(node, isChecked)
            If node.Nodes.Count > 0 Then
                SetChildrenCheckedState(node, isChecked)
            End If

        Finally
            tvFiles.EndUpdate()
            _isUpdatingTreeNodes = False
        End Try

        ' Update checkbox states
        UpdateCheckboxStates()
    End Sub

    ''' <summary>
    ''' Sets the checked state of a node and its associated SWTreeViewComp object.
    ''' </summary>
    Private Sub SetNodeCheckedState(node As TreeNode, isChecked As Boolean)
        ' Update the component data
        Dim comp As SWTreeViewComp = TryCast(node.Tag, SWTreeViewComp)
        ' The data node is updated together with the visual check, so selection and refiltering
        ' see the same state.
        If comp IsNot Nothing Then
            comp.IsChecked = isChecked
        End If

        ' Update the TreeNode visual state
        node.Checked = isChecked
    End Sub

    ''' <summary>
    ''' Recursively sets the checked state of all children of a node.
    ''' </summary>
    Private Sub SetChildrenCheckedState(node As TreeNode, isChecked As Boolean)
        ' Depth-first: each child is set, then its own descendants.
        For Each childNode As TreeNode In node.Nodes
            SetNodeCheckedState(childNode, isChecked)
            If childNode.Nodes.Count > 0 Then
                SetChildrenCheckedState(childNode, isChecked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Updates global quantities for all nodes in the tree based on parent quantities.
    ''' </summary>
    Private Sub UpdateGlobalQuantities(root As SWTreeViewNode)

        ' Every node's ParentGlobalQuantity is set top-down from the root, which starts from 1.
        If root Is Nothing Then
            Return
        End If

        ' The root's parent global quantity is 1
        UpdateGlobalQuantitiesRecursive(root, 1)

    End Sub

    ''' <summary>
    ''' Recursively updates global quantities for all descendants of a node.
    ''' </summary>
    Private Sub UpdateGlobalQuantitiesRecursive(node As SWTreeViewNode, parentGlobalQty As Integer)

        ' Set this node's parent global quantity
        node.ParentGlobalQuantity = parentGlobalQty

        ' Update all children with this node's global quantity
        For Each childNode As SWTreeViewNode In node.Childs
            ' Whatever GlobalQuantity yields for this node is given to each child as its
            ' ParentGlobalQuantity, so this must run again whenever the tree's shape or quantities
            ' change.
            UpdateGlobalQuantitiesRecursive(childNode, node.GlobalQuantity)
        Next

    End Sub

    ''' <summary>
    ''' Updates the indeterminate state of all checkboxes based on tree structure.
    ''' </summary>
    Private Sub UpdateCheckboxStates()
        ' Recomputes each type checkbox from the current node states, storing each result as that
        ' checkbox's previous state, then refreshes the count labels.
        _isUpdatingCheckboxes = True

        Try
            ' Update cada checkbox basándose en los datos, y actualiza el estado previo
            UpdateCheckboxState(cbAssembly, SWTreeViewCompType_e.Assembly)
            ' Keeping the previous state in step lets the next user click on the checkbox be
            ' judged from the real tree state.
            _prevAssemblyState = cbAssembly.CheckState

            UpdateCheckboxState(cbPart, SWTreeViewCompType_e.Part)
            _prevPartState = cbPart.CheckState

            UpdateCheckboxState(cbSheetMetal, SWTreeViewCompType_e.SheetMetal)
            _prevSheetMetalState = cbSheetMetal.CheckState

            UpdateCheckboxState(cbWeldments, SWTreeViewCompType_e.Weldment)
            _prevWeldmentsState = cbWeldments.CheckState

            UpdateCheckboxState(cbSolidBody, SWTreeViewCompType_e.SolidBody)
            _prevSolidBodyState = cbSolidBody.CheckState

        Finally
            _isUpdatingCheckboxes = False
        End Try

        ' Update component count labels
        UpdateComponentCountLabels()
    End Sub

    ''' <summary>
    ''' Updates a single checkbox state based on the nodes of a specific type in the tree.
    ''' </summary>
    Private Sub UpdateCheckboxState(checkbox As CheckBox, nodeType As SWTreeViewCompType_e)
        ' The second counter receives the total number of nodes of the type (CountNodesOfType's
        ' totalCount), not only the unchecked ones.
        Dim hasChecked As Integer = 0
        Dim hasUnchecked As Integer = 0

        For Each rootNode As TreeNode In tvFiles.Nodes
            CountNodesOfType(rootNode, nodeType, hasChecked, hasUnchecked)
        Next

        ' No hay nodos de este tipo
        If hasUnchecked = 0 Then
            ' With no nodes of this type the checkbox shows Unchecked.
            checkbox.CheckState = CheckState.Unchecked
            Exit Sub
        End If

        ' No hay nodos de este tipo chequeados
        If hasChecked = 0 Then
            checkbox.CheckState = CheckState.Unchecked
            Exit Sub
        End If

        ' Todos los nodos de este tipo están chequeados
        If hasChecked = hasUnchecked Then
            ' All nodes of the type are checked; e.g. 5 of 5 gives Checked, 2 of 5 falls through
            ' to Indeterminate.
            checkbox.CheckState = CheckState.Checked
            Exit Sub
        End If

        ' Estado triestado
        checkbox.CheckState = CheckState.Indeterminate

    End Sub



    ''' <summary>
    ''' Recursively counts checked and unchecked nodes of a specific type.
    ''' </summary>
    Private Sub CountNodesOfType(node As TreeNode, nodeType As SWTreeViewCompType_e,
                                     ByRef checkedCount As Integer, ByRef totalCount As Integer)

        ' Nodes whose Tag is not a component are never counted, but their children are still
        ' visited.
        Dim comp As SWTreeViewComp = TryCast(node.Tag, SWTreeViewComp)
        Dim nodeTypeMatch As Boolean = comp IsNot Nothing AndAlso comp.Type = nodeType

        If nodeTypeMatch Then
            totalCount += 1
            ' The visual Checked state is counted, not the data's IsChecked.
            If node.Checked Then
                checkedCount += 1
            End If
        End If

        ' Process children recursively
        For Each childNode As TreeNode In node.Nodes
            CountNodesOfType(childNode, nodeType, checkedCount, totalCount)
        Next

    End Sub

    ''' <summary>
    ''' Counts checked/total nodes for Part nodes and their children (which can be any type).
    ''' A Part's children are not subject to type-specific search filter.
    ''' </summary>
    Private Sub CountPartChildren(node As TreeNode, ByRef checkedCount As Integer, ByRef totalCount As Integer)

        ' Counts this node and every descendant whatever their type, adding checked ones to
        ' checkedCount.
        totalCount += 1
        If node.Checked Then
            checkedCount += 1
        End If

        For Each childNode As TreeNode In node.Nodes
            CountPartChildren(childNode, checkedCount, totalCount)
        Next

    End Sub


    ''' <summary>
    ''' Updates all component count labels based on current tree state.
    ''' </summary>
    Private Sub UpdateComponentCountLabels()

        UpdateComponentCountLabel(lblAssemblyCount, SWTreeViewCompType_e.Assembly)
        UpdateComponentCountLabel(lblPartCount, SWTreeViewCompType_e.Part)
        UpdateComponentCountLabel(lblSheetMetalCount, SWTreeViewCompType_e.SheetMetal)
        UpdateComponentCountLabel(lblWeldmentsCount, SWTreeViewCompType_e.Weldment)
        UpdateComponentCountLabel(lblSolidBodyCount, SWTreeViewCompType_e.SolidBody)

    End Sub

    ''' <summary>
    ''' Updates a single component count label with checked/total counts.
    ''' </summary>
    Private Sub UpdateComponentCountLabel(label As Label, nodeType As SWTreeViewCompType_e)

        ' Labels read "checked/total" for one type over the whole view, e.g. 3/7.
        Dim checkedCount As Integer = 0
        Dim totalCount As Integer = 0

        For Each rootNode As TreeNode In tvFiles.Nodes
            CountNodesOfType(rootNode, nodeType, checkedCount, totalCount)
        Next

        label.Text = String.Format("{0}/{1}", checkedCount, totalCount)

    End Sub

    ''' <summary>
    ''' Adds to Total one per checked data node, excluding only the node passed with IsRoot True.
    ''' </summary>
    Public Shared Sub CountTotalTreatments(ByRef treeNode As SWTreeViewNode, ByRef Total As Integer, Optional IsRoot As Boolean = False)
        If treeNode IsNot Nothing Then

            If treeNode.IsChecked AndAlso Not IsRoot Then
                Total += 1
            End If

            For Each child In treeNode.Childs
                ' IsRoot is not passed on, so every descendant counts when checked.
                CountTotalTreatments(child, Total)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gets the currently checked nodes in the TreeView as SWTreeViewNode objects.
    ''' </summary>
    Public Function GetSelectedNodesTree() As SWTreeViewNode

        ' Before any tree is shown there is nothing to select, and Nothing is returned.
        If tvFiles.Nodes.Count = 0 Then
            Return Nothing
        End If

        ' Only the first top-level node is read; RebuildTreeViewFromData adds just one.
        Dim topLevelNode = tvFiles.Nodes.Item(0)
        Dim assemblySequential As Integer = 0
        Dim partSequential As Integer = 0

        ' Both sequences start at 0 and are shared through ByRef across the whole walk, so
        ' numbering is global within the returned tree.
        Return BuildSelectedTreeNode(topLevelNode, True, assemblySequential, partSequential)

    End Function

    ''' <summary>
    ''' Returns the selected tree flattened depth-first with the root first, including unchecked
    ''' ancestors kept for structure; it is empty when there is no tree.
    ''' </summary>
    Public Function GetSelectedNodes() As List(Of SWTreeViewNode)

        Dim result As New List(Of SWTreeViewNode)
        Dim selectedTree As SWTreeViewNode = GetSelectedNodesTree()

        If selectedTree Is Nothing Then
            Return result
        End If

        CollectTreeNodes(selectedTree, result)
        Return result

    End Function

    ''' <summary>
    ''' Returns a copy of the node with only the branches that hold a check, or Nothing when neither
    ''' it nor any descendant is checked (the root is always returned).
    ''' </summary>
    Private Function BuildSelectedTreeNode(treeNode As TreeNode, isRoot As Boolean, ByRef assemblySequence As Integer, ByRef partSequence As Integer) As SWTreeViewNode

        ' Nodes whose Tag is not a data node are dropped with their whole subtree.
        Dim sourceNode As SWTreeViewNode = TryCast(treeNode.Tag, SWTreeViewNode)
        If sourceNode Is Nothing Then
            Return Nothing
        End If

        Dim filteredChildren As New List(Of SWTreeViewNode)
        For Each childTreeNode As TreeNode In treeNode.Nodes
            ' Children are built before their parent, so Ids follow post-order: for root > (Part
            ' A, SubAsm > Part B) with both parts checked, A gets 1, B 2, SubAsm assembly 1 and
            ' the root assembly 2.
            Dim filteredChild As SWTreeViewNode = BuildSelectedTreeNode(childTreeNode, False, assemblySequence, partSequence)
            If filteredChild IsNot Nothing Then
                filteredChildren.Add(filteredChild)
            End If
        Next

        ' A node counts as checked when either its data or its TreeNode says so.
        Dim currentIsChecked As Boolean = sourceNode.IsChecked OrElse treeNode.Checked
        Dim hasCheckedChildren As Boolean = filteredChildren.Count > 0
        ' Unchecked ancestors of checked nodes are kept, with IsChecked False, so the copy still
        ' has its structure.
        Dim keepCurrent As Boolean = isRoot OrElse currentIsChecked OrElse hasCheckedChildren

        If Not keepCurrent Then
            Return Nothing
        End If

        Dim currentNode As New SWTreeViewNode() With {
            .IsChecked = currentIsChecked,
            .Type = sourceNode.Type,
            .Name = sourceNode.Name,
            .ReferenceInstance = sourceNode.ReferenceInstance,
            .Quantity = sourceNode.Quantity,
            .ParentGlobalQuantity = sourceNode.ParentGlobalQuantity
            }

        ' Assign sequential identification based on node type
        Select Case currentNode.Type
            ' Assemblies and parts each have their own counter; other types get no Id here.
            Case SWTreeViewCompType_e.Assembly
                assemblySequence += 1
                currentNode.Id = New SequentialMaskedIdentification(assemblySequence)
            Case SWTreeViewCompType_e.Part
                partSequence += 1
                currentNode.Id = New SequentialMaskedIdentification(partSequence)
        End Select

        For Each filteredChild In filteredChildren
            currentNode.Childs.Add(filteredChild)
        Next

        ' For part nodes, also assign sequential identification to their children (sheet metal, weldments, solid bodies)
        If currentNode.Type = SWTreeViewCompType_e.Part Then
            AssignPartChildrenSequentialIds(currentNode)
        End If

        Return currentNode

    End Function

    ''' <summary>
    ''' Assigns sequential identification to part node children (sheet metal, weldments, solid bodies)
    ''' </summary>
    Private Sub AssignPartChildrenSequentialIds(partNode As SWTreeViewNode)

        ' Numbering starts again at 1 for each part and runs over the kept cut-list and body
        ' children in order, e.g. SheetMetal 1, SolidBody 2.
        Dim childSequence As Integer = 0
        For Each child In partNode.Childs
            If child.Type = SWTreeViewCompType_e.SheetMetal OrElse
               child.Type = SWTreeViewCompType_e.Weldment OrElse
               child.Type = SWTreeViewCompType_e.SolidBody Then
                childSequence += 1
                child.Id = New SequentialMaskedIdentification(childSequence)
            End If
        Next

    End Sub

    Private Sub CollectTreeNodes(node As SWTreeViewNode, ByRef result As List(Of SWTreeViewNode))

        ' Pre-order: a node is added before its children.
        result.Add(node)

        For Each child In node.Childs
            CollectTreeNodes(child, result)
        Next

    End Sub

    Private Sub tvFiles_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvFiles.AfterSelect

    End Sub

    Private Sub tvFiles_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvFiles.NodeMouseClick

    End Sub

    Private Sub btnFilter_Click(sender As Object, e As EventArgs) Handles btnFilter.Click

        Try
            ' The menu is created on demand if the control has not loaded yet.
            If _filterMenu Is Nothing Then
                InitializeFilterMenu()
            End If

            ' Checkmarks are refreshed from the working filter before the menu is shown at the
            ' mouse position.
            SyncFilterMenuWithAllowedTypes()
            _filterMenu.Show(Cursor.Position)

        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

    End Sub

    Private Sub btnRebuild_Click(sender As Object, e As EventArgs) Handles btnRebuild.Click

        Try

            Cursor.Current = Cursors.WaitCursor
            ' ForceRebuild skips the same-path check, so the current model is read again from
            ' SolidWorks and the filter and checks are reset.
            BuildTree(swModel, True)
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

    End Sub

    Private Sub cbAssembly_CheckedChanged(sender As Object, e As EventArgs) Handles cbAssembly.CheckedChanged

    End Sub

    Private Sub cbPart_CheckedChanged(sender As Object, e As EventArgs) Handles cbPart.CheckedChanged

    End Sub
End Class
