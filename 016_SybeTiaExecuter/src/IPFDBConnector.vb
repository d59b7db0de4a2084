Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports SybeTia.Interchange

''' <summary>
''' Provides the public API for querying the IPF database and flattening row
''' data recursively - following foreign key relationships.
''' </summary>
Public Class IPFDBConnector
    Implements IDisposable

    Private ReadOnly _conn As DbConnection
    Private ReadOnly _schemaReader As IPFSchemaReader
    Private ReadOnly _dbHelper As DbHelper
    Private _disposed As Boolean = False

    ''' <summary>
    ''' Initializes a new instance of the <see cref="IPFDBConnector"/> class and opens a database connection using the specified connection model.
    ''' </summary>
    ''' <param name="connectionModel">The connection model containing database connection information</param>
    ''' <exception cref="ArgumentNullException">Thrown when connectionModel is Nothing</exception>
    ''' <remarks>
    ''' The connection is opened immediately upon construction.
    ''' </remarks>
    Public Sub New(connectionModel As ConnectionModel)
        If connectionModel Is Nothing Then
            Throw New ArgumentNullException(NameOf(connectionModel))
        End If

        Try
            _dbHelper = New DbHelper(connectionModel.ServerType, connectionModel.ToString)
            _conn = _dbHelper.CreateConnection()
            _conn.Open()
            _schemaReader = New IPFSchemaReader(_conn, _dbHelper)
        Catch ex As Exception
            ' This closes whatever was opened before the failure. _conn may still be Nothing if
            ' CreateConnection threw, which Dispose checks.
            Dispose()
            Throw New Exception($"Failed to initialize database connector: {ex.Message}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Internal constructor for testing purposes. Allows injection of dependencies.
    ''' </summary>
    Friend Sub New(conn As DbConnection, schemaReader As IPFSchemaReader, dbHelper As DbHelper)
        ' This constructor does not open the connection; the methods assume it is already open.
        _conn = conn
        _schemaReader = schemaReader
        _dbHelper = dbHelper
    End Sub

    ''' <summary>
    ''' Tests whether a connection to the database can be established with the given connection model.
    ''' </summary>
    ''' <param name="connectionModel">The connection model to test</param>
    ''' <returns>True if connection successful; false otherwise</returns>
    ''' <remarks>
    ''' This is a static method that creates a temporary connection, opens it, and immediately
    ''' closes it. It's useful for validating connection information without holding a connection open.
    ''' </remarks>
    Public Shared Function TestConnection(connectionModel As ConnectionModel) As Boolean
        If connectionModel Is Nothing Then
            Return False
        End If

        Try
            Dim _dbHelper As New DbHelper(connectionModel.ServerType, connectionModel.ToString)
            Using conn As DbConnection = _dbHelper.CreateConnection()
                conn.Open()
                ' Any failure, including a malformed connection string, returns False. Using
                ' closes the connection on return.
                Return conn.State = ConnectionState.Open
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks if the database connection is still open and valid.
    ''' </summary>
    ''' <returns>True if connection is active; false otherwise</returns>
    ''' <remarks>
    ''' This can be called throughout the object's lifetime to verify the connection remains valid.
    ''' </remarks>
    Public Function IsConnectionAlive() As Boolean
        Try
            ' State is the last known state; a connection dropped by the server may still report
            ' Open until the next command.
            Return _conn IsNot Nothing AndAlso _conn.State = ConnectionState.Open
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets a list of all table names in the database, sorted alphabetically.
    ''' </summary>
    ''' <returns>List of table names</returns>
    ''' <remarks>
    ''' This method queries INFORMATION_SCHEMA.TABLES, which is standard across SQL Server, MySQL, and PostgreSQL.
    ''' For SQLite, consider using schema reader methods instead.
    ''' </remarks>
    Public Function GetAllTableNames() As List(Of String)
        Dim tables As New List(Of String)
        Using cmd As DbCommand = _conn.CreateCommand()
            ' No schema filter is applied, so tables from every schema visible to the user are
            ' listed and equal names may repeat.
            cmd.CommandText = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME"
            Using reader As DbDataReader = cmd.ExecuteReader()
                While reader.Read()
                    tables.Add(reader.GetString(0))
                End While
            End Using
        End Using
        Return tables
    End Function

    ''' <summary>
    ''' Returns the complete ordered list of column headers that GetFlattenedRow produces
    ''' for the given root table - following every foreign key relationship.
    ''' </summary>
    ''' <param name="rootTable">The name of the root table (e.g., "parts", "assemblies")</param>
    ''' <returns>Ordered list of column headers.</returns>
    ''' <remarks>
    ''' When a FK column is encountered, its related table's columns are recursively
    ''' expanded. At depth boundary, the FK column value is used as is.
    ''' Cyclic references are avoided using a visited set.
    ''' </remarks>
    Public Function GetHeaders(rootTable As String) As List(Of String)
        Dim schema = _schemaReader.GetSchema(rootTable)

        If schema.Columns.Count = 0 Then
            Return New List(Of String)
        End If

        Dim visited As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
        ' With Integer.MaxValue, depth is bounded only by the visited set. A path holds each table
        ' once, so recursion stops after at most as many levels as there are tables.
        Return BuildHeaders(schema, "", visited, Integer.MaxValue, 0)
    End Function
    ''' <summary>
    ''' Returns the complete ordered list of column headers that GetFlattenedRow produces
    ''' for the given root table - following every foreign key relationship to a configurable depth.
    ''' </summary>
    ''' <param name="rootTable">The name of the root table (e.g., "parts", "assemblies")</param>
    ''' <param name="maxDepth">Maximum FK follow depth. Specify 0 (zero no follow mode).</param>
    ''' <returns>Ordered list of column headers.</returns>
    Public Function GetHeaders(rootTable As String, maxDepth As Integer) As List(Of String)
        Dim schema = _schemaReader.GetSchema(rootTable)

        If schema.Columns.Count = 0 Then
            Return New List(Of String)
        End If
        ' Any maxDepth of zero or less yields the plain column list, because BuildHeaders never
        ' follows an FK unless currentDepth is below maxDepth. Zero just skips the call.
        If maxDepth = 0 Then
            Return schema.Columns.Select(Function(c) c.Name).ToList()
        End If

        Dim visited As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
        Return BuildHeaders(schema, "", visited, maxDepth, 0)
    End Function

    ''' <summary>
    ''' Fetches a single row from the given root table by primary key,
    ''' recursively flattening all related table values into one flat list.
    ''' Uses default maximum depth (Integer.MaxValue).
    ''' </summary>
    ''' <param name="rootTable">The name of the root table</param>
    ''' <param name="keyColumn">The name of the primary key column</param>
    ''' <param name="keyValue">The value to search for in the key column</param>
    ''' <returns>Flat list of values in the same column order as GetHeaders, or Nothing if row not found</returns>
    Public Function GetFlattenedRow(rootTable As String, keyColumn As String, keyValue As Object) As List(Of Object)
        Return GetFlattenedRow(rootTable, keyColumn, keyValue, Integer.MaxValue)
    End Function

    ''' <summary>
    ''' Fetches a single row from the given root table by primary key,
    ''' recursively flattening all related table values into one flat list.
    ''' </summary>
    ''' <param name="rootTable">The name of the root table</param>
    ''' <param name="keyColumn">The name of the primary key column</param>
    ''' <param name="keyValue">The value to search for in the key column</param>
    ''' <param name="maxDepth">Maximum FK follow depth; 0 = don't follow FKs, Integer.MaxValue = follow all</param>
    ''' <returns>Flat list of values in the same column order as GetHeaders, or Nothing if row not found</returns>
    Public Function GetFlattenedRow(rootTable As String, keyColumn As String, keyValue As Object, maxDepth As Integer) As List(Of Object)
        Dim schema = _schemaReader.GetSchema(rootTable)

        ' Nothing is returned both for an unknown table and for a missing or unreadable row.
        If schema.Columns.Count = 0 Then
            Return Nothing
        End If

        Dim rowDict = FetchRow(rootTable, keyColumn, keyValue)
        If rowDict Is Nothing Then
            Return Nothing
        End If

        Dim visited As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
        Return FlattenRow(schema, rowDict, visited, maxDepth, 0)
    End Function

    ''' <summary>
    ''' Fetches a single row from the given root table and converts it to a DataTable
    ''' with recursively flattened values from related tables.
    ''' </summary>
    ''' <param name="rootTable">The name of the root table</param>
    ''' <param name="keyColumn">The name of the primary key column</param>
    ''' <param name="keyValue">The value to search for in the key column</param>
    ''' <param name="expandForeignKeys">If True, recursively expand FK values from related tables. Default: False</param>
    ''' <param name="maxDepth">Maximum FK follow depth when expandForeignKeys is True. Default: 1</param>
    ''' <returns>DataTable with a single row containing the fetched data, or empty DataTable if row not found</returns>
    Public Function GetFlattenedRowAsDataTable(rootTable As String, keyColumn As String, keyValue As Object,
                                                Optional expandForeignKeys As Boolean = False, Optional maxDepth As Integer = 1) As DataTable
        Dim resultTable As New DataTable()

        Try
            Dim schema = _schemaReader.GetSchema(rootTable)
            If schema.Columns.Count = 0 Then
                ' An unknown table and a missing row both yield a DataTable without columns.
                Return resultTable
            End If

            Dim rowDict = FetchRow(rootTable, keyColumn, keyValue)
            If rowDict Is Nothing Then
                Return resultTable
            End If

            ' Get headers (with or without FK expansion)
            Dim headers As List(Of String)
            ' This condition must match the one before FlattenRow below, or the column count and
            ' the value count come from different modes.
            If expandForeignKeys AndAlso maxDepth > 0 Then
                Dim visited As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
                headers = BuildHeaders(schema, "", visited, maxDepth, 0)
            Else
                headers = schema.Columns.Select(Function(c) c.Name).ToList()
            End If

            ' Add columns to the DataTable
            For Each header In headers
                ' Every column is typed String, whatever the database type.
                resultTable.Columns.Add(header, GetType(String))
            Next

            ' Flatten the row
            Dim flattenedRow As List(Of Object)
            If expandForeignKeys AndAlso maxDepth > 0 Then
                ' A separate set keeps the value pass independent of the header pass.
                Dim visited As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
                flattenedRow = FlattenRow(schema, rowDict, visited, maxDepth, 0)
            Else
                flattenedRow = New List(Of Object)
                For Each col In schema.Columns
                    flattenedRow.Add(GetValue(rowDict, col.Name))
                Next
            End If

            ' Add the row to the DataTable
            Dim dataRow As DataRow = resultTable.NewRow()
            ' This copies only up to the shorter of headers and values, so a length mismatch
            ' cannot index out of range; unfilled cells keep their default.
            For i As Integer = 0 To Math.Min(headers.Count - 1, flattenedRow.Count - 1)
                ' Nothing is stored as DBNull, the DataTable form of an empty cell.
                dataRow(i) = If(flattenedRow(i), DBNull.Value)
            Next
            resultTable.Rows.Add(dataRow)

            Return resultTable

        Catch ex As Exception
            Throw New Exception($"Error getting flattened row data: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Generate the flattened representation of all rows in the given root table and print them to stdout - headers first, then one comma-separated row per record.
    ''' Procedure is identical to GetFlattenedRow but for all rows in the table, and the output is written to the console with headers on the first line and each data row on subsequent lines.
    ''' </summary>
    Public Sub PrintFlattened(rootTable As String)
        Dim schema = _schemaReader.GetSchema(rootTable)

        If schema.Columns.Count = 0 Then
            ' Distinguish: table may genuinely not exist, or the user lacks
            ' SELECT permission on it (information_schema is accessible to
            ' all users on all major DBMS, so we probe with a real SELECT).
            Try
                Dim quotedProbe = _dbHelper.QuoteIdentifier(rootTable)
                Dim probeSql = _dbHelper.LimitQuery($"SELECT * FROM {quotedProbe}", 0)
                Using probeCmd As DbCommand = _conn.CreateCommand()
                    probeCmd.CommandText = probeSql
                    probeCmd.ExecuteNonQuery()
                End Using
                ' The zero-row probe succeeded, so the table is readable and the empty schema is
                ' not a permission problem.
                Console.[Error].WriteLine($"Error: table '{rootTable}' was not found or has no columns.")
            Catch ex As Exception When _dbHelper.IsPermissionDenied(ex)
                Console.[Error].WriteLine($"Error: SELECT permission denied on root table '{rootTable}'.")
            Catch
                ' Any other probe failure, such as a missing table, is reported as not found.
                Console.[Error].WriteLine($"Error: table '{rootTable}' was not found or has no columns.")
            End Try
            Return
        End If

        ' Read all root rows first (FetchRow is called nested inside)
        Dim rootRows As New List(Of Dictionary(Of String, Object))()
        ' All root rows are buffered before flattening because FlattenRow opens further readers on
        ' the same connection. Providers that allow one active reader per connection reject that
        ' while this reader is open. Only a permission-denied error is handled here; any other
        ' failure propagates to the caller.
        Try
            Dim quotedTable = _dbHelper.QuoteIdentifier(rootTable)
            Using cmd As DbCommand = _conn.CreateCommand()
                cmd.CommandText = $"SELECT * FROM {quotedTable}"
                Using reader As DbDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim rowDict As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To reader.FieldCount - 1
                            ' Same conversion as FetchRow: DBNull becomes Nothing, and duplicate
                            ' names ignoring case keep the last value.
                            rowDict(reader.GetName(i)) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                        Next
                        rootRows.Add(rowDict)
                    End While
                End Using
            End Using
        Catch ex As Exception When _dbHelper.IsPermissionDenied(ex)
            Console.[Error].WriteLine($"Error: SELECT permission denied on root table '{rootTable}'.")
            Return
        End Try

        ' Build headers and output after the root reader is closed
        Dim visitedHeader As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
        Dim headers = BuildHeaders(schema, "", visitedHeader, Integer.MaxValue, 0)
        Console.WriteLine(String.Join(",", headers))

        For Each rowDict In rootRows
            Dim visited As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {rootTable}
            Dim values = FlattenRow(schema, rowDict, visited, Integer.MaxValue, 0)
            Console.WriteLine(String.Join(",", values.Select(Function(v) CsvEscape(v))))
        Next
    End Sub

    ''' <summary>
    ''' Recursively builds the ordered list of column headers for a table.
    ''' Follows FK relationships to maxDepth at maximum. Uses a visited set
    ''' to avoid cyclic references.
    ''' </summary>
    ''' <param name="schema">Table schema to process</param>
    ''' <param name="prefix">Column prefix for nested tables (e.g., "FK_from_parent->")</param>
    ''' <param name="visited">Set of table names already processed to detect cycles</param>
    ''' <param name="maxDepth">Maximum FK follow depth</param>
    ''' <param name="currentDepth">Current depth in recursion</param>
    ''' <returns>List of column header strings</returns>
    Private Function BuildHeaders(schema As TableSchema, prefix As String, visited As HashSet(Of String), maxDepth As Integer, currentDepth As Integer) As List(Of String)
        ' This marks the current table on entry, while FlattenRow marks the referenced table
        ' before recursing. Both build the same set along each path only while the schema's
        ' TableName equals the FK's ReferencedTable, ignoring case.
        visited.Add(schema.TableName)
        Dim headers As New List(Of String)

        For Each col In schema.Columns
            Dim fk = FindFk(schema, col.Name)
            If fk IsNot Nothing AndAlso Not visited.Contains(fk.ReferencedTable) AndAlso currentDepth < maxDepth Then
                Dim refSchema = _schemaReader.GetSchema(fk.ReferencedTable)
                If refSchema.Columns.Count = 0 Then         ' non-existing table / schema: keep the FK column as is.
                    headers.Add(prefix & col.Name)
                Else
                    ' The copy makes cycle detection per path, not global: a table is skipped only
                    ' when it is an ancestor on the current branch. Two FK columns pointing at the
                    ' same table are both expanded. For example, material_id and coating_id both
                    ' referencing one table give "material_id->name" and "coating_id->name".
                    Dim newVisited = New HashSet(Of String)(visited, StringComparer.OrdinalIgnoreCase)
                    ' Prefix example: root column owner_id pointing at a table with column name
                    ' gives "owner_id->name"; one more level gives "owner_id->dept_id->name".
                    headers.AddRange(BuildHeaders(refSchema,
                                                  prefix & col.Name & "->",
                                                  newVisited,
                                                  maxDepth, currentDepth + 1))
                End If
            Else
                headers.Add(prefix & col.Name)
            End If
        Next

        Return headers
    End Function

    ''' <summary>
    ''' Recursively produces a flat list of values for a single row of the given table.
    ''' Follows FK relationships to maxDepth at maximum, fetching related rows from the database.
    ''' Uses a visited set to avoid cyclic references.
    ''' </summary>
    Private Function FlattenRow(schema As TableSchema, rowValues As Dictionary(Of String, Object), visited As HashSet(Of String), maxDepth As Integer, currentDepth As Integer) As List(Of Object)
        Dim values As New List(Of Object)

        For Each col In schema.Columns
            Dim fk = FindFk(schema, col.Name)
            ' These three conditions and the empty-schema fallback below must stay identical to
            ' BuildHeaders. Callers pair headers and values by position, so any divergence shifts
            ' every later column.
            If fk IsNot Nothing AndAlso Not visited.Contains(fk.ReferencedTable) AndAlso currentDepth < maxDepth Then
                Dim childKey = GetValue(rowValues, col.Name)
                Dim refSchema = _schemaReader.GetSchema(fk.ReferencedTable)
                ' This mirrors the header fallback: the raw key value stands in for the whole
                ' referenced table, one value for one header.
                If refSchema.Columns.Count = 0 Then         ' Another case of non existing table / tabella non valida (esempio nome non scritto correttamente)
                    values.Add(childKey)
                Else
                    Dim newVisited = New HashSet(Of String)(visited, StringComparer.OrdinalIgnoreCase)
                    newVisited.Add(fk.ReferencedTable)

                    ' A NULL foreign key still recurses, with a Nothing row. The branch then emits
                    ' one Nothing for each header BuildHeaders produced for it, so positions stay
                    ' aligned. The same holds when FetchRow finds no row or fails.
                    If childKey IsNot Nothing Then
                        Dim childRow = FetchRow(fk.ReferencedTable, fk.ReferencedColumn, childKey)
                        values.AddRange(FlattenRow(refSchema, childRow, newVisited, maxDepth, currentDepth + 1))
                    Else
                        values.AddRange(FlattenRow(refSchema, Nothing, newVisited, maxDepth, currentDepth + 1))
                    End If
                End If
            Else
                values.Add(GetValue(rowValues, col.Name))
            End If
        Next

        Return values
    End Function

    ''' <summary>
    ''' Fetches a single row from the specified table by matching a key column value.
    ''' Returns a dictionary of column names to values, or Nothing if not found.
    ''' </summary>
    ''' <param name="tableName">Name of the table to query</param>
    ''' <param name="keyColumn">Name of the column to match</param>
    ''' <param name="keyValue">Value to match in the key column</param>
    ''' <returns>Dictionary of column→value pairs, or Nothing if not found</returns>
    Private Function FetchRow(tableName As String, keyColumn As String, keyValue As Object) As Dictionary(Of String, Object)
        Try
            Dim quotedTable = _dbHelper.QuoteIdentifier(tableName)
            Dim quotedKeyColumn = _dbHelper.QuoteIdentifier(keyColumn)
            Using cmd As DbCommand = _conn.CreateCommand()
                ' Identifiers cannot be passed as parameters, so table and column are quoted into
                ' the text while the key value goes through @v.
                cmd.CommandText = $"SELECT * FROM {quotedTable} WHERE {quotedKeyColumn} = @v"
                _dbHelper.AddCommandParameter(cmd, "@v", keyValue)

                Using reader As DbDataReader = cmd.ExecuteReader()
                    ' Only the first matching row is read. If the key column is not unique, the
                    ' database decides which row comes back and the rest are ignored.
                    If reader.Read() Then
                        Dim dict As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To reader.FieldCount - 1
                            ' DBNull becomes Nothing so that later checks, such as the FK test in
                            ' FlattenRow, treat a database NULL as missing. Columns whose names
                            ' match ignoring case overwrite each other, and the last one wins.
                            dict(reader.GetName(i)) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                        Next
                        Return dict
                    End If
                End Using
            End Using
        Catch ex As Exception When _dbHelper.IsPermissionDenied(ex)
            ' Fault-tolerant: permission denied on this FK target - skip it
            Console.[Error].WriteLine($"Warning: SELECT permission denied on '{tableName}' - FK row skipped.")
        Catch ex As Exception
            Console.[Error].WriteLine($"Warning: Error fetching row from '{tableName}': {ex.Message}")
        End Try
        ' Not found, permission denied and any other error all return Nothing, so callers cannot
        ' tell them apart; only the stderr warning differs.
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a foreign key that matches the given column name in the source column.
    ''' Comparison is case-insensitive.
    ''' </summary>
    Private Function FindFk(schema As TableSchema, columnName As String) As ForeignKeyInfo
        ' Only the first FK declared on a column is used, and it links through a single
        ' ReferencedColumn.
        Return schema.ForeignKeys.FirstOrDefault(Function(f) String.Equals(f.ColumnName, columnName, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Safely retrieves a value from a dictionary row, returning Nothing if the key is missing.
    ''' </summary>
    Private Shared Function GetValue(row As Dictionary(Of String, Object), key As String) As Object
        If row Is Nothing Then
            Return Nothing
        End If
        Dim v As Object = Nothing
        ' TryGetValue leaves v as Nothing when the key is missing. The row dictionaries ignore
        ' case, so schema column names need not match the reader's casing.
        row.TryGetValue(key, v)
        Return v
    End Function

    ''' <summary>
    ''' Converts any value to a CSV-compatible string. Handles Nothing and quotes values containing comma, quote, or newline.
    ''' </summary>
    Private Shared Function CsvEscape(value As Object) As String
        Dim s = If(value Is Nothing, "", value.ToString())
        ' Example: a,"b becomes "a,""b". Nothing and an empty string both become an empty field.
        If s.Contains(",") OrElse s.Contains("""") OrElse s.Contains(vbCr) OrElse s.Contains(vbLf) Then
            Return $"""{s.Replace("""", """""")}"""
        End If
        Return s
    End Function

    ''' <summary>
    ''' Executes a custom SQL query and returns the result as a DataTable.
    ''' </summary>
    ''' <param name="query">The SQL query to execute</param>
    ''' <returns>DataTable containing the results</returns>
    ''' <remarks>
    ''' Security Note: This method does not perform SQL injection safeguards.
    ''' Use parameterized queries with the parameters dictionary to safely pass values.
    ''' </remarks>
    Public Function ExecuteQuery(query As String, Optional parameters As Dictionary(Of String, Object) = Nothing) As DataTable
        ' An empty string is rejected the same way as Nothing.
        If String.IsNullOrEmpty(query) Then
            Throw New ArgumentNullException(NameOf(query))
        End If

        Dim resultTable As New DataTable()

        Try
            Using cmd As DbCommand = _conn.CreateCommand()
                cmd.CommandText = query

                ' Add parameters if provided
                If parameters IsNot Nothing Then
                    For Each param In parameters
                        _dbHelper.AddCommandParameter(cmd, param.Key, param.Value)
                    Next
                End If

                Using adapter As DbDataAdapter = _dbHelper.CreateDataAdapter(cmd)
                    adapter.Fill(resultTable)
                End Using
            End Using

            Return resultTable

        Catch ex As Exception
            Throw New Exception($"Error executing query: {ex.Message}", ex)
        End Try
    End Function

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposed Then
            If disposing AndAlso _conn IsNot Nothing Then
                Try
                    If _conn.State <> ConnectionState.Closed Then
                        _conn.Close()
                    End If
                    _conn.Dispose()
                Catch
                    ' Suppress errors during disposal
                End Try
            End If

            ' This is set even when closing failed, so repeated calls do nothing.
            _disposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This stops a finalizer from running for derived types that add one.
        GC.SuppressFinalize(Me)
    End Sub
End Class
