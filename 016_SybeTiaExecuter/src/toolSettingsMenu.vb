' Edits the configurations of one tool: a combo box lists the shared configuration list, and the
' selected one is shown as rows of editor controls in a TableLayoutPanel. SetCfgs has to run
' first, because the handlers read CONFIGS. Selecting a config marks it as the startup default,
' applies it to the tool and rebuilds the editor rows. Editor change events carry an
' MCUIControlTag whose Identifier PropertiesLink maps to a property name, so a new value is
' written into the selected config, pushed to ExecuterSingleton, used to show or collapse
' dependent rows, and applied to the tool after a short debounce timer. Add, delete and in-place
' rename keep the list, the combo box and ExecuterSingleton in step.
Imports AdvancedDataGridView
Imports SybeTia.CCLib
Imports SybeTia.CCLib.[Const]
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.[Interface]
Imports SybeTia.CCLib.Models

Partial Public Class toolSettingsMenu
    Inherits UserControl

    ''' <summary>
    ''' Tool whose configurations are edited. Its locale drives property titles and editors, its
    ''' ToolData.ID keys every ExecuterSingleton call, and it receives SetCurrentConfig.
    ''' </summary>
    Private Property mcetool As IMCETool

    ''' <summary>
    ''' Holds the same List instance passed to SetCfgs, not a copy, so Add and RemoveAt here also
    ''' change the caller's list.
    ''' </summary>
    Private Property CONFIGS As List(Of MCEToolConfig)

    ' Mapeo de propiedades a sus controles
    Private Property PropertyControls As New Dictionary(Of String, List(Of Control))

    ' Mapeo de propiedades a su fila en la tabla
    Private Property PropertyRows As New Dictionary(Of String, Integer)

    ' Debounce para SetCurrentConfig
    Private ReadOnly _setCurrentConfigDebounceTimer As New Timer()
    ''' <summary>
    ''' Last config queued by QueueSetCurrentConfig. It is not cleared after the tick, so it stays
    ''' until the next queue call overwrites it.
    ''' </summary>
    Private _pendingSetCurrentConfig As MCEToolConfig

    ''' <summary>
    ''' Only stores the tool and wires the timer. CONFIGS stays Nothing until SetCfgs is called, so
    ''' the add, delete and rename handlers depend on that call.
    ''' </summary>
    Public Sub New(ByRef ToolInstance As IMCETool)

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        mcetool = ToolInstance

        ' Configurar el timer de debounce globalmente
        _setCurrentConfigDebounceTimer.Interval = 15
        ' With a 15 ms interval, changes that arrive less than 15 ms apart keep restarting the
        ' timer, so only the last queued config reaches SetCurrentConfig.
        AddHandler _setCurrentConfigDebounceTimer.Tick, AddressOf SetCurrentConfigDebounceTimer_Tick

        SetStyle(ControlStyles.ContainerControl, False)
    End Sub

    Public Sub SetCfgs(ByRef Configurations As List(Of MCEToolConfig))
        CONFIGS = Configurations
        ' The default is the first config flagged StartingUpDefault, or else the first in the
        ' list. CONFIGS.First() is evaluated as the fallback argument before the search, so an
        ' empty list throws InvalidOperationException.
        Dim defaultcfgID As String = CONFIGS.Where(Function(targetcfg) targetcfg.StartingUpDefault).FirstOrDefault(CONFIGS.First()).ID
        ' Clearing DataSource first makes the ComboBox rebind even when the same List instance is
        ' assigned again, so added, removed or renamed items show up. The same pair recurs in the
        ' add, delete and mouse-leave handlers.
        cbConfigs.DataSource = Nothing
        cbConfigs.DataSource = CONFIGS
        ' Looking the default up again by ID selects the first config carrying that ID. The
        ' selection change leads to cbConfigs_SelectedValueChanged, which flags the config,
        ' applies it and builds its rows.
        cbConfigs.SelectedItem = CONFIGS.Where(Function(cfg) cfg.ID = defaultcfgID).First()
    End Sub

    ''' <summary>
    ''' Header texts come from the application locale in LocalesManager, while the property editors
    ''' use mcetool.GetLocale(), so the two can differ.
    ''' </summary>
    Public Sub SettingsLoad() Handles Me.Load
        LabelConfigsTitle.UseCompatibleTextRendering = False
        btnAddNewConfig.UseCompatibleTextRendering = False
        btnDeleteConfig.UseCompatibleTextRendering = False

        LabelConfigsTitle.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.CONFIGURATIONS_MENU_CURRENT_CONFIGURATION_TITLE
        btnAddNewConfig.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ADD_TITLE
        btnDeleteConfig.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DELETE_TITLE

    End Sub

    Private Sub cbConfigs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbConfigs.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' ID of the config whose editor rows are built now. LoadPropertiesView skips a rebuild for
    ''' this ID, and the rename handlers use it to find the config being renamed.
    ''' </summary>
    Private currentLoadedCfgID As String = String.Empty

    ''' <summary>
    ''' Keeps a single startup default: every config is cleared, only the one with the selected ID
    ''' is set, and each config is then pushed to ExecuterSingleton so its stored flag matches.
    ''' Unlike editor changes, this path calls SetCurrentConfig on the tool directly, without the
    ''' debounce.
    ''' </summary>
    Private Sub cbConfigs_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbConfigs.SelectedValueChanged
        Dim selectedConfig As MCEToolConfig = CType(cbConfigs.SelectedItem, MCEToolConfig)

        Try
            If Not cbConfigs.SelectedItem Is Nothing Then

                ' Iterates a snapshot from ToList(). Matching is by ID, so selectedConfig becomes
                ' the list's own instance before the view is loaded.
                For Each cfg In CONFIGS.ToList()
                    cfg.StartingUpDefault = False
                    If cfg.ID = selectedConfig.ID Then
                        cfg.StartingUpDefault = True
                        mcetool.SetCurrentConfig(cfg)
                        selectedConfig = cfg
                    End If

                    ' Sincronizar con ExecuterSingleton
                    ExecuterSingleton.instance.Update(mcetool.ToolData.ID, cfg)
                Next

                ' When this runs again for the config already shown, for example after a rebind,
                ' the ID check inside LoadPropertiesView leaves the existing editors and their
                ' values untouched.
                LoadPropertiesView(selectedConfig)
            End If
        Catch ex As Exception
            ' Exceptions are logged with category Error under the name MCE-LOAD-SELECTEDVALUE and
            ' are not rethrown.
            MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(New CLib.Models.Log With {.Name = "MCE-LOAD-SELECTEDVALUE", .Category = CLib.[Const].LogCategory_e.Error, .Value = ex.ToString})
        End Try

    End Sub

    ''' <summary>
    ''' Each property takes two table rows. Its editors sit at an even row, recorded in
    ''' PropertyRows, and a separator Panel sits in the row after it. UpdatePropertyDependencies
    ''' relies on this layout by treating rowIndex + 1 as the separator.
    ''' </summary>
    Public Sub LoadPropertiesView(selectedConfig As MCEToolConfig)
        Try
            ' The view is rebuilt only when a different ID is selected. A config with zero
            ' properties clears the previous fields and records its own ID.
            If Not selectedConfig.ID = currentLoadedCfgID Then
                ' Limpiar controles existentes
                Dim oldControls = tlPanelCurrentConfigurationValues.Controls.Cast(Of Control)().ToArray()
                ' Controls.Clear removes the controls without disposing them, so they are disposed
                ' explicitly from the snapshot taken before clearing.
                tlPanelCurrentConfigurationValues.Controls.Clear()
                For Each oldControl In oldControls
                    oldControl.Dispose()
                Next
                ' The three maps are rebuilt along with the controls. Stale identifiers or row
                ' indices would otherwise route edits or visibility changes to controls that are
                ' gone.
                PropertiesLink.Clear()
                PropertyControls.Clear()
                PropertyRows.Clear()

                ' Recorded before the controls are built, so this ID counts as loaded even if
                ' building stops with an exception.
                currentLoadedCfgID = selectedConfig.ID

                If selectedConfig.Properties.Count > 0 Then
                    ' Configurar la tabla para propiedades y separadores
                    Dim currentRow As Integer = 0
                    Dim currentColumn As Integer = 0
                    ' The column count comes from the panel's designer layout, and the span rule
                    ' below is computed against it.
                    Dim numColumns As Integer = tlPanelCurrentConfigurationValues.ColumnCount

                    ' Starts with two spare rows and adds one per separator. With 3 properties,
                    ' RowCount ends at 3 + 2 + 3 = 8, of which rows 0 to 5 hold content.
                    tlPanelCurrentConfigurationValues.RowCount = selectedConfig.Properties.Count + 2

                    ' Agregar propiedades al TableLayoutPanel
                    For Each prop In selectedConfig.Properties

                        Dim propControls As List(Of Control)

                        ' List properties get a title label plus a button that opens
                        ' PropertyListSelectionMenu. All other properties use whatever editors
                        ' they build for the tool's locale.
                        If prop.IsList Then
                            ' Para ListMCProperties, crear controles personalizados
                            propControls = Me.CreateListPropertyView(prop)
                        Else

                            ' Para otras propiedades, usar GetView()
                            propControls = prop.GetView(mcetool.GetLocale())
                        End If

                        ' Keyed by Name, so a later property with the same name replaces the
                        ' earlier entry for dependency updates.
                        PropertyControls(prop.Name) = propControls
                        PropertyRows(prop.Name) = currentRow

                        ' Check if property is decoder editor and add button click event request
                        If prop.IsDecoderActive Then
                            ' Only the first Button among the property's controls gets the decoder
                            ' editor click handler.
                            AddDecoderEventRequestToButtonControl(propControls)
                        End If

                        ' Reset columnate
                        Dim controlsCount = propControls.Count
                        ' Controls are placed left to right in one row, one column each, starting
                        ' at column 0.
                        For Each control In propControls
                            tlPanelCurrentConfigurationValues.Controls.Add(control)
                            tlPanelCurrentConfigurationValues.SetRow(control, currentRow)
                            tlPanelCurrentConfigurationValues.SetColumn(control, currentColumn)

                            ' Only TextBox, ComboBox, CheckBox and NumericUpDown get a change
                            ' handler and a fresh MCUIControlTag, which replaces any Tag the
                            ' property had set. Other controls, such as the decoder and list
                            ' buttons, keep their own tags, which their click handlers read.
                            If AddControl_Changed_EventHandlers(control) Then
                                Dim controlTag As New MCUIControlTag
                                controlTag.ActionType = EventActionType_e.Tool_Configuration
                                control.Tag = controlTag

                                ' Dictionary.Add throws on a repeated Identifier, which would end
                                ' the rebuild in the Catch below.
                                PropertiesLink.Add(controlTag.Identifier, prop.Name)
                            End If

                            ' When a property has fewer controls than columns, its last control
                            ' spans numColumns - (column + 1) columns. With 4 columns and 2
                            ' controls, the second control sits at column 1 with span 2; with 2
                            ' columns and 1 control, the span is 1.
                            If controlsCount < numColumns Then
                                If currentColumn = (controlsCount - 1) Then
                                    Dim currentColumnSpan As Integer = numColumns - (currentColumn + 1)
                                    tlPanelCurrentConfigurationValues.SetColumnSpan(control, currentColumnSpan)
                                End If
                            End If
                            currentColumn += 1
                        Next
                        currentColumn = 0
                        currentRow += 1

                        ' Crear separador
                        Dim separator As New Panel()
                        ' The separator is a light gray Panel spanning all columns, in the odd row
                        ' after the editors.
                        separator.Height = 1
                        separator.Dock = DockStyle.Fill
                        separator.BackColor = Color.LightGray
                        ' RowCount grows by one per separator on top of the initial count + 2.
                        tlPanelCurrentConfigurationValues.RowCount += 1
                        tlPanelCurrentConfigurationValues.RowStyles.Add(New RowStyle(SizeType.Absolute, 1))
                        tlPanelCurrentConfigurationValues.Controls.Add(separator)
                        tlPanelCurrentConfigurationValues.SetRow(separator, currentRow)
                        tlPanelCurrentConfigurationValues.SetColumnSpan(separator, tlPanelCurrentConfigurationValues.ColumnCount)

                        currentRow += 1

                    Next

                    ' Reset all the rowstyles from tlPanel
                    tlPanelCurrentConfigurationValues.RowStyles.Clear()
                    ' Every row, separators included, is reset to AutoSize, which drops the styles
                    ' added in the loop. UpdatePropertyDependencies then sets each separator row
                    ' to 1 or 0 pixels and collapses hidden editor rows, so it must run after this
                    ' reset.
                    For row As Integer = 0 To tlPanelCurrentConfigurationValues.RowCount - 1
                        tlPanelCurrentConfigurationValues.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                    Next

                    ' Set the first columnstyle with the SizeType.Absolute with the width of 200
                    If tlPanelCurrentConfigurationValues.ColumnStyles.Count >= 2 Then

                        ' Column 0 is fixed at 200 pixels and column 1 takes all the remaining
                        ' width. With fewer than two column styles, the existing styles stay as
                        ' they are.
                        tlPanelCurrentConfigurationValues.ColumnStyles(0).SizeType = SizeType.Absolute
                        tlPanelCurrentConfigurationValues.ColumnStyles(0).Width = 200 ' STAYS IN SAME SIZE

                        tlPanelCurrentConfigurationValues.ColumnStyles(1).SizeType = SizeType.Percent
                        tlPanelCurrentConfigurationValues.ColumnStyles(1).Width = 100

                    End If

                    tlPanelCurrentConfigurationValues.PerformLayout()
                    ' Refrescar dependencias
                    UpdatePropertyDependencies(selectedConfig)

                    Me.OnResize()
                End If
            End If
        Catch ex As Exception

            ' Errors during the rebuild are logged under MCE-LOAD-PROPERTYVIEWS, and controls
            ' added before the failure stay in the panel.
            MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(New CLib.Models.Log With {.Name = "MCE-LOAD-PROPERTYVIEWS", .Category = CLib.[Const].LogCategory_e.Error, .Value = ex.ToString})

        End Try

    End Sub

    ''' <summary>
    ''' Builds two controls for a list property: a title label and a button. The title is refreshed
    ''' for the tool's locale first. The button's MCUIControlTag carries the property itself in Data
    ''' for ListPropertyButton_Click. Neither control is one of the four editor types, so
    ''' LoadPropertiesView gives them no change handler or PropertiesLink entry, and edits reach the
    ''' config only through the dialog.
    ''' </summary>
    Private Function CreateListPropertyView(prop As MCProperty) As List(Of Control)
        Dim response As New List(Of Control)

        prop.RefreshTitle(mcetool.GetLocale())

        Dim labelTitle As New Label
        labelTitle.Text = prop.Title
        labelTitle.UseCompatibleTextRendering = False
        labelTitle.AutoSize = True
        labelTitle.Dock = DockStyle.Fill
        labelTitle.TextAlign = ContentAlignment.MiddleLeft
        labelTitle.Margin = New Padding(0)
        response.Add(labelTitle)

        Dim buttonSetProperties As New Button()
        buttonSetProperties.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SetProperties.CONFIG_EXCLUDED_FOLDERS_BUTTON_TITLE
        buttonSetProperties.AutoSize = True
        buttonSetProperties.UseCompatibleTextRendering = False
        buttonSetProperties.Anchor = AnchorStyles.Left
        buttonSetProperties.Dock = DockStyle.None
        buttonSetProperties.Margin = New Padding(279, 2, 0, 2)
        buttonSetProperties.UseVisualStyleBackColor = True

        Dim buttonSetPropertiesCtrl = buttonSetProperties
        Dim buttonTag As New MCUIControlTag()
        buttonTag.ActionType = EventActionType_e.Tool_Configuration
        buttonTag.Data = prop
        buttonSetPropertiesCtrl.Tag = buttonTag
        AddHandler buttonSetPropertiesCtrl.Click, AddressOf ListPropertyButton_Click
        response.Add(buttonSetPropertiesCtrl)

        Return response
    End Function

    ''' <summary>
    ''' Opens PropertyListSelectionMenu for the property in the button's tag; any result other than
    ''' OK returns before any sync. On OK, it syncs the config selected in cbConfigs, then refreshes
    ''' dependent rows and queues the tool update.
    ''' </summary>
    Private Sub ListPropertyButton_Click(sender As Object, e As EventArgs)
        Dim clickBTN As Button = TryCast(sender, Button)
        If clickBTN IsNot Nothing Then

            Dim buttonTag As MCUIControlTag = TryCast(clickBTN.Tag, MCUIControlTag)
            If buttonTag IsNot Nothing Then

                Dim prop As MCProperty = TryCast(buttonTag.Data, MCProperty)
                If prop IsNot Nothing Then

                    Using propListSelector As New PropertyListSelectionMenu(prop)
                        If propListSelector.ShowDialog <> DialogResult.OK Then
                            Exit Sub
                        End If
                    End Using

                    Dim selectedCfg As MCEToolConfig = CType(cbConfigs.SelectedItem, MCEToolConfig)
                    If selectedCfg IsNot Nothing Then
                        ' Sincronizar con ExecuterSingleton
                        ExecuterSingleton.instance.Update(mcetool.ToolData.ID, selectedCfg)

                        ' Actualizar dependencias de propiedades
                        UpdatePropertyDependencies(selectedCfg)

                        ' Actualizar configuración actual
                        QueueSetCurrentConfig(selectedCfg)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps an editor's MCUIControlTag.Identifier to the name of the property it edits.
    ''' OnPropertyValueChange uses it to route a changed value.
    ''' </summary>
    Private PropertiesLink As New Dictionary(Of String, String)
    Private PropertiesControlPropName As New Dictionary(Of String, String)


    ''' <summary>
    ''' Returns after the first Button found, so a property with several buttons has only that one
    ''' wired to the decoder editor. A list without buttons is left unchanged.
    ''' </summary>
    Public Sub AddDecoderEventRequestToButtonControl(ByRef Controls As List(Of Control))
        For Each ctrl In Controls
            If TypeOf ctrl Is Button Then
                AddHandler CType(TryCast(ctrl, Button), Control).Click, AddressOf DecoderEditorPropertyOpenRequest
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Expects the button's Tag to be an MCUIControlTag with MCDEditorInfo in Data; any other tag
    ''' is ignored. The editor opens modally with the allowed objects and the current combo text,
    ''' and ResultedCode is written back to the combo box however the dialog was closed.
    ''' </summary>
    Public Sub DecoderEditorPropertyOpenRequest(sender As Object, e As EventArgs)
        Dim senderCTRL = TryCast(sender, Button)
        If Not senderCTRL Is Nothing Then

            Dim tag = TryCast(senderCTRL.Tag, MCUIControlTag)
            If Not tag Is Nothing Then

                Dim editorInfo As CLib.Models.MCDEditorInfo = TryCast(tag.Data, CLib.Models.MCDEditorInfo)
                If Not editorInfo Is Nothing Then

                    Dim targetDecoderListToSet = editorInfo.PropertyInfo.DecoderAllowedSWObjects
                    Dim DecoderEditor = New ToolDecoderEditorMenu(targetDecoderListToSet, editorInfo.ComboBoxTargetValue.Text, mcetool.ToolData)

                    Using decoderEditorWindow As New UserControlIntegrationForm(DecoderEditor, "MCD Editor")
                        decoderEditorWindow.MinimizeBox = False
                        decoderEditorWindow.MaximizeBox = False
                        decoderEditorWindow.AddCloseEventHandler(DecoderEditor.GetCloseButtons())
                        decoderEditorWindow.ShowDialog()

                        ' If that combo box is one of the editors wired in LoadPropertiesView,
                        ' setting Text raises TextChanged, and the code then flows through
                        ' OnComboBoxValue_Changed into the config.
                        editorInfo.ComboBoxTargetValue.Text = DecoderEditor.ResultedCode
                    End Using

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a handler was attached, which is what makes LoadPropertiesView tag the
    ''' control and link it to its property. ComboBox uses TextChanged, so both typed text and list
    ''' selections count as changes.
    ''' </summary>
    Private Function AddControl_Changed_EventHandlers(control As Control) As Boolean
        Dim action_binded As Boolean = False

        If TypeOf control Is TextBox Then
            AddHandler CType(control, TextBox).TextChanged, AddressOf OnTextBoxValue_Changed
            action_binded = True
        ElseIf TypeOf control Is ComboBox Then
            AddHandler CType(control, ComboBox).TextChanged, AddressOf OnComboBoxValue_Changed
            action_binded = True
        ElseIf TypeOf control Is CheckBox Then
            AddHandler CType(control, CheckBox).CheckedChanged, AddressOf OnCheckbox_Changed
            action_binded = True
        ElseIf TypeOf control Is NumericUpDown Then
            AddHandler CType(control, NumericUpDown).ValueChanged, AddressOf OnNumericUpDown_Changed
            action_binded = True
        End If

        Return action_binded
    End Function

    ''' <summary>
    ''' A dependency holds when the first Option property that lists an option with this name has, as
    ''' its Value, an MCProperty of that same name. If no such option carries the name, it is not
    ''' satisfied.
    ''' </summary>
    Private Function IsDependencySatisfied(dependencyName As String, config As MCEToolConfig) As Boolean
        ' Buscar la propiedad help en la configuración
        For Each prop In config.Properties
            If prop.Type = MCPropertyType_e.Option Then
                For Each helpoption In prop.Options
                    If helpoption.Name = dependencyName Then
                        ' Obtener el valor de help (nombre de la propiedad seleccionada)
                        Dim selected As MCProperty = TryCast(prop.Value, MCProperty)
                        ' A Value that is not an MCProperty counts as unsatisfied, such as the
                        ' plain text OnComboBoxValue_Changed stores when no item is selected.
                        If selected Is Nothing Then Return False
                        Return selected.Name = dependencyName
                    End If
                Next
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Or returns True on the first satisfied name, and And returns False on the first unsatisfied
    ''' one. For dependencies A and B with only A satisfied, Or gives True and And gives False. A
    ''' Nothing or empty list, or any other logic value, leaves the property visible.
    ''' </summary>
    Private Function AreDependenciesSatisfied(prop As MCProperty, config As MCEToolConfig) As Boolean
        If prop.Dependencies Is Nothing OrElse prop.Dependencies.Count = 0 Then
            Return True ' Sin dependencias, siempre visible
        End If

        Select Case prop.DependencyLogic
            Case MCPropertyDependencyLogic_e.Or
                For Each dependency In prop.Dependencies
                    If IsDependencySatisfied(dependency, config) Then
                        Return True ' Al menos una dependencia satisfecha
                    End If
                Next
                Return False ' Ninguna dependencia satisfecha
            Case MCPropertyDependencyLogic_e.And
                For Each dependency In prop.Dependencies
                    If Not IsDependencySatisfied(dependency, config) Then
                        Return False ' Al menos una dependencia no satisfecha
                    End If
                Next
                Return True ' Todas las dependencias satisfechas
            Case Else
                Return True ' Lógica no especificada, siempre visible
        End Select
    End Function

    ''' <summary>
    ''' Only properties with built editors are touched, so this must run against the config whose
    ''' rows are loaded, and PropertyRows indices must still match RowStyles from the last rebuild.
    ''' Hidden properties get invisible controls and both rows collapsed to 0 pixels. Visible ones
    ''' get an AutoSize editor row and a 1-pixel separator.
    ''' </summary>
    Private Sub UpdatePropertyDependencies(config As MCEToolConfig)
        For Each prop In config.Properties
            If PropertyControls.ContainsKey(prop.Name) Then
                Dim isVisible As Boolean = AreDependenciesSatisfied(prop, config)

                ' Actualizar visibilidad de los controles
                For Each ctrl In PropertyControls(prop.Name)
                    ctrl.Visible = isVisible
                Next

                ' Actualizar visibilidad de la fila y su separador
                If PropertyRows.ContainsKey(prop.Name) Then
                    Dim rowIndex = PropertyRows(prop.Name)
                    If isVisible Then

                        ' Dejar los elementos del panel en AutoSize
                        tlPanelCurrentConfigurationValues.RowStyles(rowIndex).SizeType = SizeType.AutoSize
                        ' Height is ignored while SizeType is AutoSize, so zeroing it only clears
                        ' the collapsed value.
                        tlPanelCurrentConfigurationValues.RowStyles(rowIndex).Height = 0


                        If rowIndex + 1 < tlPanelCurrentConfigurationValues.RowStyles.Count Then
                            tlPanelCurrentConfigurationValues.RowStyles(rowIndex + 1).SizeType = SizeType.Absolute
                            tlPanelCurrentConfigurationValues.RowStyles(rowIndex + 1).Height = 1
                        End If

                    Else

                        tlPanelCurrentConfigurationValues.RowStyles(rowIndex).SizeType = SizeType.Absolute
                        tlPanelCurrentConfigurationValues.RowStyles(rowIndex).Height = 0

                        If rowIndex + 1 < tlPanelCurrentConfigurationValues.RowStyles.Count Then

                            tlPanelCurrentConfigurationValues.RowStyles(rowIndex + 1).SizeType = SizeType.Absolute
                            tlPanelCurrentConfigurationValues.RowStyles(rowIndex + 1).Height = 0

                        End If

                    End If
                End If
            End If
        Next
        ' Forzar recálculo del layout de la tabla
        tlPanelCurrentConfigurationValues.PerformLayout()
    End Sub

    Private Sub panelPropertiesValues_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub tlPanelCurrentConfigurationValues_Paint(sender As Object, e As PaintEventArgs) Handles tlPanelCurrentConfigurationValues.Paint

    End Sub

    Public Sub OnResize() Handles Me.Resize

    End Sub

    ''' <summary>
    ''' Writes the tag's Data into the property named by PropertiesLink on the config selected in
    ''' cbConfigs. It then syncs ExecuterSingleton, refreshes dependent rows and queues the tool
    ''' update. Tags with another action type or an unknown Identifier are ignored.
    ''' </summary>
    Public Sub OnPropertyValueChange(ctrlTagInfo As MCUIControlTag)
        Dim selectedConfig As MCEToolConfig = CType(cbConfigs.SelectedItem, MCEToolConfig)
        If ctrlTagInfo.ActionType = EventActionType_e.Tool_Configuration Then
            Dim propertyName As String = String.Empty
            If PropertiesLink.TryGetValue(ctrlTagInfo.Identifier, propertyName) Then
                selectedConfig.SetPropertyValue(propertyName, ctrlTagInfo.Data)

                ' Sincronizar con ExecuterSingleton
                ExecuterSingleton.instance.Update(mcetool.ToolData.ID, selectedConfig)

                ' Actualizar dependencias de propiedades
                UpdatePropertyDependencies(selectedConfig)

                ' Actualizar configuración actual
                QueueSetCurrentConfig(selectedConfig)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each call replaces the pending config and restarts the 15 ms countdown. Three keystrokes 5
    ''' ms apart produce one SetCurrentConfig, 15 ms after the last one. A Nothing config is ignored
    ''' and leaves any pending one in place.
    ''' </summary>
    Private Sub QueueSetCurrentConfig(selectedConfig As MCEToolConfig)
        If selectedConfig Is Nothing Then Return
        _pendingSetCurrentConfig = selectedConfig
        ' Reiniciar el timer para debounce
        _setCurrentConfigDebounceTimer.Stop()
        _setCurrentConfigDebounceTimer.Start()
    End Sub

    Private Sub SetCurrentConfigDebounceTimer_Tick(sender As Object, e As EventArgs)
        ' Stopping first makes the timer fire once per burst instead of every 15 ms.
        _setCurrentConfigDebounceTimer.Stop()
        If _pendingSetCurrentConfig IsNot Nothing Then

            mcetool.SetCurrentConfig(_pendingSetCurrentConfig)
        End If
    End Sub

    ''' <summary>
    ''' Stores the selected item when there is one, or else the typed text, so Data may be an option
    ''' object or a String; IsDependencySatisfied only counts an MCProperty. IIf evaluates both
    ''' branches before choosing.
    ''' </summary>
    Public Sub OnComboBoxValue_Changed(cBox As ComboBox, e As EventArgs)

        Dim tag = CType(cBox.Tag, MCUIControlTag)
        If Not tag Is Nothing Then
            tag.Data = IIf(cBox.SelectedItem Is Nothing, cBox.Text, cBox.SelectedItem)
            OnPropertyValueChange(tag)

            ' Update NOW
            Dim currentSelectedConfig As MCEToolConfig = CType(Me.cbConfigs.SelectedItem, MCEToolConfig)
            If currentSelectedConfig IsNot Nothing Then
                Me.UpdatePropertyDependencies(currentSelectedConfig)
            End If
        End If

    End Sub

    ''' <summary>
    ''' TextBox values are stored as the raw String on every keystroke, and the debounce limits how
    ''' often the tool is updated.
    ''' </summary>
    Public Sub OnTextBoxValue_Changed(tbox As TextBox, e As EventArgs)

        Dim tag = CType(tbox.Tag, MCUIControlTag)
        If Not tag Is Nothing Then
            tag.Data = tbox.Text
            OnPropertyValueChange(tag)
        End If

    End Sub

    ''' <summary>
    ''' Stores Checked as a Boolean. Like the other editor handlers, it ignores a Nothing Tag, while
    ''' a Tag of another type makes CType throw.
    ''' </summary>
    Public Sub OnCheckbox_Changed(cBox As CheckBox, e As EventArgs)

        Dim tag = CType(cBox.Tag, MCUIControlTag)
        If Not tag Is Nothing Then
            tag.Data = cBox.Checked
            OnPropertyValueChange(tag)
        End If

    End Sub

    ''' <summary>
    ''' NumericUpDown stores its Decimal Value, so the property receives a Decimal rather than an
    ''' Integer.
    ''' </summary>
    Public Sub OnNumericUpDown_Changed(nUpDown As NumericUpDown, e As EventArgs)

        Dim tag = CType(nUpDown.Tag, MCUIControlTag)
        If Not tag Is Nothing Then
            tag.Data = nUpDown.Value
            OnPropertyValueChange(tag)
        End If

    End Sub

    ''' <summary>
    ''' The new config starts from the tool's defaults with its name wrapped as {name}*, so a
    ''' default named Main appears as {Main}*. It is added to the list and to ExecuterSingleton
    ''' before being selected, because selecting runs Update for every config and switches the
    ''' editor rows to it.
    ''' </summary>
    Private Sub btnAddNewConfig_Click(sender As Object, e As EventArgs) Handles btnAddNewConfig.Click
        ' Crear configuración
        Dim newConfig As MCEToolConfig = mcetool.GetDefaultConfig()

        ' Añadir configuración
        newConfig.Name = String.Format("{{{0}}}*", newConfig.Name)
        CONFIGS.Add(newConfig)

        cbConfigs.DataSource = Nothing
        cbConfigs.DataSource = CONFIGS

        ExecuterSingleton.instance.Add(mcetool.ToolData.ID, newConfig)

        cbConfigs.SelectedItem = newConfig
    End Sub

    Private Sub PanelConfigurationsHeader_Paint(sender As Object, e As PaintEventArgs) Handles PanelConfigurationsHeader.Paint

    End Sub

    ''' <summary>
    ''' Deletion needs a selection and at least two configs, so the list never becomes empty. The
    ''' removed config is taken out of ExecuterSingleton by tool ID and config ID, and the first
    ''' remaining config is then selected.
    ''' </summary>
    Private Sub btnDeleteConfig_Click(sender As Object, e As EventArgs) Handles btnDeleteConfig.Click
        Dim selectedcfg As MCEToolConfig = CType(cbConfigs.SelectedItem, MCEToolConfig)
        If Not selectedcfg Is Nothing AndAlso CONFIGS.Count > 1 Then
            Dim idx = CONFIGS.IndexOf(selectedcfg)
            CONFIGS.RemoveAt(idx)

            ' Sincronizar con ExecuterSingleton
            ExecuterSingleton.instance.Remove(mcetool.ToolData.ID, selectedcfg.ID)

            cbConfigs.DataSource = Nothing
            cbConfigs.DataSource = CONFIGS

            ' At least one config always remains, so First() finds one here.
            cbConfigs.SelectedItem = CONFIGS.First()
        End If
    End Sub

    ''' <summary>
    ''' Set by any key press in the config combo box and cleared when the mouse leaves it. While it
    ''' is set, text edits rename the loaded config.
    ''' </summary>
    Private RenameConfigMode As Boolean = False

    ''' <summary>
    ''' Writes the combo text into the Name of each config whose ID matches currentLoadedCfgID. The
    ''' rename is not sent to ExecuterSingleton here.
    ''' </summary>
    Private Sub cbConfigs_TextChanged(sender As Object, e As EventArgs) Handles cbConfigs.TextChanged

        If RenameConfigMode Then

            Dim selectedConfig = CONFIGS.Where(Function(cfgaux) cfgaux.ID = currentLoadedCfgID).FirstOrDefault()
            If Not selectedConfig Is Nothing Then
                Dim ToolConfigurationsList = CONFIGS.ToList()
                For Each configitem In ToolConfigurationsList
                    If configitem.ID = selectedConfig.ID Then
                        configitem.Name = cbConfigs.Text
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Ends rename mode and rebinds so the list shows the new names, then reselects the loaded
    ''' config by ID. If no config has that ID, the selection becomes Nothing. This runs on every
    ''' mouse leave, whether or not a rename happened.
    ''' </summary>
    Private Sub cbConfigs_MouseLeave(sender As Object, e As EventArgs) Handles cbConfigs.MouseLeave


        RenameConfigMode = False

        cbConfigs.DataSource = Nothing
        cbConfigs.DataSource = CONFIGS
        cbConfigs.SelectedItem = CONFIGS.Where(Function(cfgaux) cfgaux.ID = currentLoadedCfgID).FirstOrDefault()

    End Sub

    ''' <summary>
    ''' Fires before key handling, so rename mode is already on when the resulting TextChanged
    ''' arrives. Every key, navigation keys included, turns it on.
    ''' </summary>
    Private Sub cbConfigs_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cbConfigs.PreviewKeyDown
        RenameConfigMode = True


    End Sub

End Class
