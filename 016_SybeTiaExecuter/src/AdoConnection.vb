' Adapts an ADO COM connection to the System.Data.Common base classes, so callers can use
' DbCommand, DbParameter and DbDataReader against it. A command builds a new ADO Command for each
' execution. It copies its parameters into that command in collection order and rewrites each
' @name in the SQL to a positional ? placeholder. It then either returns ADO's affected-row count
' or passes the resulting Recordset to a reader. The reader walks that recordset forward only and
' releases the COM object when it is closed or disposed. The connection must already be open, and
' the parameter collection's order must match the order of the placeholders in the SQL.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common

''' <summary>
''' ADO-based DbCommand implementation for legacy applications
''' </summary>
Friend Class AdoComDbCommand
    Inherits DbCommand

    ''' <summary>
    ''' Typed as the concrete connection so ExecuteInternal can read InnerConnection and State. The
    ''' DbConnection setter casts to this type, so assigning any other DbConnection subtype throws
    ''' InvalidCastException.
    ''' </summary>
    Private _connection As AdoComDbConnection
    Private _commandText As String
    ''' <summary>
    ''' Copied into the ADO command's CommandTimeout on every execution, so a change takes effect on
    ''' the next Execute call.
    ''' </summary>
    Private _commandTimeout As Integer = 30
    Private _commandType As CommandType = CommandType.Text
    ''' <summary>
    ''' Created once and kept for the command's lifetime. Callers add to it through the base
    ''' Parameters property, and ExecuteInternal reads it on every execution.
    ''' </summary>
    Private ReadOnly _parameters As New AdoComDbParameterCollection()
    Private _DesignTimeVisible As Boolean
    Private _UpdatedRowSource As UpdateRowSource
    Private _DbTransaction As DbTransaction

    Public Sub New(connection As AdoComDbConnection)
        _connection = connection
    End Sub


    Public Overrides Property CommandText As String
        Get
            Return _commandText
        End Get
        Set(value As String)
            _commandText = value
        End Set
    End Property

    Public Overrides Property CommandTimeout As Integer
        Get
            Return _commandTimeout
        End Get
        Set(value As Integer)
            _commandTimeout = value
        End Set
    End Property

    Public Overrides Property CommandType As CommandType
        Get
            Return _commandType
        End Get
        Set(value As CommandType)
            _commandType = value
        End Set
    End Property

    Public Overrides Property DesignTimeVisible As Boolean
        Get
            Return _DesignTimeVisible
        End Get
        Set(value As Boolean)
            _DesignTimeVisible = value
        End Set
    End Property

    Public Overrides Property UpdatedRowSource As UpdateRowSource
        Get
            Return _UpdatedRowSource
        End Get
        Set(value As UpdateRowSource)
            _UpdatedRowSource = value
        End Set
    End Property

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return _connection
        End Get
        Set(value As DbConnection)
            _connection = DirectCast(value, AdoComDbConnection)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return _parameters
        End Get
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return _DbTransaction
        End Get
        Set(value As DbTransaction)
            _DbTransaction = value
        End Set
    End Property

    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Function ExecuteNonQuery() As Integer
        ' ADO writes the affected-row count into a by-reference Object, which is converted here.
        ' For example, an UPDATE touching 3 rows returns 3.
        Return Convert.ToInt32(ExecuteInternal(False))
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the reader has no rows. The
    ''' reader, and with it the Recordset, is closed by the Using block before the value is
    ''' returned.
    ''' </summary>
    Public Overrides Function ExecuteScalar() As Object
        Using reader = ExecuteDbDataReader(CommandBehavior.SingleRow)
            If reader.Read() Then
                Return reader.GetValue(0)
            End If
        End Using
        Return Nothing
    End Function

    Public Overrides Sub Prepare()
    End Sub

    ''' <summary>
    ''' Parameters created through DbCommand.CreateParameter are of the type ExecuteInternal expects
    ''' when it enumerates the collection.
    ''' </summary>
    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New AdoComDbParameter()
    End Function

    ''' <summary>
    ''' The behavior argument is not consulted. The reader takes ownership of the Recordset and
    ''' releases it in Close.
    ''' </summary>
    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        Dim resultObj = ExecuteInternal(True)
        Dim recordset = DirectCast(resultObj, Interop.ADODB.Recordset)

        Return New AdoComDbDataReader(recordset)
    End Function

    Private Function ExecuteInternal(expectReader As Boolean) As Object
        ' The command never opens the connection itself. A closed, connecting or missing
        ' connection fails here, before any ADO object is created.
        If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then
            Throw New InvalidOperationException("Connection must be open before executing a command.")
        End If

        ' A fresh ADO Command is built for each call, so parameters and text from an earlier
        ' execution never carry over.
        Dim adoCommand As New Interop.ADODB.Command()
        adoCommand.ActiveConnection = _connection.InnerConnection
        adoCommand.CommandTimeout = _commandTimeout
        adoCommand.CommandType = Interop.ADODB.CommandTypeEnum.adCmdText ' Treat as text, we'll use ? placeholders

        ' Replace named parameters with ? placeholders
        Dim commandTextProcessed = _commandText

        ' The loop variable is typed as AdoComDbParameter, so a parameter of any other DbParameter
        ' subtype in the collection throws InvalidCastException here. ADO binds the appended
        ' parameters by position, so the collection order must match the order of the ?
        ' placeholders in the final text.
        For Each param As AdoComDbParameter In _parameters
            Dim paramName = param.ParameterName

            ' Replace named parameter with ? placeholder
            If Not String.IsNullOrEmpty(paramName) AndAlso paramName.StartsWith("@") Then
                ' The trailing \b keeps a shorter name from matching inside a longer one. For
                ' example, @id does not match inside @idx, because "x" continues the word. Every
                ' occurrence of the name is replaced, and matching ignores case. Names without a
                ' leading @ are left in the text, but their parameters are still appended.
                commandTextProcessed = System.Text.RegularExpressions.Regex.Replace(commandTextProcessed, System.Text.RegularExpressions.Regex.Escape(paramName) & "\b", "?", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            End If

            ' Create ADO parameter
            Dim paramValue = If(param.Value IsNot Nothing AndAlso param.Value IsNot DBNull.Value, param.Value, Nothing)
            ' A DbType left at its default, with a non-string value and no Size, is switched to
            ' Object so the type is inferred from the value. For example, Value = 42 with DbType
            ' never set becomes Object and then adInteger. Value = "abc" keeps AnsiString and
            ' becomes adVarWChar.
            Dim adoParamType = MapDbTypeToAdoType(If(param.DbType = DbType.AnsiString AndAlso Not TypeOf paramValue Is String AndAlso param.Size <= 0, DbType.Object, param.DbType), paramValue)
            ' An explicit positive Size wins. Otherwise a string uses its length, with a floor of
            ' 1, and every other value gets -1. For example, "abc" gives 3, "" gives 1 and 42
            ' gives -1.
            Dim paramSize = If(param.Size > 0, param.Size, If(TypeOf paramValue Is String, Math.Max(CType(paramValue, String).Length, 1), -1))

            ' The name is empty because binding is positional. The Direction is always input
            ' whatever the parameter's Direction property holds, so no output values come back to
            ' the DbParameter.
            Dim adoParam = adoCommand.CreateParameter("",
                                                       adoParamType,
                                                       Interop.ADODB.ParameterDirectionEnum.adParamInput,
                                                       paramSize,
                                                       paramValue)
            adoCommand.Parameters.Append(adoParam)
        Next

        adoCommand.CommandText = commandTextProcessed
        Dim recordsAffected As Object = 0
        ' ADO writes the affected-row count into recordsAffected; it is returned when no
        ' reader is expected.
        Dim result = adoCommand.Execute(recordsAffected,, -1)

        ' For a non-query, any Recordset ADO returned is closed and its COM reference released
        ' here, because no caller will receive it.
        If Not expectReader Then
            Dim recordset = TryCast(result, Interop.ADODB.Recordset)

            If recordset IsNot Nothing Then
                Try
                    ' State is a bit field, so the open flag is tested with And rather than
                    ' equality.
                    If (recordset.State And CInt(Interop.ADODB.ObjectStateEnum.adStateOpen)) <> 0 Then
                        recordset.Close()
                    End If
                Finally
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(recordset)
                End Try
            End If

            Return recordsAffected
        End If

        ' Returns the raw Recordset, and ExecuteDbDataReader casts it to Recordset.
        Return result
    End Function


    Private Shared Function MapDbTypeToAdoType(dbType As DbType, value As Object) As Interop.ADODB.DataTypeEnum
        ' A DbType that was never set stays 0, which is DbType.AnsiString; the caller passes
        ' DbType.Object for it when the value is not a string and no Size is set. The
        ' value-based inference below is reached only for types not listed here, such as
        ' DbType.Object.
        Select Case dbType
            ' All four string kinds map to the wide variable-length ADO type, including the ANSI
            ' and fixed-length ones.
            Case DbType.String, DbType.AnsiString, DbType.StringFixedLength, DbType.AnsiStringFixedLength
                Return Interop.ADODB.DataTypeEnum.adVarWChar
            Case DbType.Int16
                Return Interop.ADODB.DataTypeEnum.adSmallInt
            Case DbType.Int32
                Return Interop.ADODB.DataTypeEnum.adInteger
            Case DbType.Int64
                Return Interop.ADODB.DataTypeEnum.adBigInt
            Case DbType.Byte
                Return Interop.ADODB.DataTypeEnum.adUnsignedTinyInt
            Case DbType.Boolean
                Return Interop.ADODB.DataTypeEnum.adBoolean
            ' Only these three date kinds are listed. A DbType.DateTimeOffset value falls into the
            ' inference branch, and since a DateTimeOffset is not a DateTime there, it ends at
            ' adVariant.
            Case DbType.DateTime, DbType.Date, DbType.DateTime2
                Return Interop.ADODB.DataTypeEnum.adDBTimeStamp
            Case DbType.Decimal, DbType.Currency, DbType.VarNumeric
                Return Interop.ADODB.DataTypeEnum.adNumeric
            Case DbType.Double
                Return Interop.ADODB.DataTypeEnum.adDouble
            Case DbType.Single
                Return Interop.ADODB.DataTypeEnum.adSingle
            Case DbType.Guid
                Return Interop.ADODB.DataTypeEnum.adGuid
            Case DbType.Binary
                Return Interop.ADODB.DataTypeEnum.adVarBinary
            Case Else
                ' Try to infer from value type
                If TypeOf value Is String Then Return Interop.ADODB.DataTypeEnum.adVarWChar
                If TypeOf value Is Integer Then Return Interop.ADODB.DataTypeEnum.adInteger
                If TypeOf value Is Long Then Return Interop.ADODB.DataTypeEnum.adBigInt
                If TypeOf value Is Short Then Return Interop.ADODB.DataTypeEnum.adSmallInt
                If TypeOf value Is Boolean Then Return Interop.ADODB.DataTypeEnum.adBoolean
                If TypeOf value Is DateTime OrElse TypeOf value Is Date Then Return Interop.ADODB.DataTypeEnum.adDBTimeStamp
                If TypeOf value Is Decimal Then Return Interop.ADODB.DataTypeEnum.adNumeric
                If TypeOf value Is Double Then Return Interop.ADODB.DataTypeEnum.adDouble
                If TypeOf value Is Single Then Return Interop.ADODB.DataTypeEnum.adSingle
                If TypeOf value Is Guid Then Return Interop.ADODB.DataTypeEnum.adGuid
                If TypeOf value Is Byte() Then Return Interop.ADODB.DataTypeEnum.adVarBinary
                ' Reached for a Nothing value, which includes a parameter whose value was Nothing
                ' or DBNull, and for any unlisted value type.
                Return Interop.ADODB.DataTypeEnum.adVariant
        End Select
    End Function

End Class

''' <summary>
''' ADO NET DbParameter for Legacy
''' </summary>
Friend Class AdoComDbParameter
    Inherits DbParameter

    ''' <summary>
    ''' Defaults to the zero value of DbType. ResetDbType does nothing, so once assigned, the DbType
    ''' stays until it is set again.
    ''' </summary>
    Private _DbType As DbType
    Private _Direction As ParameterDirection = ParameterDirection.Input
    Private _IsNullable As Boolean
    Private _ParameterName As String
    Private _SourceColumn As String
    ''' <summary>
    ''' Holds the raw value, including DBNull. The null mapping happens in ExecuteInternal, not
    ''' here.
    ''' </summary>
    Private _Value As Object
    Private _SourceColumnNullMapping As Boolean
    ''' <summary>
    ''' Zero or less means no size was given, and ExecuteInternal then derives the size from the
    ''' value.
    ''' </summary>
    Private _Size As Integer

    Public Overrides Property DbType As DbType
        Get
            Return _DbType
        End Get
        Set(value As DbType)
            _DbType = value
        End Set
    End Property

    Public Overrides Property Direction As ParameterDirection
        Get
            Return _Direction
        End Get
        Set(value As ParameterDirection)
            _Direction = value
        End Set
    End Property

    Public Overrides Property IsNullable As Boolean
        Get
            Return _IsNullable
        End Get
        Set(value As Boolean)
            _IsNullable = value
        End Set
    End Property

    Public Overrides Property ParameterName As String
        Get
            Return _ParameterName
        End Get
        Set(value As String)
            _ParameterName = value
        End Set
    End Property

    Public Overrides Property SourceColumn As String
        Get
            Return _SourceColumn
        End Get
        Set(value As String)
            _SourceColumn = value
        End Set
    End Property

    Public Overrides Property Value As Object
        Get
            Return _Value
        End Get
        Set(value As Object)
            _Value = value
        End Set
    End Property

    Public Overrides Property SourceColumnNullMapping As Boolean
        Get
            Return _SourceColumnNullMapping
        End Get
        Set(value As Boolean)
            _SourceColumnNullMapping = value
        End Set
    End Property

    Public Overrides Property Size As Integer
        Get
            Return _Size
        End Get
        Set(value As Integer)
            _Size = value
        End Set
    End Property


    Public Overrides Sub ResetDbType()
    End Sub

End Class


''' <summary>
''' ADO-based DbParameterCollection for legacy use
''' </summary>
Friend Class AdoComDbParameterCollection
    Inherits DbParameterCollection

    ''' <summary>
    ''' Keeps insertion order, which is the order in which parameters are appended to the ADO
    ''' command.
    ''' </summary>
    Private ReadOnly _items As New List(Of DbParameter)()

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _items.Count
        End Get
    End Property

    Public Overrides ReadOnly Property IsFixedSize As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsSynchronized As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot As Object
        Get
            Return Me
        End Get
    End Property

    Public Overrides Function Add(value As Object) As Integer
        ' The DirectCast throws InvalidCastException for a non-DbParameter. The returned index is
        ' the new item's position at the end of the list.
        _items.Add(DirectCast(value, DbParameter))
        Return _items.Count - 1
    End Function

    Public Overrides Sub AddRange(values As [Array])
        ' Each element goes through Add, so one bad element throws after the earlier ones have
        ' already been added.
        For Each objectValue As Object In values
            Add(objectValue)
        Next
    End Sub

    Public Overrides Sub Clear()
        _items.Clear()
    End Sub

    Public Overrides Function Contains(value As Object) As Boolean
        Return _items.Contains(DirectCast(value, DbParameter))
    End Function

    Public Overrides Function Contains(parameterName As String) As Boolean
        ' Name matching ignores case, in line with IndexOf and the case-insensitive placeholder
        ' rewrite.
        Return _items.Any(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overrides Sub CopyTo(array As [Array], index As Integer)
        CType(_items, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return DirectCast(_items.GetEnumerator(), IEnumerator)
    End Function

    Public Overrides Function IndexOf(value As Object) As Integer
        Return _items.IndexOf(DirectCast(value, DbParameter))
    End Function

    ''' <summary>
    ''' A linear scan that returns the first match, so when two parameters share a name, lookups by
    ''' name only see the earlier one.
    ''' </summary>
    Public Overrides Function IndexOf(parameterName As String) As Integer
        For i = 0 To _items.Count - 1
            If String.Equals(_items(i).ParameterName, parameterName, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Overrides Sub Insert(index As Integer, value As Object)
        _items.Insert(index, DirectCast(value, DbParameter))
    End Sub

    Public Overrides Sub Remove(value As Object)
        _items.Remove(DirectCast(value, DbParameter))
    End Sub

    Public Overrides Sub RemoveAt(index As Integer)
        _items.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(parameterName As String)
        Dim index = IndexOf(parameterName)
        ' Removing an absent name does nothing and raises no error.
        If index >= 0 Then _items.RemoveAt(index)
    End Sub

    Protected Overrides Function GetParameter(index As Integer) As DbParameter
        Return _items(index)
    End Function

    Protected Overrides Function GetParameter(parameterName As String) As DbParameter
        Dim index = IndexOf(parameterName)
        ' The by-name indexer throws when the name is absent, unlike RemoveAt(name), which ignores
        ' it.
        If index < 0 Then Throw New IndexOutOfRangeException($"Parameter '{parameterName}' was not found.")
        Return _items(index)
    End Function

    Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
        _items(index) = value
    End Sub

    ''' <summary>
    ''' Replaces the first parameter with this name in place, keeping its position. When no
    ''' parameter has the name, the new one is appended at the end.
    ''' </summary>
    Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
        Dim index = IndexOf(parameterName)
        If index >= 0 Then
            _items(index) = value
        Else
            _items.Add(value)
        End If
    End Sub
End Class

''' <summary>
''' ADO-based DbDataAdapter implementation for legacy applications
''' </summary>
Friend Class AdoComDbDataAdapter
    Inherits DbDataAdapter


    ''' <summary>
    ''' Constructor with SelectCommand
    ''' </summary>
    ''' <param name="selectCommand">Select command</param>
    Public Sub New(selectCommand As DbCommand)
        ' Only the select command is stored. Fill from DbDataAdapter runs it through
        ' ExecuteReader, which reaches ExecuteDbDataReader on the command.
        Me.SelectCommand = selectCommand
    End Sub

End Class

''' <summary>
''' ADO-based DbDataReader implementation for legacy applications
''' </summary>
Friend Class AdoComDbDataReader
    Inherits DbDataReader

    ''' <summary>
    ''' Owned by this reader from construction. Close releases it and sets the field to Nothing.
    ''' </summary>
    Private _recordset As Interop.ADODB.Recordset
    Private _closed As Boolean = False
    ''' <summary>
    ''' An ADO recordset opens already positioned on its first row, if it has one, so the first Read
    ''' must not move the cursor.
    ''' </summary>
    Private _beforeFirstRead As Boolean = True


    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="recordset">ADO recordset</param>
    Public Sub New(recordset As Interop.ADODB.Recordset)
        _recordset = recordset

        ' A Nothing recordset makes the reader closed from the start, so every member guarded by
        ' EnsureOpen throws.
        If _recordset Is Nothing Then
            _closed = True
        End If
    End Sub

    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            EnsureOpen()
            Return _recordset.Fields.Count
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            EnsureOpen()
            ' An empty recordset has BOF and EOF both true, which gives False. Any row gives True,
            ' whatever the current position.
            Return Not _recordset.BOF OrElse Not _recordset.EOF
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return _closed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            ' Always -1 because the count ADO reports stays inside the command. Use
            ' ExecuteNonQuery when the count is needed.
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return 0
        End Get
    End Property


    Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
        Get
            Return GetValue(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(name As String) As Object
        Get
            Return GetValue(GetOrdinal(name))
        End Get
    End Property


    Public Overrides Function GetName(ordinal As Integer) As String
        EnsureOpen()
        Return _recordset.Fields(ordinal).Name
    End Function

    Public Overrides Function GetDataTypeName(ordinal As Integer) As String
        EnsureOpen()
        ' Returns the numeric ADO DataTypeEnum value as text, not a provider type name.
        Return Convert.ToString(CInt(_recordset.Fields(ordinal).Type))
    End Function

    Public Overrides Function GetFieldType(ordinal As Integer) As Type
        EnsureOpen()

        Select Case _recordset.Fields(ordinal).Type
            Case Interop.ADODB.DataTypeEnum.adEmpty
                Return GetType(Object)
            ' The signed tiny integer is widened to Short. Any ADO type not listed below falls to
            ' Object.
            Case Interop.ADODB.DataTypeEnum.adSmallInt, Interop.ADODB.DataTypeEnum.adTinyInt
                Return GetType(Short)
            Case Interop.ADODB.DataTypeEnum.adInteger
                Return GetType(Integer)
            Case Interop.ADODB.DataTypeEnum.adBigInt
                Return GetType(Long)
            Case Interop.ADODB.DataTypeEnum.adUnsignedTinyInt
                Return GetType(Byte)
            Case Interop.ADODB.DataTypeEnum.adUnsignedSmallInt
                Return GetType(UShort)
            Case Interop.ADODB.DataTypeEnum.adUnsignedInt
                Return GetType(UInteger)
            Case Interop.ADODB.DataTypeEnum.adUnsignedBigInt
                Return GetType(ULong)
            Case Interop.ADODB.DataTypeEnum.adSingle
                Return GetType(Single)
            Case Interop.ADODB.DataTypeEnum.adDouble
                Return GetType(Double)
            Case Interop.ADODB.DataTypeEnum.adCurrency, Interop.ADODB.DataTypeEnum.adDecimal, Interop.ADODB.DataTypeEnum.adNumeric
                Return GetType(Decimal)
            Case Interop.ADODB.DataTypeEnum.adBoolean
                Return GetType(Boolean)
            Case Interop.ADODB.DataTypeEnum.adDate, Interop.ADODB.DataTypeEnum.adDBDate, Interop.ADODB.DataTypeEnum.adDBTime, Interop.ADODB.DataTypeEnum.adDBTimeStamp
                Return GetType(DateTime)
            Case Interop.ADODB.DataTypeEnum.adGuid
                Return GetType(Guid)
            Case Interop.ADODB.DataTypeEnum.adBinary, Interop.ADODB.DataTypeEnum.adVarBinary, Interop.ADODB.DataTypeEnum.adLongVarBinary
                Return GetType(Byte())
            Case Interop.ADODB.DataTypeEnum.adBSTR, Interop.ADODB.DataTypeEnum.adChar, Interop.ADODB.DataTypeEnum.adWChar, Interop.ADODB.DataTypeEnum.adVarChar, Interop.ADODB.DataTypeEnum.adVarWChar, Interop.ADODB.DataTypeEnum.adLongVarChar, Interop.ADODB.DataTypeEnum.adLongVarWChar
                Return GetType(String)
            Case Else
                Return GetType(Object)
        End Select
    End Function

    Public Overrides Function GetValue(ordinal As Integer) As Object
        EnsureOpen()
        Dim value = _recordset.Fields(ordinal).Value
        ' A Nothing value from the field is reported as DBNull, the convention DbDataReader
        ' callers expect for SQL NULL.
        If value IsNot Nothing Then Return value
        Return DBNull.Value
    End Function

    Public Overrides Function GetValues(values() As Object) As Integer
        ' Copies no more than the smaller of the array length and the field count. For example, a
        ' 5-slot array over 3 columns fills 3 slots and returns 3.
        Dim count = Math.Min(values.Length, FieldCount)
        For i = 0 To count - 1
            values(i) = GetValue(i)
        Next
        Return count
    End Function

    Public Overrides Function GetOrdinal(name As String) As Integer
        ' A case-insensitive linear scan over the field names, each read through COM. It is
        ' repeated on every by-name access, since nothing is cached.
        For i = 0 To FieldCount - 1
            If String.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Throw New IndexOutOfRangeException($"Column '{name}' was not found.")
    End Function


    Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
        Return Convert.ToBoolean(GetValue(ordinal))
    End Function

    Public Overrides Function GetByte(ordinal As Integer) As Byte
        Return Convert.ToByte(GetValue(ordinal))
    End Function

    Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
        ' A NULL column arrives as DBNull, and this cast then throws InvalidCastException.
        Dim bytes = CType(GetValue(ordinal), Byte())
        ' An offset past the end yields 0 available bytes. For example, with 10 bytes, offset 4
        ' and length 100, 6 bytes are copied and 6 is returned. With a Nothing buffer, the same
        ' count is returned and nothing is copied.
        Dim available = Math.Max(0, bytes.Length - CInt(dataOffset))
        Dim toCopy = Math.Min(length, available)

        If buffer IsNot Nothing AndAlso toCopy > 0 Then
            Array.Copy(bytes, dataOffset, buffer, bufferOffset, toCopy)
        End If

        Return toCopy
    End Function

    Public Overrides Function GetChar(ordinal As Integer) As Char
        Return Convert.ToChar(GetValue(ordinal))
    End Function

    Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
        ' Convert.ToString turns DBNull into an empty string, so a NULL column copies nothing and
        ' returns 0.
        Dim chars = Convert.ToString(GetValue(ordinal)).ToCharArray()
        Dim available = Math.Max(0, chars.Length - CInt(dataOffset))
        Dim toCopy = Math.Min(length, available)

        If buffer IsNot Nothing AndAlso toCopy > 0 Then
            Array.Copy(chars, dataOffset, buffer, bufferOffset, toCopy)
        End If

        Return toCopy
    End Function

    Public Overrides Function GetGuid(ordinal As Integer) As Guid
        Dim value = GetValue(ordinal)
        If TypeOf value Is Guid Then Return CType(value, Guid)
        ' A non-Guid value is parsed from its text form, so a string column holding a GUID also
        ' works. Text that is not a valid GUID throws FormatException.
        Return Guid.Parse(Convert.ToString(value))
    End Function

    Public Overrides Function GetInt16(ordinal As Integer) As Short
        ' Convert methods throw InvalidCastException on DBNull, so check IsDBNull first for
        ' nullable columns. This applies to every typed getter here except GetString.
        Return Convert.ToInt16(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt32(ordinal As Integer) As Integer
        Return Convert.ToInt32(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt64(ordinal As Integer) As Long
        Return Convert.ToInt64(GetValue(ordinal))
    End Function

    Public Overrides Function GetDateTime(ordinal As Integer) As DateTime
        Return Convert.ToDateTime(GetValue(ordinal))
    End Function

    Public Overrides Function GetString(ordinal As Integer) As String
        ' A NULL column returns an empty string, not Nothing.
        Return Convert.ToString(GetValue(ordinal))
    End Function

    Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
        Return Convert.ToDecimal(GetValue(ordinal))
    End Function

    Public Overrides Function GetDouble(ordinal As Integer) As Double
        Return Convert.ToDouble(GetValue(ordinal))
    End Function

    Public Overrides Function GetFloat(ordinal As Integer) As Single
        Return Convert.ToSingle(GetValue(ordinal))
    End Function

    Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
        Dim value = GetValue(ordinal)
        Return value Is Nothing OrElse value Is DBNull.Value
    End Function

    Public Overrides Function Read() As Boolean
        EnsureOpen()
        ' The first call only reports whether a current row exists, and each later call advances.
        ' With 2 rows, the calls return True, True, then False once MoveNext reaches EOF.
        If _beforeFirstRead Then
            _beforeFirstRead = False
            Return Not _recordset.EOF
        Else
            _recordset.MoveNext()
            Return Not _recordset.EOF
        End If
    End Function

    Public Overrides Function NextResult() As Boolean
        ' Only the first result set is exposed, and no further recordsets are requested from ADO.
        Return False
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        ' Reads every remaining row eagerly into object arrays, so the reader is at EOF once this
        ' method returns.
        Dim items As New List(Of Object())

        While Read()
            ' The VB bound is the upper index, so FieldCount - 1 sizes the array to exactly one
            ' slot per column.
            Dim values(FieldCount - 1) As Object
            GetValues(values)
            items.Add(values)
        End While

        Return items.GetEnumerator()
    End Function

    Public Overrides Sub Close()
        ' The _closed flag makes Close idempotent, so a second call, or Dispose after Close, does
        ' nothing.
        If Not _closed Then
            Try
                If _recordset IsNot Nothing AndAlso (_recordset.State And CInt(Interop.ADODB.ObjectStateEnum.adStateOpen)) <> 0 Then
                    ' If this ADO Close throws, the Finally block still releases the COM object
                    ' and marks the reader closed before the exception propagates.
                    _recordset.Close()
                End If
            Finally
                If _recordset IsNot Nothing Then
                    Try
                        ' Errors from the release are swallowed so that the reader is still marked
                        ' closed.
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(_recordset)
                    Catch
                    End Try
                    _recordset = Nothing
                End If
                _closed = True
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Guards every member that touches the recordset, because Close sets the field to Nothing.
    ''' </summary>
    Private Sub EnsureOpen()
        If _closed Then
            Throw New InvalidOperationException("DataReader is closed.")
        End If
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' COM cleanup runs only on an explicit Dispose, not on the finalizer path, where the
        ' recordset is never touched.
        If disposing Then
            Close()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
