' Turns connection settings into a provider-specific connection string and opens database access
' for SQL Server or MySQL. ConnectionModel holds the settings, raises change notifications, and
' renders them through ToString. DbHelper takes that server type and string and hands out
' connections, adapters, parameters, quoted identifiers and row-limited queries. On the SQL Server
' path it first checks for Windows, ADODB and an OLE DB provider, then rewrites the string into
' OLE DB form. AdoComDbConnection then wraps an ADODB COM connection as a DbConnection. MySQL goes
' straight to MySqlConnector.
Imports System.Runtime.InteropServices
Imports System.Text
Imports IPFDBFunctions
Imports MySqlConnector

''' <summary>
''' Bindable holder for connection settings. Each setter stores the value and raises PropertyChanged
''' only when the value really differs, so bound views are not refreshed by repeated identical
''' assignments.
''' </summary>
Public Class ConnectionModel
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _serverType As IPFDBFunctions.IPFDBType_e
    Public Property ServerType As IPFDBFunctions.IPFDBType_e
        Get
            Return _serverType
        End Get
        Set(value As IPFDBFunctions.IPFDBType_e)
            If _serverType <> value Then
                _serverType = value
                OnPropertyChanged("ServerType")
            End If
        End Set
    End Property

    Private _server As String
    Public Property Server As String
        Get
            Return _server
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' neither stores the new value nor raises the event; the same holds for the other
            ' string properties.
            If _server <> value Then
                _server = value
                OnPropertyChanged("Server")
            End If
        End Set
    End Property

    Private _port As Integer?
    ''' <summary>
    ''' Port is optional. If not provided, the default database port will be used.
    ''' </summary>
    Public Property Port As Integer?
        Get
            Return _port
        End Get
        Set(value As Integer?)
            ' Nullable.Equals compares HasValue as well as the value, so going from Nothing to
            ' 3306, or from 3306 back to Nothing, counts as a change.
            If Not Nullable.Equals(_port, value) Then
                _port = value
                OnPropertyChanged("Port")
            End If
        End Set
    End Property

    Private _database As String
    Public Property Database As String
        Get
            Return _database
        End Get
        Set(value As String)
            If _database <> value Then
                _database = value
                OnPropertyChanged("Database")
            End If
        End Set
    End Property

    Private _userId As String
    Public Property UserId As String
        Get
            Return _userId
        End Get
        Set(value As String)
            If _userId <> value Then
                _userId = value
                OnPropertyChanged("UserId")
            End If
        End Set
    End Property

    Private _password As String
    Public Property Password As String
        Get
            Return _password
        End Get
        Set(value As String)
            If _password <> value Then
                _password = value
                OnPropertyChanged("Password")
            End If
        End Set
    End Property

    Private _integratedSecurity As Boolean
    Public Property IntegratedSecurity As Boolean
        Get
            Return _integratedSecurity
        End Get
        Set(value As Boolean)
            If _integratedSecurity <> value Then
                _integratedSecurity = value
                OnPropertyChanged("IntegratedSecurity")
            End If
        End Set
    End Property

    Private _trustServerCertificate As Boolean
    Public Property TrustServerCertificate As Boolean
        Get
            Return _trustServerCertificate
        End Get
        Set(value As Boolean)
            If _trustServerCertificate <> value Then
                _trustServerCertificate = value
                OnPropertyChanged("TrustServerCertificate")
            End If
        End Set
    End Property

    Private _sslMode As IPFDBFunctions.IPFDBSSLMode_e
    Public Property SslMode As IPFDBFunctions.IPFDBSSLMode_e
        Get
            Return _sslMode
        End Get
        Set(value As IPFDBFunctions.IPFDBSSLMode_e)
            If _sslMode <> value Then
                _sslMode = value
                OnPropertyChanged("SslMode")
            End If
        End Set
    End Property

    Private _overrideString As String
    Public Property OverrideString As String
        Get
            Return _overrideString
        End Get
        Set(value As String)
            If _overrideString <> value Then
                _overrideString = value
                OnPropertyChanged("OverrideString")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Invokes the PropertyChanged event to notify subscribers that a property has been updated.
    ''' </summary>
    ''' <param name="propertyName">The name of the property that changed, used to notify event subscribers.</param>
    Protected Sub OnPropertyChanged(propertyName As String)
        ' Subscribers receive the property name exactly as passed, so these literals must match
        ' the property names for bindings to refresh.
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Returns a database-specific connection string built from the current properties.
    ''' </summary>
    ''' <returns>A formatted connection string for the selected server type.</returns>
    Public Overrides Function ToString() As String
        ' A non-blank OverrideString wins over every other setting and is returned verbatim, with
        ' no check that it suits ServerType.
        If Not String.IsNullOrWhiteSpace(OverrideString) Then Return OverrideString

        ' Any server type without a builder throws rather than returning an empty string, so
        ' callers learn at once that the selection is unusable.
        Select Case ServerType
            Case IPFDBType_e.SqlServer
                Return BuildSqlServer()

            Case IPFDBType_e.MySQL
                Return BuildMySQL()

            Case Else
                Throw New NotSupportedException($"ServerType '{ServerType}' is not supported.")

        End Select
    End Function

    Private Function BuildSqlServer() As String
        Dim sb As New StringBuilder()
        ' SQL Server takes the port inside the server value after a comma, e.g. Server "db01" with
        ' Port 1433 gives "Server=db01,1433;", while no port gives "Server=db01;".
        Dim serverValue As String = If(Port.HasValue, $"{Server},{Port.Value}", Server)

        sb.Append($"Server={serverValue};")
        sb.Append($"Database={Database};")

        If IntegratedSecurity Then
            sb.Append("Integrated Security=True;")
        Else
            ' AppendKeyValuePair quotes or escapes the value when it contains delimiters such as
            ' ';' or quote characters, so a password holding a semicolon stays one value; the
            ' separator is appended by hand afterwards.
            Data.Common.DbConnectionStringBuilder.AppendKeyValuePair(sb, "User Id", UserId)
            sb.Append(";")
            Data.Common.DbConnectionStringBuilder.AppendKeyValuePair(sb, "Password", Password)
            sb.Append(";")
        End If

        ' The Boolean interpolates as "True" or "False", which DbHelper's ParseConnectionBoolean
        ' accepts through Boolean.TryParse.
        sb.Append($"TrustServerCertificate={TrustServerCertificate};")

        Return sb.ToString()
    End Function

    Private Function BuildMySQL() As String
        Dim sb As New StringBuilder()

        sb.Append($"Server={Server};")
        ' MySQL takes the port as its own key and leaves it out when unset, e.g. Server "db01",
        ' Port 3306 gives "Server=db01;Port=3306;Database=...".
        If Port.HasValue Then
            sb.Append($"Port={Port.Value};")
        End If
        sb.Append($"Database={Database};")
        Data.Common.DbConnectionStringBuilder.AppendKeyValuePair(sb, "User", UserId)
        sb.Append(";")
        Data.Common.DbConnectionStringBuilder.AppendKeyValuePair(sb, "Password", Password)
        sb.Append(";")
        ' SslMode is written by its enum member name, so those names must match values the MySQL
        ' driver accepts. Integrated security and TrustServerCertificate play no part in this
        ' string.
        sb.Append($"SslMode={SslMode.ToString()};")

        Return sb.ToString()
    End Function

End Class

''' <summary>
''' Gives one place for every per-server difference in connecting and querying. ServerType and
''' ConnectionString are fixed at construction and every method branches on ServerType.
''' </summary>
Public Class DbHelper

    ''' <summary>
    ''' Gets the type of database server being used.
    ''' </summary>
    Public ReadOnly Property ServerType As IPFDBType_e
    ''' <summary>
    ''' Gets the connection string used to connect to the database.
    ''' </summary>
    Public ReadOnly Property ConnectionString As String

    ''' <summary>
    ''' Initializes the database helper with the specified server type and connection string.
    ''' </summary>
    ''' <param name="serverType">The type of database server to use.</param>
    ''' <param name="connectionString">The connection string for the database.</param>
    Public Sub New(serverType As IPFDBType_e, connectionString As String)
        Me.ServerType = serverType
        Me.ConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' Creates a new database connection based on the server type.
    ''' </summary>
    ''' <returns>A DbConnection instance for the configured server type.</returns>
    Public Function CreateConnection() As Common.DbConnection
        ' SQL Server goes through ADODB COM rather than a managed client. The dependency check
        ' runs on every call, so a missing component fails here, before any connection object
        ' exists.
        Select Case ServerType

            Case IPFDBType_e.SqlServer
                EnsureSqlServerAdodbDependencies()
                ' The stored string is rewritten into OLE DB form each time, while the property
                ' itself keeps the original text.
                Return New AdoComDbConnection(BuildSqlServerAdodbConnectionString(ConnectionString))

            Case IPFDBType_e.MySQL
                Return New MySqlConnection(ConnectionString)

            Case Else
                Throw New NotSupportedException($"ServerType '{ServerType}' is not supported.")

        End Select
    End Function

    ''' <summary>
    ''' Wraps an identifier in the appropriate quote characters for the database type.
    ''' </summary>
    ''' <param name="name">The identifier name to quote.</param>
    ''' <returns>The quoted identifier using brackets for SQL Server or backticks for MySQL.</returns>
    Public Function QuoteIdentifier(name As String) As String
        Select Case ServerType
            ' Closing quote characters are doubled so the name cannot end the quoting early, e.g.
            ' "a]b" gives "[a]]b]" and "a`b" gives "`a``b`"; Nothing becomes an empty quoted name.
            ' Unknown types return the name unquoted.
            Case IPFDBType_e.SqlServer : Return $"[{If(name, String.Empty).Replace("]", "]]")}]"
            Case IPFDBType_e.MySQL : Return $"`{If(name, String.Empty).Replace("`", "``")}`"
            Case Else : Return name
        End Select
    End Function

    ''' <summary>
    ''' Adds a row limit clause to a query using the syntax appropriate for the database type.
    ''' </summary>
    ''' <param name="baseQuery">The base SELECT query to limit.</param>
    ''' <param name="rowCount">The maximum number of rows to return.</param>
    ''' <returns>The query with TOP for SQL Server or LIMIT for MySQL.</returns>
    Public Function LimitQuery(baseQuery As String, rowCount As Integer) As String
        Select Case ServerType
            ' Relies on the query containing "SELECT " in upper case followed by one space;
            ' Replace is case-sensitive and acts on every occurrence. E.g. "SELECT * FROM t" with
            ' 10 gives "SELECT TOP 10 * FROM t", whereas MySQL gives "SELECT * FROM t LIMIT 10".
            Case IPFDBType_e.SqlServer : Return baseQuery.Replace("SELECT ", $"SELECT TOP {rowCount} ")
            Case IPFDBType_e.MySQL : Return $"{baseQuery} LIMIT {rowCount}"
            Case Else : Return baseQuery
        End Select
    End Function

    ''' <summary>
    ''' Checks whether an exception represents a database permission denied error.
    ''' </summary>
    ''' <param name="ex">The exception to examine.</param>
    ''' <returns>True if the exception represents a permission denied condition.</returns>
    Public Function IsPermissionDenied(ex As Exception) As Boolean
        ' A COM error is matched only on its message text; when the text does not match, control
        ' falls through to the inner-exception check below instead of returning False.
        If TypeOf ex Is Runtime.InteropServices.COMException Then
            If ex.Message.IndexOf("permission denied", StringComparison.OrdinalIgnoreCase) < 0 Then
                ' do not exit here
            Else
                Return True
            End If
        ElseIf TypeOf ex Is MySqlConnector.MySqlException Then
            Dim mySqlEx As MySqlConnector.MySqlException = CType(ex, MySqlConnector.MySqlException)
            ' SELECT command denied to user
            ' DELETE command denied to user 
            ' CREATE command denied to user 
            ' ALTER command denied to user 
            Return mySqlEx.Number = 1142 OrElse mySqlEx.Number = 1143
        End If

        ' Recursion walks the InnerException chain until some level matches or the chain ends, so
        ' a denial wrapped in outer exceptions is still found.
        If ex.InnerException IsNot Nothing Then
            Return IsPermissionDenied(ex.InnerException)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Creates a data adapter for the command, using the appropriate type for the database.
    ''' </summary>
    ''' <param name="command">The database command to wrap.</param>
    ''' <returns>A data adapter for the command's database type.</returns>
    Public Function CreateDataAdapter(command As Common.DbCommand) As Common.DbDataAdapter
        Select Case ServerType

            Case IPFDBType_e.SqlServer
                Return New AdoComDbDataAdapter(command)

            Case IPFDBType_e.MySQL
                Return New MySqlConnector.MySqlDataAdapter(CType(command, MySqlConnector.MySqlCommand))

            Case Else
                Throw New NotSupportedException($"ServerType '{ServerType}' is not supported.")
        End Select
    End Function

    ''' <summary>
    ''' Adds a parameter to a database command with the correct name format for the database type.
    ''' </summary>
    ''' <param name="command">The command to add the parameter to.</param>
    ''' <param name="parameterName">The base parameter name.</param>
    ''' <param name="value">The parameter value.</param>
    Public Sub AddCommandParameter(command As Common.DbCommand, parameterName As String, value As Object)
        Dim parameter As Common.DbParameter = command.CreateParameter()
        parameter.ParameterName = parameterName
        ' Nothing is sent as DBNull because ADO.NET parameters do not accept Nothing as a database
        ' null.
        parameter.Value = If(value, DBNull.Value)

        If value IsNot Nothing AndAlso value IsNot DBNull.Value Then
            ' DbType and Size are set only for real values; null parameters keep the provider's
            ' default type.
            parameter.DbType = InferDbType(value)

            If TypeOf value Is String Then
                Dim textValue As String = CType(value, String)
                ' Size follows the actual text length, with a floor of 1 so an empty string still
                ' gets a valid size, e.g. "" gives Size 1 and "abc" gives 3.
                parameter.Size = Math.Max(textValue.Length, 1)
            End If
        End If

        command.Parameters.Add(parameter)
    End Sub

    Private Shared Function InferDbType(value As Object) As DbType
        ' Select Case True takes the first branch whose test is true. Any type not listed, such as
        ' TimeSpan, falls to DbType.Object and leaves the choice to the provider.
        Select Case True
            Case TypeOf value Is String : Return DbType.String
            Case TypeOf value Is Integer : Return DbType.Int32
            Case TypeOf value Is Long : Return DbType.Int64
            Case TypeOf value Is Short : Return DbType.Int16
            Case TypeOf value Is Byte : Return DbType.Byte
            Case TypeOf value Is Boolean : Return DbType.Boolean
            Case TypeOf value Is Date OrElse TypeOf value Is DateTime : Return DbType.DateTime
            Case TypeOf value Is Decimal : Return DbType.Decimal
            Case TypeOf value Is Double : Return DbType.Double
            Case TypeOf value Is Single : Return DbType.Single
            Case TypeOf value Is Guid : Return DbType.Guid
            Case TypeOf value Is Byte() : Return DbType.Binary
        End Select

        Return DbType.[Object]
    End Function

    Private Sub EnsureSqlServerAdodbDependencies()
        ' Checks run cheapest first: OS platform, then the ADODB COM registration by ProgID, then
        ' the OLE DB provider registry keys. Each failure throws with its own message so the
        ' caller knows which component is missing.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Throw New PlatformNotSupportedException("SQL Server ADODB path is only supported on Windows.")
        End If

        If Type.GetTypeFromProgID("ADODB.Connection", False) Is Nothing Then
            Throw New InvalidOperationException("Microsoft ActiveX Data Objects (ADODB) 6.x was not found. Install the ADODB components and try again.")
        End If

        If Not IsSqlServerOleDbProviderInstalled() Then
            Throw New InvalidOperationException("No SQL Server OLE DB provider was found. Install Microsoft OLE DB Driver for SQL Server (MSOLEDBSQL).")
        End If
    End Sub

    Private Function IsSqlServerOleDbProviderInstalled() As Boolean
        ' Both the native and WOW6432Node registry views are tried, so a provider registered for
        ' only one bitness still counts. The first key that opens returns True.
        Dim registryKeys As New List(Of String) From {
            "SOFTWARE\Microsoft\MSOLEDBSQL",
            "SOFTWARE\WOW6432Node\Microsoft\MSOLEDBSQL",
            "SOFTWARE\Microsoft\SQLOLEDB",
            "SOFTWARE\WOW6432Node\Microsoft\SQLOLEDB"
        }

        For Each registryKey In registryKeys
            Using hkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(registryKey, False)
                If hkey IsNot Nothing Then
                    Return True
                End If
            End Using
        Next

        Return False
    End Function

    Private Function BuildSqlServerAdodbConnectionString(sourceConnectionString As String) As String
        ' Parsing through DbConnectionStringBuilder handles quoted values and gives
        ' case-insensitive key lookup; a malformed string throws ArgumentException here.
        Dim builder As New Data.Common.DbConnectionStringBuilder() With {
            .ConnectionString = sourceConnectionString
        }

        ' A string that already names a provider is assumed to be in OLE DB form and passes
        ' through unchanged.
        If builder.ContainsKey("Provider") Then
            Return sourceConnectionString
        End If

        Dim dataSource As String = ReadConnectionValue(builder, "Server", "Data Source")
        Dim initialCatalog As String = ReadConnectionValue(builder, "Database", "Initial Catalog")
        Dim userId As String = ReadConnectionValue(builder, "User Id", "UserID")
        Dim password As String = ReadConnectionValue(builder, "Password", "Pwd")
        ' Each setting accepts either of two synonym keys, with the first listed winning;
        ' unparseable or absent flags become Nothing, which later simply omits the setting.
        Dim integratedSecurity As Boolean? = ParseConnectionBoolean(ReadConnectionValue(builder, "Integrated Security", "Trusted_Connection"))
        Dim trustServerCertificate As Boolean? = ParseConnectionBoolean(ReadConnectionValue(builder, "TrustServerCertificate", "Trust Server Certificate"))

        Dim parts As New List(Of String) From {
            "Provider=MSOLEDBSQL"
        }

        If Not String.IsNullOrWhiteSpace(dataSource) Then
            parts.Add($"Data Source={dataSource}")
        End If

        If Not String.IsNullOrWhiteSpace(initialCatalog) Then
            parts.Add($"Initial Catalog={initialCatalog}")
        End If

        ' Integrated security, when true, replaces any user ID and password, which are then
        ' dropped even if present.
        If integratedSecurity.HasValue AndAlso integratedSecurity.Value Then
            parts.Add("Integrated Security=SSPI")
        Else
            If Not String.IsNullOrWhiteSpace(userId) Then
                parts.Add(FormatConnectionPair("User ID", userId))
            End If

            If Not String.IsNullOrWhiteSpace(password) Then
                parts.Add(FormatConnectionPair("Password", password))
            End If
        End If

        ' The trust flag is written only when the source named it. E.g.
        ' "Server=db;Database=x;Integrated Security=True;TrustServerCertificate=True" gives
        ' "Provider=MSOLEDBSQL;Data Source=db;Initial Catalog=x;Integrated Security=SSPI;Trust
        ' Server Certificate=True".
        If trustServerCertificate.HasValue Then
            parts.Add($"Trust Server Certificate={If(trustServerCertificate.Value, "True", "False")}")
        End If

        Return String.Join(";", parts)
    End Function

    Private Shared Function FormatConnectionPair(key As String, value As String) As String
        Dim sb As New StringBuilder()
        Data.Common.DbConnectionStringBuilder.AppendKeyValuePair(sb, key, value)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns the value of the first candidate key present, or Nothing when none are, which
    ''' callers treat as "not supplied".
    ''' </summary>
    Private Function ReadConnectionValue(builder As Data.Common.DbConnectionStringBuilder, ParamArray candidateKeys As String()) As String
        For Each key In candidateKeys
            If builder.ContainsKey(key) Then
                Return Convert.ToString(builder(key))
            End If
        Next

        Return Nothing
    End Function

    Private Function ParseConnectionBoolean(value As String) As Boolean?
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim normalized As String = value.Trim()
        Dim parsed As Boolean
        If Boolean.TryParse(normalized, parsed) Then
            Return parsed
        End If

        ' Covers the non-Boolean spellings seen in connection strings after trimming and
        ' upper-casing, e.g. " yes " fails TryParse, becomes "YES" and yields True; anything
        ' unrecognised yields Nothing, not False.
        Select Case normalized.ToUpperInvariant()
            Case "SSPI", "YES", "Y", "1", "TRUE" : Return True
            Case "NO", "N", "0", "FALSE" : Return False
            Case Else : Return Nothing
        End Select
    End Function

End Class

''' <summary>
''' Adapts an ADODB COM connection to the DbConnection API. The COM object exists only between Open
''' and Close; before Open and after Close, the properties that need it fall back to empty or Closed
''' values.
''' </summary>
Friend Class AdoComDbConnection
    Inherits Common.DbConnection

    Private _connectionString As String
    Private _adoConnection As Interop.ADODB.Connection

    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            _connectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            ' Before Open there is no COM object, and COM failures while reading are swallowed, so
            ' callers get an empty name rather than an exception.
            If _adoConnection Is Nothing Then
                Return String.Empty
            End If

            Try
                Return Convert.ToString(_adoConnection.DefaultDatabase)
            Catch
                Return String.Empty
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            ' Read from the stored string, not the live connection, so it works before Open; "Data
            ' Source" is checked before "Server".
            Dim builder As New Common.DbConnectionStringBuilder() With {
                .ConnectionString = _connectionString
            }

            If builder.ContainsKey("Data Source") Then
                Return Convert.ToString(builder("Data Source"))
            End If

            If builder.ContainsKey("Server") Then
                Return Convert.ToString(builder("Server"))
            End If

            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            If _adoConnection Is Nothing Then
                Return String.Empty
            End If

            Try
                Return Convert.ToString(_adoConnection.Version)
            Catch
                Return String.Empty
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property State As Data.ConnectionState
        Get
            If _adoConnection Is Nothing Then
                Return System.Data.ConnectionState.Closed
            End If

            ' Only bit 1 of the ADO state is tested; any other state, such as connecting or
            ' executing without that bit, reports Closed.
            Return If((_adoConnection.State And 1) = 1, System.Data.ConnectionState.Open, System.Data.ConnectionState.Closed)
        End Get
    End Property

    Friend ReadOnly Property InnerConnection As Interop.ADODB.Connection
        Get
            Return _adoConnection
        End Get
    End Property

    Public Overrides Sub Open()
        ' Opening an already open connection is a no-op. Otherwise any leftover COM object is
        ' released first so that each Open starts from a fresh ADODB connection.
        If _adoConnection IsNot Nothing AndAlso State = System.Data.ConnectionState.Open Then
            Return
        End If

        Close()
        _adoConnection = New Interop.ADODB.Connection()
        _adoConnection.ConnectionString = _connectionString
        _adoConnection.Open(_connectionString, "", "", -1)
    End Sub

    Public Overrides Sub Close()
        If _adoConnection Is Nothing Then
            Return
        End If

        Try
            If State = System.Data.ConnectionState.Open Then
                _adoConnection.Close()
            End If
        Finally
            Try
                ' FinalReleaseComObject drops the runtime's references at once instead of waiting
                ' for garbage collection; release errors are ignored so the field is still cleared
                ' and a later Open can proceed.
                Marshal.FinalReleaseComObject(_adoConnection)
            Catch
            End Try

            _adoConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Needs a COM object from Open; the database switch goes to ADO through DefaultDatabase.
    ''' </summary>
    Public Overrides Sub ChangeDatabase(databaseName As String)
        If _adoConnection Is Nothing Then
            Throw New InvalidOperationException("Connection is not open.")
        End If

        _adoConnection.DefaultDatabase = databaseName
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As Data.IsolationLevel) As Common.DbTransaction
        Throw New NotSupportedException("Transactions are not implemented for ADODB COM wrapper.")
    End Function

    Protected Overrides Function CreateDbCommand() As Common.DbCommand
        Return New AdoComDbCommand(Me)
    End Function

    ''' <summary>
    ''' Dispose closes and releases the COM object only when called from code; a finalizer path does
    ''' not touch it.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            Close()
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
