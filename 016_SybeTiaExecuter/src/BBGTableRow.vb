''' <summary>
''' Models one bill-of-materials row that can absorb another row: part and item numbers are
''' appended, column cells merge through BBGTableRowColumnValues, and components are combined by
''' Name.
''' </summary>
Public Class BBGTableRow
    Public Property ID As Guid = Guid.NewGuid()
    Public Property PartNumbers As List(Of String) = New List(Of String)
    Public Property ItemNumbers As List(Of String) = New List(Of String)
    Public Property Components As List(Of BBGTableRowComponent) = New List(Of BBGTableRowComponent)
    Public Property ColumnValues As BBGTableRowColumnValues = New BBGTableRowColumnValues

    Public Function MergeRow(mergingRow As BBGTableRow) As Boolean
        PartNumbers.AddRange(mergingRow.PartNumbers)
        ItemNumbers.AddRange(mergingRow.ItemNumbers)

        ColumnValues.MergeColumnValues(mergingRow.ColumnValues)

        For Each c In mergingRow.Components
            ' Components are matched by Name only, so a merging component whose Name already
            ' exists is dropped even if its Instance or Configuration differs.
            If Not Components.Any(Function(cAux As BBGTableRowComponent) cAux.Name = c.Name) Then
                Components.Add(c)
            End If
        Next

        Return True
    End Function
End Class
