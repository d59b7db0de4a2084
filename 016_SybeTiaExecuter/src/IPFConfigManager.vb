Imports System.ComponentModel
Imports System.IO
Imports SybeTia.CLib
Imports Newtonsoft.Json
''' <summary>
''' Manages configuration instances, each stored as a JSON file and keyed by its identifier.
''' </summary>
Public Class IPFConfigManager
    Implements INotifyPropertyChanged
#Region "Notify Property Changed"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region
#Region "Fields"
    ''' <summary>
    ''' Directory where configuration files are saved.
    ''' </summary>
    Private ReadOnly _storageFolder As String

    ''' <summary>
    ''' File extension for configuration files.
    ''' </summary>
    Private Const ConfigFileExtension As String = ".ipfconfig.json"

    ''' <summary>
    ''' Current console view for logging messages.
    ''' </summary>
    Public Shared Property _ConsoleView As MCEProgressConsole

    ''' <summary>
    ''' Collection of loaded configurations, keyed by configuration identifier.
    ''' </summary>
    Private ReadOnly _instances As Dictionary(Of String, IPFConfigInstance)

    ''' <summary>
    ''' Active configuration identifier.
    ''' </summary>
    Private _currentConfigId As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the IPFConfigManager class.
    ''' </summary>
    ''' <param name="storageFolderPath">Root folder where all configuration files reside.</param>
    Public Sub New(storageFolderPath As String)
        If String.IsNullOrWhiteSpace(storageFolderPath) Then
            Throw New ArgumentException("Storage folder path cannot be empty.")
        End If
        If Not Directory.Exists(storageFolderPath) Then
            ' The relative path is resolved once here against the current directory, so later
            ' working-directory changes do not move the storage folder.
            Directory.CreateDirectory(storageFolderPath)
        End If
        Me._storageFolder = Path.GetFullPath(storageFolderPath)
        Me._instances = New Dictionary(Of String, IPFConfigInstance)()
    End Sub

#End Region

#Region "Current Configuration Management"

    ''' <summary>
    ''' Gets the active configuration instance.
    ''' </summary>
    Public ReadOnly Property CurrentInstance As IPFConfigInstance
        Get
            ' Returns Nothing when no id is selected or the selected id was removed from
            ' memory.
            If String.IsNullOrEmpty(_currentConfigId) OrElse Not _instances.ContainsKey(_currentConfigId) Then
                Return Nothing
            End If
            Return _instances(_currentConfigId)
        End Get
    End Property

    ''' <summary>
    ''' Selects or loads a configuration instance by its identifier.
    ''' </summary>
    ''' <param name="configId">Unique identifier of the configuration.</param>
    Public Sub SetCurrentConfig(configId As String)
        If String.IsNullOrWhiteSpace(configId) Then
            ' Unset current config
            If _currentConfigId IsNot Nothing Then
                SaveCurrentConfig()
                _currentConfigId = Nothing
            End If
            Return
        End If

        ' Each id is loaded from disk once and then served from memory, so later edits to the
        ' file are not re-read.
        If Not _instances.ContainsKey(configId) Then
            ' A missing or unreadable file yields a default instance; nothing is written until
            ' it is saved.
            Dim instance = LoadConfigInstance(configId)
            _instances(configId) = instance
        End If

        If _currentConfigId <> configId Then
            _currentConfigId = configId
        End If
    End Sub

    ''' <summary>
    ''' Saves the current active configuration.
    ''' </summary>
    Public Sub SaveCurrentConfig()
        If CurrentInstance Is Nothing Then
            Throw New InvalidOperationException("No current configuration is set.")
        End If
        SaveConfigInstance(_currentConfigId, CurrentInstance)
    End Sub

    ''' <summary>
    ''' Saves a specific configuration instance by its identifier.
    ''' </summary>
    ''' <param name="configId">Configuration identifier.</param>
    ''' <param name="instance">Instance to save.</param>
    Public Sub SaveConfigInstance(configId As String, instance As IPFConfigInstance)
        Try
            ' Write to a temp file first, then swap it in, so the target file is never left
            ' half-written.
            Dim filePath = GetConfigFilePath(configId)
            Dim tempFile = Path.Combine(_storageFolder, Path.GetRandomFileName())
            ' Connection settings and connector are excluded by JsonIgnore, so only table,
            ' key, FK and link settings reach the file.
            Dim jsonContent = JsonConvert.SerializeObject(instance, Formatting.Indented)
            File.WriteAllText(tempFile, jsonContent)
            If File.Exists(filePath) Then
                ' No backup file is kept when replacing.
                File.Replace(tempFile, filePath, Nothing)
            Else
                File.Move(tempFile, filePath)
            End If
        Catch ex As Exception

            _ConsoleView?.AddMessage($"Failed to save config '{configId}': {ex.Message}", Color.Red)
            ' Logged, then rethrown unchanged so the caller still sees the failure.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a configuration instance by its identifier.
    ''' If the file doesn't exist or fails to load, returns a new default instance.
    ''' </summary>
    ''' <param name="configId">Configuration identifier.</param>
    ''' <returns>IPFConfigInstance object.</returns>
    Private Function LoadConfigInstance(configId As String) As IPFConfigInstance
        Dim filePath = GetConfigFilePath(configId)
        If Not File.Exists(filePath) Then
            Return New IPFConfigInstance()
        End If
        Try
            ' Reads from a temporary copy, which is deleted after reading.
            Dim tempFile = Path.GetTempFileName()
            File.Copy(filePath, tempFile, True)
            Dim jsonContent = File.ReadAllText(tempFile)
            File.Delete(tempFile)
            Return If(JsonConvert.DeserializeObject(Of IPFConfigInstance)(jsonContent), New IPFConfigInstance())
        Catch ex As Exception

            ' Any failure, including malformed JSON, falls back to defaults; the bad file
            ' stays on disk until the next save overwrites it.
            _ConsoleView?.AddMessage($"Failed to load config '{configId}': {ex.Message}. Creating new instance.", Color.Orange)
            Return New IPFConfigInstance()
        End Try
    End Function

    ''' <summary>
    ''' Computes the file path for a given configuration identifier.
    ''' </summary>
    Private Function GetConfigFilePath(configId As String) As String
        ' Each invalid file-name character becomes "_", for example "A/B" -> "A_B". Ids that
        ' differ only in such characters, like "A/B" and "A:B", share one file.
        Dim safeName = String.Join("_", configId.Split(Path.GetInvalidFileNameChars()))
        Return Path.Combine(_storageFolder, $"{safeName}{ConfigFileExtension}")
    End Function

    ''' <summary>
    ''' Lists all configuration IDs (without loading them).
    ''' </summary>
    ''' <returns>List of config IDs.</returns>
    Public Function ListAllConfigIds() As List(Of String)
        Dim files = Directory.GetFiles(_storageFolder, $"*{ConfigFileExtension}", SearchOption.TopDirectoryOnly)
        Dim ids = New List(Of String)()

        For Each configFile As String In files
            ' GetFileNameWithoutExtension strips only ".json", for example
            ' "Main.ipfconfig.json" -> "Main.ipfconfig", so ".ipfconfig" is removed next.
            ' Listed ids are the sanitized names.
            Dim fileName = Path.GetFileNameWithoutExtension(configFile)
            If fileName.EndsWith(".ipfconfig") Then
                fileName = fileName.Substring(0, fileName.Length - ".ipfconfig".Length)
            End If
            ids.Add(fileName)
        Next
        Return ids
    End Function

#End Region

#Region "Management Utilities"

    ''' <summary>
    ''' Removes a configuration from memory and optionally deletes the configuration file from disk.
    ''' </summary>
    ''' <param name="configId">Identifier of the configuration to remove.</param>
    ''' <param name="deleteFromDisk">If true, deletes the configuration file.</param>
    Public Sub RemoveConfig(configId As String, deleteFromDisk As Boolean)
        ' The removed instance is not disposed or saved here; unsaved changes are lost.
        If _instances.ContainsKey(configId) Then
            _instances.Remove(configId)
        End If
        If _currentConfigId = configId Then
            _currentConfigId = Nothing
        End If

        If deleteFromDisk Then
            Dim filePath = GetConfigFilePath(configId)
            If File.Exists(filePath) Then
                File.Delete(filePath)
            End If
        End If
    End Sub

#End Region

End Class
