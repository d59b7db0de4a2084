<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlExportProjectFiles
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
        Me.gbSelFiles = New System.Windows.Forms.GroupBox()
        Me.dgFiles = New System.Windows.Forms.DataGridView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.chCheck = New System.Windows.Forms.CheckBox()
        Me.FlpViewFilter = New System.Windows.Forms.FlowLayoutPanel()
        Me.rbSelected = New System.Windows.Forms.RadioButton()
        Me.rbVisiveis = New System.Windows.Forms.RadioButton()
        Me.rbAll = New System.Windows.Forms.RadioButton()
        Me.lbRecords = New System.Windows.Forms.Label()
        Me.gbRecords = New System.Windows.Forms.GroupBox()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.gbSelFiles.SuspendLayout()
        CType(Me.dgFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.FlpViewFilter.SuspendLayout()
        Me.gbRecords.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbSelFiles
        '
        Me.gbSelFiles.Controls.Add(Me.dgFiles)
        Me.gbSelFiles.Controls.Add(Me.Panel4)
        Me.gbSelFiles.Controls.Add(Me.FlpViewFilter)
        Me.gbSelFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbSelFiles.Location = New System.Drawing.Point(0, 0)
        Me.gbSelFiles.Name = "gbSelFiles"
        Me.gbSelFiles.Size = New System.Drawing.Size(1342, 942)
        Me.gbSelFiles.TabIndex = 4
        Me.gbSelFiles.TabStop = False
        Me.gbSelFiles.Text = "Ficheiros a exportar"
        '
        'dgFiles
        '
        Me.dgFiles.AllowUserToAddRows = False
        Me.dgFiles.AllowUserToDeleteRows = False
        Me.dgFiles.AllowUserToResizeRows = False
        Me.dgFiles.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgFiles.BackgroundColor = System.Drawing.Color.White
        Me.dgFiles.ColumnHeadersHeight = 46
        Me.dgFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFiles.Location = New System.Drawing.Point(3, 89)
        Me.dgFiles.Name = "dgFiles"
        Me.dgFiles.ReadOnly = True
        Me.dgFiles.RowHeadersVisible = False
        Me.dgFiles.RowHeadersWidth = 82
        Me.dgFiles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgFiles.Size = New System.Drawing.Size(1336, 850)
        Me.dgFiles.TabIndex = 5
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.chCheck)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 54)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1336, 35)
        Me.Panel4.TabIndex = 7
        '
        'chCheck
        '
        Me.chCheck.AutoSize = True
        Me.chCheck.Location = New System.Drawing.Point(14, 11)
        Me.chCheck.Name = "chCheck"
        Me.chCheck.Size = New System.Drawing.Size(15, 14)
        Me.chCheck.TabIndex = 12
        Me.chCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chCheck.UseVisualStyleBackColor = True
        '
        'FlpViewFilter
        '
        Me.FlpViewFilter.BackColor = System.Drawing.Color.White
        Me.FlpViewFilter.Controls.Add(Me.rbSelected)
        Me.FlpViewFilter.Controls.Add(Me.rbVisiveis)
        Me.FlpViewFilter.Controls.Add(Me.rbAll)
        Me.FlpViewFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlpViewFilter.Location = New System.Drawing.Point(3, 19)
        Me.FlpViewFilter.Name = "FlpViewFilter"
        Me.FlpViewFilter.Size = New System.Drawing.Size(1336, 35)
        Me.FlpViewFilter.TabIndex = 4
        '
        'rbSelected
        '
        Me.rbSelected.AutoSize = True
        Me.rbSelected.Checked = True
        Me.rbSelected.Location = New System.Drawing.Point(3, 3)
        Me.rbSelected.Name = "rbSelected"
        Me.rbSelected.Size = New System.Drawing.Size(94, 19)
        Me.rbSelected.TabIndex = 0
        Me.rbSelected.TabStop = True
        Me.rbSelected.Tag = "0"
        Me.rbSelected.Text = "Selecionados"
        Me.rbSelected.UseVisualStyleBackColor = True
        '
        'rbVisiveis
        '
        Me.rbVisiveis.AutoSize = True
        Me.rbVisiveis.Location = New System.Drawing.Point(103, 3)
        Me.rbVisiveis.Name = "rbVisiveis"
        Me.rbVisiveis.Size = New System.Drawing.Size(63, 19)
        Me.rbVisiveis.TabIndex = 1
        Me.rbVisiveis.Tag = "1"
        Me.rbVisiveis.Text = "Visiveis"
        Me.rbVisiveis.UseVisualStyleBackColor = True
        '
        'rbAll
        '
        Me.rbAll.AutoSize = True
        Me.rbAll.Location = New System.Drawing.Point(172, 3)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(57, 19)
        Me.rbAll.TabIndex = 2
        Me.rbAll.Tag = "2"
        Me.rbAll.Text = "Todos"
        Me.rbAll.UseVisualStyleBackColor = True
        '
        'lbRecords
        '
        Me.lbRecords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbRecords.Location = New System.Drawing.Point(3, 19)
        Me.lbRecords.Name = "lbRecords"
        Me.lbRecords.Size = New System.Drawing.Size(1336, 21)
        Me.lbRecords.TabIndex = 0
        '
        'gbRecords
        '
        Me.gbRecords.Controls.Add(Me.lbRecords)
        Me.gbRecords.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbRecords.Location = New System.Drawing.Point(0, 942)
        Me.gbRecords.Name = "gbRecords"
        Me.gbRecords.Size = New System.Drawing.Size(1342, 43)
        Me.gbRecords.TabIndex = 4
        Me.gbRecords.TabStop = False
        Me.gbRecords.Text = "Records"
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = "Image"
        Me.DataGridViewImageColumn1.MinimumWidth = 10
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 200
        '
        'UserControlExportProjectFiles
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.gbSelFiles)
        Me.Controls.Add(Me.gbRecords)
        Me.Name = "UserControlExportProjectFiles"
        Me.Size = New System.Drawing.Size(1342, 985)
        Me.gbSelFiles.ResumeLayout(False)
        CType(Me.dgFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.FlpViewFilter.ResumeLayout(False)
        Me.FlpViewFilter.PerformLayout()
        Me.gbRecords.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbSelFiles As GroupBox
    Friend WithEvents Panel2 As FlowLayoutPanel
    Friend WithEvents gbRecords As GroupBox
    Friend WithEvents lbRecords As Label
    Friend WithEvents rbAll As RadioButton
    Friend WithEvents rbVisiveis As RadioButton
    Friend WithEvents rbSelected As RadioButton
    Friend WithEvents dgFiles As DataGridView
    Friend WithEvents Panel4 As Panel
    Friend WithEvents DataGridViewImageColumn1 As DataGridViewImageColumn
    Friend WithEvents chCheck As CheckBox
    Friend WithEvents FlpViewFilter As FlowLayoutPanel
End Class
