<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.Guid("2BD3136E-B527-4F1F-9320-AF1A075A9C51")>
Partial Class ImportPropertiesFromDBMainView
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabIPFDB = New System.Windows.Forms.TabControl()
        Me.tabPreview = New System.Windows.Forms.TabPage()
        Me.gbProperties = New System.Windows.Forms.GroupBox()
        Me.lvPreviewFields = New System.Windows.Forms.ListView()
        Me.chLine = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chCollection = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chValueType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chkSelectAllPreview = New System.Windows.Forms.CheckBox()
        Me.gbPreviewQuery = New System.Windows.Forms.GroupBox()
        Me.gbUniqueValue = New System.Windows.Forms.GroupBox()
        Me.txtUniqueValue = New System.Windows.Forms.TextBox()
        Me.gbUniqueColumnName = New System.Windows.Forms.GroupBox()
        Me.cbColumnName = New System.Windows.Forms.ComboBox()
        Me.tabPropertiesLink = New System.Windows.Forms.TabPage()
        Me.gbFields = New System.Windows.Forms.GroupBox()
        Me.dgvFields = New System.Windows.Forms.DataGridView()
        Me.chkSelectAllFields = New System.Windows.Forms.CheckBox()
        Me.gbDBConfigs = New System.Windows.Forms.GroupBox()
        Me.gbRootTableSelect = New System.Windows.Forms.GroupBox()
        Me.cbTargetTable = New System.Windows.Forms.ComboBox()
        Me.tabIPFDB.SuspendLayout()
        Me.tabPreview.SuspendLayout()
        Me.gbProperties.SuspendLayout()
        Me.gbPreviewQuery.SuspendLayout()
        Me.gbUniqueValue.SuspendLayout()
        Me.gbUniqueColumnName.SuspendLayout()
        Me.tabPropertiesLink.SuspendLayout()
        Me.gbFields.SuspendLayout()
        CType(Me.dgvFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDBConfigs.SuspendLayout()
        Me.gbRootTableSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabIPFDB
        '
        Me.tabIPFDB.Controls.Add(Me.tabPreview)
        Me.tabIPFDB.Controls.Add(Me.tabPropertiesLink)
        Me.tabIPFDB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabIPFDB.Location = New System.Drawing.Point(0, 0)
        Me.tabIPFDB.Multiline = True
        Me.tabIPFDB.Name = "tabIPFDB"
        Me.tabIPFDB.SelectedIndex = 0
        Me.tabIPFDB.Size = New System.Drawing.Size(385, 393)
        Me.tabIPFDB.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tabIPFDB.TabIndex = 0
        '
        'tabPreview
        '
        Me.tabPreview.Controls.Add(Me.gbProperties)
        Me.tabPreview.Controls.Add(Me.gbPreviewQuery)
        Me.tabPreview.Location = New System.Drawing.Point(4, 24)
        Me.tabPreview.Name = "tabPreview"
        Me.tabPreview.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPreview.Size = New System.Drawing.Size(377, 365)
        Me.tabPreview.TabIndex = 0
        Me.tabPreview.Text = "{TAB_PREVIEW_TITLE}"
        Me.tabPreview.UseVisualStyleBackColor = True
        '
        'gbProperties
        '
        Me.gbProperties.Controls.Add(Me.lvPreviewFields)
        Me.gbProperties.Controls.Add(Me.chkSelectAllPreview)
        Me.gbProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbProperties.Location = New System.Drawing.Point(3, 113)
        Me.gbProperties.Name = "gbProperties"
        Me.gbProperties.Size = New System.Drawing.Size(371, 249)
        Me.gbProperties.TabIndex = 2
        Me.gbProperties.TabStop = False
        Me.gbProperties.Text = "{PROPERTIES_PREVIEW_GROUP}"
        '
        'lvPreviewFields
        '
        Me.lvPreviewFields.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvPreviewFields.CheckBoxes = True
        Me.lvPreviewFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chLine, Me.chCollection, Me.chName, Me.chValue, Me.chValueType, Me.chType})
        Me.lvPreviewFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPreviewFields.FullRowSelect = True
        Me.lvPreviewFields.GridLines = True
        Me.lvPreviewFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvPreviewFields.Location = New System.Drawing.Point(3, 33)
        Me.lvPreviewFields.Name = "lvPreviewFields"
        Me.lvPreviewFields.ShowGroups = False
        Me.lvPreviewFields.Size = New System.Drawing.Size(365, 213)
        Me.lvPreviewFields.TabIndex = 1
        Me.lvPreviewFields.UseCompatibleStateImageBehavior = False
        Me.lvPreviewFields.View = System.Windows.Forms.View.Details
        '
        'chLine
        '
        Me.chLine.Text = "ToImport"
        Me.chLine.Width = 70
        '
        'chCollection
        '
        Me.chCollection.Text = "Name"
        Me.chCollection.Width = 120
        '
        'chName
        '
        Me.chName.Text = "SWGroup"
        Me.chName.Width = 100
        '
        'chValue
        '
        Me.chValue.Text = "SWPropertyName"
        Me.chValue.Width = 120
        '
        'chValueType
        '
        Me.chValueType.Text = "Value/Expression"
        Me.chValueType.Width = 150
        '
        'chType
        '
        Me.chType.Text = "Type"
        Me.chType.Width = 100
        '
        'chkSelectAllPreview
        '
        Me.chkSelectAllPreview.AutoSize = True
        Me.chkSelectAllPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSelectAllPreview.Location = New System.Drawing.Point(3, 19)
        Me.chkSelectAllPreview.Name = "chkSelectAllPreview"
        Me.chkSelectAllPreview.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkSelectAllPreview.Size = New System.Drawing.Size(365, 14)
        Me.chkSelectAllPreview.TabIndex = 2
        Me.chkSelectAllPreview.ThreeState = True
        Me.chkSelectAllPreview.UseVisualStyleBackColor = True
        '
        'gbPreviewQuery
        '
        Me.gbPreviewQuery.Controls.Add(Me.gbUniqueValue)
        Me.gbPreviewQuery.Controls.Add(Me.gbUniqueColumnName)
        Me.gbPreviewQuery.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbPreviewQuery.Location = New System.Drawing.Point(3, 3)
        Me.gbPreviewQuery.Name = "gbPreviewQuery"
        Me.gbPreviewQuery.Size = New System.Drawing.Size(371, 110)
        Me.gbPreviewQuery.TabIndex = 3
        Me.gbPreviewQuery.TabStop = False
        Me.gbPreviewQuery.Text = "{QUERY_PARAMETERS}"
        '
        'gbUniqueValue
        '
        Me.gbUniqueValue.Controls.Add(Me.txtUniqueValue)
        Me.gbUniqueValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbUniqueValue.Location = New System.Drawing.Point(3, 64)
        Me.gbUniqueValue.Name = "gbUniqueValue"
        Me.gbUniqueValue.Size = New System.Drawing.Size(365, 45)
        Me.gbUniqueValue.TabIndex = 1
        Me.gbUniqueValue.TabStop = False
        Me.gbUniqueValue.Text = "{UNIQUE_VALUE_CONDITION}"
        '
        'txtUniqueValue
        '
        Me.txtUniqueValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtUniqueValue.Location = New System.Drawing.Point(3, 19)
        Me.txtUniqueValue.Name = "txtUniqueValue"
        Me.txtUniqueValue.Size = New System.Drawing.Size(359, 23)
        Me.txtUniqueValue.TabIndex = 0
        '
        'gbUniqueColumnName
        '
        Me.gbUniqueColumnName.Controls.Add(Me.cbColumnName)
        Me.gbUniqueColumnName.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbUniqueColumnName.Location = New System.Drawing.Point(3, 19)
        Me.gbUniqueColumnName.Name = "gbUniqueColumnName"
        Me.gbUniqueColumnName.Size = New System.Drawing.Size(365, 45)
        Me.gbUniqueColumnName.TabIndex = 0
        Me.gbUniqueColumnName.TabStop = False
        Me.gbUniqueColumnName.Text = "{UNIQUE_COLUMN_NAME}"
        '
        'cbColumnName
        '
        Me.cbColumnName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbColumnName.FormattingEnabled = True
        Me.cbColumnName.Location = New System.Drawing.Point(3, 19)
        Me.cbColumnName.Name = "cbColumnName"
        Me.cbColumnName.Size = New System.Drawing.Size(359, 23)
        Me.cbColumnName.TabIndex = 0
        '
        'tabPropertiesLink
        '
        Me.tabPropertiesLink.Controls.Add(Me.gbFields)
        Me.tabPropertiesLink.Controls.Add(Me.gbDBConfigs)
        Me.tabPropertiesLink.Location = New System.Drawing.Point(4, 24)
        Me.tabPropertiesLink.Name = "tabPropertiesLink"
        Me.tabPropertiesLink.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPropertiesLink.Size = New System.Drawing.Size(377, 365)
        Me.tabPropertiesLink.TabIndex = 1
        Me.tabPropertiesLink.Text = "{TAB_PROPERTIES_LINK_TITLE}"
        Me.tabPropertiesLink.UseVisualStyleBackColor = True
        '
        'gbFields
        '
        Me.gbFields.Controls.Add(Me.dgvFields)
        Me.gbFields.Controls.Add(Me.chkSelectAllFields)
        Me.gbFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbFields.Location = New System.Drawing.Point(3, 87)
        Me.gbFields.Name = "gbFields"
        Me.gbFields.Size = New System.Drawing.Size(371, 275)
        Me.gbFields.TabIndex = 2
        Me.gbFields.TabStop = False
        Me.gbFields.Text = "{FIELDS}"
        '
        'dgvFields
        '
        Me.dgvFields.AllowUserToAddRows = False
        Me.dgvFields.AllowUserToDeleteRows = False
        Me.dgvFields.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        Me.dgvFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFields.Location = New System.Drawing.Point(3, 33)
        Me.dgvFields.Name = "dgvFields"
        Me.dgvFields.Size = New System.Drawing.Size(365, 239)
        Me.dgvFields.TabIndex = 0
        '
        'chkSelectAllFields
        '
        Me.chkSelectAllFields.AutoSize = True
        Me.chkSelectAllFields.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSelectAllFields.Location = New System.Drawing.Point(3, 19)
        Me.chkSelectAllFields.Name = "chkSelectAllFields"
        Me.chkSelectAllFields.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkSelectAllFields.Size = New System.Drawing.Size(365, 14)
        Me.chkSelectAllFields.TabIndex = 1
        Me.chkSelectAllFields.ThreeState = True
        Me.chkSelectAllFields.UseVisualStyleBackColor = True
        '
        'gbDBConfigs
        '
        Me.gbDBConfigs.Controls.Add(Me.gbRootTableSelect)
        Me.gbDBConfigs.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbDBConfigs.Location = New System.Drawing.Point(3, 3)
        Me.gbDBConfigs.Name = "gbDBConfigs"
        Me.gbDBConfigs.Size = New System.Drawing.Size(371, 84)
        Me.gbDBConfigs.TabIndex = 0
        Me.gbDBConfigs.TabStop = False
        Me.gbDBConfigs.Text = "{DB_SCTRUCTURE}"
        '
        'gbRootTableSelect
        '
        Me.gbRootTableSelect.Controls.Add(Me.cbTargetTable)
        Me.gbRootTableSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbRootTableSelect.Location = New System.Drawing.Point(3, 19)
        Me.gbRootTableSelect.Name = "gbRootTableSelect"
        Me.gbRootTableSelect.Size = New System.Drawing.Size(365, 62)
        Me.gbRootTableSelect.TabIndex = 0
        Me.gbRootTableSelect.TabStop = False
        Me.gbRootTableSelect.Text = "{TABLE}"
        '
        'cbTargetTable
        '
        Me.cbTargetTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbTargetTable.FormattingEnabled = True
        Me.cbTargetTable.Location = New System.Drawing.Point(3, 19)
        Me.cbTargetTable.Name = "cbTargetTable"
        Me.cbTargetTable.Size = New System.Drawing.Size(359, 23)
        Me.cbTargetTable.TabIndex = 0
        '
        'ImportPropertiesFromDBMainView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tabIPFDB)
        Me.Name = "ImportPropertiesFromDBMainView"
        Me.Size = New System.Drawing.Size(385, 393)
        Me.tabIPFDB.ResumeLayout(False)
        Me.tabPreview.ResumeLayout(False)
        Me.gbProperties.ResumeLayout(False)
        Me.gbProperties.PerformLayout()
        Me.gbPreviewQuery.ResumeLayout(False)
        Me.gbUniqueValue.ResumeLayout(False)
        Me.gbUniqueValue.PerformLayout()
        Me.gbUniqueColumnName.ResumeLayout(False)
        Me.tabPropertiesLink.ResumeLayout(False)
        Me.gbFields.ResumeLayout(False)
        Me.gbFields.PerformLayout()
        CType(Me.dgvFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDBConfigs.ResumeLayout(False)
        Me.gbRootTableSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tabIPFDB As TabControl
    Friend WithEvents tabPreview As TabPage
    Friend WithEvents tabPropertiesLink As TabPage
    Friend WithEvents gbProperties As GroupBox
    Friend WithEvents chkSelectAllPreview As CheckBox
    Friend WithEvents lvPreviewFields As ListView
    Friend WithEvents chCollection As ColumnHeader
    Friend WithEvents chName As ColumnHeader
    Friend WithEvents chValue As ColumnHeader
    Friend WithEvents chValueType As ColumnHeader
    Friend WithEvents chType As ColumnHeader
    Friend WithEvents chLine As ColumnHeader
    Friend WithEvents gbPreviewQuery As GroupBox
    Friend WithEvents gbUniqueColumnName As GroupBox
    Friend WithEvents cbColumnName As ComboBox
    Friend WithEvents gbUniqueValue As GroupBox
    Friend WithEvents txtUniqueValue As TextBox
    Friend WithEvents gbDBConfigs As GroupBox
    Friend WithEvents gbRootTableSelect As GroupBox
    Friend WithEvents cbTargetTable As ComboBox
    Friend WithEvents gbFields As GroupBox
    Friend WithEvents chkSelectAllFields As CheckBox
    Friend WithEvents dgvFields As DataGridView
End Class
