<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SetPropertiesMenu
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tpnlAssemblyOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.txtComponentFilter = New System.Windows.Forms.TextBox()
        Me.chkSelectAllConfig = New System.Windows.Forms.CheckBox()
        Me.chkSelectAllCustom = New System.Windows.Forms.CheckBox()
        Me.gbAssembly = New System.Windows.Forms.GroupBox()
        Me.dgvAssemblyComponents = New System.Windows.Forms.DataGridView()
        Me.ComponentIcon = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ComponentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ComponentConfig = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ComponentCustom = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.gbProperties = New System.Windows.Forms.GroupBox()
        Me.dgvProjectProperties = New System.Windows.Forms.DataGridView()
        Me.PropertyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PropertyInfoType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PropertyValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlPropertyOptions = New System.Windows.Forms.Panel()
        Me.btnImportProperties = New System.Windows.Forms.Button()
        Me.tpnlAssemblyOptions.SuspendLayout()
        Me.gbAssembly.SuspendLayout()
        CType(Me.dgvAssemblyComponents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbProperties.SuspendLayout()
        CType(Me.dgvProjectProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPropertyOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'tpnlAssemblyOptions
        '
        Me.tpnlAssemblyOptions.ColumnCount = 3
        Me.tpnlAssemblyOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlAssemblyOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
        Me.tpnlAssemblyOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
        Me.tpnlAssemblyOptions.Controls.Add(Me.txtComponentFilter)
        Me.tpnlAssemblyOptions.Controls.Add(Me.chkSelectAllConfig)
        Me.tpnlAssemblyOptions.Controls.Add(Me.chkSelectAllCustom)
        Me.tpnlAssemblyOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.tpnlAssemblyOptions.Location = New System.Drawing.Point(4, 27)
        Me.tpnlAssemblyOptions.Name = "tpnlAssemblyOptions"
        Me.tpnlAssemblyOptions.Padding = New System.Windows.Forms.Padding(8)
        Me.tpnlAssemblyOptions.RowCount = 1
        Me.tpnlAssemblyOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tpnlAssemblyOptions.Size = New System.Drawing.Size(372, 60)
        Me.tpnlAssemblyOptions.TabIndex = 1
        '
        'txtComponentFilter
        '
        Me.txtComponentFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtComponentFilter.Location = New System.Drawing.Point(11, 11)
        Me.txtComponentFilter.Name = "txtComponentFilter"
        Me.txtComponentFilter.Size = New System.Drawing.Size(126, 31)
        Me.txtComponentFilter.TabIndex = 0
        '
        'chkSelectAllConfig
        '
        Me.chkSelectAllConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkSelectAllConfig.Location = New System.Drawing.Point(150, 11)
        Me.chkSelectAllConfig.Name = "chkSelectAllConfig"
        Me.chkSelectAllConfig.Size = New System.Drawing.Size(99, 38)
        Me.chkSelectAllConfig.TabIndex = 1
        Me.chkSelectAllConfig.Text = "Config"
        Me.chkSelectAllConfig.UseVisualStyleBackColor = True
        '
        'chkSelectAllCustom
        '
        Me.chkSelectAllCustom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkSelectAllCustom.Location = New System.Drawing.Point(252, 8)
        Me.chkSelectAllCustom.Margin = New System.Windows.Forms.Padding(0)
        Me.chkSelectAllCustom.Name = "chkSelectAllCustom"
        Me.chkSelectAllCustom.Size = New System.Drawing.Size(112, 44)
        Me.chkSelectAllCustom.TabIndex = 2
        Me.chkSelectAllCustom.Text = "Custom"
        Me.chkSelectAllCustom.UseVisualStyleBackColor = True
        '
        'gbAssembly
        '
        Me.gbAssembly.Controls.Add(Me.dgvAssemblyComponents)
        Me.gbAssembly.Controls.Add(Me.tpnlAssemblyOptions)
        Me.gbAssembly.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbAssembly.Location = New System.Drawing.Point(0, 0)
        Me.gbAssembly.Name = "gbAssembly"
        Me.gbAssembly.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbAssembly.Size = New System.Drawing.Size(380, 244)
        Me.gbAssembly.TabIndex = 0
        Me.gbAssembly.TabStop = False
        Me.gbAssembly.Text = "Assembly"
        '
        'dgvAssemblyComponents
        '
        Me.dgvAssemblyComponents.AllowUserToAddRows = False
        Me.dgvAssemblyComponents.AllowUserToDeleteRows = False
        Me.dgvAssemblyComponents.AllowUserToResizeRows = False
        Me.dgvAssemblyComponents.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvAssemblyComponents.ColumnHeadersHeight = 34
        Me.dgvAssemblyComponents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ComponentIcon, Me.ComponentName, Me.ComponentConfig, Me.ComponentCustom})
        Me.dgvAssemblyComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAssemblyComponents.Location = New System.Drawing.Point(4, 87)
        Me.dgvAssemblyComponents.MultiSelect = False
        Me.dgvAssemblyComponents.Name = "dgvAssemblyComponents"
        Me.dgvAssemblyComponents.RowHeadersVisible = False
        Me.dgvAssemblyComponents.RowHeadersWidth = 62
        Me.dgvAssemblyComponents.RowTemplate.Height = 22
        Me.dgvAssemblyComponents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAssemblyComponents.Size = New System.Drawing.Size(372, 154)
        Me.dgvAssemblyComponents.TabIndex = 0
        '
        'ComponentIcon
        '
        Me.ComponentIcon.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ComponentIcon.HeaderText = ""
        Me.ComponentIcon.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom
        Me.ComponentIcon.MinimumWidth = 8
        Me.ComponentIcon.Name = "ComponentIcon"
        Me.ComponentIcon.Width = 30
        '
        'ComponentName
        '
        Me.ComponentName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ComponentName.HeaderText = "Component"
        Me.ComponentName.MinimumWidth = 8
        Me.ComponentName.Name = "ComponentName"
        '
        'ComponentConfig
        '
        Me.ComponentConfig.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ComponentConfig.FalseValue = False
        Me.ComponentConfig.FillWeight = 70.0!
        Me.ComponentConfig.HeaderText = "Config"
        Me.ComponentConfig.MinimumWidth = 70
        Me.ComponentConfig.Name = "ComponentConfig"
        Me.ComponentConfig.ToolTipText = "Aplicar propriedades Config"
        Me.ComponentConfig.TrueValue = True
        Me.ComponentConfig.Width = 70
        '
        'ComponentCustom
        '
        Me.ComponentCustom.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ComponentCustom.FalseValue = False
        Me.ComponentCustom.FillWeight = 70.0!
        Me.ComponentCustom.HeaderText = "Custom"
        Me.ComponentCustom.MinimumWidth = 70
        Me.ComponentCustom.Name = "ComponentCustom"
        Me.ComponentCustom.ToolTipText = "Aplicar propriedades Custom"
        Me.ComponentCustom.TrueValue = True
        Me.ComponentCustom.Width = 70
        '
        'gbProperties
        '
        Me.gbProperties.Controls.Add(Me.dgvProjectProperties)
        Me.gbProperties.Controls.Add(Me.pnlPropertyOptions)
        Me.gbProperties.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbProperties.Location = New System.Drawing.Point(0, 244)
        Me.gbProperties.Name = "gbProperties"
        Me.gbProperties.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbProperties.Size = New System.Drawing.Size(380, 268)
        Me.gbProperties.TabIndex = 1
        Me.gbProperties.TabStop = False
        Me.gbProperties.Text = "Custom Properties"
        '
        'dgvProjectProperties
        '
        Me.dgvProjectProperties.AllowUserToOrderColumns = True
        Me.dgvProjectProperties.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvProjectProperties.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvProjectProperties.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvProjectProperties.ColumnHeadersHeight = 34
        Me.dgvProjectProperties.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PropertyName, Me.PropertyInfoType, Me.PropertyValue})
        Me.dgvProjectProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvProjectProperties.Location = New System.Drawing.Point(4, 75)
        Me.dgvProjectProperties.Name = "dgvProjectProperties"
        Me.dgvProjectProperties.RowHeadersWidth = 62
        Me.dgvProjectProperties.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProjectProperties.Size = New System.Drawing.Size(372, 190)
        Me.dgvProjectProperties.TabIndex = 0
        '
        'PropertyName
        '
        Me.PropertyName.HeaderText = "Name"
        Me.PropertyName.MinimumWidth = 8
        Me.PropertyName.Name = "PropertyName"
        '
        'PropertyInfoType
        '
        Me.PropertyInfoType.HeaderText = "Type"
        Me.PropertyInfoType.MinimumWidth = 8
        Me.PropertyInfoType.Name = "PropertyInfoType"
        '
        'PropertyValue
        '
        Me.PropertyValue.HeaderText = "Value"
        Me.PropertyValue.MinimumWidth = 8
        Me.PropertyValue.Name = "PropertyValue"
        '
        'pnlPropertyOptions
        '
        Me.pnlPropertyOptions.Controls.Add(Me.btnImportProperties)
        Me.pnlPropertyOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPropertyOptions.Location = New System.Drawing.Point(4, 27)
        Me.pnlPropertyOptions.Name = "pnlPropertyOptions"
        Me.pnlPropertyOptions.Padding = New System.Windows.Forms.Padding(4, 3, 4, 2)
        Me.pnlPropertyOptions.Size = New System.Drawing.Size(372, 48)
        Me.pnlPropertyOptions.TabIndex = 1
        '
        'btnImportProperties
        '
        Me.btnImportProperties.AutoSize = True
        Me.btnImportProperties.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnImportProperties.Location = New System.Drawing.Point(4, 3)
        Me.btnImportProperties.Name = "btnImportProperties"
        Me.btnImportProperties.Size = New System.Drawing.Size(116, 43)
        Me.btnImportProperties.TabIndex = 0
        Me.btnImportProperties.Text = "Import"
        Me.btnImportProperties.UseVisualStyleBackColor = True
        '
        'SetPropertiesMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.gbAssembly)
        Me.Controls.Add(Me.gbProperties)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "SetPropertiesMenu"
        Me.Size = New System.Drawing.Size(380, 512)
        Me.tpnlAssemblyOptions.ResumeLayout(False)
        Me.tpnlAssemblyOptions.PerformLayout()
        Me.gbAssembly.ResumeLayout(False)
        CType(Me.dgvAssemblyComponents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbProperties.ResumeLayout(False)
        CType(Me.dgvProjectProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPropertyOptions.ResumeLayout(False)
        Me.pnlPropertyOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tpnlAssemblyOptions As TableLayoutPanel
    Friend WithEvents chkSelectAllConfig As CheckBox
    Friend WithEvents chkSelectAllCustom As CheckBox
    Friend WithEvents txtComponentFilter As TextBox
    Friend WithEvents gbAssembly As GroupBox
    Friend WithEvents dgvAssemblyComponents As DataGridView
    Friend WithEvents gbProperties As GroupBox
    Friend WithEvents dgvProjectProperties As DataGridView
    Friend WithEvents pnlPropertyOptions As Panel
    Friend WithEvents btnImportProperties As Button
    Friend WithEvents PropertyName As DataGridViewTextBoxColumn
    Friend WithEvents PropertyInfoType As DataGridViewComboBoxColumn
    Friend WithEvents PropertyValue As DataGridViewTextBoxColumn
    Friend WithEvents ComponentIcon As DataGridViewImageColumn
    Friend WithEvents ComponentName As DataGridViewTextBoxColumn
    Friend WithEvents ComponentConfig As DataGridViewCheckBoxColumn
    Friend WithEvents ComponentCustom As DataGridViewCheckBoxColumn
End Class
