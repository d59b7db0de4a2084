Imports System.Data.Common

''' <summary>
''' Reads a table's columns and foreign keys from the information schema, through the connection
''' it is given. A table that doesn't exist gives a schema with no columns.
''' </summary>
Public Class IPFSchemaReader

    Private ReadOnly _conn As DbConnection
    Private ReadOnly _dbHelper As DbHelper
    Private ReadOnly _cache As New Dictionary(Of String, TableSchema)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(conn As DbConnection, dbHelper As DbHelper)
        _conn = conn
        _dbHelper = dbHelper
    End Sub

    Public Function GetSchema(tableName As String) As TableSchema
        Dim schema As TableSchema = Nothing
        If _cache.TryGetValue(tableName, schema) Then Return schema

        schema = New TableSchema With {.TableName = tableName}
        For Each row In Query("SELECT COLUMN_NAME, DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @t AND TABLE_SCHEMA = " & CurrentSchema() & " ORDER BY ORDINAL_POSITION", tableName)
            schema.Columns.Add(New ColumnInfo With {.Name = row(0), .DataType = row(1)})
        Next

        Dim fkSql As String
        If _dbHelper.ServerType = IPFDBType_e.MySQL Then
            fkSql = "SELECT COLUMN_NAME, REFERENCED_TABLE_NAME, REFERENCED_COLUMN_NAME FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE " &
                    "WHERE TABLE_NAME = @t AND TABLE_SCHEMA = DATABASE() AND REFERENCED_TABLE_NAME IS NOT NULL"
        Else
            fkSql = "SELECT pc.name, rt.name, rc.name FROM sys.foreign_key_columns fkc " &
                    "JOIN sys.columns pc ON pc.object_id = fkc.parent_object_id AND pc.column_id = fkc.parent_column_id " &
                    "JOIN sys.tables rt ON rt.object_id = fkc.referenced_object_id " &
                    "JOIN sys.columns rc ON rc.object_id = fkc.referenced_object_id AND rc.column_id = fkc.referenced_column_id " &
                    "WHERE fkc.parent_object_id = OBJECT_ID(@t)"
        End If
        For Each row In Query(fkSql, tableName)
            schema.ForeignKeys.Add(New ForeignKeyInfo With {.ColumnName = row(0), .ReferencedTable = row(1), .ReferencedColumn = row(2)})
        Next

        _cache(tableName) = schema
        Return schema
    End Function

    Private Function CurrentSchema() As String
        Return If(_dbHelper.ServerType = IPFDBType_e.MySQL, "DATABASE()", "SCHEMA_NAME()")
    End Function

    Private Function Query(sql As String, tableName As String) As List(Of String())
        Dim rows As New List(Of String())
        Using cmd As DbCommand = _conn.CreateCommand()
            cmd.CommandText = sql
            _dbHelper.AddCommandParameter(cmd, "@t", tableName)
            Using reader As DbDataReader = cmd.ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As String
                    For i As Integer = 0 To reader.FieldCount - 1
                        values(i) = If(reader.IsDBNull(i), Nothing, CStr(reader.GetValue(i)))
                    Next
                    rows.Add(values)
                End While
            End Using
        End Using
        Return rows
    End Function

End Class
