Public Class BBGTableRowColumnValues
    ''' <summary>
    ''' This is a list rather than a dictionary, so one column index can hold several values.
    ''' GetColumnValue combines them.
    ''' </summary>
    Private Property Cells As List(Of KeyValuePair(Of Integer, String)) = New List(Of KeyValuePair(Of Integer, String))

    ''' <summary>
    ''' Blank and whitespace-only values are dropped first. The quantity column sums the values that
    ''' parse as integers, e.g. "2","3","x" gives "5", and no usable value gives "0". Other columns
    ''' join the values with "/".
    ''' </summary>
    Public Function GetColumnValue(ColumnIndex As Integer) As String
        Dim result As String

        Dim cellsValues As List(Of String) = (From kvp In Cells
                                              Where kvp.Key = ColumnIndex
                                              Select kvp.Value).ToList()
        cellsValues.RemoveAll(Function(v) String.IsNullOrEmpty(v.Trim()))

        If BBGInstance.InProgressTableData.ColumnsHeaders(ColumnIndex) = BBGInstance.QUANTITY_PROPERTY_NAME Then ' Quantity column requires different handling (numeric sum)
            Dim quantity As Integer = 0
            For Each v In cellsValues
                Dim tmp As Integer = 0
                If Integer.TryParse(v, tmp) Then
                    quantity += tmp
                End If
            Next
            result = quantity.ToString()
        Else
            result = String.Join("/", cellsValues)
        End If

        Return result
    End Function

    Public Sub AddCell(ColumnIndex As Integer, ColumnValue As String)
        If BBGInstance.InProgressTableData.ColumnsHeaders(ColumnIndex) = BBGInstance.QUANTITY_PROPERTY_NAME OrElse Not Cells.Any(Function(kvp As KeyValuePair(Of Integer, String)) kvp.Key = ColumnIndex AndAlso kvp.Value = ColumnValue) Then
            ' Adding too equals cell values in the same column has to be avoided since they are high probably the same value repeated. The only exception 
            ' is for the quantity column, and the existence of more than 1 value repeated required different handling: sum them (1 value repeated for  quantity header would results in incorrect addings of 2 objects).
            Cells.Add(New KeyValuePair(Of Integer, String)(ColumnIndex, ColumnValue))
        End If
    End Sub

    ''' <summary>
    ''' Every merged cell goes through AddCell, so the same duplicate rule applies to merged rows.
    ''' </summary>
    Public Sub MergeColumnValues(mergingColumnValues As BBGTableRowColumnValues)
        For Each mergingCell In mergingColumnValues.Cells
            AddCell(mergingCell.Key, mergingCell.Value)
        Next
    End Sub
End Class
