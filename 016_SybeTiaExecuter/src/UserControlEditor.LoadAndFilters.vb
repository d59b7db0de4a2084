' Loads an XML document of materials and edge bands into two pairs of filterable, sortable grids,
' where the left grid lists items and the right grid shows the selected item's properties.
' CFG_SELECTED_FILE_PATH_CHANGE is the entry point: it backs up the file, parses it through
' SWOODXMLObjHandler into currentDoc, and binds each section. Selection handlers feed the
' properties grid, and the DataSourceChanged handlers write that grid's array back onto the
' selected item. Filter and sort handlers rebind the grids to currentDoc arrays or to the
' filteredMaterials/filteredEdgeBands lists. Save pushes currentDoc back into objHandler and
' writes it.
Imports System.Runtime.CompilerServices
Imports System.Linq.Dynamic.Core
Imports SybeTia.CCLib.Enums
Imports SybeTia.CCLib.Utils
Imports SybeTia.CLib
Imports Newtonsoft.Json.Serialization
Imports Zuby.ADGV

Partial Public Class UserControlEditor
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Default destination for the backup copies made on each file load;
    ''' CFG_SELECTED_BACKUP_FOLDER_CHANGE falls back to this same temp path when given a folder that
    ''' does not exist.
    ''' </summary>
    Private BACKUP_FOLDER_PATH As String = System.IO.Path.GetTempPath()

    Private WithEvents buttonMultiPropertySetMaterials As Button

    Public Sub New(cView As MCEProgressConsole)
        InitializeComponent()
        ' ConsoleView receives every error and filter message in this class and is also handed to
        ' SWOODXMLObjHandler when a file is parsed.
        ConsoleView = cView
    End Sub

    Private Sub FormXMLEDITOR_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Both tabs stay disabled until a loaded file proves to contain materials or edge bands.
        tabPageMaterials.Enabled = False
        tabPageEdgeBands.Enabled = False

        btnAddEdgeBand.UseCompatibleTextRendering = False
        btnDeleteEdgeBand.UseCompatibleTextRendering = False
        btnAddEdgeBandProperty.UseCompatibleTextRendering = False
        btnDeleteEdgeBandProperty.UseCompatibleTextRendering = False
        btnDragCellEdgeBands.UseCompatibleTextRendering = False
        buttonMultiPropertySetEdgeBands.UseCompatibleTextRendering = False
        btnAddMaterial.UseCompatibleTextRendering = False
        btnDeleteMaterial.UseCompatibleTextRendering = False
        btnDeleteMaterialProperty.UseCompatibleTextRendering = False
        btnAddMaterialProperty.UseCompatibleTextRendering = False
        btnDragCellMaterials.UseCompatibleTextRendering = False
        buttonMultiPropertySetMaterials.UseCompatibleTextRendering = False
        gbEdgeBands.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.LIST_OF_EDGEBANDS_TITLE
        gbMaterials.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.LIST_OF_MATERIALS_TITLE
        gbEdgeBandsProperties.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.EDGEBAND_PROPERTIES_TITLE
        gbMaterialProperties.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.MATERIAL_PROPERTIES_TITLE
        tabPageEdgeBands.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.EDGEBANDS_TITLE
        tabPageMaterials.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.MATERIALS_TITLE

        btnAddEdgeBand.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ADD_TITLE
        btnAddEdgeBandProperty.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ADD_TITLE
        btnAddMaterial.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ADD_TITLE
        btnAddMaterialProperty.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ADD_TITLE
        btnDeleteEdgeBand.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DELETE_TITLE
        btnDeleteEdgeBandProperty.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DELETE_TITLE
        btnDeleteMaterial.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DELETE_TITLE
        btnDeleteMaterialProperty.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DELETE_TITLE
        btnDragCellEdgeBands.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.DRAG_CELL_SET_TITLE
        btnDragCellMaterials.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.DRAG_CELL_SET_TITLE
        buttonMultiPropertySetEdgeBands.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.MULTI_PROPERTY_SET_TITLE
        buttonMultiPropertySetMaterials.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.MULTI_PROPERTY_SET_TITLE

    End Sub

    Private Sub tableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tableLayoutPanelMain.Paint

    End Sub

#Region "Methods"

    Public Sub CFG_SELECTED_BACKUP_FOLDER_CHANGE(ByVal newFolderPath As String)
        If IO.Directory.Exists(newFolderPath) Then
            BACKUP_FOLDER_PATH = newFolderPath
        Else
            BACKUP_FOLDER_PATH = System.IO.Path.GetTempPath()
        End If
    End Sub

    ''' <summary>
    ''' Paths that do not exist are ignored silently, leaving the current document and path
    ''' untouched.
    ''' </summary>
    Public Sub CFG_SELECTED_FILE_PATH_CHANGE(ByVal newFilePath As String)
        If IO.File.Exists(newFilePath) Then
            CURRENT_FILE_PATH = newFilePath
            Dim currentFile As Byte() = IO.File.ReadAllBytes(newFilePath)
            ' The raw bytes are copied before parsing, under a fresh GUID name, so each load
            ' leaves its own backup and none is overwritten; the backup exists even when parsing
            ' then fails, and CURRENT_FILE_PATH has already changed by then.
            IO.File.WriteAllBytes(System.IO.Path.Combine(BACKUP_FOLDER_PATH, "CxmlEditorBACKUP_" & Guid.NewGuid().ToString & ".xml"), currentFile)
            Try
                objHandler = New SWOODXMLObjHandler(newFilePath, ConsoleView)
                'cancellazione delle info prima nno contenute materiali 
                adgvMaterials.DataSource = Nothing
                adgvMaterialProperties.DataSource = Nothing
                ' currentDoc becomes the working copy that every grid binds to and that Save hands
                ' back to objHandler.
                currentDoc = objHandler.targetObject
                ' A missing or empty array disables the tab instead of binding, so the grid
                ' handlers never see a null Materials array after a successful load.
                If currentDoc.Materials IsNot Nothing AndAlso currentDoc.Materials.Count > 0 Then
                    'MATERIAL section initialization
                    tabPageMaterials.Enabled = True
                    Me.ReloadMaterialsInfo()
                Else
                    tabPageMaterials.Enabled = False
                End If
                'cancellazione delle info prima non contenute EdgeBands
                adgvEdgeBands.DataSource = Nothing
                adgvEdgeBandProperties.DataSource = Nothing
                If currentDoc.EdgeBands IsNot Nothing AndAlso currentDoc.EdgeBands.Count > 0 Then
                    'EdgeBands section initialization
                    tabPageEdgeBands.Enabled = True
                    Me.ReloadEdgeBandsInfo()
                Else
                    tabPageEdgeBands.Enabled = False
                End If

            Catch ex As Exception
                'errore nel caricamento del file selezionato
                ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.INCOMPATIBLE_SELECTED_FILE_ERROR_MESSAGE, Color.Red)
            End Try
        End If
    End Sub

    Private Sub ReloadMaterialsInfo()
        ' Calling the selection handler directly fills the properties grid for whatever row the
        ' new binding selected, since rebinding alone may not raise SelectionChanged.
        adgvMaterials.DataSource = currentDoc.Materials
        adgvMaterials_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub ReloadEdgeBandsInfo()
        adgvEdgeBands.DataSource = currentDoc.EdgeBands
        adgvEdgeBands_SelectionChanged(Nothing, Nothing)
    End Sub

    Public Sub Save()
        ' Sorting, adding and deleting replace currentDoc's arrays with new ones, so the handler's
        ' target must be reassigned before saving or those changes would not be written.
        objHandler.targetObject = currentDoc
        objHandler.saveFile()
    End Sub
#End Region

#Region "Materials section"
    Private Sub adgvMaterials_SelectionChanged(sender As Object, e As EventArgs) Handles adgvMaterials.SelectionChanged
        btnDragCellMaterials.Enabled = False
        ' Nothing happens unless the grid has more than one row.
        If adgvMaterials.Rows.Count > 1 Then
            If adgvMaterials.SelectedRows.Count > 0 Then
                ' A fully selected row takes priority; its item's Properties array becomes the
                ' source of the properties grid, which in turn triggers
                ' adgvMaterialProperties_DataSourceChanged.
                Me.adgvMaterialProperties.DataSource = (TryCast(adgvMaterials.SelectedRows(0).DataBoundItem, SWOODMatMaterial)).Properties
            ElseIf adgvMaterials.SelectedCells.Count > 0 Then
                'gestione dell'enable della freccia di drag
                btnDragCellMaterials.Enabled = (adgvMaterials.SelectedCells.Count > 1)
                ' In cell-selection mode the first selected cell's row decides which material's
                ' properties are shown.
                Me.adgvMaterialProperties.DataSource = (TryCast(adgvMaterials.Rows(adgvMaterials.SelectedCells.Item(0).RowIndex).DataBoundItem, SWOODMatMaterial)).Properties
            End If
        End If
    End Sub

#End Region

#Region "EdgeBands section"
    Private Sub adgvEdgeBands_SelectionChanged(sender As Object, e As EventArgs) Handles adgvEdgeBands.SelectionChanged
        ' The drag button is enabled only in cell-selection mode with more than one selected cell,
        ' mirroring the materials handler.
        btnDragCellEdgeBands.Enabled = False
        If adgvEdgeBands.Rows.Count > 1 Then
            'gestione dell'enable della freccia di drag
            If adgvEdgeBands.SelectedRows.Count > 0 Then
                Me.adgvEdgeBandProperties.DataSource = (TryCast(adgvEdgeBands.SelectedRows(0).DataBoundItem, SWOODMatEdgeBand)).Properties
            ElseIf adgvEdgeBands.SelectedCells.Count > 0 Then
                btnDragCellEdgeBands.Enabled = (adgvEdgeBands.SelectedCells.Count > 1)
                Me.adgvEdgeBandProperties.DataSource = (TryCast(adgvEdgeBands.Rows(adgvEdgeBands.SelectedCells.Item(0).RowIndex).DataBoundItem, SWOODMatEdgeBand)).Properties
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the grid's filter string into a Dynamic LINQ predicate, one null-guarded OR-group per
    ''' AND clause. Example: "([Name] IN ('Oak', '12'))" loses its parentheses, splits on " IN "
    ''' into "[Name]" and "'Oak', '12'", and yields (Name != null &amp;&amp; ( Name.Contains("Oak")
    ''' OR  Name = 12)). Each clause must hold a bracketed name and " IN ", or an index exception is
    ''' thrown and caught by the caller.
    ''' </summary>
    Private Function FilterStringconverter(filter As String) As String
        Dim StringConverted As String = ""
        ' Every parenthesis is removed, including any inside values, so grouping comes only from
        ' the " AND " and " IN " splits.
        filter = filter.Replace("(", "").Replace(")", "")
        Dim globalsClauses As String() = filter.Split(New String() {" AND "}, StringSplitOptions.None)
        Dim tmpGlobalDivider As String = ""
        For Each global_clause As String In globalsClauses
            StringConverted = StringConverted & tmpGlobalDivider
            Dim tmpClidsClauses As String() = global_clause.Trim.Split(New String() {" IN "}, StringSplitOptions.None)

            ' Splitting "[Name]" on the brackets gives "", "Name", "", so index 1 is the property
            ' name.
            Dim propProperty As String = tmpClidsClauses(0).Split(New Char() {"["c, "]"c})(1).Trim
            StringConverted = StringConverted & String.Format("({0} != null && (", propProperty)
            Dim tmpClausesDivider As String = ""
            Dim value_clause As String() = tmpClidsClauses(1).Split(","c)
            For Each value As String In value_clause
                Dim outResult As Double = 0
                Dim propValue As String = value.Replace("'", "").Trim
                ' Values that parse as a number with the current culture become equality tests;
                ' all others become substring matches with Contains.
                If (Double.TryParse(propValue, outResult)) Then
                    StringConverted = StringConverted & String.Format("{0} {1} = {2}", tmpClausesDivider, propProperty, propValue.Trim)
                Else
                    StringConverted = StringConverted & String.Format("{0} {1}.Contains('{2}')", tmpClausesDivider, propProperty, propValue.Trim)
                End If
                tmpClausesDivider = " OR "
            Next
            StringConverted = StringConverted & ")"
            StringConverted = StringConverted & ")"
            tmpGlobalDivider = " AND "
        Next
        ' Single quotes become double quotes so the Contains arguments are string literals for
        ' Dynamic LINQ.
        Return StringConverted.Replace("'", """")
    End Function

    ''' <summary>
    ''' Returns the text between the first startChar and the next endChar after it, e.g. "a[bc]d"
    ''' with '[' and ']' gives index1 1, index2 4 and "bc". If either char is missing the result is
    ''' "".
    ''' </summary>
    Private Function GetStringBetweenChars(input As String, startChar As Char, endChar As Char) As String
        Dim index1 As Integer = input.IndexOf(startChar)
        Dim index2 As Integer = input.IndexOf(endChar, index1 + 1)

        If index1 >= 0 AndAlso index2 >= 0 Then
            Return input.Substring(index1 + 1, index2 - index1 - 1)
        End If

        Return ""
    End Function

    Private Sub adgvMaterials_FilterStringChanged(sender As Object, e As Zuby.ADGV.AdvancedDataGridView.FilterEventArgs) Handles adgvMaterials.FilterStringChanged
        Try
            ' An empty filter resets filteredMaterials to a full copy and binds the document array
            ' itself, so later edits, sorts and adds act on currentDoc.
            If String.IsNullOrEmpty(adgvMaterials.FilterString) Then
                filteredMaterials = currentDoc.Materials.ToList
                Me.adgvMaterials.DataSource = currentDoc.Materials
            Else
                Dim FinalFilterString As String = FilterStringconverter(adgvMaterials.FilterString)
                ' The filtered list holds the same material objects as currentDoc, so edits made
                ' in a filtered view still reach the document.
                filteredMaterials = currentDoc.Materials.AsQueryable().Where(FinalFilterString).ToList()
                Me.adgvMaterials.DataSource = filteredMaterials
            End If
        Catch ex As Exception
            ' Filter errors for materials go to the console, as do those of the edge band handler.
            ConsoleView.AddMessage(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sorting targets whichever collection is currently bound: the document array when unfiltered,
    ''' otherwise only the filtered list.
    ''' </summary>
    Private Sub adgvMaterials_SortStringChanged(sender As Object, e As Zuby.ADGV.AdvancedDataGridView.SortEventArgs) Handles adgvMaterials.SortStringChanged
        Try
            If String.IsNullOrEmpty(adgvMaterials.SortString) Then
                ' Clearing the sort leaves the current order in place; nothing is restored.
                Exit Sub
            End If
            ' "[Name] ASC" becomes "Name ASC", the form Dynamic LINQ OrderBy accepts.
            Dim sortString As String = adgvMaterials.SortString.Replace("[", "").Replace("]", "")
            If String.IsNullOrEmpty(adgvMaterials.FilterString) Then
                ' Reordering currentDoc.Materials itself means the sorted order is what Save
                ' writes.
                currentDoc.Materials = currentDoc.Materials.AsQueryable().OrderBy(sortString).ToArray()
                Me.adgvMaterials.DataSource = currentDoc.Materials
            Else
                filteredMaterials = filteredMaterials.AsQueryable().OrderBy(sortString).ToList()
                Me.adgvMaterials.DataSource = filteredMaterials
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the materials filter handler for edge bands, reusing FilterStringconverter and
    ''' logging any failure to the console.
    ''' </summary>
    Private Sub adgvEdgeBands_FilterStringChanged(sender As Object, e As Zuby.ADGV.AdvancedDataGridView.FilterEventArgs) Handles adgvEdgeBands.FilterStringChanged
        Try
            If String.IsNullOrEmpty(adgvEdgeBands.FilterString) Then
                filteredEdgeBands = currentDoc.EdgeBands.ToList
                Me.adgvEdgeBands.DataSource = currentDoc.EdgeBands
            Else
                Dim FinalFilterString As String = FilterStringconverter(adgvEdgeBands.FilterString)
                filteredEdgeBands = currentDoc.EdgeBands.AsQueryable().Where(FinalFilterString).ToList()
                Me.adgvEdgeBands.DataSource = filteredEdgeBands
            End If
        Catch ex As Exception
            ConsoleView.AddMessage(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds x =&gt; x.Prop = value from a three-token string such as "Name = 'Oak'": the first
    ''' token names the property and the third, with its single quotes trimmed, becomes a string
    ''' constant. The middle token is not read, so the comparison is always Equal.
    ''' </summary>
    Public Function ConvertFilterStringToExpression(Of T)(ByVal filterString As String) As System.Linq.Expressions.Expression(Of Func(Of T, Boolean))
        ' Dividi la stringa di filtro nelle sue parti
        Dim parts As String() = filterString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        ' Verifica che ci siano esattamente tre parti (proprietà, operatore, valore)
        If parts.Length <> 3 Then
            ' This check logs the message. With fewer than three parts, no expression is built
            ' and Nothing is returned.
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.INVALID_FILTER_STRING_FORMAT_MESSAGE, Color.Red)
            ' With more than three tokens the message is still logged, but building continues
            ' using the first and third tokens.
            If parts.Length < 3 Then Return Nothing
        End If

        ' Ottieni le parti della stringa di filtro
        Dim propertyName As String = parts(0)
        Dim operatorString As String = parts(2).Trim("'"c)

        ' Crea un'espressione di lambda per il filtraggio
        Dim parameter As System.Linq.Expressions.ParameterExpression = System.Linq.Expressions.Expression.Parameter(GetType(T), "x")
        ' Expression.Property throws if T has no property of that name, and Expression.Equal
        ' throws if that property is not a string.
        Dim [property] As System.Linq.Expressions.MemberExpression = System.Linq.Expressions.Expression.[Property](parameter, propertyName)
        Dim operatorExpression As System.Linq.Expressions.ConstantExpression = System.Linq.Expressions.Expression.Constant(operatorString, GetType(String))
        Dim filterExpression As System.Linq.Expressions.BinaryExpression = System.Linq.Expressions.Expression.Equal([property], operatorExpression)
        Dim lambda As System.Linq.Expressions.Expression(Of Func(Of T, Boolean)) = System.Linq.Expressions.Expression.Lambda(Of Func(Of T, Boolean))(filterExpression, parameter)

        Return lambda
    End Function

    Private Sub adgvEdgeBands_SortStringChanged(sender As Object, e As Zuby.ADGV.AdvancedDataGridView.SortEventArgs) Handles adgvEdgeBands.SortStringChanged
        Try
            If String.IsNullOrEmpty(adgvEdgeBands.SortString) Then
                Exit Sub
            End If
            Dim sortString As String = adgvEdgeBands.SortString.Replace("[", "").Replace("]", "")
            ' Same rule as the materials sort handler: without a filter, currentDoc.EdgeBands is
            ' replaced by the sorted array.
            If String.IsNullOrEmpty(adgvEdgeBands.FilterString) Then
                currentDoc.EdgeBands = currentDoc.EdgeBands.AsQueryable().OrderBy(sortString).ToArray()
                Me.adgvEdgeBands.DataSource = currentDoc.EdgeBands
            Else
                filteredEdgeBands = filteredEdgeBands.AsQueryable().OrderBy(sortString).ToList()
                Me.adgvEdgeBands.DataSource = filteredEdgeBands
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub adgvEdgeBands_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles adgvEdgeBands.CellValidated
    End Sub

    Private Sub adgvMaterials_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles adgvMaterials.CellValidating
    End Sub
#End Region

    ''' <summary>
    ''' Whenever the properties grid is rebound, its array is assigned back to the selected edge
    ''' band's Properties, keeping the document and the properties grid on the same array.
    ''' </summary>
    Private Sub adgvEdgeBandProperties_DataSourceChanged(sender As Object, e As EventArgs) Handles adgvEdgeBandProperties.DataSourceChanged
        If adgvEdgeBands.Rows.Count > 1 Then
            If adgvEdgeBands.SelectedRows.Count > 0 Then
                ' TryCast yields Nothing if the source is not a SWOODMatEdgeBandProperty array,
                ' and that Nothing is what gets assigned.
                TryCast(adgvEdgeBands.SelectedRows(0).DataBoundItem, SWOODMatEdgeBand).Properties = TryCast(adgvEdgeBandProperties.DataSource, SWOODMatEdgeBandProperty())
            ElseIf adgvEdgeBands.SelectedCells.Count > 0 Then
                TryCast(adgvEdgeBands.Rows(adgvEdgeBands.SelectedCells.Item(0).RowIndex).DataBoundItem, SWOODMatEdgeBand).Properties = TryCast(adgvEdgeBandProperties.DataSource, SWOODMatEdgeBandProperty())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Materials counterpart of the edge band write-back, using the same row-or-first-cell rule as
    ''' the selection handler.
    ''' </summary>
    Private Sub adgvMaterialProperties_DataSourceChanged(sender As Object, e As EventArgs) Handles adgvMaterialProperties.DataSourceChanged
        If adgvMaterials.Rows.Count > 1 Then
            If adgvMaterials.SelectedRows.Count > 0 Then
                TryCast(adgvMaterials.SelectedRows(0).DataBoundItem, SWOODMatMaterial).Properties = TryCast(adgvMaterialProperties.DataSource, SWOODMatMaterialProperty())
            ElseIf adgvMaterials.SelectedCells.Count > 0 Then
                TryCast(adgvMaterials.Rows(adgvMaterials.SelectedCells.Item(0).RowIndex).DataBoundItem, SWOODMatMaterial).Properties = TryCast(adgvMaterialProperties.DataSource, SWOODMatMaterialProperty())
            End If
        End If
    End Sub

    Private Sub btnAddMaterial_Click(sender As Object, e As EventArgs) Handles btnAddMaterial.Click
        btnAddMaterial.Enabled = False
        ' The upper bound Length + 1 - 1 gives Length + 1 slots, e.g. three materials give a
        ' four-element array whose last slot takes the new blank material.
        Dim tempArray As SWOODMatMaterial() = New SWOODMatMaterial(currentDoc.Materials.Length + 1 - 1) {}
        For i As Integer = 0 To currentDoc.Materials.Length - 1
            tempArray(i) = currentDoc.Materials(i)
        Next
        tempArray(tempArray.Length - 1) = New SWOODMatMaterial()
        currentDoc.Materials = tempArray
        ' Clearing the source first makes the grid drop its old rows before binding the new,
        ' longer array.
        adgvMaterials.DataSource = Nothing
        adgvMaterials.DataSource = currentDoc.Materials
        adgvMaterials.ClearSelection()
        adgvMaterials.Rows(adgvMaterials.Rows.Count - 1).Selected = True
        'portare lo scroll sulla fine della lista
        adgvMaterials.FirstDisplayedScrollingRowIndex = adgvMaterials.Rows.Count - 1
        btnAddMaterial.Enabled = True
        ' The handlers are called directly with Nothing arguments; they read only the grid's own
        ' state, so the properties grid and any active filter are reapplied to the new array.
        adgvMaterials_SelectionChanged(Nothing, Nothing)
        adgvMaterials_FilterStringChanged(Nothing, Nothing)
    End Sub

    Private Sub btnDeleteMaterial_Click(sender As Object, e As EventArgs) Handles btnDeleteMaterial.Click
        If adgvMaterials.SelectedCells.Count > 0 Then 'almeno una riga selezionata
            Dim CounterRows As Integer = 0
            ' One flag per material, indexed by row index, so several selected cells in the same
            ' row count as a single row in the confirmation message.
            Dim rowAlreadyManaged As Integer() = New Integer(currentDoc.Materials.Length - 1) {}
            For I As Integer = 0 To adgvMaterials.SelectedCells.Count - 1
                If rowAlreadyManaged(adgvMaterials.SelectedCells(I).RowIndex) = 0 Then
                    rowAlreadyManaged(adgvMaterials.SelectedCells(I).RowIndex) = 1
                    CounterRows += 1
                End If
            Next
            If MessageBox.Show(String.Format("{0} ({1} {2})", CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_QUESTION, CounterRows, CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE), CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim toDeleteList As New List(Of String)
                ' Names may be collected more than once for one row; that is harmless because
                ' deletion matches by name.
                For i As Integer = adgvMaterials.SelectedCells.Count - 1 To 0 Step -1
                    Dim rowSelectedIndex As Integer = adgvMaterials.SelectedCells.Item(i).RowIndex
                    toDeleteList.Add(DirectCast(adgvMaterials.Rows(rowSelectedIndex).DataBoundItem, SWOODMatMaterial).Name)
                Next
                ' Deletion keeps only materials whose Name is not in the list, so any other
                ' material sharing a selected name is removed as well.
                currentDoc.Materials = currentDoc.Materials.Where(Function(a) toDeleteList.Contains(a.Name) = False).ToArray()
                adgvMaterials.DataSource = currentDoc.Materials
                adgvMaterials_SelectionChanged(Nothing, Nothing)
                ' Re-running the filter handler rebinds to the shortened array, or to a filtered
                ' view of it when a filter is active.
                adgvMaterials_FilterStringChanged(Nothing, Nothing)
            End If
        Else
            ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.NO_SELECTED_ROWS_ERROR_MESSAGE, Color.Red)
        End If
    End Sub

End Class
