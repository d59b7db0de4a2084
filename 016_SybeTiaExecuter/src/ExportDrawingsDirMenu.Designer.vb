<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExportDrawingsDirMenu
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        dgvFiles = New DataGridView()
        isToExport = New DataGridViewCheckBoxColumn()
        filePath = New DataGridViewTextBoxColumn()
        fileName = New DataGridViewTextBoxColumn()
        CType(dgvFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' dgvFiles
        ' 
        dgvFiles.AllowUserToAddRows = False
        dgvFiles.AllowUserToDeleteRows = False
        dgvFiles.AllowUserToOrderColumns = True
        dgvFiles.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvFiles.BorderStyle = BorderStyle.None
        dgvFiles.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        dgvFiles.Columns.AddRange(New DataGridViewColumn() {isToExport, filePath, fileName})
        dgvFiles.Dock = DockStyle.Fill
        dgvFiles.Location = New Point(0, 0)
        dgvFiles.Name = "dgvFiles"
        dgvFiles.RowTemplate.DividerHeight = 3
        dgvFiles.Size = New Size(493, 575)
        dgvFiles.TabIndex = 3
        ' 
        ' isToExport
        ' 
        isToExport.AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
        isToExport.HeaderText = "A Exportar"
        isToExport.Name = "isToExport"
        isToExport.Width = 67
        ' 
        ' filePath
        ' 
        filePath.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        filePath.HeaderText = "Caminho"
        filePath.Name = "filePath"
        filePath.ReadOnly = True
        ' 
        ' fileName
        ' 
        fileName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        fileName.HeaderText = "Name"
        fileName.Name = "fileName"
        fileName.ReadOnly = True
        ' 
        ' ExportDrawingsDirMenu
        ' 
        AutoScaleDimensions = New SizeF(6F, 14F)
        AutoScaleMode = AutoScaleMode.Font
        AutoValidate = AutoValidate.EnablePreventFocusChange
        BackColor = SystemColors.Control
        Controls.Add(dgvFiles)
        Font = New Font("Calibri", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Name = "ExportDrawingsDirMenu"
        Size = New Size(493, 350)
        CType(dgvFiles, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents dgvFiles As DataGridView
    Friend WithEvents isToExport As DataGridViewCheckBoxColumn
    Friend WithEvents filePath As DataGridViewTextBoxColumn
    Friend WithEvents fileName As DataGridViewTextBoxColumn
End Class
