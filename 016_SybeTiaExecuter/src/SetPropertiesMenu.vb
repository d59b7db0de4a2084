' Lets the user define a list of custom properties and choose assembly components, then writes
' those properties into each chosen component's document-level and referenced-configuration
' property managers in SolidWorks. InitLoad stores the application and tool configuration and
' builds the component tree of the active assembly. That tree is flattened into
' AssemblyComponentRows, skipping excluded folders and duplicate name-and-configuration pairs; the
' component grid is always rebuilt from that list and links each row back to it through Tag. The
' property grid is filled by hand or from the active document through the import dialog, and its
' Value cell switches between a combo and a text box according to the chosen type. Start commits
' pending edits, parses the grid into PropertiesToApply and then adds or updates each property on
' every ticked component, so InitLoad must run before Start or the import button because both rely
' on swApp.
Imports SybeTia.CCLib.Helpers

Imports SybeTia.CLib.Helpers
Imports SybeTia.CLib.SWLib
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' The form keeps two grids: dgvAssemblyComponents for picking target components and
''' dgvProjectProperties for the properties to write. Component selections live on
''' AssemblyComponentRow objects reached through each grid row's Tag, so the component grid can be
''' cleared and refilled by the filter without losing check states.
''' </summary>
Public Class SetPropertiesMenu
    Private swApp As SldWorks

    Private ConsoleView As MCEProgressConsole
    ''' <summary>
    ''' Source of the EXCLUDED_FOLDERS setting; while it is Nothing, or has no properties, no folder
    ''' is excluded.
    ''' </summary>
    Private CurrentConfig As SybeTia.CCLib.Models.MCEToolConfig

    ''' <summary>
    ''' Rebuilt from the property grid at every Start and read by ApplyPropertiesToComponent, so it
    ''' holds the current run's properties only after Start has parsed the grid.
    ''' </summary>
    Private PropertiesToApply As New List(Of PropertyToApply)

    Private AssemblyComponentsImages As New ImageList()
    ''' <summary>
    ''' The flattened, de-duplicated component list and the source of truth for selections;
    ''' dgvAssemblyComponents only shows a filtered view of it.
    ''' </summary>
    Private AssemblyComponentRows As New List(Of AssemblyComponentRow)()
    ''' <summary>
    ''' Each entry keeps its surrounding double quotes inside the string itself, so the first item
    ''' is the text "SW-Material" with the quotes. These are offered as ready-made choices in the
    ''' value combo of Text properties and are written verbatim as the property value.
    ''' </summary>
    Private TextExpressions As New List(Of String) From {
        """SW-Material""",
        """SW-Mass""",
        """SW-Density""",
        """SW-Volume""",
        """SW-SurfaceArea""",
        """SW-SW-Cost-TotalCost""",
        """SW-SW-Cost-MaterialCost""",
        """SW-SW-Cost-ManufacturingCost""",
        """SW-SW-Cost-MaterialName""",
        """SW-SW-Cost-TemplateName""",
        """SW-SW-Cost-StockType""",
        """SW-SW-Cost-StockSize""",
        """SW-SW-Cost-CostCalculationTime""",
        """SW-CenterofMassX""",
        """SW-CenterOfMassY""",
        """SW-CenterOfMassZ""",
        """SW-Ix""",
        """SW-Iy""",
        """SW-Iz""",
        """SW-Px""",
        """SW-Py""",
        """SW-Pz""",
        """SW-Lxx""",
        """SW-Lxy""",
        """SW-Lxz""",
        """SW-Lyx""",
        """SW-Lyy""",
        """SW-Lyz""",
        """SW-Lzx""",
        """SW-Lzy""",
        """SW-Lzz"""
    }
    ''' <summary>
    ''' Only stores the console; no SolidWorks data is loaded until InitLoad supplies the
    ''' application and the configuration.
    ''' </summary>
    Public Sub New(ConsoleView As MCEProgressConsole)
        ' Esta chamada é exigida pelo designer.
        InitializeComponent()

        ' Adicione quaisquer inicializações após a chamada InitializeComponent().
        Me.ConsoleView = ConsoleView
    End Sub

    ''' <summary>
    ''' Must be called before Start or the import button, since both depend on swApp; it loads the
    ''' component list at once.
    ''' </summary>
    Public Sub InitLoad(ByVal swAppInstance As SldWorks, ByVal config As SybeTia.CCLib.Models.MCEToolConfig)
        swApp = swAppInstance
        CurrentConfig = config

        'Esta parte só será carregada pelo modelo de Init, já que se trata de uma funcionalidade dependente do documento de montagem
        LoadAssemblyComponentsInit()
    End Sub
    ''' <summary>
    ''' A new configuration can change the excluded folders, so the component list is rebuilt, but
    ''' only after InitLoad has supplied swApp. The rebuild recreates every AssemblyComponentRow
    ''' with both selections cleared.
    ''' </summary>
    Public Sub SetCurrentConfig(ByVal config As SybeTia.CCLib.Models.MCEToolConfig)
        CurrentConfig = config

        If swApp IsNot Nothing Then
            LoadAssemblyComponentsInit()
        End If
    End Sub
    ''' <summary>
    ''' Runs the whole operation: validates the property grid, converts it into PropertiesToApply,
    ''' then writes those properties to every component row with at least one target ticked.
    ''' Selections come from AssemblyComponentRows, not from grid cells, so components hidden by the
    ''' filter are still processed.
    ''' </summary>
    Public Sub Start()

        'Força o dgvProjectProperties a confirmar qualquer edição ativa de célula
        '(como na coluna PropertyValue) e grava o valor mais atual no DataGridView
        CommitPropertyGridEdit()

        ' The grid always carries its blank new-row placeholder, so a grid with only that row
        ' counts as empty. Rows with blank names pass this check but are dropped later by the
        ' parser.
        If dgvProjectProperties.Rows.Cast(Of DataGridViewRow) _
            .All(Function(r) r.IsNewRow) Then
            ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.NO_PROERTIES_DEFINED_ERROR_CONSOLE_MESSAGE, Color.Red)
            Exit Sub
        End If

        ' Must happen before the loop below, because ApplyPropertiesToComponent reads this field
        ' rather than taking the list as a parameter.
        PropertiesToApply = ParseDataGridViewToProperties(dgvProjectProperties)

        Dim message As String = LocalesManager.InjectPropertyValues(
            LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS,
            New Dictionary(Of String, String) From {{"TARGET_NAME", "Set Properties"}}
            )
        ConsoleView.AddMessage(message, Color.Black)
        For Each component In AssemblyComponentRows
            ' A component ticked in either column is visited once; the two flags then decide which
            ' property managers receive the properties.
            If component.ConfigSelected = True OrElse component.CustomSelected = True Then
                ApplyPropertiesToComponent(component.Component, component.ConfigSelected, component.CustomSelected)
            End If
        Next
        ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_FINISHED, Color.Green)
    End Sub
    ''' <summary>
    ''' Reads the active assembly, builds its component tree and fills the component grid. Any
    ''' exception from the SolidWorks calls is caught and reported on the console, so a failed load
    ''' does not reach the caller.
    ''' </summary>
    Private Sub LoadAssemblyComponentsInit()
        Try
            ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.LOADING_LIGHTWEIGHT_COMPONENTS_CONSOLE_MESSAGE, Color.Black)

            Dim swModel As ModelDoc2 = ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocAssembly)
            ' When the helper returns no assembly document, the user is told the tool works only
            ' on assemblies and nothing is loaded.
            If swModel Is Nothing Then
                ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocAssembly), Color.Red)
                Exit Sub
            End If

            'Resolvendo componentesLwgt previamente antes de carregar a montagem.
            'Isso resolve problemas como, por exemplo, não detectar subComponentes
            CType(swModel, AssemblyDoc).ResolveAllLightWeightComponents(False)
            ' The root component of the active configuration stands for the assembly itself; only
            ' its descendants end up in the grid. If no root is returned, the method stops without
            ' the finished message.
            Dim rootComp As Component2 = CType(swModel.GetActiveConfiguration(), Configuration).GetRootComponent3(True)
            If rootComp Is Nothing Then
                Exit Sub
            End If

            ' The whole tree is built first and flattened afterwards, so the exclusion and
            ' duplicate checks in LoadAssemblyComponents walk the full hierarchy.
            Dim rootItem = BuildComponentTree(rootComp)
            LoadAssemblyComponents(rootItem)
            ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.LIGHTWEIGHT_COMPONENTS_LOADED_CONSOLE_MESSAGE, Color.Green)
        Catch ex As Exception
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
    End Sub
    ''' <summary>
    ''' Custom-draws the Config and Custom check box cells, centering a glyph in each, whenever the
    ''' display scale is not 100 percent. At 96 DPI the handler returns early and the grid paints
    ''' normally. dgvAssemblyComponents_CellClick uses the same DPI test, so the two take effect
    ''' together.
    ''' </summary>
    Private Sub dgvAssemblyComponents_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvAssemblyComponents.CellPainting

        ' At 144 DPI the ratio is 1.5, so custom painting runs; at 96 DPI it is exactly 1 and the
        ' default painting is kept.
        If e.Graphics.DpiX / 96.0F = 1 Then
            Exit Sub
        End If
        ' Header cells have a negative row index and keep the default painting.
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        If e.ColumnIndex = Me.ComponentCustom.Index OrElse e.ColumnIndex = Me.ComponentConfig.Index Then

            ' Paints background, borders and selection but leaves out the default content, so the
            ' check box drawn below is the only glyph in the cell.
            e.Paint(e.CellBounds, e.PaintParts And Not DataGridViewPaintParts.ContentForeground)

            ' Nothing or DBNull counts as unchecked. The cells may hold a Boolean, written by
            ' RefreshAssemblyComponentsFilter, or the string "False", written by
            ' AddComponentToGrid, and CBool accepts both.
            Dim isChecked As Boolean = e.Value IsNot Nothing AndAlso
                                      Not e.Value Is DBNull.Value AndAlso
                                      CBool(e.Value)

            ' The disabled look is chosen when either the whole grid or this column is read-only.
            Dim isReadOnly As Boolean = dgvAssemblyComponents.ReadOnly OrElse
                                       dgvAssemblyComponents.Columns(e.ColumnIndex).ReadOnly

            Dim state As System.Windows.Forms.VisualStyles.CheckBoxState

            If isChecked Then
                state = If(isReadOnly,
                           System.Windows.Forms.VisualStyles.CheckBoxState.CheckedDisabled,
                           System.Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal)
            Else
                state = If(isReadOnly,
                           System.Windows.Forms.VisualStyles.CheckBoxState.UncheckedDisabled,
                           System.Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal)
            End If

            Dim glyphSize As Size = System.Windows.Forms.CheckBoxRenderer.GetGlyphSize(e.Graphics, state)

            ' When the renderer reports no size, the glyph is scaled from a 13-pixel base: at 144
            ' DPI, 13 * 1.5 = 19.5, which CInt rounds to 20 pixels each way.
            If glyphSize.IsEmpty Then
                glyphSize = New Size(CInt(13.0F * e.Graphics.DpiX / 96.0F),
                    CInt(13.0F * e.Graphics.DpiY / 96.0F))
            End If

            ' Centers with integer division: a 60x22 cell with a 20x20 glyph puts the glyph 20
            ' pixels right and 1 pixel down from the cell corner.
            Dim glyphLocation As New Point(
                e.CellBounds.X + (e.CellBounds.Width - glyphSize.Width) \ 2,
                e.CellBounds.Y + (e.CellBounds.Height - glyphSize.Height) \ 2)

            ' Themed drawing is used when visual styles are available; otherwise ControlPaint
            ' draws a classic box, with Inactive added for read-only cells.
            If System.Windows.Forms.VisualStyles.VisualStyleRenderer.IsSupported Then
                System.Windows.Forms.CheckBoxRenderer.DrawCheckBox(e.Graphics, glyphLocation, state)
            Else

                Dim boxState As ButtonState =
        If(isChecked, ButtonState.Checked, ButtonState.Normal)

                If isReadOnly Then
                    boxState = boxState Or ButtonState.Inactive
                End If

                System.Windows.Forms.ControlPaint.DrawCheckBox(
                    e.Graphics,
                    New Rectangle(glyphLocation, glyphSize),
                    boxState)

            End If

            ' Marks the cell as painted so the grid does not draw its own check box over this one.
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Recursively mirrors the SolidWorks component hierarchy into AssemblyComponentItem nodes,
    ''' keeping the component reference, cleaned name and referenced configuration. IsAssembly is
    ''' assigned only when the component's model document is available; otherwise this method leaves
    ''' it untouched.
    ''' </summary>
    Public Function BuildComponentTree(ByVal swComp As Component2) As AssemblyComponentItem
        Dim item As New AssemblyComponentItem()

        item.Component = swComp
        item.Name = GetCleanComponentName(swComp)
        item.Configuration = swComp.ReferencedConfiguration

        Dim compModel As ModelDoc2 = swComp.GetModelDoc2()
        If compModel IsNot Nothing Then
            item.IsAssembly = (compModel.GetType() = swDocumentTypes_e.swDocAssembly)
        End If

        ' GetChildren returns an object array; entries that are not Component2 are skipped, and a
        ' Nothing array ends the recursion at this node.
        Dim children = swComp.GetChildren()

        If children IsNot Nothing Then
            For Each child In children
                Dim childComp = TryCast(child, Component2)
                If childComp IsNot Nothing Then
                    item.Children.Add(BuildComponentTree(childComp))
                End If
            Next
        End If

        Return item
    End Function

    ''' <summary>
    ''' Ends an active cell edit and pushes the pending value into the cell, so readers of
    ''' dgvProjectProperties see what the user last typed even if focus never left the cell.
    ''' </summary>
    Private Sub CommitPropertyGridEdit()
        If dgvProjectProperties.IsCurrentCellInEditMode Then
            dgvProjectProperties.EndEdit()
        End If

        dgvProjectProperties.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    ''' <summary>
    ''' Takes the last segment of the component path and drops a trailing numeric instance suffix.
    ''' "SubAsm-1/Bracket-2" gives "Bracket-2", whose dash at index 7 is followed by "2", which
    ''' parses, so "Bracket" is returned. "Plate-A" is kept whole because "A" is not a number, and
    ''' "-3" is kept because its dash is at index 0.
    ''' </summary>
    Private Function GetCleanComponentName(ByVal swComp As Component2) As String
        If swComp Is Nothing Then Return String.Empty
        Dim cleanName As String
        cleanName = swComp.Name2.Split("/"c).Last()
        Dim dashIndex As Integer = cleanName.LastIndexOf("-"c)
        Dim suffix As Integer

        If dashIndex > 0 AndAlso
           dashIndex < cleanName.Length - 1 AndAlso
           Integer.TryParse(cleanName.Substring(dashIndex + 1), suffix) Then
            Return cleanName.Substring(0, dashIndex)
        End If
        Return cleanName

    End Function
    ''' <summary>
    ''' Builds the de-duplication key from the clean name and the configuration, such as
    ''' "Bracket|Default", so every instance of the same part configuration collapses into one row
    ''' while another configuration of it gets its own.
    ''' </summary>
    Private Function GetComponentKey(ByVal item As AssemblyComponentItem) As String
        If item Is Nothing Then
            Return String.Empty
        End If

        Return item.Name & "|" & item.Configuration
    End Function
    ''' <summary>
    ''' Clears and refills both the model list and the grid from a component tree. The root node
    ''' itself is never listed, and the final refresh rebuilds the grid from AssemblyComponentRows
    ''' so the current filter text and the assembly-first order apply.
    ''' </summary>
    Public Sub LoadAssemblyComponents(ByVal rootItem As AssemblyComponentItem)
        ConfigureAssemblyComponentsImages()
        dgvAssemblyComponents.Rows.Clear()
        AssemblyComponentRows.Clear()

        If rootItem Is Nothing Then
            Exit Sub
        End If

        Dim excludedFolders As List(Of String) = GetExcludedFolders()
        ' Shared across the whole walk so a component met again anywhere in the tree is listed
        ' only once; the comparison ignores case.
        Dim addedComponents As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        For Each child In rootItem.Children
            AddComponentToGridRecursive(child, excludedFolders, addedComponents)
        Next


        RefreshAssemblyComponentsFilter()
    End Sub
    ''' <summary>
    ''' Appends one model row and one grid row and links them through Tag. The grid rows created
    ''' here are replaced when LoadAssemblyComponents ends with RefreshAssemblyComponentsFilter.
    ''' </summary>
    Private Sub AddComponentToGrid(ByVal item As AssemblyComponentItem)
        Dim icon As Image
        Dim displayName As String
        Dim rowIndex As Integer

        If item.IsAssembly Then
            icon = AssemblyComponentsImages.Images("Assembly")
        Else
            icon = AssemblyComponentsImages.Images("Part")
        End If

        displayName = item.Name
        If Not String.IsNullOrWhiteSpace(item.Configuration) Then
            displayName &= " [" & item.Configuration & "]"
        End If
        AssemblyComponentRows.Add(New AssemblyComponentRow With {
                                  .Component = item.Component,
                                  .Name = item.Name,
                                  .Configuration = item.Configuration,
                                  .IsAssembly = item.IsAssembly,
                                  .ConfigSelected = False,
                                  .CustomSelected = False
                                  })

        rowIndex = dgvAssemblyComponents.Rows.Add()

        With dgvAssemblyComponents.Rows(rowIndex)
            .Cells("ComponentIcon").Value = icon
            .Cells("ComponentName").Value = displayName
            .Cells("ComponentConfig").Value = "False"
            .Cells("ComponentCustom").Value = "False"
            ' Last() is the row added just above, because the model list grows one item at a time.
            .Tag = AssemblyComponentRows.Last()
        End With
    End Sub
    ''' <summary>
    ''' Depth-first walk. An excluded component skips its whole subtree, and a duplicate key also
    ''' skips the duplicate's children, so repeated instances of one subassembly configuration list
    ''' their contents only once.
    ''' </summary>
    Private Sub AddComponentToGridRecursive(ByVal item As AssemblyComponentItem,
                                            ByVal excludedFolders As List(Of String),
                                            ByVal addedComponents As HashSet(Of String))
        If IsComponentExcluded(item, excludedFolders) Then
            Exit Sub
        End If

        Dim key As String = GetComponentKey(item)

        If Not String.IsNullOrWhiteSpace(key) AndAlso addedComponents.Contains(key) Then
            Exit Sub
        End If

        If Not String.IsNullOrWhiteSpace(key) Then
            addedComponents.Add(key)
        End If

        AddComponentToGrid(item)

        ' At each level, subassemblies are visited before parts, because OrderByDescending on a
        ' Boolean puts True first.
        For Each child In item.Children.OrderByDescending(Function(x) x.IsAssembly)
            AddComponentToGridRecursive(child, excludedFolders, addedComponents)
        Next
    End Sub
    ''' <summary>
    ''' Reads EXCLUDED_FOLDERS from the tool configuration. A missing configuration, missing
    ''' properties or a value that is not a List(Of String) all yield an empty list, which turns
    ''' exclusion off, and blank entries are removed.
    ''' </summary>
    Private Function GetExcludedFolders() As List(Of String)
        If CurrentConfig Is Nothing OrElse CurrentConfig.Properties Is Nothing Then
            Return New List(Of String)
        End If

        Dim excludedFolders As List(Of String) =
        TryCast(CurrentConfig.GetPropertyValue("EXCLUDED_FOLDERS", False), List(Of String))

        If excludedFolders Is Nothing Then
            Return New List(Of String)
        End If

        Return excludedFolders.Where(Function(folder) Not String.IsNullOrWhiteSpace(folder)).ToList()
    End Function
    ''' <summary>
    ''' A component is excluded only when its file path lies under one of the folders; components
    ''' without a component object or without a path are always kept.
    ''' </summary>
    Private Function IsComponentExcluded(ByVal item As AssemblyComponentItem,
                                         ByVal excludedFolders As List(Of String)) As Boolean
        If excludedFolders Is Nothing OrElse excludedFolders.Count = 0 Then
            Return False
        End If

        If item.Component Is Nothing Then
            Return False
        End If

        Dim componentPath As String = item.Component.GetPathName()

        If String.IsNullOrWhiteSpace(componentPath) Then
            Return False
        End If

        For Each excludedFolder In excludedFolders
            If IsPathInsideFolder(componentPath, excludedFolder) Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Compares full paths with the folder forced to end in a separator, ignoring case, so "C:\Lib"
    ''' matches "C:\Lib\a.sldprt" but not "C:\Library\a.sldprt". Any exception from GetFullPath,
    ''' such as a malformed path, is treated as not inside.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal filePath As String, ByVal folderPath As String) As Boolean
        Try
            Dim fullFilePath As String = System.IO.Path.GetFullPath(filePath)
            Dim fullFolderPath As String = System.IO.Path.GetFullPath(folderPath)

            If Not fullFolderPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                fullFolderPath &= System.IO.Path.DirectorySeparatorChar
            End If

            Return fullFilePath.StartsWith(fullFolderPath, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the visible rows from AssemblyComponentRows and fills the check boxes from each row
    ''' object's flags, so selections survive filtering. A blank filter shows everything; otherwise
    ''' the clean name must contain the text, ignoring case, and the configuration is not searched.
    ''' </summary>
    Private Sub RefreshAssemblyComponentsFilter()

        Dim filterText As String = txtComponentFilter.Text.Trim()

        dgvAssemblyComponents.Rows.Clear()

        For Each component In AssemblyComponentRows.OrderByDescending(Function(x) x.IsAssembly)

            If String.IsNullOrWhiteSpace(filterText) OrElse
               component.Name.IndexOf(filterText, StringComparison.OrdinalIgnoreCase) >= 0 Then

                Dim icon As Image

                If component.IsAssembly Then
                    icon = AssemblyComponentsImages.Images("Assembly")
                Else
                    icon = AssemblyComponentsImages.Images("Part")
                End If

                Dim displayName As String = component.Name

                If Not String.IsNullOrWhiteSpace(component.Configuration) Then
                    displayName &= " [" & component.Configuration & "]"
                End If

                ' Values are passed in the order icon, name, Config, Custom, which is the order
                ' dgvAssemblyComponents_CellValueChanged relies on when it reads columns 2 and 3.
                Dim rowIndex As Integer = dgvAssemblyComponents.Rows.Add(
                icon,
                displayName,
                component.ConfigSelected,
                component.CustomSelected
                )

                dgvAssemblyComponents.Rows(rowIndex).Tag = component

            End If

        Next

    End Sub
    ''' <summary>
    ''' Clears and re-adds the two 16x16 icons on every load; "Part" and "Assembly" are the keys the
    ''' grid rows look up.
    ''' </summary>
    Private Sub ConfigureAssemblyComponentsImages()
        AssemblyComponentsImages.Images.Clear()
        AssemblyComponentsImages.ImageSize = New Size(16, 16)
        AssemblyComponentsImages.ColorDepth = ColorDepth.Depth32Bit
        AssemblyComponentsImages.Images.Add("Part", ImageProcessor.ToImageBitmap(SybeTia.CCLib.SWIcons.sw_part))

        AssemblyComponentsImages.Images.Add("Assembly", ImageProcessor.ToImageBitmap(SybeTia.CCLib.SWIcons.sw_assembly))
    End Sub
    Private Sub AlignSelectAllCheckBoxes()
    End Sub
    Private Sub AlignAssemblyOptions()
    End Sub
    ''' <summary>
    ''' Sets one selection column on every row currently in the grid, updating both the model object
    ''' and the cell. Rows hidden by the filter are not in the grid, so select-all leaves them
    ''' unchanged.
    ''' </summary>
    Private Sub SetAllComponentsColumn(ByVal columnName As String, ByVal value As Boolean)
        For Each row As DataGridViewRow In dgvAssemblyComponents.Rows
            If row.IsNewRow Then
                Continue For
            End If

            Dim component = TryCast(row.Tag, AssemblyComponentRow)
            If component Is Nothing Then
                Continue For
            End If

            Select Case columnName
                Case "ComponentConfig"
                    component.ConfigSelected = value
                Case "ComponentCustom"
                    component.CustomSelected = value
            End Select

            row.Cells(columnName).Value = value
        Next
    End Sub
    ''' <summary>
    ''' Re-expresses a number typed in the user's culture with invariant formatting. Blank input and
    ''' text that does not parse are returned unchanged; under a culture that uses a comma as
    ''' decimal separator, "3,5" becomes "3.5".
    ''' </summary>
    Private Function NormalizeDoubleValue(ByVal value As String) As String
        If String.IsNullOrWhiteSpace(value) Then
            Return value
        End If

        Dim result As Double

        If Double.TryParse(
            value.Trim(),
            Globalization.NumberStyles.Float,
            Globalization.CultureInfo.CurrentCulture,
            result
            ) Then
            Return result.ToString(Globalization.CultureInfo.InvariantCulture)
        End If

        Return value
    End Function
    ''' <summary>
    ''' Maps common spellings to "yes" or "no", ignoring case and surrounding spaces: "True" and "1"
    ''' give "yes", while blank input and any unrecognized text give "no".
    ''' </summary>
    Private Function NormalizeYesOrNoValue(ByVal value As String) As String
        If String.IsNullOrWhiteSpace(value) Then
            Return "no"
        End If

        Select Case value.Trim().ToLowerInvariant()
            Case "yes", "true", "1"
                Return "yes"
            Case "no", "false", "0"
                Return "no"
            Case Else
                Return "no"
        End Select
    End Function
    ''' <summary>
    ''' Chooses the editor for the Value cell from the row's type: Text properties get a combo
    ''' offering TextExpressions, and every other type gets a plain text box. The current value is
    ''' carried into the new cell, and for a combo it is added to the items first because a combo
    ''' cell's value must be one of its items.
    ''' </summary>
    Private Sub ConfigurePropertyValueCell(row As DataGridViewRow)
        If row Is Nothing OrElse row.IsNewRow Then
            Exit Sub
        End If

        Dim typeValue = row.Cells("PropertyInfoType").Value
        Dim propertyType As swCustomInfoType_e

        If typeValue Is Nothing Then
            Exit Sub
        End If

        ' The type cell holds the enum value itself because PropertyInfoType is bound with
        ' ValueMember "Value".
        propertyType = CType(typeValue, swCustomInfoType_e)

        If propertyType <> swCustomInfoType_e.swCustomInfoText Then
            row.Cells("PropertyValue") = New DataGridViewTextBoxCell() With {
            .Value = row.Cells("PropertyValue").Value
        }
            Exit Sub
        End If

        Dim currentValue As String = Convert.ToString(row.Cells("PropertyValue").Value)
        Dim combo As New DataGridViewComboBoxCell()

        combo.FlatStyle = FlatStyle.Flat

        For Each expression As String In TextExpressions
            combo.Items.Add(expression)
        Next

        If Not String.IsNullOrWhiteSpace(currentValue) Then
            If Not combo.Items.Contains(currentValue) Then
                combo.Items.Add(currentValue)
            End If
        End If

        combo.Value = currentValue

        row.Cells("PropertyValue") = combo

    End Sub
#Region "Grid de carregamento de Propriedades de Projeto"
    ''' <summary>
    ''' Adds an imported property unless a row already carries an imported property with the same
    ''' name (ignoring case), type and configuration-specific flag. Hand-typed rows have no
    ''' PropertyInfoItem in Tag, so they take no part in this check.
    ''' </summary>
    Private Sub AddPropertyToGrid(ByVal propertyItem As PropertyInfoItem)
        For Each row As DataGridViewRow In dgvProjectProperties.Rows
            If row.IsNewRow Then
                Continue For
            End If

            Dim existingProperty As PropertyInfoItem = TryCast(row.Tag, PropertyInfoItem)

            If existingProperty Is Nothing Then
                Continue For
            End If

            If String.Equals(existingProperty.Name, propertyItem.Name, StringComparison.OrdinalIgnoreCase) AndAlso
           existingProperty.Type = propertyItem.Type AndAlso
           existingProperty.IsConfigurationSpecific = propertyItem.IsConfigurationSpecific Then
                Exit Sub
            End If
        Next


        Dim rowIndex As Integer = dgvProjectProperties.Rows.Add(
        propertyItem.Name,
        propertyItem.Type,
        propertyItem.Value
        )

        ' The Tag keeps the source PropertyInfoItem, which later supplies IsConfigurationSpecific
        ' to the parser; the value editor is chosen only after the type cell has been filled.
        dgvProjectProperties.Rows(rowIndex).Tag = propertyItem
        ConfigurePropertyValueCell(dgvProjectProperties.Rows(rowIndex))

    End Sub
    ''' <summary>
    ''' Turns each named row into a PropertyToApply, trimming the name and normalizing Yes/No and
    ''' Double values. IsConfigurationSpecific comes from the row's imported item, or is False for
    ''' hand-typed rows, and rows with a blank name are skipped.
    ''' </summary>
    Private Function ParseDataGridViewToProperties(ByVal dgv As DataGridView) As List(Of PropertyToApply)
        Dim result As New List(Of PropertyToApply)()

        For Each row As DataGridViewRow In dgv.Rows
            If row.IsNewRow Then
                Continue For
            End If

            Dim nameText As String = Convert.ToString(row.Cells("PropertyName").Value).Trim()

            If String.IsNullOrWhiteSpace(nameText) Then
                Continue For
            End If

            ' A hand-typed row with an empty Type cell is written as text.
            Dim typeCellValue = row.Cells("PropertyInfoType").Value
            Dim propertyType As swCustomInfoType_e = If(typeCellValue Is Nothing OrElse typeCellValue Is DBNull.Value,
                                                        swCustomInfoType_e.swCustomInfoText,
                                                        CType(typeCellValue, swCustomInfoType_e))
            Dim valueText As String = Convert.ToString(row.Cells("PropertyValue").Value)

            If propertyType = swCustomInfoType_e.swCustomInfoYesOrNo Then
                valueText = NormalizeYesOrNoValue(valueText)
            ElseIf propertyType = swCustomInfoType_e.swCustomInfoDouble Then
                valueText = NormalizeDoubleValue(valueText)
            End If

            Dim sourceProperty As PropertyInfoItem = TryCast(row.Tag, PropertyInfoItem)

            result.Add(
                New PropertyToApply() With {
                    .Name = nameText,
                    .Type = propertyType,
                    .Value = valueText,
                    .IsConfigurationSpecific = If(sourceProperty IsNot Nothing, sourceProperty.IsConfigurationSpecific, False)
                }
            )

        Next

        Return result

    End Function
    ''' <summary>
    ''' Collects the document-level properties first, from the manager with an empty configuration
    ''' name, and then those of the active configuration. A name present in both appears twice, once
    ''' with each flag.
    ''' </summary>
    Private Function LoadCurrentDocumentProperties(ByVal swModel As ModelDoc2) As List(Of PropertyInfoItem)

        Dim result As New List(Of PropertyInfoItem)()

        Dim customManager As CustomPropertyManager =
                        swModel _
                        .Extension _
                        .CustomPropertyManager("")

        LoadPropertiesFromManager(customManager, result, False)
        Dim activeConfiguration As Configuration = swModel.GetActiveConfiguration()

        If activeConfiguration IsNot Nothing Then
            Dim configManager As CustomPropertyManager =
                            swModel _
                            .Extension _
                            .CustomPropertyManager(activeConfiguration.Name)

            LoadPropertiesFromManager(configManager, result, True)
        End If

        Return result

    End Function
    ''' <summary>
    ''' For each name, Get6 reads the raw value and the evaluated value; the evaluated text is kept
    ''' when SolidWorks reports it as resolved, otherwise the raw expression. Properties whose type
    ''' is swCustomInfoNumberUnknown are left out.
    ''' </summary>
    Private Sub LoadPropertiesFromManager(ByVal manager As CustomPropertyManager,
                                          ByVal result As List(Of PropertyInfoItem),
                                          ByVal isConfigurationSpecific As Boolean)

        If manager Is Nothing Then
            Exit Sub
        End If

        Dim propertyNames = manager.GetNames()

        If propertyNames Is Nothing Then
            Exit Sub
        End If

        For Each nameObj As Object In propertyNames

            Dim currentName As String = Convert.ToString(nameObj)
            Dim value As String = ""
            Dim resolvedValue As String = ""
            Dim wasResolved As Boolean
            Dim linkToProperty As Boolean

            manager.Get6(
                currentName,
                False,
                value,
                resolvedValue,
                wasResolved,
                linkToProperty
            )

            Dim propertyType As swCustomInfoType_e =
            GetPropertyType(manager, currentName)

            If propertyType = swCustomInfoType_e.swCustomInfoNumberUnknown Then
                Continue For
            End If

            result.Add(
                New PropertyInfoItem() With {
                    .Selected = False,
                    .Name = currentName,
                    .Type = propertyType,
                    .Value = If(wasResolved, resolvedValue, value),
                    .IsConfigurationSpecific = isConfigurationSpecific
                }
            )

        Next

    End Sub
    Private Function GetPropertyType(ByVal manager As CustomPropertyManager, ByVal propName As String) As swCustomInfoType_e
        Return manager.GetType2(propName)
    End Function
    ''' <summary>
    ''' Writes the current PropertiesToApply into the component's own model document. config targets
    ''' the manager of the configuration the component references, custom targets the document-level
    ''' manager, and both can run for one component; a component without a model document is
    ''' skipped.
    ''' </summary>
    Private Sub ApplyPropertiesToComponent(ByVal component As Component2, ByVal config As Boolean, ByVal custom As Boolean)
        Dim swModel As ModelDoc2 = component.GetModelDoc2()
        If swModel IsNot Nothing Then
            Dim componentName As String = GetCleanComponentName(component)

            If config Then
                Dim ConfigName As String = component.ReferencedConfiguration
                Dim configManager As CustomPropertyManager =
                swModel _
                .Extension _
                .CustomPropertyManager(ConfigName)

                For Each prop As PropertyToApply In PropertiesToApply
                    AddOrUpdateProperty(configManager, prop)
                Next
            End If
            If custom Then
                Dim customManager As CustomPropertyManager =
                swModel _
                .Extension _
                .CustomPropertyManager("")

                For Each prop As PropertyToApply In PropertiesToApply
                    AddOrUpdateProperty(customManager, prop)
                Next
            End If
        End If


    End Sub
    ''' <summary>
    ''' Função que adiciona uma propriedade não existente ou atualiza uma já existente
    ''' em uma instância de CustomPropertyManager de acordo com o código disponível em:
    ''' https://help.solidworks.com/2026/english/api/sldworksapi/Add_Custom_Property_to_All_Configurations_Example_VB.htm.
    ''' O método aqui utilizado é o de menor preçedência do enumerador swCustomPropertyAddOption_e, o mais comum
    ''' e escolhido para a aplicação, que optei por não inserir como variável
    ''' </summary>
    ''' <param name="manager">Instância de CustomPropertyManager para modificação, podendo ser referente a propriedades personalizadas ou do Config</param>
    ''' <param name="propertyItem">Item do tipo PropertyToApply a ser modificaco ou adicionado</param>
    Private Sub AddOrUpdateProperty(ByVal manager As CustomPropertyManager, ByVal propertyItem As PropertyToApply)
        If manager Is Nothing Then
            Exit Sub
        End If
        Dim propertyExists As Boolean = False
        ' Existence is decided by a case-insensitive comparison against every name the manager
        ' reports, so "Material" and "MATERIAL" count as the same property.
        Dim allNames = manager.GetNames()

        If allNames IsNot Nothing Then
            For Each existingName As Object In allNames
                If String.Equals(
                    Convert.ToString(existingName),
                    propertyItem.Name,
                    StringComparison.OrdinalIgnoreCase) Then
                    propertyExists = True
                    Exit For
                End If
            Next
        End If

        ' A new property is created with its chosen type through Add3 with the ReplaceValue
        ' option.
        If Not propertyExists Then
            manager.Add3(
                propertyItem.Name,
                CInt(propertyItem.Type),
                propertyItem.Value,
                CInt(swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)
            )
            Exit Sub
        End If

        'Caso o tipo não seja o mesmo, então deleta e readiciona, dando flexibilidade ao usuário para decidir o tipo
        If manager.GetType2(propertyItem.Name) = propertyItem.Type Then
            ' With a matching type, only the value is changed through Set2.
            manager.Set2(propertyItem.Name, propertyItem.Value)
        Else
            ' Deleting before Add3 lets the stored type change, so a Text property can become a
            ' Double.
            manager.Delete2(propertyItem.Name)
            manager.Add3(
                propertyItem.Name,
                CInt(propertyItem.Type),
                propertyItem.Value,
                CInt(swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)
            )
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Applies localized captions and fills the type column's drop-down from swCustomInfoType_e,
    ''' skipping the two unknown values. Titles drop the enum prefix, so swCustomInfoYesOrNo is
    ''' shown as "YesOrNo", while the bound value stays the enum itself, which the other handlers
    ''' cast back.
    ''' </summary>
    Public Sub SetPropertiesMenu_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Instanciar Locales
        gbAssembly.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.COMPONENTS_TITLE
        gbProperties.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.CUSTOM_PROPERTIES_TITLE
        PropertyName.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.CUSTOM_PROPERTIES_NAME_COLUMN_TITLE
        PropertyValue.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.CUSTOM_PROPERTIES_VALUE_COLUMN_TITLE
        PropertyInfoType.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.CUSTOM_PROPERTIES_TYPE_COLUMN_TITLE
        ComponentName.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.COMPONENT_COLUMN_TITLE
        btnImportProperties.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.IMPORT_TITLE
        chkSelectAllConfig.UseCompatibleTextRendering = False
        chkSelectAllCustom.UseCompatibleTextRendering = False
        btnImportProperties.UseCompatibleTextRendering = False

        Dim swCustomInfoObjs As New List(Of CustomInfoObjType)

        For Each value As swCustomInfoType_e In [Enum].GetValues(GetType(swCustomInfoType_e))

            Select Case value
                Case swCustomInfoType_e.swCustomInfoNumberUnknown,
                     swCustomInfoType_e.swCustomInfoUnknown
                    Continue For

                Case Else

                    swCustomInfoObjs.Add(
                New CustomInfoObjType() With {
                    .Title = [Enum].GetName(GetType(swCustomInfoType_e), value).Replace("swCustomInfo", ""),
                    .Value = value
                }
            )

            End Select

        Next

        PropertyInfoType.DataSource = swCustomInfoObjs
        PropertyInfoType.DisplayMember = "Title"
        PropertyInfoType.ValueMember = "Value"

        AlignSelectAllCheckBoxes()

        AlignAssemblyOptions()
    End Sub
    Private Sub pnlAssemblyOptions_Resize(sender As Object, e As EventArgs) Handles tpnlAssemblyOptions.Resize
        AlignAssemblyOptions()
    End Sub

    Private Sub dgvAssemblyComponents_Resize(sender As Object, e As EventArgs) Handles dgvAssemblyComponents.Resize
        AlignSelectAllCheckBoxes()
    End Sub

    Private Sub dgvAssemblyComponents_ColumnWidthChanged(ByVal sender As Object,
                                                         ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvAssemblyComponents.ColumnWidthChanged
        AlignSelectAllCheckBoxes()
    End Sub
    Private Sub chkSelectAllConfig_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAllConfig.CheckedChanged
        SetAllComponentsColumn("ComponentConfig", chkSelectAllConfig.Checked)
    End Sub

    Private Sub chkSelectAllCustom_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAllCustom.CheckedChanged
        SetAllComponentsColumn("ComponentCustom", chkSelectAllCustom.Checked)
    End Sub

    ''' <summary>
    ''' Reads properties from whatever document is active, not only assemblies, and lets the user
    ''' pick some in ImportPropertiesDialog. Only an OK result adds them, and AddPropertyToGrid
    ''' filters duplicates.
    ''' </summary>
    Private Sub btnImportProperties_Click(sender As Object, e As EventArgs) Handles btnImportProperties.Click
        Dim swModel As ModelDoc2 = swApp.ActiveDoc

        If swModel Is Nothing Then
            Exit Sub
        End If

        Dim availableProperties As List(Of PropertyInfoItem) =
        LoadCurrentDocumentProperties(swModel)

        If availableProperties.Count = 0 Then
            ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.NO_PROPERTIES_FOUND_CONSOLE_MESSAGE, Color.Red)
            Exit Sub
        End If

        Using dialog As New ImportPropertiesDialog(availableProperties)

            If Not dialog.ShowDialog() = DialogResult.OK Then
                Exit Sub
            End If

            For Each propertyItem As PropertyInfoItem In dialog.SelectedProperties
                AddPropertyToGrid(propertyItem)
            Next

        End Using

    End Sub
    Private Sub txtComponentFilter_TextChanged(sender As Object, e As EventArgs) Handles txtComponentFilter.TextChanged
        RefreshAssemblyComponentsFilter()
    End Sub

    ''' <summary>
    ''' Copies a check box change back to the row's model object; columns 2 and 3 are Config and
    ''' Custom in the order rows are added.
    ''' </summary>
    Private Sub dgvAssemblyComponents_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAssemblyComponents.CellValueChanged
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        Dim row = dgvAssemblyComponents.Rows(e.RowIndex)
        Dim component = TryCast(row.Tag, AssemblyComponentRow)

        If component Is Nothing Then
            Exit Sub
        End If

        If e.ColumnIndex = 2 Then
            component.ConfigSelected = CBool(row.Cells(2).Value)
        ElseIf e.ColumnIndex = 3 Then
            component.CustomSelected = CBool(row.Cells(3).Value)
        End If
    End Sub

    ''' <summary>
    ''' Switches the Value column's combo editor to DropDown style so free text can be typed besides
    ''' the listed expressions.
    ''' </summary>
    Private Sub dgvProjectProperties_EditingControlShowing(
    sender As Object,
    e As DataGridViewEditingControlShowingEventArgs) _
    Handles dgvProjectProperties.EditingControlShowing

        If dgvProjectProperties.CurrentCell Is Nothing Then
            Exit Sub
        End If

        If dgvProjectProperties.CurrentCell.ColumnIndex <> PropertyValue.Index Then
            Exit Sub
        End If

        Dim combo As ComboBox = TryCast(e.Control, ComboBox)

        If combo IsNot Nothing Then
            combo.DropDownStyle = ComboBoxStyle.DropDown
        End If

    End Sub
    ''' <summary>
    ''' Before a typed Text value is accepted, it is added to the combo's items, because a combo
    ''' cell raises a data error for a value that is not in its list.
    ''' </summary>
    Private Sub dgvProjectProperties_CellValidating(
    sender As Object,
    e As DataGridViewCellValidatingEventArgs) _
    Handles dgvProjectProperties.CellValidating

        If e.RowIndex < 0 OrElse e.ColumnIndex <> PropertyValue.Index Then
            Exit Sub
        End If

        Dim row As DataGridViewRow = dgvProjectProperties.Rows(e.RowIndex)
        Dim typeValue = row.Cells("PropertyInfoType").Value

        If typeValue Is Nothing OrElse
       CType(typeValue, swCustomInfoType_e) <> swCustomInfoType_e.swCustomInfoText Then
            Exit Sub
        End If

        Dim combo As DataGridViewComboBoxCell =
        TryCast(row.Cells("PropertyValue"), DataGridViewComboBoxCell)

        If combo Is Nothing Then
            Exit Sub
        End If

        Dim value As String = Convert.ToString(e.FormattedValue)

        If value IsNot Nothing AndAlso
       Not combo.Items.Contains(value) Then
            combo.Items.Add(value)
        End If

    End Sub
    ''' <summary>
    ''' Changing a row's type swaps the Value cell's editor through ConfigurePropertyValueCell.
    ''' </summary>
    Private Sub dgvProjectProperties_CellValueChanged(
    sender As Object,
    e As DataGridViewCellEventArgs) _
    Handles dgvProjectProperties.CellValueChanged

        If e.RowIndex < 0 OrElse e.ColumnIndex <> PropertyInfoType.Index Then
            Exit Sub
        End If

        Dim row As DataGridViewRow = dgvProjectProperties.Rows(e.RowIndex)
        ConfigurePropertyValueCell(row)

    End Sub

    Private Sub dgvProjectProperties_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
    Handles dgvProjectProperties.CellEndEdit
        dgvProjectProperties.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub dgvProjectProperties_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) _
    Handles dgvProjectProperties.CellContentClick

    End Sub

    Private Sub gbProperties_Enter(sender As Object, e As EventArgs) Handles gbProperties.Enter

    End Sub

    ''' <summary>
    ''' Toggles the value only when custom painting is active, and a click in the cell outside the
    ''' check box content flips it; a click on the content is left to the grid's own toggle. The
    ''' Boolean written raises CellValueChanged, which updates the row's model object.
    ''' </summary>
    Private Sub dgvAssemblyComponents_CellClick(sender As DataGridView, e As DataGridViewCellEventArgs) Handles dgvAssemblyComponents.CellClick
        If e.RowIndex < 0 Then Exit Sub

        ' Same DPI test as the painting handler, so the extra toggle applies only when custom
        ' painting draws the glyph.
        If Me.CreateGraphics().DpiX / 96.0F = 1 Then
            Exit Sub
        End If

        Dim grid As DataGridView = sender
        If grid Is Nothing Then Exit Sub

        If TypeOf grid.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then

            Dim cell = grid.Rows(e.RowIndex).Cells(e.ColumnIndex)

            ' The content rectangle is relative to the cell, so it is shifted by the cell's
            ' display position before being tested against the click point in grid coordinates.
            Dim clickPoint As Point = grid.PointToClient(Control.MousePosition)
            Dim contentRect As Rectangle = cell.ContentBounds
            contentRect.Offset(grid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Location)
            If contentRect.Contains(clickPoint) Then Exit Sub

            Dim current As Boolean =
            cell.Value IsNot Nothing AndAlso
            Not cell.Value Is DBNull.Value AndAlso
            CBool(cell.Value)

            ' Writing the new Boolean raises CellValueChanged, which updates the
            ' AssemblyComponentRow.
            cell.Value = Not current

        End If
    End Sub

    Private Sub dgvAssemblyComponents_ValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAssemblyComponents.CellValueChanged

    End Sub

    ''' <summary>
    ''' Commits a check box edit as soon as it becomes dirty, so CellValueChanged runs on the click
    ''' itself instead of when the cell loses focus.
    ''' </summary>
    Private Sub dgvAssemblyComponents_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvAssemblyComponents.CurrentCellDirtyStateChanged
        If dgvAssemblyComponents.IsCurrentCellDirty AndAlso
       TypeOf dgvAssemblyComponents.CurrentCell Is DataGridViewCheckBoxCell Then

            dgvAssemblyComponents.CommitEdit(DataGridViewDataErrorContexts.Commit)

        End If
    End Sub

End Class
