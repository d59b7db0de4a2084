' Holds one saved configuration's selection settings (table, unique column and value, foreign-key
' expansion options and field property links) along with a database connector that is created
' lazily. The connection builder and the connector are marked JsonIgnore, so only the selection
' settings are written to the config JSON. Replacing the builder, or any PropertyChanged event
' raised by a builder assigned through its setter, disposes the current connector. The next read
' of DBConnector then builds a new connector from the builder's current values. Dispose detaches
' the change handler and closes the connector once.
Imports System.ComponentModel
Imports SybeTia.CLib
Imports Newtonsoft.Json
Imports SolidWorks.Interop.sldworks

''' <summary>
''' Represents a single instance of a configuration, encapsulating database connection management.
''' </summary>
Public Class IPFConfigInstance
    Implements IDisposable

#Region "Backing Fields"

    Private _SelectedTableName As String
    Private _SelectedUniqueColumnName As String
    Private _SelectedUniqueValue As String
    Private _ExpandForeignKeys As Boolean = False
    Private _FKExpansionDepthLimit As Integer = Integer.MaxValue
    Private _PropertiesLinks As List(Of IPFDBFieldProperty)
    ''' <summary>
    ''' Assigned only through the ConnectionStringBuilder setter, which keeps a single
    ''' PropertyChanged handler attached to whichever builder is current.
    ''' </summary>
    Private _connectionStringBuilder As ConnectionModel
    ''' <summary>
    ''' Nothing means there is no live connector; DBConnector creates one on demand, and
    ''' CloseConnection sets it back to Nothing.
    ''' </summary>
    Private _dbConnector As IPFDBConnector
    Private _disposed As Boolean = False
#End Region

#Region "Public Properties"

    Public Property SelectedTableName() As String
        Get
            Return _SelectedTableName
        End Get
        Set(value As String)
            _SelectedTableName = value
        End Set
    End Property

    Public Property SelectedUniqueColumnName() As String
        Get
            Return _SelectedUniqueColumnName
        End Get
        Set(value As String)
            _SelectedUniqueColumnName = value
        End Set
    End Property

    Public Property SelectedUniqueValue() As String
        Get
            Return _SelectedUniqueValue
        End Get
        Set(value As String)
            _SelectedUniqueValue = value
        End Set
    End Property
    Public Property ExpandForeignKeys As Boolean
        Get
            Return _ExpandForeignKeys
        End Get
        Set(value As Boolean)
            _ExpandForeignKeys = value
        End Set
    End Property

    Public Property FKExpansionDepthLimit As Integer
        Get
            Return _FKExpansionDepthLimit
        End Get
        Set(value As Integer)
            _FKExpansionDepthLimit = value
        End Set
    End Property

    Public Property PropertiesLinks As List(Of IPFDBFieldProperty)
        Get
            Return _PropertiesLinks
        End Get
        Set(value As List(Of IPFDBFieldProperty))
            _PropertiesLinks = value
        End Set
    End Property

    ''' <summary>
    ''' Not saved in the config JSON, so after loading, the getter supplies a fresh
    ''' ConnectionModel, through the setter, so that its edits reset the connection too.
    ''' </summary>
    <JsonIgnore>
    Public Property ConnectionStringBuilder As ConnectionModel
        Get
            If _connectionStringBuilder Is Nothing Then
                ' Assigning through the property rather than the field attaches the change
                ' handler; the ResetConnection call this triggers has nothing to close at this
                ' point.
                Me.ConnectionStringBuilder = New ConnectionModel()
            End If
            Return _connectionStringBuilder
        End Get
        Set(value As ConnectionModel)
            ' Reassigning the same builder does nothing, so it neither subscribes twice nor drops
            ' the live connection.
            If Not Object.ReferenceEquals(_connectionStringBuilder, value) Then
                If _connectionStringBuilder IsNot Nothing Then
                    ' Detaching from the old builder stops its later edits from resetting this
                    ' instance's connection.
                    RemoveHandler _connectionStringBuilder.PropertyChanged, AddressOf OnConnectionStringChanged
                End If
                _connectionStringBuilder = value
                If _connectionStringBuilder IsNot Nothing Then
                    AddHandler _connectionStringBuilder.PropertyChanged, AddressOf OnConnectionStringChanged
                End If
                ' The existing connector was built from the old builder's values, so it is
                ' discarded and DBConnector rebuilds it on the next read.
                ResetConnection()
            End If
        End Set
    End Property

    <JsonIgnore>
    Public ReadOnly Property DBConnector As IPFDBConnector
        Get
            ' The first read after construction, or after any reset, builds the connector.
            If _dbConnector Is Nothing Then
                InitializeConnector()
            End If
            Return _dbConnector
        End Get
    End Property

#End Region

#Region "Connection Management"

    Private Sub OnConnectionStringChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Any edit to the builder makes the current connector stale, so it is closed rather than
        ' updated.
        ResetConnection()
    End Sub

    Private Sub InitializeConnector()
        Try
            ' Reading ConnectionStringBuilder here may first create a default builder through its
            ' getter.
            _dbConnector = New IPFDBConnector(ConnectionStringBuilder)
        Catch ex As Exception
            ' On failure the field stays Nothing, so the next DBConnector read tries again; the
            ' wrapped exception keeps the original as InnerException.
            _dbConnector = Nothing
            Throw New Exception($"Failed to initialize database connector: {ex.Message}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tests the database connection using the current builder's values.
    ''' </summary>
    ''' <returns>True if the connection succeeds; otherwise, false.</returns>
    Public Function TestConnection() As Boolean
        ' Calls a shared test with the builder's values, so the cached _dbConnector is neither
        ' used nor changed.
        Return IPFDBConnector.TestConnection(ConnectionStringBuilder)
    End Function

    ''' <summary>
    ''' Closes the existing database connection if open.
    ''' Connection will be lazily reopened on next access.
    ''' </summary>
    Public Sub CloseConnection()
        If _dbConnector IsNot Nothing Then
            Try
                ' Exceptions from Dispose are swallowed so that closing always completes.
                _dbConnector.Dispose()
            Catch
            Finally
                ' Finally clears the field even when Dispose throws, which guarantees a fresh
                ' connector on the next access.
                _dbConnector = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes the current connection and resets the connector instance (lazy reopen).
    ''' </summary>
    Public Sub ResetConnection()
        ' Only closes the connection; the reopen happens lazily in DBConnector.
        CloseConnection()
    End Sub

#End Region

#Region "Dispose Pattern"

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposed Then
            ' Managed objects are touched only on an explicit Dispose, and the _disposed flag
            ' makes any repeated call do nothing.
            If disposing Then
                If _connectionStringBuilder IsNot Nothing Then
                    RemoveHandler _connectionStringBuilder.PropertyChanged, AddressOf OnConnectionStringChanged
                End If
                CloseConnection()
            End If
            _disposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
