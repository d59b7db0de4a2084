' Handles the editing buttons and the paste key of the materials and edge-band grids. These add or
' replace a named property on the selected material or edge band, delete properties or whole edge
' bands after a confirmation, append an edge band with the next ID, fill the selected cells with
' one value, and paste tab-separated clipboard text. Each edit changes the arrays held in
' currentDoc and rebinds the grid to them. Afterwards the grid's SelectionChanged and
' FilterStringChanged handlers are called directly with Nothing arguments, so anything derived
' from the selection and filter is recomputed. The material or edge band being edited is always
' the row of the first selected cell.
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Runtime.InteropServices.JavaScript.JSType
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TrackBar
Imports Microsoft.VisualBasic.CompilerServices
Imports SybeTia.CCLib
Imports SybeTia.CCLib.DataObjectTemplate
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Helpers.LocalExtensions
Imports SybeTia.Decoder

Partial Public Class UserControlEditor
    Inherits System.Windows.Forms.UserControl

#Region "Fields"
    'Material Editor
    'Edge Band Editor

#End Region

#Region "EVENTS"
    ''' <summary>
    ''' Adds a property to the selected material, or replaces one with the same name. The dialog
    ''' lists the names in currentDoc.MaterialsProperties and returns the chosen name at index 0 and
    ''' its value at index 1. Example: a material with A=1, B=2 becomes A=1, B=5 when B is chosen
    ''' with 5, and B moves to the end.
    ''' </summary>
    Private Sub btnAddMaterialProperty_Click(sender As Object, e As EventArgs) Handles btnAddMaterialProperty.Click

        ' At least one cell of the materials grid must be selected, because SelectedCells(0) is
        ' read to find the row.
        Dim currentMaterial As SWOODMatMaterial = TryCast(adgvMaterials.Rows(adgvMaterials.SelectedCells(0).RowIndex).DataBoundItem, SWOODMatMaterial)
        Dim selectList As New List(Of String)
        For Each prop In currentDoc.MaterialsProperties
            selectList.Add(prop.Name)
        Next

        Dim selectPropertyForm = New FormSelectNewProperty()
        Dim selection = selectPropertyForm.AskForSelecion(selectList, False)

        ' A blank or whitespace name means nothing was chosen, so the material stays as it was,
        ' but the grids are still refreshed below.
        If Not String.IsNullOrEmpty(selection(0)) AndAlso Not String.IsNullOrWhiteSpace(selection(0)) Then
            Dim l As List(Of SWOODMatMaterialProperty)
            ' A material with no properties yet may hold Nothing here, so a new empty list is
            ' started for it.
            If currentMaterial.Properties IsNot Nothing Then
                l = currentMaterial.Properties.ToList
            Else
                l = New List(Of SWOODMatMaterialProperty)
            End If
            ' Removing any entry with the chosen name before appending keeps property names unique
            ' within one material.
            l.RemoveAll(Function(p) p.Name = selection(0))
            l.Add(New SWOODMatMaterialProperty With {.Name = selection(0), .Value = selection(1)})
            currentMaterial.Properties = l.ToArray
            ' Writes the material back at the index Array.IndexOf finds for it in
            ' currentDoc.Materials.
            currentDoc.Materials(Array.IndexOf(currentDoc.Materials, currentMaterial)) = currentMaterial
            ' Clearing DataSource before assigning the same array again makes the grid rebuild its
            ' rows from the changed data.
            adgvMaterials.DataSource = Nothing
            adgvMaterials.DataSource = currentDoc.Materials

        End If

        btnAddMaterialProperty.Enabled = True
        ' These handlers are called directly with Nothing, so they must not rely on sender or e.
        adgvMaterials_SelectionChanged(Nothing, Nothing)
        adgvMaterials_FilterStringChanged(Nothing, Nothing)

    End Sub


    ''' <summary>
    ''' Deletes the selected property rows from the selected material after a Yes/No prompt. Both
    ''' the materials grid and the property grid need a selection; otherwise the no-selection
    ''' message is logged in red.
    ''' </summary>
    Private Sub btnDeleteMaterialProperty_Click(sender As Object, e As EventArgs) Handles btnDeleteMaterialProperty.Click

        If adgvMaterials.SelectedCells.Count > 0 AndAlso adgvMaterialProperties.SelectedCells.Count > 0 Then


            Dim rowsAffected As Integer = 0
            ' One flag per property row, so a row with several selected cells is counted once.
            ' Example: cells in row 2 columns 0 and 1 plus row 5 column 0 give rowsAffected = 2
            ' for the prompt.
            Dim rowIdx(adgvMaterialProperties.Rows.Count - 1) As Integer

            For i As Integer = 0 To adgvMaterialProperties.SelectedCells.Count - 1

                Dim CurrentCell As DataGridViewCell = adgvMaterialProperties.SelectedCells(i)

                If rowIdx(CurrentCell.RowIndex) = 0 Then
                    rowIdx(CurrentCell.RowIndex) = 1
                    rowsAffected += 1
                End If
            Next

getdeleteApproval:
            If MessageBox.Show($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_QUESTION} ({rowsAffected} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE})",
                               Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_TITLE,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Warning) = vbYes Then

                Dim ListOfDeletedProperties As New List(Of String)

                ' One name is collected per selected cell, so names can repeat; the Contains
                ' filter below is unaffected by repeats.
                For i As Integer = adgvMaterialProperties.SelectedCells.Count - 1 To 0 Step -1
                    Dim rowIndex As Integer = adgvMaterialProperties.SelectedCells(i).RowIndex
                    ListOfDeletedProperties.Add(CType(adgvMaterialProperties.Rows(rowIndex).DataBoundItem, SWOODMatMaterialProperty).Name)
                Next

                Dim currentMaterial As SWOODMatMaterial = TryCast(adgvMaterials.Rows(adgvMaterials.SelectedCells(0).RowIndex).DataBoundItem, SWOODMatMaterial)
                Dim currentMaterialIDX As Integer = Array.IndexOf(currentDoc.Materials, currentMaterial)

                ' Removal is by name, so every property of the material whose name was collected
                ' is dropped and the order of the rest is kept.
                Dim l As List(Of SWOODMatMaterialProperty) = currentMaterial.Properties.ToList.Where(Function(p) Not ListOfDeletedProperties.Contains(p.Name)).ToList
                currentMaterial.Properties = l.ToArray

                currentDoc.Materials(currentMaterialIDX) = currentMaterial
                adgvMaterials.DataSource = Nothing
                adgvMaterials.DataSource = currentDoc.Materials
                adgvMaterials_SelectionChanged(Nothing, Nothing)
                adgvMaterials_FilterStringChanged(Nothing, Nothing)

            End If

        Else
            ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.NO_SELECTED_ROWS_ERROR_MESSAGE, Color.Red)
        End If

    End Sub


    ''' <summary>
    ''' Appends an empty edge band whose ID is one above the highest existing ID. Example: IDs 3, 7,
    ''' 5 give the new band ID 8; with no edge bands the new ID is 1.
    ''' </summary>
    Private Sub btnAddEdgeBand_Click(sender As Object, e As EventArgs) Handles btnAddEdgeBand.Click

        'LOCK BUTTON
        btnAddEdgeBand.Enabled = False

        ' A Visual Basic array declared with upper bound Length holds Length + 1 elements, which
        ' leaves one free slot at the end for the new band.
        Dim newEdgeBandsArr(currentDoc.EdgeBands.Length) As SWOODMatEdgeBand

        Dim highestID As UInt16 = CType(0, UInt16)

        ' Copies the existing bands in order while tracking the largest ID.
        For j As Integer = 0 To currentDoc.EdgeBands.Length - 1
            newEdgeBandsArr(j) = currentDoc.EdgeBands(j)

            If newEdgeBandsArr(j).ID > highestID Then
                highestID = newEdgeBandsArr(j).ID
            End If

        Next

        highestID += CType(1, UInt16)

        ' Only ID is set, so every other field of the new band keeps its default.
        newEdgeBandsArr(newEdgeBandsArr.Length - 1) = New SWOODMatEdgeBand With {.ID = highestID}

        currentDoc.EdgeBands = newEdgeBandsArr
        adgvEdgeBands.DataSource = Nothing
        adgvEdgeBands.DataSource = currentDoc.EdgeBands
        ' Selects and scrolls to the last row so that the new band is visible and becomes the
        ' current selection for the handlers called below.
        adgvEdgeBands.ClearSelection()
        adgvEdgeBands.Rows(adgvEdgeBands.Rows.Count - 1).Selected = True
        adgvEdgeBands.FirstDisplayedScrollingRowIndex = adgvEdgeBands.Rows.Count - 1

        'UNLOCK BUTTON
        btnAddEdgeBand.Enabled = True

        adgvEdgeBands_SelectionChanged(Nothing, Nothing)
        adgvEdgeBands_FilterStringChanged(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Deletes the edge-band rows holding selected cells after a Yes/No prompt; without a selection
    ''' the no-selection message is logged in red.
    ''' </summary>
    Private Sub btnDeleteEdgeBand_Click(sender As Object, e As EventArgs) Handles btnDeleteEdgeBand.Click

        If adgvEdgeBands.SelectedCells.Count > 0 Then
            'if some selected

            Dim rowsAffected As Integer = 0
            ' The flag array is indexed by grid RowIndex and sized from the number of edge bands,
            ' and it counts each row once for the prompt.
            Dim rowIdx(currentDoc.EdgeBands.Length - 1) As Integer

            For i As Integer = 0 To adgvEdgeBands.SelectedCells.Count - 1

                Dim CurrentCell As DataGridViewCell = adgvEdgeBands.SelectedCells(i)

                If rowIdx(CurrentCell.RowIndex) = 0 Then
                    rowIdx(CurrentCell.RowIndex) = 1
                    rowsAffected += 1
                End If
            Next

getdeleteApproval:
            If MessageBox.Show($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_QUESTION} ({rowsAffected} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE})",
                               Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_TITLE,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Warning) = vbYes Then

                Dim ListOfDeletedEdgeBands As New List(Of SWOODMatEdgeBand)

                For i As Integer = adgvEdgeBands.SelectedCells.Count - 1 To 0 Step -1
                    Dim rowIndex As Integer = adgvEdgeBands.SelectedCells(i).RowIndex
                    ' Bands are collected by reference, so only the selected rows are removed. A row
                    ' with several selected cells adds its band more than once, which the filter
                    ' tolerates.
                    ListOfDeletedEdgeBands.Add(CType(adgvEdgeBands.Rows(rowIndex).DataBoundItem, SWOODMatEdgeBand))
                Next

                ' Where and ToArray build a new array that keeps the remaining bands in their
                ' original order.
                currentDoc.EdgeBands = currentDoc.EdgeBands.Where(Function(p) Not ListOfDeletedEdgeBands.Any(Function(s) s Is p)).ToArray

                ' Because currentDoc.EdgeBands now refers to a new array, assigning it alone
                ' rebinds the grid without clearing DataSource first.
                adgvEdgeBands.DataSource = currentDoc.EdgeBands
                adgvEdgeBands_SelectionChanged(Nothing, Nothing)
                adgvEdgeBands_FilterStringChanged(Nothing, Nothing)


            End If

        Else
            ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.NO_SELECTED_ROWS_ERROR_MESSAGE, Color.Red)

        End If

    End Sub

    ''' <summary>
    ''' Edge-band counterpart of the material property add: names come from
    ''' currentDoc.EdgeBandsProperties, an existing property with the chosen name is replaced, and
    ''' the band is written back and rebound. At least one edge-band cell must be selected.
    ''' </summary>
    Private Sub btnAddEdgeBandProperty_Click(sender As Object, e As EventArgs) Handles btnAddEdgeBandProperty.Click

        Dim currentEdgeBand As SWOODMatEdgeBand = TryCast(adgvEdgeBands.Rows(adgvEdgeBands.SelectedCells(0).RowIndex).DataBoundItem, SWOODMatEdgeBand)
        Dim selectList As New List(Of String)
        For Each prop In currentDoc.EdgeBandsProperties
            selectList.Add(prop.Name)
        Next

        Dim selectPropertyForm = New FormSelectNewProperty()
        Dim selection = selectPropertyForm.AskForSelecion(selectList, False)

        ' Empty or whitespace names leave the band unchanged, but the refresh below still runs.
        If Not String.IsNullOrEmpty(selection(0)) AndAlso Not String.IsNullOrWhiteSpace(selection(0)) Then
            Dim l As List(Of SWOODMatEdgeBandProperty)
            If currentEdgeBand.Properties IsNot Nothing Then
                l = currentEdgeBand.Properties.ToList
            Else
                l = New List(Of SWOODMatEdgeBandProperty)
            End If
            l.RemoveAll(Function(p) p.Name = selection(0))
            l.Add(New SWOODMatEdgeBandProperty With {.Name = selection(0), .Value = selection(1)})
            currentEdgeBand.Properties = l.ToArray
            currentDoc.EdgeBands(Array.IndexOf(currentDoc.EdgeBands, currentEdgeBand)) = currentEdgeBand
            adgvEdgeBands.DataSource = Nothing
            adgvEdgeBands.DataSource = currentDoc.EdgeBands

        End If

        btnAddEdgeBandProperty.Enabled = True
        adgvEdgeBands_SelectionChanged(Nothing, Nothing)
        adgvEdgeBands_FilterStringChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Edge-band counterpart of the material property delete: every property whose name appears in
    ''' a selected row is removed from the edge band in the row of the first selected cell.
    ''' </summary>
    Private Sub btnDeleteEdgeBandProperty_Click(sender As Object, e As EventArgs) Handles btnDeleteEdgeBandProperty.Click

        If adgvEdgeBands.SelectedCells.Count > 0 AndAlso adgvEdgeBandProperties.SelectedCells.Count > 0 Then


            Dim rowsAffected As Integer = 0
            ' Flags are sized to the property grid's row count, so each property row is counted
            ' once in the prompt.
            Dim rowIdx(adgvEdgeBandProperties.Rows.Count - 1) As Integer

            For i As Integer = 0 To adgvEdgeBandProperties.SelectedCells.Count - 1

                Dim CurrentCell As DataGridViewCell = adgvEdgeBandProperties.SelectedCells(i)

                If rowIdx(CurrentCell.RowIndex) = 0 Then
                    rowIdx(CurrentCell.RowIndex) = 1
                    rowsAffected += 1
                End If
            Next

getdeleteApproval:
            If MessageBox.Show($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_QUESTION} ({rowsAffected} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE})",
                               Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_TITLE,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Warning) = vbYes Then

                Dim ListOfDeletedProperties As New List(Of String)

                For i As Integer = adgvEdgeBandProperties.SelectedCells.Count - 1 To 0 Step -1
                    Dim rowIndex As Integer = adgvEdgeBandProperties.SelectedCells(i).RowIndex
                    ListOfDeletedProperties.Add(CType(adgvEdgeBandProperties.Rows(rowIndex).DataBoundItem, SWOODMatEdgeBandProperty).Name)
                Next

                Dim currentEdgeBand As SWOODMatEdgeBand = TryCast(adgvEdgeBands.Rows(adgvEdgeBands.SelectedCells(0).RowIndex).DataBoundItem, SWOODMatEdgeBand)
                Dim currentEdgeBandIDX As Integer = Array.IndexOf(currentDoc.EdgeBands, currentEdgeBand)

                Dim l As List(Of SWOODMatEdgeBandProperty) = currentEdgeBand.Properties.ToList.Where(Function(p) Not ListOfDeletedProperties.Contains(p.Name)).ToList
                currentEdgeBand.Properties = l.ToArray

                currentDoc.EdgeBands(currentEdgeBandIDX) = currentEdgeBand
                adgvEdgeBands.DataSource = Nothing
                adgvEdgeBands.DataSource = currentDoc.EdgeBands
                adgvEdgeBands_SelectionChanged(Nothing, Nothing)
                adgvEdgeBands_FilterStringChanged(Nothing, Nothing)
            End If

        Else
            ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.NO_SELECTED_ROWS_ERROR_MESSAGE, Color.Red)
        End If

    End Sub

    ''' <summary>
    ''' Copies the value of the cell at the last index of SelectedCells into every selected material
    ''' cell after confirmation. The prompt shows how many distinct rows are touched and the value
    ''' to be set.
    ''' </summary>
    Private Sub btnDragCellMaterials_Click(sender As Object, e As EventArgs) Handles btnDragCellMaterials.Click

        If adgvMaterials.SelectedCells.Count > 0 Then
            'if some selected

            Dim rowsAffected As Integer = 0
            Dim rowIdx(currentDoc.Materials.Length - 1) As Integer

            For i As Integer = 0 To adgvMaterials.SelectedCells.Count - 1

                Dim CurrentCell As DataGridViewCell = adgvMaterials.SelectedCells(i)

                If rowIdx(CurrentCell.RowIndex) = 0 Then
                    rowIdx(CurrentCell.RowIndex) = 1
                    rowsAffected += 1
                End If
            Next
            ' The source value is read before the prompt, so the message shows exactly what will
            ' be written.
            Dim valueToReplace = adgvMaterials.SelectedCells(adgvMaterials.SelectedCells.Count - 1).Value


getdeleteApproval:
            If MessageBox.Show($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_REPLACE_MULTIPLE_CELLS_QUESTION}({rowsAffected} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE},  {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.VALUE_TO_SET_TITLE}: '{valueToReplace}'?",
                               Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_REPLACE_MULTIPLE_CELLS_TITLE,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Warning) = vbYes Then

                Dim ListOfDeletedProperties As New List(Of String)

                ' The source cell is part of the selection, so it is written with its own value
                ' and stays unchanged.
                For i As Integer = adgvMaterials.SelectedCells.Count - 1 To 0 Step -1
                    adgvMaterials.SelectedCells(i).Value = valueToReplace
                Next

            End If

        Else
            ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.NO_SELECTED_CELLS_ERROR_MESSAGE, Color.Red)
        End If

    End Sub

    ''' <summary>
    ''' Edge-band counterpart of the fill: the value of the cell at the last index of SelectedCells
    ''' is written into every selected edge-band cell once the user confirms.
    ''' </summary>
    Private Sub btnDragCellEdgeBands_Click(sender As Object, e As EventArgs) Handles btnDragCellEdgeBands.Click

        If adgvEdgeBands.SelectedCells.Count > 0 Then
            'if some selected

            Dim rowsAffected As Integer = 0
            Dim rowIdx(currentDoc.EdgeBands.Length - 1) As Integer

            For i As Integer = 0 To adgvEdgeBands.SelectedCells.Count - 1

                Dim CurrentCell As DataGridViewCell = adgvEdgeBands.SelectedCells(i)

                If rowIdx(CurrentCell.RowIndex) = 0 Then
                    rowIdx(CurrentCell.RowIndex) = 1
                    rowsAffected += 1
                End If
            Next
            Dim valueToReplace = adgvEdgeBands.SelectedCells(adgvEdgeBands.SelectedCells.Count - 1).Value


getdeleteApproval:
            If MessageBox.Show($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_REPLACE_MULTIPLE_CELLS_QUESTION}({rowsAffected} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE},  {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.VALUE_TO_SET_TITLE}: '{valueToReplace}'?",
                               Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.ASKING_PERMISSION_TO_REPLACE_MULTIPLE_CELLS_TITLE,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Warning) = vbYes Then

                Dim ListOfDeletedProperties As New List(Of String)

                For i As Integer = adgvEdgeBands.SelectedCells.Count - 1 To 0 Step -1
                    adgvEdgeBands.SelectedCells(i).Value = valueToReplace
                Next

            End If

        Else
            ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.NO_SELECTED_CELLS_ERROR_MESSAGE, Color.Red)
        End If

    End Sub


    Private Sub sWOODMatMaterialBindingSource_CurrentChanged(sender As Object, e As EventArgs) Handles sWOODMatMaterialBindingSource.CurrentChanged
    End Sub


    ''' <summary>
    ''' On Ctrl+V, pastes clipboard text as a block. Lines become rows and tabs separate columns,
    ''' starting at the smallest selected row and column. Example: with rows 3–4 and columns 2–3
    ''' selected, "a&lt;tab&gt;b&lt;newline&gt;c" writes a to (3,2), b to (3,3) and c to (4,2). Text
    ''' that falls past the last row or column is dropped.
    ''' </summary>
    Private Sub adgvMaterials_KeyDown(sender As Object, e As KeyEventArgs) Handles adgvMaterials.KeyDown

        Dim dataGridView As Zuby.ADGV.AdvancedDataGridView = DirectCast(sender, Zuby.ADGV.AdvancedDataGridView)

        Try
            If e.Control AndAlso e.KeyCode = Keys.V Then
                Dim clipboardData = Clipboard.GetText()
                ' Splitting on both CRLF and LF accepts either line ending; RemoveEmptyEntries
                ' drops empty lines, such as the one after a trailing line break, so they do not
                ' use up a grid row.
                Dim clipboardRows As String() = clipboardData.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)

                ' Starting from MaxValue lets any selected cell lower both values. With no
                ' selection, rowIndex stays at MaxValue, the first row check exits the loop, and
                ' nothing is written.
                Dim minRowIndex As Integer = Integer.MaxValue
                Dim minColumnIndex As Integer = Integer.MaxValue

                For Each cell As DataGridViewCell In dataGridView.SelectedCells
                    If cell.ColumnIndex < minColumnIndex Then minColumnIndex = cell.ColumnIndex
                    If cell.RowIndex < minRowIndex Then minRowIndex = cell.RowIndex
                Next

                Dim rowIndex As Integer = minRowIndex


                For Each clipboardRow As String In clipboardRows
                    ' Clipboard rows beyond the last grid row are ignored.
                    If rowIndex >= dataGridView.RowCount Then Exit For

                    Dim clipboardCells As String() = clipboardRow.Split(vbTab)
                    For Each value As String In clipboardCells

                        ' Out-of-range columns are skipped rather than indexed, but minColumnIndex
                        ' still advances so the later values stay aligned.
                        If minColumnIndex < dataGridView.ColumnCount AndAlso rowIndex < dataGridView.RowCount Then
                            dataGridView.Rows(rowIndex).Cells(minColumnIndex).Value = value
                        End If

                        minColumnIndex += 1
                    Next

                    rowIndex += 1

                    ' From the second clipboard row on, the start column is again the minimum
                    ' column of the selected cells.
                    minColumnIndex = If(dataGridView.SelectedCells.Count > 0, dataGridView.SelectedCells.Cast(Of DataGridViewCell)().Min(Function(c) c.ColumnIndex), 0)
                Next

                ' Marking the key as handled stops the grid from processing the Ctrl+V itself.
                e.Handled = True
            End If
        Catch ex As Exception
            ' Any exception raised during the paste is reported in the console instead of leaving
            ' the key handler; cells already written keep their new values.
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Nothing)
        End Try
    End Sub

    Private Sub adgvMaterials_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles adgvMaterials.CellContentClick

    End Sub


    ''' <summary>
    ''' Edge-band counterpart of the materials paste, with the same block layout, bounds checks and
    ''' handling of an empty selection.
    ''' </summary>
    Private Sub adgvEdgeBands_KeyDown(sender As Object, e As KeyEventArgs) Handles adgvEdgeBands.KeyDown

        Dim dataGridView As Zuby.ADGV.AdvancedDataGridView = DirectCast(sender, Zuby.ADGV.AdvancedDataGridView)

        Try
            If e.Control AndAlso e.KeyCode = Keys.V Then
                Dim clipboardData = Clipboard.GetText()
                ' Both line endings are accepted, and empty lines are dropped so they take no grid
                ' row.
                Dim clipboardRows As String() = clipboardData.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)

                Dim minRowIndex As Integer = Integer.MaxValue
                Dim minColumnIndex As Integer = Integer.MaxValue

                For Each cell As DataGridViewCell In dataGridView.SelectedCells
                    If cell.ColumnIndex < minColumnIndex Then minColumnIndex = cell.ColumnIndex
                    If cell.RowIndex < minRowIndex Then minRowIndex = cell.RowIndex
                Next

                Dim rowIndex As Integer = minRowIndex

                For Each clipboardRow As String In clipboardRows
                    If rowIndex >= dataGridView.RowCount Then Exit For

                    Dim clipboardCells As String() = clipboardRow.Split(vbTab)
                    For Each value As String In clipboardCells

                        ' Values past the last column are skipped, while the column counter keeps
                        ' advancing.
                        If minColumnIndex < dataGridView.ColumnCount AndAlso rowIndex < dataGridView.RowCount Then
                            dataGridView.Rows(rowIndex).Cells(minColumnIndex).Value = value
                        End If

                        minColumnIndex += 1
                    Next

                    rowIndex += 1

                    ' As with materials, later rows restart at the minimum selected column.
                    minColumnIndex = If(dataGridView.SelectedCells.Count > 0, dataGridView.SelectedCells.Cast(Of DataGridViewCell)().Min(Function(c) c.ColumnIndex), 0)
                Next

                ' The key is marked handled so the grid does not run its own paste handling as
                ' well.
                e.Handled = True
            End If
        Catch ex As Exception
            ' Paste errors go to the console, and cells that were already written are kept.
            ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Nothing)
        End Try
    End Sub


#End Region

End Class
