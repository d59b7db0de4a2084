' Imports the custom properties picked in the main view into the active SolidWorks document, as a
' tool the host drives through IMCETool. The host calls Load to hand over the SldWorks instance,
' SetCurrentConfig to copy a saved configuration into the database connection settings of
' IPFConfigManager, and Execute to run the import. Execute resolves the document, asks the main
' view for the property list, and then writes each property through ProcessPropertiesImport. The
' results of each step are reported to one shared progress console, which is also linked to the
' config manager.
Imports System.ComponentModel
Imports System.IO
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
<Guid("0CE0805E-0091-4CFA-924D-419CD54590EB")>
Public Class ImportPropertiesFromDB
    Implements IMCETool
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Set by the host through ToolData, whose setter overwrites the title on the way in.
    ''' </summary>
    Private _ToolData As Tool

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Stays Nothing until Load runs, so Execute depends on Load having been called first.
    ''' </summary>
    Private swApp As SldWorks
    Private _configManager As IPFConfigManager
    Private _storageFolder As String
    Private _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Private _ConfigView As toolSettingsMenu
    Private _MainView As ImportPropertiesFromDBMainView

    ''' <summary>
    ''' Captured once in the constructor, so messages keep the locale that was active when the tool
    ''' was built.
    ''' </summary>
    Private Locale As MCToolImportPropertiesFromDBLocale


    Public Sub New() ' constructor 
        ' The storage folder is created before the config manager is built because the manager
        ' receives this path.
        _storageFolder = IO.Path.Combine(CGenerals.AppDataFolder, "MCE-ImportPropertiesFromDB")
        If Not Directory.Exists(_storageFolder) Then
            Directory.CreateDirectory(_storageFolder)
        End If
        _configManager = New IPFConfigManager(_storageFolder) ' <> reference to config Manager and VIEW <>
        ' Assigned through the type name, so every IPFConfigManager shares this console, and the
        ' tool constructed last decides where its messages go.
        IPFConfigManager._ConsoleView = _ConsoleView ' <> relate console messages <>
        Locale = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportPropertiesFromDB
        ' Both views receive the tool itself, which lets them reach ConfigManager and the console;
        ' they are built after Locale is set.
        _ConfigView = New toolSettingsMenu(Me)
        _MainView = New ImportPropertiesFromDBMainView(Me)

    End Sub

    Public ReadOnly Property ConfigManager As IPFConfigManager
        Get
            Return _configManager
        End Get
    End Property

#Region "IMCETOOL IMPLEMENTATION"

    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Mutates the incoming Tool so its title always shows the localized tool name; a
            ' Nothing value throws here.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportPropertiesFromDB.TITLE
            _ToolData = value
        End Set
    End Property

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
        ' The main view is notified only after swApp is stored, so it can already use the
        ' application.
        _MainView.OnToolLoaded()
    End Sub


    Public Sub Execute() Implements IMCETool.Execute
        ' Clears output from any earlier run before new messages are written.
        _ConsoleView.Reset()
        Try
            Dim swModel As ModelDoc2 = SWFunctions.ModelDoc_getDoc(swApp, Me)

            If swModel Is Nothing Then
                ' Stops before any import when SWFunctions.ModelDoc_getDoc finds no usable
                ' document.
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(Me), Color.Red)

                Return
            End If

            ' Get properties to import
            Dim propertiesToImport As List(Of IPFDBProperty) = _MainView.GetImportProperties()

            If propertiesToImport.Count = 0 Then
                ' An empty selection is reported as a warning colour rather than an error, and
                ' nothing is written to the document.
                _ConsoleView.AddMessage(Locale.NO_PROPERTIES_SELECTED_FOR_IMPORT, Color.LightGoldenrodYellow)
                Exit Sub
            End If


            ProcessPropertiesImport(swModel, propertiesToImport)

        Catch ex As Exception
            ' Catches failures from resolving the document, reading the selection, or setting up
            ' the import; failures on individual properties are caught inside
            ' ProcessPropertiesImport and do not reach here.
            _ConsoleView.AddMessage(
                       ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message),
                       Color.Red)
        End Try
        _ConsoleView.Finish()


    End Sub

    ''' <summary>
    ''' Writes each property with Add3 using the replace-value option, so an existing property of
    ''' the same name gets the new value instead of causing a failure.
    ''' </summary>
    Public Sub ProcessPropertiesImport(swModel As ModelDoc2, propertiesToImport As List(Of IPFDBProperty))
        Dim isDrawingDoc As Boolean = swModel.GetType = swDocumentTypes_e.swDocDRAWING
        ' The null-conditional leaves this Nothing when there is no active configuration; drawings
        ' never use it because of the routing below.
        Dim configSpecificCustomProperties As CustomPropertyManager = swModel.ConfigurationManager.ActiveConfiguration?.CustomPropertyManager()
        Dim globalCustomProperties As CustomPropertyManager = swModel.Extension.CustomPropertyManager("")
        If isDrawingDoc Then
            ' Shown once before the loop because drawing properties are always redirected to the
            ' global manager.
            _ConsoleView.AddMessage(Locale.WARNING_DRAWINGS_NO_CONFIG_PROPERTIES, Color.LightGoldenrodYellow)
        End If
        _ConsoleView.Reset(propertiesToImport.Count * 2) ' *2 porque hay dos partes la primera es de obtener la informacion a importar y la segunda de importarla

        For Each prop As IPFDBProperty In propertiesToImport
            ' Update progress with current property name

            _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(Locale.SETTING_PROPERTY, New Dictionary(Of String, String) From {{"propertyName", prop.SWFieldName}}))

            Try
                Dim result As swCustomInfoAddResult_e
                ' Routing rule: a drawing, or a property whose destiny group is Global, goes to
                ' the global manager; every other property goes to the active configuration's
                ' manager.
                If isDrawingDoc OrElse prop.SWDestinyGroup = IPFDBFunctions.IPFPropertyDestinyGroup_e.Global Then
                    result = globalCustomProperties.Add3(prop.SWFieldName,
                        prop.SWFieldType, prop.SWFieldValue, swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)

                Else
                    result = configSpecificCustomProperties.Add3(prop.SWFieldName,
                        prop.SWFieldType, prop.SWFieldValue, swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)

                End If
                ' The Add3 return code is reported rather than thrown, so a rejected property
                ' still lets the loop continue.
                LogPropertyImportResult(result, prop.SWFieldName)

            Catch ex As Exception
                ' An exception on one property is logged with its name and the loop moves on to
                ' the next property.
                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(Locale.ERROR_SETTING_PROPERTY, New Dictionary(Of String, String) From {{"propertyName", prop.SWFieldName}}) & ": " & ex.Message, Color.Red)
            End Try
            ' One step per property, counted whether the write succeeded or failed.
            _ConsoleView.AddStep()
        Next
    End Sub

    ''' <summary>
    ''' Copies a stored configuration into the connection builder of the config manager's current
    ''' instance; a Nothing config returns without changes.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        Try
            If config Is Nothing Then
                Exit Sub
            End If

            If _configManager IsNot Nothing AndAlso config.ID IsNot Nothing Then
                ' Selects the stored instance by ID first, so the values below are written into
                ' that instance.
                _configManager.SetCurrentConfig(config.ID.ToString)
            End If

            ' Apply configuration from config object
            _configManager.CurrentInstance.ConnectionStringBuilder.ServerType = config.GetPropertyValue("DB_SERVER_TYPE", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.Server = config.GetPropertyValue("DB_SERVER", True)

            ' bad coded, but will save me time and compilation errors xd
            Dim portValue = config.GetPropertyValue("DB_SERVER_PORT", True)
            If portValue IsNot Nothing AndAlso TypeOf portValue Is Integer Then
                Dim port As Integer = CType(portValue, Integer)
                ' A port of zero or below clears the port; for example, 0 gives no port and 1433
                ' gives 1433. A missing or non-Integer value also clears it.
                _configManager.CurrentInstance.ConnectionStringBuilder.Port = If(
                port <= 0,
            New Integer?(),
            New Integer?(port))
            Else
                _configManager.CurrentInstance.ConnectionStringBuilder.Port = New Integer?()
            End If

            _configManager.CurrentInstance.ConnectionStringBuilder.Database = config.GetPropertyValue("DB_DATABASE", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.UserId = config.GetPropertyValue("DB_USER", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.Password = config.GetPropertyValue("DB_PASSWORD", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.IntegratedSecurity = config.GetPropertyValue("DB_INTEGRATED_SECURITY", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.TrustServerCertificate = config.GetPropertyValue("DB_TRUST_CERTIFICATE", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.SslMode = config.GetPropertyValue("DB_SSL_MODE", True)
            _configManager.CurrentInstance.ConnectionStringBuilder.OverrideString = config.GetPropertyValue("DB_OVERRIDE_STRING", True)
            _configManager.CurrentInstance.ExpandForeignKeys = config.GetPropertyValue("EXPAND_FOREIGN_KEYS", True)


            Dim limitValue = config.GetPropertyValue("FK_EXPANSION_DEPTH_LIMIT", True)
            If limitValue IsNot Nothing AndAlso TypeOf limitValue Is Integer Then
                Dim limit As Integer = CType(limitValue, Integer)
                ' The limit -1 means unlimited (Integer.MaxValue), other negatives clamp to 0, and
                ' positives pass through; for example, -1 gives MaxValue, -5 gives 0 and 3 gives
                ' 3.
                _configManager.CurrentInstance.FKExpansionDepthLimit = If(limit = -1, Integer.MaxValue, Math.Max(0, limit))
            Else
                ' A missing or non-Integer limit also falls back to unlimited.
                _configManager.CurrentInstance.FKExpansionDepthLimit = Integer.MaxValue
            End If
            ' Inside the Try, so the main view is refreshed only when every value above was
            ' applied without an exception.
            _MainView.OnConfigChanged()
        Catch ex As Exception
            _ConsoleView.AddMessage($"{Locale.ERROR_APPLYING_CONFIGURATION}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Read from LocalesManager at each call, so unlike the Locale field it follows locale changes
    ''' made after construction.
    ''' </summary>
    Public Function GetLocale() As Object Implements IMCETool.GetLocale

        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportPropertiesFromDB

    End Function

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    ''' <summary>
    ''' Builds a fresh configuration at each call; its property names are the keys SetCurrentConfig
    ''' reads back.
    ''' </summary>
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        ' Create default configuration
        Dim config As New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }

        config.Properties = New List(Of MCProperty) From {
            New MCProperty With {
                .Name = "DB_SERVER_TYPE",
                .Type = MCPropertyType_e.Option,
                .Options = New List(Of MCProperty) From {
                    New MCProperty With {.Name = "DB_SERVER_TYPE_SQLSERVER", .Value = IPFDBFunctions.IPFDBType_e.SqlServer, .Type = MCPropertyType_e.IntNumber},
                    New MCProperty With {.Name = "DB_SERVER_TYPE_MYSQL", .Value = IPFDBFunctions.IPFDBType_e.MySQL, .Type = MCPropertyType_e.IntNumber}
            },
                .Value = .Options.FirstOrDefault(Function(o) o.Name = "DB_SERVER_TYPE_SQLSERVER")},
            New MCProperty With {.Name = "DB_SERVER", .Value = "", .Type = MCPropertyType_e.Text},
            New MCProperty With {.Name = "DB_SERVER_PORT", .Value = Nothing, .Type = MCPropertyType_e.IntNumber},
            New MCProperty With {.Name = "DB_DATABASE", .Value = "", .Type = MCPropertyType_e.Text},
            New MCProperty With {.Name = "DB_USER", .Value = "", .Type = MCPropertyType_e.Text},
            New MCProperty With {.Name = "DB_PASSWORD", .Value = "", .Type = MCPropertyType_e.Text},
            New MCProperty With {.Name = "DB_INTEGRATED_SECURITY", .Type = MCPropertyType_e.Boolean, .Value = False},
            New MCProperty With {.Name = "DB_TRUST_CERTIFICATE", .Type = MCPropertyType_e.Boolean, .Value = True},
            New MCProperty With {
                .Name = "DB_SSL_MODE",
                .Type = MCPropertyType_e.Option,
                .Options = New List(Of MCProperty) From {
                    New MCProperty With {.Name = "DB_SSL_MODE_PREFERRED", .Value = IPFDBFunctions.IPFDBSSLMode_e.Preferred, .Type = MCPropertyType_e.IntNumber},
                    New MCProperty With {.Name = "DB_SSL_MODE_NONE", .Value = IPFDBFunctions.IPFDBSSLMode_e.None, .Type = MCPropertyType_e.IntNumber},
                    New MCProperty With {.Name = "DB_SSL_MODE_REQUIRED", .Value = IPFDBFunctions.IPFDBSSLMode_e.Required, .Type = MCPropertyType_e.IntNumber}
            },
                .Value = .Options.FirstOrDefault(Function(o) o.Name = "DB_SSL_MODE_PREFERRED")},
            New MCProperty With {.Name = "DB_OVERRIDE_STRING", .Value = "", .Type = MCPropertyType_e.Text},
            New MCProperty With {.Name = "EXPAND_FOREIGN_KEYS", .Type = MCPropertyType_e.Boolean, .Value = False},
            New MCProperty With {.Name = "FK_EXPANSION_DEPTH_LIMIT", .Type = MCPropertyType_e.IntNumber, .Value = -1}
        }

        Return config

    End Function

#End Region


    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

    ''' <summary>
    ''' Refreshes the configuration list on each call but always returns the same settings view
    ''' instance.
    ''' </summary>
    Public Function GetConfigView(configs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView

        _ConfigView.SetCfgs(configs)

        Return _ConfigView
    End Function


    ''' <summary>
    ''' Converts an Add3 result code into a localized message and a colour: green for success,
    ''' orange for type mismatches, red for a generic failure or any unlisted code.
    ''' </summary>
    Private Sub LogPropertyImportResult(result As swCustomInfoAddResult_e, propertyName As String)
        Dim resultMessage As String
        Dim resultColor As Color
        Select Case result
            Case swCustomInfoAddResult_e.swCustomInfoAddResult_AddSucceeded ''operation succeeded
                resultMessage = LocalesManager.InjectPropertyValues(Locale.SUCCESSFULLY_IMPORTED_PROPERTY, New Dictionary(Of String, String) From {{"propertyName", propertyName}})
                resultColor = Color.Green

            Case swCustomInfoAddResult_e.swCustomInfoAddResult_FailedGeneralFailure ''No specific data type was specified, and the function failed to detect the proper type for the specified value.
                resultMessage = LocalesManager.InjectPropertyValues(Locale.FAILED_GENERIC_FAILURE, New Dictionary(Of String, String) From {{"propertyName", propertyName}})
                resultColor = Color.Red

            Case swCustomInfoAddResult_e.swCustomInfoAddResult_FailedMismatchExistingType ''A type is passed in, but has a different data type than a preexisting custom property with the same name.
                resultMessage = LocalesManager.InjectPropertyValues(Locale.FAILED_MISMATCH_EXISTING_TYPE, New Dictionary(Of String, String) From {{"propertyName", propertyName}})
                resultColor = Color.DarkOrange

            Case swCustomInfoAddResult_e.swCustomInfoAddResult_FailedMismatchSpecificType ''The value passed in does not match the type parameter.
                resultMessage = LocalesManager.InjectPropertyValues(Locale.FAILED_MISMATCH_SPECIFIED_TYPE, New Dictionary(Of String, String) From {{"propertyName", propertyName}})
                resultColor = Color.DarkOrange

            Case swCustomInfoAddResult_e.swCustomInfoAddResult_MismatchEquivalentTypes ''No type is passed in and the value is an equivalent data type to an existing custom property.
                resultMessage = LocalesManager.InjectPropertyValues(Locale.FAILED_MISMATCH_LEGACY_TYPES, New Dictionary(Of String, String) From {{"propertyName", propertyName}})
                resultColor = Color.DarkOrange

            Case Else
                ' Unlisted codes include the enum name in the message, so new result values remain
                ' identifiable.
                resultMessage = LocalesManager.InjectPropertyValues(Locale.UNKNOWN_RESULT_FOR_PROPERTY, New Dictionary(Of String, String) From {{"propertyName", propertyName}, {"result", result.ToString()}})
                resultColor = Color.Red
        End Select

        _ConsoleView.AddMessage(resultMessage, resultColor)
    End Sub


End Class
