' Runs a tool view that maps the columns of one database table to SolidWorks document properties
' and previews the mapping against a single row. The editable mapping lives in _propertyFields:
' the grid is bound to it, and each preview list item carries one of its objects in Tag, so an
' edit in either control is found by reference and copied to the other. Loading runs from
' OnConfigChanged through LoadCurrentConfig into LoadTargetTables, LoadSchemaHeaders,
' LoadColumnNames and LoadDatabaseRow, and user edits run back through the change handlers into
' SaveCurrentConfig. _isUpdatingFromCode is raised around programmatic changes so those handlers
' ignore the code's own updates. The grid, list and select-all handlers are attached only when
' OnToolLoaded runs.
Imports System.ComponentModel
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Helpers.LocalesManager
Imports SolidWorks.Interop.swconst

Public Class ImportPropertiesFromDBMainView

    ''' <summary>
    ''' Owning tool module. It supplies the console view and the ConfigManager whose CurrentInstance
    ''' every load and save reads.
    ''' </summary>
    Private mainInstance As ImportPropertiesFromDB
    ''' <summary>
    ''' Field mappings shown by dgvFields through data binding. The same objects are stored in the
    ''' Tag of each lvPreviewFields item, which is how the handlers match a grid row to its preview
    ''' item.
    ''' </summary>
    Private _propertyFields As BindingList(Of IPFDBFieldProperty) = New BindingList(Of IPFDBFieldProperty)()
    ''' <summary>
    ''' Re-entrancy guard. While it is True, the change handlers for the list, grid, combos, text
    ''' box and select-all boxes return at once, so updates made by code cause no further reloads or
    ''' saves.
    ''' </summary>
    Private _isUpdatingFromCode As Boolean = False
    ''' <summary>
    ''' Set by MouseDown on either select-all box and cleared by the next CheckStateChanged that it
    ''' lets through. A check state changed by code, or by a key press, is therefore not treated as
    ''' a user request.
    ''' </summary>
    Private _isUserRequest As Boolean = False
    ''' <summary>
    ''' Makes OnToolLoaded do its work only once. If its AddHandler calls ran again, every handler
    ''' would fire twice for each event.
    ''' </summary>
    Private _isLoaded As Boolean = False

    Private ConsoleView As MCEProgressConsole
    Private Locale As TOOLS.MCToolImportPropertiesFromDBLocale

    ''' <summary>
    ''' Takes the module that owns the view, reads the console view and the locale section from it,
    ''' then builds the grid columns and the list settings. No grid or list handler is attached yet,
    ''' so building the columns and binding the grid reach none of the change handlers.
    ''' </summary>
    Public Sub New(ByRef MainModule As ImportPropertiesFromDB)


        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()
        mainInstance = MainModule
        ConsoleView = mainInstance.GetConsoleView()
        Locale = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportPropertiesFromDB

        InitializeDataGridView()
        InitializeListView()
    End Sub

    ''' <summary>
    ''' Sets up the preview list. Row checkboxes in Details view let the user toggle a field's
    ''' IsSelected from the preview through LvPreviewFields_ItemChecked.
    ''' </summary>
    Private Sub InitializeListView()
        lvPreviewFields.FullRowSelect = True
        lvPreviewFields.CheckBoxes = True
        lvPreviewFields.View = View.Details
        lvPreviewFields.UseCompatibleStateImageBehavior = False
    End Sub

    Private Sub InitializeDataGridView()
        ' With auto-generation off, the grid shows only the columns defined below. Each column's
        ' DataPropertyName names the IPFDBFieldProperty property that the cell reads and writes.
        dgvFields.AutoGenerateColumns = False
        ' Rows come only from _propertyFields, so a grid row index equals an index in that list.
        ' DgvFields_CellValueChanged relies on this.
        dgvFields.AllowUserToAddRows = False
        dgvFields.AllowUserToDeleteRows = False
        ' Cells enter edit mode as soon as they are selected, so a combo box or text box opens on
        ' the first click.
        dgvFields.EditMode = DataGridViewEditMode.EditOnEnter
        dgvFields.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgvFields.BorderStyle = BorderStyle.None
        dgvFields.ScrollBars = ScrollBars.Both
        dgvFields.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        dgvFields.RowHeadersVisible = True
        dgvFields.RowHeadersWidth = 25

        ' Existing columns are removed first, so a repeated call rebuilds the column set instead
        ' of adding a second copy.
        dgvFields.Columns.Clear()

        Dim colIsSelected As New DataGridViewCheckBoxColumn With {
            .Name = "colIsSelected",
            .HeaderText = "Import",
            .DataPropertyName = "IsSelected",
            .MinimumWidth = 60,
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None,
            .Width = 60,
            .DisplayIndex = 0
        }
        dgvFields.Columns.Add(colIsSelected)

        Dim colDBFieldName As New DataGridViewTextBoxColumn() With {
            .Name = "colDBFieldName",
            .HeaderText = "DB Field Name",
            .DataPropertyName = "DBFieldName",
            .MinimumWidth = 120,
            .ReadOnly = True,
            .DisplayIndex = 1,
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        }
        dgvFields.Columns.Add(colDBFieldName)

        Dim colSWDestinyGroup As New DataGridViewComboBoxColumn() With {
            .Name = "colSWDestinyGroup",
            .HeaderText = "SW Group",
            .DataPropertyName = "SWDestinyGroup",
            .MinimumWidth = 100,
            .DisplayIndex = 2,
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        }
        ' The combo items are the enum values themselves, so the bound SWDestinyGroup property
        ' receives an enum value and not its text.
        colSWDestinyGroup.DataSource = [System].Enum.GetValues(GetType(IPFDBFunctions.IPFPropertyDestinyGroup_e))
        dgvFields.Columns.Add(colSWDestinyGroup)

        Dim colSWFieldName As New DataGridViewTextBoxColumn() With {
            .Name = "colSWFieldName",
            .HeaderText = "SW Property Name",
            .DataPropertyName = "SWFieldName",
            .MinimumWidth = 120,
            .DisplayIndex = 3,
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        }
        dgvFields.Columns.Add(colSWFieldName)

        ' Hidden. The value is filled per field by LoadDatabaseRow and shown only in the preview
        ' list.
        Dim colSWFieldValue As New DataGridViewTextBoxColumn() With {
            .Name = "colSWFieldValue",
            .HeaderText = "Value/Expression",
            .DataPropertyName = "SWFieldValue",
            .Visible = False,
            .DisplayIndex = 4
        }
        dgvFields.Columns.Add(colSWFieldValue)

        Dim colSWFieldType As New DataGridViewComboBoxColumn() With {
            .Name = "colSWFieldType",
            .HeaderText = "Type",
            .DataPropertyName = "SWFieldType",
            .MinimumWidth = 100,
            .DisplayIndex = 5,
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        }

        ' Builds Display/Value pairs so the type combo shows short names while the bound
        ' SWFieldType property still receives the swCustomInfoType_e value.
        Dim dataForColSWFieldType As New List(Of Object)()
        For Each swInfoType In [System].Enum.GetValues(GetType(swCustomInfoType_e))
            ' The Unknown member is left out, so a user cannot assign it as a property type.
            If swInfoType <> swCustomInfoType_e.swCustomInfoUnknown Then
                Dim nameFullPath As String = [System].Enum.GetName(GetType(swCustomInfoType_e), swInfoType)
                Dim displayName As String = nameFullPath
                ' The shared prefix is stripped for display, so swCustomInfoText is shown as
                ' "Text". A name without the prefix is shown unchanged.
                If nameFullPath.StartsWith("swCustomInfo", StringComparison.OrdinalIgnoreCase) Then
                    displayName = nameFullPath.Substring("swCustomInfo".Length)
                End If
                dataForColSWFieldType.Add(New With {.Display = displayName, .Value = swInfoType})
            End If
        Next
        ' DisplayMember and ValueMember name the properties of the anonymous items above, which
        ' the combo column reads by reflection.
        colSWFieldType.DataSource = dataForColSWFieldType
        colSWFieldType.DisplayMember = "Display"
        colSWFieldType.ValueMember = "Value"

        dgvFields.Columns.Add(colSWFieldType)

        ' The grid is bound after all columns exist, so each DataPropertyName is matched when the
        ' rows are created.
        dgvFields.DataSource = _propertyFields
    End Sub

    ''' <summary>
    ''' Called by the owning tool once the view is shown. Only the first call loads the texts and
    ''' attaches the handlers; later calls do nothing.
    ''' </summary>
    Public Sub OnToolLoaded()
        If _isLoaded = False Then
            LoadLocaleTexts()

            ' These handlers are attached here rather than with Handles clauses, so the setup in
            ' the constructor cannot trigger them. The combo and text handlers further down use
            ' Handles and are live from construction.
            AddHandler lvPreviewFields.ItemChecked, AddressOf LvPreviewFields_ItemChecked
            AddHandler dgvFields.CellValueChanged, AddressOf DgvFields_CellValueChanged
            AddHandler dgvFields.CurrentCellDirtyStateChanged, AddressOf DgvFields_CurrentCellDirtyStateChanged
            AddHandler dgvFields.CellContentClick, AddressOf DgvFields_CellContentClick

            ' FieldNodes_ListChanged returns at once while the guard is set and otherwise does
            ' nothing.
            AddHandler _propertyFields.ListChanged, AddressOf FieldNodes_ListChanged

            ' Both select-all boxes share one CheckStateChanged handler and one MouseDown handler.
            ' The sender tells which box changed, and HandleSelectAllCheckbox then makes the other
            ' box match it.
            AddHandler chkSelectAllFields.CheckStateChanged, AddressOf ChkSelectAllFieldsAndPreview_CheckStageChanged
            AddHandler chkSelectAllPreview.CheckStateChanged, AddressOf ChkSelectAllFieldsAndPreview_CheckStageChanged
            AddHandler chkSelectAllFields.MouseDown, AddressOf chkSelectAllFieldsAndPreview_MouseDown
            AddHandler chkSelectAllPreview.MouseDown, AddressOf chkSelectAllFieldsAndPreview_MouseDown

            chkSelectAllFields.UseCompatibleTextRendering = False
            _isLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the localized captions. A failure is reported to the console instead of being
    ''' raised, so a missing locale entry does not stop the tool from loading.
    ''' </summary>
    Private Sub LoadLocaleTexts()
        Try
            tabPreview.Text = Locale.TAB_PREVIEW_TITLE
            tabPropertiesLink.Text = Locale.TAB_PROPERTIES_LINK_TITLE

            gbProperties.Text = Locale.PROPERTIES_PREVIEW_GROUP

            gbPreviewQuery.Text = Locale.QUERY_PARAMETERS
            gbUniqueValue.Text = Locale.UNIQUE_VALUE_CONDITION
            gbUniqueColumnName.Text = Locale.UNIQUE_COLUMN_NAME

            gbFields.Text = Locale.FIELDS
            gbDBConfigs.Text = Locale.DB_STRUCTURE
            gbRootTableSelect.Text = Locale.TABLE

        Catch ex As Exception
            ConsoleView.AddMessage(String.Format("Error loading locale texts: {0}", ex.Message), Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the view for the configuration that is now current. The guard stays raised for the
    ''' whole reload and is always cleared in Finally.
    ''' </summary>
    Public Sub OnConfigChanged()
        Try
            _isUpdatingFromCode = True

            ' Clearing these controls while the guard is up keeps txtUniqueValue_TextChanged from
            ' querying the database and saving blank selections over the new configuration before
            ' LoadCurrentConfig restores them.
            txtUniqueValue.Text = String.Empty
            cbColumnName.SelectedIndex = -1

            lvPreviewFields.Items.Clear()
            LoadCurrentConfig()

        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_LOADING_CONFIGURATION}: {ex.Message}", Color.Red)
        Finally
            _isUpdatingFromCode = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the connector of the current configuration, or Nothing when no configuration is
    ''' loaded or reading it throws. In each case a console message is written. Every caller checks
    ''' for Nothing and returns.
    ''' </summary>
    Private Function GetDatabaseConnector() As IPFDBConnector
        Try
            If mainInstance.ConfigManager Is Nothing OrElse mainInstance.ConfigManager.CurrentInstance Is Nothing Then
                ConsoleView.AddMessage(Locale.NO_CONFIGURATION_LOADED, Color.Orange)
                Return Nothing
            End If

            Return mainInstance.ConfigManager.CurrentInstance.DBConnector
        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.DATABASE_CONNECTION_ERROR}: {ex.Message}", Color.Red)
            If ex.InnerException IsNot Nothing Then
                ConsoleView.AddMessage($"{Locale.DATABASE_CONNECTION_ERROR_DETAILS}: {ex.InnerException.Message}", Color.Red)
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills cbTargetTable with the table names reported by the connector and logs how many were
    ''' found.
    ''' </summary>
    Private Sub LoadTargetTables()
        Try
            ' The combo is cleared before the connector is checked, so a missing connection or an
            ' empty result leaves no stale table names behind.
            cbTargetTable.Items.Clear()

            Dim dbConnector As IPFDBConnector = GetDatabaseConnector()
            If dbConnector Is Nothing Then Return

            Dim tables As List(Of String) = dbConnector.GetAllTableNames()

            If tables IsNot Nothing AndAlso tables.Count > 0 Then
                cbTargetTable.Items.AddRange(tables.ToArray())
                ' InjectPropertyValues fills the {count}-style placeholders in the localized
                ' template from the dictionary keys.
                ConsoleView.AddMessage(InjectPropertyValues(Locale.LOADED_TABLES_FROM_DATABASE, New Dictionary(Of String, String) From {
                                                {"count", tables.Count.ToString()}
                                            }), Color.Green)
            Else
                ConsoleView.AddMessage(Locale.NO_TABLES_FOUND_IN_DATABASE, Color.Orange)
            End If
        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_LOADING_TABLES}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cbColumnName, the choice of unique lookup column. These items are also the allow-list
    ''' that LoadDatabaseRow checks before placing a column name in query text.
    ''' </summary>
    Private Sub LoadColumnNames(tableName As String)
        Try
            cbColumnName.Items.Clear()

            ' The items are already cleared, so an empty table name leaves the combo empty.
            If String.IsNullOrEmpty(tableName) Then Return

            Dim dbConnector As IPFDBConnector = GetDatabaseConnector()
            If dbConnector Is Nothing Then Return

            Dim headers As List(Of String) = dbConnector.GetHeaders(tableName)

            If headers IsNot Nothing AndAlso headers.Count > 0 Then
                cbColumnName.Items.AddRange(headers.ToArray())
                ConsoleView.AddMessage(InjectPropertyValues(Locale.LOADED_COLUMNS_FROM_TABLE, New Dictionary(Of String, String) From {
                                                {"count", headers.Count.ToString()},
                                                {"tableName", tableName}}), Color.Green)
            Else
                ConsoleView.AddMessage(InjectPropertyValues(Locale.NO_COLUMNS_FOUND_IN_TABLE, New Dictionary(Of String, String) From {
                                        {"tableName", tableName}
                                    }), Color.Orange)
            End If
        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_LOADING_COLUMNS}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the mapping and all selections from the current configuration. Each step needs the
    ''' one before it: tables are listed before one is picked, and column names are loaded before
    ''' the saved column is set.
    ''' </summary>
    Private Sub LoadCurrentConfig()
        ' With no ConfigManager, the view is left exactly as it was. With no current instance, the
        ' mapping is emptied.
        If mainInstance.ConfigManager Is Nothing Then Return

        Dim currentConfig As IPFConfigInstance = mainInstance.ConfigManager.CurrentInstance
        If currentConfig Is Nothing Then
            _propertyFields.Clear()
            Return
        End If

        ' The grid and list are disabled during the reload so user edits cannot reach objects that
        ' are being replaced. They are enabled again at the end.
        dgvFields.Enabled = False
        lvPreviewFields.Enabled = False

        ' Saved links are loaded first, so LoadSchemaHeaders reconciles them against the table's
        ' columns instead of creating default templates.
        _propertyFields.Clear()
        If currentConfig.PropertiesLinks IsNot Nothing Then
            For Each field In currentConfig.PropertiesLinks
                _propertyFields.Add(field)
            Next
        End If

        LoadTargetTables()

        If Not String.IsNullOrEmpty(currentConfig.SelectedTableName) Then
            ' LoadSchemaHeaders gives _isUpdatingFromCode back the value it found, so the flag
            ' set by OnConfigChanged still holds the change handlers back here. The preview row
            ' is therefore loaded directly once the unique value is restored.
            cbTargetTable.Text = currentConfig.SelectedTableName
            LoadSchemaHeaders(currentConfig.SelectedTableName)
            ' Loaded after the schema so that the combo already holds the table's columns when the
            ' saved unique column is assigned below.
            LoadColumnNames(currentConfig.SelectedTableName)

            If Not String.IsNullOrEmpty(currentConfig.SelectedUniqueColumnName) Then
                cbColumnName.Text = currentConfig.SelectedUniqueColumnName
            End If

            If Not String.IsNullOrEmpty(currentConfig.SelectedUniqueValue) Then
                txtUniqueValue.Text = currentConfig.SelectedUniqueValue
                LoadDatabaseRow()
            End If
        End If

        dgvFields.Enabled = True
        lvPreviewFields.Enabled = True
    End Sub

    ''' <summary>
    ''' Brings _propertyFields in line with the columns of tableName. If there are no fields yet,
    ''' one default mapping is created per column. Otherwise mappings for vanished columns are
    ''' dropped and new columns are appended, so the user's existing mappings are kept.
    ''' </summary>
    Private Sub LoadSchemaHeaders(tableName As String)
        Try
            If String.IsNullOrEmpty(tableName) Then Return

            Dim dbConnector As IPFDBConnector = GetDatabaseConnector()
            If dbConnector Is Nothing Then Return

            Dim currentConfig As IPFConfigInstance = mainInstance.ConfigManager.CurrentInstance
            ' Foreign key expansion is used only when the configuration enables it and its depth
            ' limit is above zero. Otherwise depth 0 requests only the table's own columns.
            Dim expandFK As Boolean = If(currentConfig IsNot Nothing, currentConfig.ExpandForeignKeys, False)

            Dim maxDepth As Integer = If(currentConfig IsNot Nothing, currentConfig.FKExpansionDepthLimit, 0)

            Dim headers As List(Of String)
            If expandFK AndAlso maxDepth > 0 Then

                headers = dbConnector.GetHeaders(tableName, maxDepth)
                ConsoleView.AddMessage(InjectPropertyValues(Locale.LOADING_SCHEMA_WITH_FK_EXPANSION, New Dictionary(Of String, String) From {
                                                {"maxDepth", maxDepth.ToString()}
                                            }), Color.Blue)
            Else

                headers = dbConnector.GetHeaders(tableName, 0)
            End If

            ' With no headers, the method returns before touching _propertyFields, so existing
            ' mappings survive a failed or empty schema read.
            If headers Is Nothing OrElse headers.Count = 0 Then
                ConsoleView.AddMessage(InjectPropertyValues(Locale.NO_COLUMNS_FOUND_IN_TABLE, New Dictionary(Of String, String) From {
                                        {"tableName", tableName}
                                    }), Color.Orange)
                Return
            End If
            ' The caller's guard value is saved and restored instead of being reset to False. When
            ' this runs inside OnConfigChanged, the flag therefore stays raised afterwards.
            Dim wasUpdatingFromCode As Boolean = _isUpdatingFromCode
            _isUpdatingFromCode = True
            Try

                ' Defaults for a new column: selected, Custom group, SolidWorks name equal to the
                ' column name, empty value and Text type.
                If _propertyFields.Count = 0 Then
                    For Each columnName As String In headers
                        Dim newField As New IPFDBFieldProperty() With {
                            .IsSelected = True,
                            .DBFieldName = columnName,
                            .SWDestinyGroup = IPFDBFunctions.IPFPropertyDestinyGroup_e.Custom,
                            .SWFieldName = columnName,
                            .SWFieldValue = String.Empty,
                            .SWFieldType = swCustomInfoType_e.swCustomInfoText
                        }
                        _propertyFields.Add(newField)
                    Next
                    ConsoleView.AddMessage(InjectPropertyValues(Locale.LOADED_FIELD_TEMPLATES_FROM_SCHEMA, New Dictionary(Of String, String) From {
                                                {"count", _propertyFields.Count.ToString()}
                                            }), Color.Green)
                    Call UpdateSelectAllCheckboxes()
                Else

                    ' Names are compared without regard to case, so a mapping for "PartNo" still
                    ' matches a header "PARTNO".
                    Dim currentHeadersSet As New HashSet(Of String)(headers, StringComparer.OrdinalIgnoreCase)
                    Dim fieldsToRemove As New List(Of IPFDBFieldProperty)()

                    ' Obsolete fields are collected first and removed afterwards, because removing
                    ' items from the BindingList while enumerating it would invalidate the
                    ' enumerator.
                    For Each field As IPFDBFieldProperty In _propertyFields

                        If Not currentHeadersSet.Contains(field.DBFieldName) Then
                            fieldsToRemove.Add(field)
                        End If
                    Next

                    For Each fieldToRemove In fieldsToRemove
                        _propertyFields.Remove(fieldToRemove)
                    Next

                    If fieldsToRemove.Count > 0 Then
                        ConsoleView.AddMessage(InjectPropertyValues(Locale.REMOVED_OBSOLETE_FIELDS, New Dictionary(Of String, String) From {
                                                        {"count", fieldsToRemove.Count.ToString()}
                                                    }), Color.Orange)
                    End If

                    ' The set is built after the removals, so it holds only fields that are kept.
                    ' Example: fields A, B, C and headers b, C, D give A removed, B and C kept, D
                    ' appended; the message reports 1 added and 3 in total.
                    Dim existingDbFields As New HashSet(Of String)(_propertyFields.Select(Function(f) f.DBFieldName), StringComparer.OrdinalIgnoreCase)
                    Dim newFieldsCount As Integer = 0

                    For Each columnName As String In headers

                        If Not existingDbFields.Contains(columnName) Then

                            Dim newField As New IPFDBFieldProperty() With {
                                .IsSelected = True,
                                .DBFieldName = columnName,
                                .SWDestinyGroup = IPFDBFunctions.IPFPropertyDestinyGroup_e.Custom,
                                .SWFieldName = columnName,
                                .SWFieldValue = String.Empty,
                                .SWFieldType = swCustomInfoType_e.swCustomInfoText
                            }
                            _propertyFields.Add(newField)
                            newFieldsCount += 1
                        End If
                    Next

                    If newFieldsCount > 0 Then
                        ConsoleView.AddMessage(InjectPropertyValues(Locale.ADDED_NEW_FIELDS_FROM_SCHEMA, New Dictionary(Of String, String) From {
                                                        {"addedCount", newFieldsCount.ToString()},
                                                        {"totalCount", _propertyFields.Count.ToString()}
                                                    }), Color.Green)
                    Else
                        ConsoleView.AddMessage(InjectPropertyValues(Locale.SCHEMA_VALIDATED_ALL_FIELDS_UP_TO_DATE, New Dictionary(Of String, String) From {
                                                        {"count", _propertyFields.Count.ToString()}
                                                    }), Color.Green)
                    End If

                    ' Recomputes the tri-state of the select-all boxes, since removals and
                    ' additions change how many fields are selected.
                    Call UpdateSelectAllCheckboxes()
                End If
            Finally
                _isUpdatingFromCode = wasUpdatingFromCode
            End Try

        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_LOADING_SCHEMA_HEADERS}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the row whose chosen column equals the unique value, writes each mapped column's
    ''' value into its field's SWFieldValue, and rebuilds the preview list from _propertyFields.
    ''' </summary>
    Private Sub LoadDatabaseRow()
        Try
            ' The preview is cleared first, so any early return or failed lookup leaves it empty.
            ' GetImportProperties treats an empty preview as nothing to import.
            lvPreviewFields.Items.Clear()

            ' Table, column and value are checked in this order, and each missing one stops the
            ' load with its own console message.
            If String.IsNullOrEmpty(cbTargetTable.Text) Then
                ConsoleView.AddMessage(Locale.PLEASE_SELECT_TABLE_FIRST, Color.Orange)
                Return
            End If

            If String.IsNullOrEmpty(cbColumnName.Text) Then
                ConsoleView.AddMessage(Locale.PLEASE_SELECT_UNIQUE_COLUMN_FIRST, Color.Orange)
                Return
            End If

            If String.IsNullOrEmpty(txtUniqueValue.Text) Then
                ConsoleView.AddMessage(Locale.ENTER_UNIQUE_VALUE_TO_LOAD_ROW, Color.Blue)
                Return
            End If

            Dim dbConnector As IPFDBConnector = GetDatabaseConnector()
            If dbConnector Is Nothing Then Return

            Dim tableName As String = cbTargetTable.Text
            Dim columnName As String = cbColumnName.Text
            Dim uniqueValue As String = txtUniqueValue.Text

            Dim currentConfig As IPFConfigInstance = mainInstance.ConfigManager.CurrentInstance
            Dim expandFK As Boolean = If(currentConfig IsNot Nothing, currentConfig.ExpandForeignKeys, False)
            ' When there is no configuration, expandFK is False, so the default depth of 1 is
            ' never used for a query.
            Dim maxDepth As Integer = If(currentConfig IsNot Nothing, currentConfig.FKExpansionDepthLimit, 1)

            Dim rowData As DataTable
            ' The expanded lookup returns one flattened row that can include columns reached
            ' through foreign keys up to maxDepth levels.
            If expandFK AndAlso maxDepth > 0 Then
                rowData = dbConnector.GetFlattenedRowAsDataTable(tableName, columnName, uniqueValue, expandFK, maxDepth)

                If rowData IsNot Nothing AndAlso rowData.Rows.Count > 0 Then
                    ConsoleView.AddMessage(InjectPropertyValues(Locale.LOADED_ROW_WITH_FK_EXPANSION, New Dictionary(Of String, String) From {
                                                {"fieldsCount", rowData.Columns.Count.ToString()},
                                                {"maxDepth", maxDepth.ToString()}
                                            }), Color.Green)
                End If
            Else
                ' Only names listed by the database may be placed in the query text
                If Not cbTargetTable.Items.Contains(tableName) Then
                    ConsoleView.AddMessage(Locale.PLEASE_SELECT_TABLE_FIRST, Color.Orange)
                    Return
                End If
                If Not cbColumnName.Items.Contains(columnName) Then
                    ConsoleView.AddMessage(Locale.PLEASE_SELECT_UNIQUE_COLUMN_FIRST, Color.Orange)
                    Return
                End If

                ' Only the value goes in as a parameter. The table and column names are placed in
                ' the text after the allow-list checks above.
                Dim query As String = $"SELECT * FROM {tableName} WHERE {columnName} = @value"
                Dim parameters As New Dictionary(Of String, Object) From {
                {"@value", uniqueValue}
            }

                rowData = dbConnector.ExecuteQuery(query, parameters)

                ' Multiple matches produce only a warning. The preview below always uses the first
                ' row.
                If rowData IsNot Nothing AndAlso rowData.Rows.Count > 1 Then
                    ConsoleView.AddMessage(InjectPropertyValues(Locale.WARNING_FOUND_MULTIPLE_ROWS, New Dictionary(Of String, String) From {
                                            {"rowCount", rowData.Rows.Count.ToString()}
                                        }), Color.Orange)
                End If
            End If

            If rowData IsNot Nothing AndAlso rowData.Rows.Count > 0 Then
                ' Raised so that any ItemChecked event raised while items are added is ignored and
                ' does not trigger a save.
                _isUpdatingFromCode = True
                Try

                    Dim row As DataRow = rowData.Rows(0)

                    For Each field As IPFDBFieldProperty In _propertyFields
                        ' Tag holds the field object itself. LvPreviewFields_ItemChecked and
                        ' DgvFields_CellValueChanged use it to find the item that belongs to a
                        ' field.
                        Dim item As New ListViewItem() With {
                            .Tag = field,
                            .Checked = field.IsSelected
                        }

                        ' The item's own Text is left empty and counts as SubItems(0), so the
                        ' columns sit at 1 DBFieldName, 2 group, 3 SW name, 4 value and 5 type.
                        ' DgvFields_CellValueChanged uses these indexes.
                        item.SubItems.Add(field.DBFieldName)
                        item.SubItems.Add(field.SWDestinyGroup.ToString())
                        item.SubItems.Add(field.SWFieldName)

                        Dim fieldValue As String = String.Empty

                        ' A field whose column is missing from the result, or whose value is
                        ' DBNull, gets an empty string.
                        If rowData.Columns.Contains(field.DBFieldName) Then
                            Dim val As Object = row(field.DBFieldName)
                            fieldValue = If(val IsNot Nothing AndAlso Not IsDBNull(val), val.ToString(), String.Empty)
                        End If

                        ' The fetched value is stored on the field, so a later GetImportProperties
                        ' carries it together with the mapping.
                        field.SWFieldValue = fieldValue
                        item.SubItems.Add(fieldValue)

                        item.SubItems.Add(field.SWFieldType.ToString())
                        lvPreviewFields.Items.Add(item)
                    Next
                    ConsoleView.AddMessage(InjectPropertyValues(Locale.PREVIEWING_FIELDS_FROM_DATABASE_ROW, New Dictionary(Of String, String) From {
                                                {"count", lvPreviewFields.Items.Count.ToString()}
                                            }), Color.Green)
                Finally
                    _isUpdatingFromCode = False
                End Try
            Else
                ConsoleView.AddMessage(InjectPropertyValues(Locale.NO_ROW_FOUND_WITH_VALUE, New Dictionary(Of String, String) From {
                                        {"columnName", columnName},
                                        {"uniqueValue", uniqueValue}
                                    }), Color.Orange)
            End If

        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_LOADING_DATABASE_ROW}: {ex.Message}", Color.Red)
            If ex.InnerException IsNot Nothing Then
                ConsoleView.AddMessage($"{Locale.DATABASE_CONNECTION_ERROR_DETAILS}: {ex.InnerException.Message}", Color.Red)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Converts every selected mapping into an IPFDBProperty for the import. Nothing is returned
    ''' until a row has been previewed, because the check below requires preview items. The list it
    ''' returns may be empty but is never Nothing.
    ''' </summary>
    Public Function GetImportProperties() As List(Of IPFDBProperty)

        Dim properties As New List(Of IPFDBProperty)()

        Try
            If mainInstance.ConfigManager Is Nothing OrElse mainInstance.ConfigManager.CurrentInstance Is Nothing Then
                ConsoleView.AddMessage(Locale.NO_CONFIGURATION_LOADED_CANNOT_GET_PROPERTIES, Color.Red)
                Return properties
            End If

            ' The preview count acts as a gate only. The properties themselves are taken from
            ' _propertyFields, not from the list items.
            If lvPreviewFields.Items.Count = 0 Then
                ConsoleView.AddMessage(Locale.NO_FIELDS_AVAILABLE_FOR_IMPORT, Color.Orange)
                Return properties
            End If

            Dim currentConfig As IPFConfigInstance = mainInstance.ConfigManager.CurrentInstance

            ' Selection is read from IsSelected, which the grid, the preview checkboxes and the
            ' select-all boxes all write.
            Dim selectedFields As List(Of IPFDBFieldProperty) = _propertyFields.Where(Function(f) f.IsSelected).ToList()

            For Each field In selectedFields
                Dim convertedField As IPFDBProperty = SybeTia.CLib.Helpers.ObjectHelper.GetConvertedObject(Of IPFDBProperty)(field)
                properties.Add(convertedField)
            Next

            ' An exception part way through is logged, and the items already converted stay in the
            ' returned list.
            ConsoleView.AddMessage(InjectPropertyValues(Locale.PREPARED_PROPERTIES_FOR_IMPORT, New Dictionary(Of String, String) From {
                                        {"count", properties.Count.ToString()}
                                    }))

        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_PREPARING_IMPORT_PROPERTIES}: {ex.Message}", Color.Red)
        End Try

        Return properties
    End Function

    ''' <summary>
    ''' Writes the mapping and the current table, column and value selections into the current
    ''' configuration and persists it. Each user edit handled in this class ends with this call.
    ''' </summary>
    Public Sub SaveCurrentConfig()
        Try
            If mainInstance.ConfigManager Is Nothing OrElse mainInstance.ConfigManager.CurrentInstance Is Nothing Then
                Return
            End If

            Dim currentConfig As IPFConfigInstance = mainInstance.ConfigManager.CurrentInstance
            ' ToList gives the configuration a list of its own, so later changes to
            ' _propertyFields do not alter its membership.
            currentConfig.PropertiesLinks = _propertyFields.ToList()

            ' The selections are stored as combo text, and LoadCurrentConfig restores them by
            ' assigning that text back.
            currentConfig.SelectedTableName = cbTargetTable.Text
            currentConfig.SelectedUniqueColumnName = cbColumnName.Text
            currentConfig.SelectedUniqueValue = txtUniqueValue.Text

            mainInstance.ConfigManager.SaveCurrentConfig()

        Catch ex As Exception
            ' Save errors are shown in a message box rather than on the console, so the user sees
            ' them even with the console hidden.
            MessageBox.Show($"{Locale.ERROR_SAVING_CONFIGURATION}: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the preview from the values already stored on each field, without querying the
    ''' database. It uses the same sub-item layout as LoadDatabaseRow.
    ''' </summary>
    Private Sub RefreshListView()
        _isUpdatingFromCode = True
        Try
            lvPreviewFields.Items.Clear()

            For Each field In FlattenFieldNodes(_propertyFields)
                Dim item As New ListViewItem() With {
                    .Tag = field,
                    .Checked = field.IsSelected
                }

                item.SubItems.Add(field.DBFieldName)
                item.SubItems.Add(field.SWDestinyGroup.ToString())
                item.SubItems.Add(field.SWFieldName)
                item.SubItems.Add(field.SWFieldValue)
                item.SubItems.Add(field.SWFieldType.ToString())

                lvPreviewFields.Items.Add(item)
            Next
        Finally
            _isUpdatingFromCode = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new list holding the given nodes in their original order.
    ''' </summary>
    Private Function FlattenFieldNodes(nodes As IEnumerable(Of IPFDBFieldProperty)) As List(Of IPFDBFieldProperty)

        Dim result As New List(Of IPFDBFieldProperty)()

        For Each node As IPFDBFieldProperty In nodes
            result.Add(node)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Copies a preview checkbox change onto its field, updates the select-all boxes and saves.
    ''' </summary>
    Private Sub LvPreviewFields_ItemChecked(sender As Object, e As ItemCheckedEventArgs)

        ' Items checked by code while the guard is up are ignored here.
        If _isUpdatingFromCode Then Return

        Try
            _isUpdatingFromCode = True

            ' An item whose Tag is not a field mapping is skipped and triggers no save.
            Dim field As IPFDBFieldProperty = TryCast(e.Item.Tag, IPFDBFieldProperty)
            If field IsNot Nothing Then
                field.IsSelected = e.Item.Checked
                Call UpdateSelectAllCheckboxes()
                Call SaveCurrentConfig()
            End If
        Finally
            _isUpdatingFromCode = False
        End Try
    End Sub

    ''' <summary>
    ''' Finds the preview item whose Tag is this exact object and copies its IsSelected onto the
    ''' checkbox, stopping at the first match.
    ''' </summary>
    Private Sub UpdateListViewItem(fieldNode As IPFDBFieldProperty)

        For Each item As ListViewItem In lvPreviewFields.Items
            If item.Tag Is fieldNode Then
                item.Checked = fieldNode.IsSelected
                Return
            End If
        Next
    End Sub

    Private Sub FieldNodes_ListChanged(sender As Object, e As ListChangedEventArgs)
        If _isUpdatingFromCode Then Return

    End Sub

    ''' <summary>
    ''' A checkbox cell normally commits only when it loses focus. Committing on the dirty state
    ''' makes CellValueChanged fire on the click itself.
    ''' </summary>
    Private Sub DgvFields_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)

        ' Only checkbox columns are committed early. Text and combo cells keep the usual commit
        ' behavior.
        If dgvFields.IsCurrentCellDirty AndAlso TypeOf dgvFields.CurrentCell.OwningColumn Is DataGridViewCheckBoxColumn Then
            dgvFields.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Commits and ends the edit when a checkbox cell is clicked. Header clicks have a negative
    ''' index and are ignored.
    ''' </summary>
    Private Sub DgvFields_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return

        If TypeOf dgvFields.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then

            dgvFields.CommitEdit(DataGridViewDataErrorContexts.Commit)
            dgvFields.EndEdit()
        End If
    End Sub
    ''' <summary>
    ''' Copies a grid edit onto the matching preview item, updates the select-all boxes and saves.
    ''' The field itself is already updated through the binding.
    ''' </summary>
    Private Sub DgvFields_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        If _isUpdatingFromCode OrElse e.RowIndex < 0 Then Return

        Try
            _isUpdatingFromCode = True

            ' The row index maps straight to _propertyFields because the grid is bound to that
            ' list and rows cannot be added or deleted.
            Dim field As IPFDBFieldProperty = _propertyFields(e.RowIndex)

            For Each item As ListViewItem In lvPreviewFields.Items
                Dim itemField As IPFDBFieldProperty = TryCast(item.Tag, IPFDBFieldProperty)
                If itemField Is field Then
                    item.Checked = itemField.IsSelected

                    ' Sub-items 2, 3 and 5 hold group, name and type. The count checks skip
                    ' indexes an item does not have, and the value at 4 is not edited in the grid.
                    If item.SubItems.Count > 2 Then
                        item.SubItems(2).Text = itemField.SWDestinyGroup.ToString()
                    End If
                    If item.SubItems.Count > 3 Then
                        item.SubItems(3).Text = itemField.SWFieldName
                    End If
                    If item.SubItems.Count > 5 Then
                        item.SubItems(5).Text = itemField.SWFieldType.ToString()
                    End If

                    Exit For
                End If
            Next

            ' Runs for every cell change, not only for the Import column.
            UpdateSelectAllCheckboxes()

            Call SaveCurrentConfig()
        Finally
            _isUpdatingFromCode = False
        End Try
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvPreviewFields.SelectedIndexChanged

    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs)

    End Sub

    ''' <summary>
    ''' A new table reconciles the mapping against its schema, reloads the unique-column choices and
    ''' saves. An empty selection only saves.
    ''' </summary>
    Private Sub cbTargetTable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTargetTable.SelectedIndexChanged
        If _isUpdatingFromCode Then Return

        Try
            If Not String.IsNullOrEmpty(cbTargetTable.Text) Then
                LoadSchemaHeaders(cbTargetTable.Text)
                LoadColumnNames(cbTargetTable.Text)
            End If

            Call SaveCurrentConfig()
        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_HANDLING_TABLE_SELECTION}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a unique column only saves the choice. The row is looked up again on the next
    ''' change to the unique value.
    ''' </summary>
    Private Sub cbColumnName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbColumnName.SelectedIndexChanged
        If _isUpdatingFromCode Then Return

        Try

            Call SaveCurrentConfig()

        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_HANDLING_COLUMN_SELECTION}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Each text change runs a full row lookup and a save. Typing "123" queries the value "1", then
    ''' "12", then "123".
    ''' </summary>
    Private Sub txtUniqueValue_TextChanged(sender As Object, e As EventArgs) Handles txtUniqueValue.TextChanged
        If _isUpdatingFromCode Then Return

        Try
            LoadDatabaseRow()

            Call SaveCurrentConfig()

        Catch ex As Exception
            ConsoleView.AddMessage($"{Locale.ERROR_HANDLING_UNIQUE_VALUE_CHANGE}: {ex.Message}", Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on a change that follows a MouseDown on one of the boxes and happens outside a
    ''' programmatic update.
    ''' </summary>
    Private Sub ChkSelectAllFieldsAndPreview_CheckStageChanged(sender As Object, e As EventArgs)
        If _isUpdatingFromCode OrElse Not _isUserRequest Then Return

        ' The flag is consumed here, so one click is handled once and a later change made by code
        ' is ignored.
        _isUserRequest = False
        Dim chkBox As CheckBox = CType(sender, CheckBox)
        HandleSelectAllCheckbox(chkBox.CheckState)
    End Sub

    ''' <summary>
    ''' Applies a select-all box state to every field, both select-all boxes, the grid and the
    ''' preview, then saves once.
    ''' </summary>
    Private Sub HandleSelectAllCheckbox(ByVal checkState As CheckState)
        Try
            _isUpdatingFromCode = True
            ' Only Checked selects all. Unchecked and Indeterminate both clear every field, and
            ' UpdateSelectAllCheckboxes then shows Unchecked.
            Dim selectAll As Boolean = (checkState = CheckState.Checked)

            ' The other box is set to match while the guard is up, so its CheckStateChanged does
            ' not run this method a second time.
            If chkSelectAllFields.CheckState <> checkState Then chkSelectAllFields.CheckState = checkState
            If chkSelectAllPreview.CheckState <> checkState Then chkSelectAllPreview.CheckState = checkState

            For Each field As IPFDBFieldProperty In _propertyFields
                field.IsSelected = selectAll
            Next

            ' The field values were changed directly rather than through the grid, so Refresh is
            ' needed to redraw the bound checkbox cells.
            dgvFields.Refresh()

            For Each item As ListViewItem In lvPreviewFields.Items
                Dim field As IPFDBFieldProperty = TryCast(item.Tag, IPFDBFieldProperty)
                If field IsNot Nothing Then item.Checked = field.IsSelected
            Next

            ' Turns the requested state into the real one. For example, an Indeterminate click
            ' ends as Unchecked because every field is now cleared.
            UpdateSelectAllCheckboxes()
            Call SaveCurrentConfig()
        Finally
            _isUpdatingFromCode = False
        End Try
    End Sub

    ''' <summary>
    ''' Sets both select-all boxes from the field selection. No fields or none selected gives
    ''' Unchecked, all selected gives Checked, and anything else gives Indeterminate.
    ''' </summary>
    Private Sub UpdateSelectAllCheckboxes()

        ' An empty mapping is shown as Unchecked rather than Checked, even though "every field
        ' selected" holds trivially.
        If _propertyFields.Count = 0 Then
            _isUpdatingFromCode = True
            Try
                chkSelectAllFields.CheckState = CheckState.Unchecked
                chkSelectAllPreview.CheckState = CheckState.Unchecked
            Finally
                _isUpdatingFromCode = False
            End Try
            Return
        End If

        ' Example: 3 of 5 fields selected gives Indeterminate, and 5 of 5 gives Checked.
        Dim selectedCount As Integer = _propertyFields.Where(Function(f As IPFDBFieldProperty) f.IsSelected).ToList().Count
        Dim totalCount As Integer = _propertyFields.Count
        Dim targetState As CheckState

        If selectedCount = 0 Then
            targetState = CheckState.Unchecked
        ElseIf selectedCount = totalCount Then
            targetState = CheckState.Checked
        Else
            targetState = CheckState.Indeterminate
        End If

        _isUpdatingFromCode = True
        Try

            ' Each box is assigned only when its state differs, and the guard is up, so
            ' CheckStateChanged does not start a select-all pass.
            If chkSelectAllFields.CheckState <> targetState Then
                chkSelectAllFields.CheckState = targetState
            End If

            If chkSelectAllPreview.CheckState <> targetState Then
                chkSelectAllPreview.CheckState = targetState
            End If

        Finally
            _isUpdatingFromCode = False
        End Try
    End Sub

    ''' <summary>
    ''' Marks the next CheckStateChanged on either select-all box as a user request.
    ''' </summary>
    Private Sub chkSelectAllFieldsAndPreview_MouseDown(sender As Object, e As MouseEventArgs)
        Me._isUserRequest = True
    End Sub

End Class
