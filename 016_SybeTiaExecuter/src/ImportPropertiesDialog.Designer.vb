<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportPropertiesDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.dgvProperties = New System.Windows.Forms.DataGridView()
    Me.PropertyImport = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.PropertyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.PropertyType = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.PropertyScope = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.PropertyValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.pnlButtons = New System.Windows.Forms.Panel()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.btnImport = New System.Windows.Forms.Button()
    CType(Me.dgvProperties, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlButtons.SuspendLayout()
    Me.SuspendLayout()
    '
    'dgvProperties
    '
    Me.dgvProperties.AllowUserToAddRows = False
    Me.dgvProperties.AllowUserToDeleteRows = False
    Me.dgvProperties.AllowUserToResizeRows = False
    Me.dgvProperties.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
    Me.dgvProperties.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.dgvProperties.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PropertyImport, Me.PropertyName, Me.PropertyType, Me.PropertyScope, Me.PropertyValue})
    Me.dgvProperties.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvProperties.Location = New System.Drawing.Point(0, 0)
    Me.dgvProperties.MultiSelect = False
    Me.dgvProperties.Name = "dgvProperties"
    Me.dgvProperties.RowHeadersVisible = False
    Me.dgvProperties.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dgvProperties.Size = New System.Drawing.Size(600, 400)
    Me.dgvProperties.TabIndex = 0
    '
    'PropertyImport
    '
    Me.PropertyImport.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
    Me.PropertyImport.HeaderText = ""
    Me.PropertyImport.Name = "PropertyImport"
    Me.PropertyImport.Width = 40
    '
    'PropertyName
    '
    Me.PropertyName.HeaderText = "Name"
    Me.PropertyName.Name = "PropertyName"
    '
    'PropertyType
    '
    Me.PropertyType.HeaderText = "Type"
    Me.PropertyType.Name = "PropertyType"
    '
    'PropertyScope
    '
    Me.PropertyScope.HeaderText = "Scope"
    Me.PropertyScope.Name = "PropertyScope"
    '
    'PropertyValue
    '
    Me.PropertyValue.HeaderText = "Value"
    Me.PropertyValue.Name = "PropertyValue"
    '
    'pnlButtons
    '
    Me.pnlButtons.Controls.Add(Me.btnCancel)
    Me.pnlButtons.Controls.Add(Me.btnImport)
    Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlButtons.Location = New System.Drawing.Point(0, 355)
    Me.pnlButtons.Name = "pnlButtons"
    Me.pnlButtons.Size = New System.Drawing.Size(600, 45)
    Me.pnlButtons.TabIndex = 1
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Location = New System.Drawing.Point(400, 7)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(90, 30)
    Me.btnCancel.TabIndex = 0
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseCompatibleTextRendering = False
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'btnImport
    '
    Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnImport.Location = New System.Drawing.Point(496, 7)
    Me.btnImport.Name = "btnImport"
    Me.btnImport.Size = New System.Drawing.Size(90, 30)
    Me.btnImport.TabIndex = 1
    Me.btnImport.Text = "Import"
    Me.btnImport.UseCompatibleTextRendering = False
    Me.btnImport.UseVisualStyleBackColor = True
    '
    'ImportPropertiesDialog
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(600, 400)
    Me.Controls.Add(Me.dgvProperties)
    Me.Controls.Add(Me.pnlButtons)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ImportPropertiesDialog"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Import Properties"
    CType(Me.dgvProperties, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlButtons.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents dgvProperties As DataGridView
  Friend WithEvents pnlButtons As Panel
  Friend WithEvents btnImport As Button
  Friend WithEvents btnCancel As Button
  Friend WithEvents PropertyScope As DataGridViewTextBoxColumn
  Friend WithEvents PropertyImport As DataGridViewCheckBoxColumn
  Friend WithEvents PropertyName As DataGridViewTextBoxColumn
  Friend WithEvents PropertyType As DataGridViewTextBoxColumn
  Friend WithEvents PropertyValue As DataGridViewTextBoxColumn
End Class
