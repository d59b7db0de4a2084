<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlPaintHoles
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur de composants Windows
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TreeViewCategoryHoles = New System.Windows.Forms.TreeView()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.ButtonImport = New System.Windows.Forms.Button()
        Me.GroupBoxPaletteColor = New System.Windows.Forms.GroupBox()
        Me.flpPanelConfigurationsImportExport = New System.Windows.Forms.FlowLayoutPanel()
        Me.GroupBoxCurrentPaletteColor = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gbColors = New System.Windows.Forms.GroupBox()
        Me.buttonChangeColor = New System.Windows.Forms.Button()
        Me.LabelCurrentColor = New System.Windows.Forms.Label()
        Me.GroupBoxPaletteColor.SuspendLayout()
        Me.flpPanelConfigurationsImportExport.SuspendLayout()
        Me.GroupBoxCurrentPaletteColor.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbColors.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeViewCategoryHoles
        '
        Me.TreeViewCategoryHoles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewCategoryHoles.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeViewCategoryHoles.Location = New System.Drawing.Point(3, 23)
        Me.TreeViewCategoryHoles.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TreeViewCategoryHoles.Name = "TreeViewCategoryHoles"
        Me.TreeViewCategoryHoles.Size = New System.Drawing.Size(261, 156)
        Me.TreeViewCategoryHoles.TabIndex = 0
        '
        'ButtonExport
        '
        Me.ButtonExport.AutoSize = True
        Me.ButtonExport.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonExport.Location = New System.Drawing.Point(3, 3)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(52, 25)
        Me.ButtonExport.TabIndex = 5
        Me.ButtonExport.Text = "Export"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'ButtonImport
        '
        Me.ButtonImport.AutoSize = True
        Me.ButtonImport.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonImport.Location = New System.Drawing.Point(61, 3)
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.Size = New System.Drawing.Size(54, 25)
        Me.ButtonImport.TabIndex = 6
        Me.ButtonImport.Text = "Import"
        Me.ButtonImport.UseVisualStyleBackColor = True
        '
        'GroupBoxPaletteColor
        '
        Me.GroupBoxPaletteColor.Controls.Add(Me.flpPanelConfigurationsImportExport)
        Me.GroupBoxPaletteColor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBoxPaletteColor.Location = New System.Drawing.Point(0, 274)
        Me.GroupBoxPaletteColor.Name = "GroupBoxPaletteColor"
        Me.GroupBoxPaletteColor.Size = New System.Drawing.Size(267, 60)
        Me.GroupBoxPaletteColor.TabIndex = 7
        Me.GroupBoxPaletteColor.TabStop = False
        Me.GroupBoxPaletteColor.Text = "Palette Color"
        '
        'flpPanelConfigurationsImportExport
        '
        Me.flpPanelConfigurationsImportExport.Controls.Add(Me.ButtonExport)
        Me.flpPanelConfigurationsImportExport.Controls.Add(Me.ButtonImport)
        Me.flpPanelConfigurationsImportExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpPanelConfigurationsImportExport.Location = New System.Drawing.Point(3, 23)
        Me.flpPanelConfigurationsImportExport.Name = "flpPanelConfigurationsImportExport"
        Me.flpPanelConfigurationsImportExport.Size = New System.Drawing.Size(261, 34)
        Me.flpPanelConfigurationsImportExport.TabIndex = 7
        '
        'GroupBoxCurrentPaletteColor
        '
        Me.GroupBoxCurrentPaletteColor.Controls.Add(Me.TreeViewCategoryHoles)
        Me.GroupBoxCurrentPaletteColor.Controls.Add(Me.Panel1)
        Me.GroupBoxCurrentPaletteColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxCurrentPaletteColor.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxCurrentPaletteColor.Name = "GroupBoxCurrentPaletteColor"
        Me.GroupBoxCurrentPaletteColor.Size = New System.Drawing.Size(267, 274)
        Me.GroupBoxCurrentPaletteColor.TabIndex = 8
        Me.GroupBoxCurrentPaletteColor.TabStop = False
        Me.GroupBoxCurrentPaletteColor.Text = "Current Palette Color"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.gbColors)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 179)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(261, 92)
        Me.Panel1.TabIndex = 5
        '
        'gbColors
        '
        Me.gbColors.Controls.Add(Me.buttonChangeColor)
        Me.gbColors.Controls.Add(Me.LabelCurrentColor)
        Me.gbColors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbColors.Location = New System.Drawing.Point(0, 0)
        Me.gbColors.Name = "gbColors"
        Me.gbColors.Size = New System.Drawing.Size(261, 92)
        Me.gbColors.TabIndex = 6
        Me.gbColors.TabStop = False
        Me.gbColors.Text = "Colors"
        '
        'buttonChangeColor
        '
        Me.buttonChangeColor.Dock = System.Windows.Forms.DockStyle.Top
        Me.buttonChangeColor.Location = New System.Drawing.Point(3, 42)
        Me.buttonChangeColor.Name = "buttonChangeColor"
        Me.buttonChangeColor.Padding = New System.Windows.Forms.Padding(3)
        Me.buttonChangeColor.Size = New System.Drawing.Size(255, 41)
        Me.buttonChangeColor.TabIndex = 4
        Me.buttonChangeColor.UseVisualStyleBackColor = True
        Me.buttonChangeColor.Visible = False
        '
        'LabelCurrentColor
        '
        Me.LabelCurrentColor.AutoSize = True
        Me.LabelCurrentColor.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelCurrentColor.Location = New System.Drawing.Point(3, 23)
        Me.LabelCurrentColor.Name = "LabelCurrentColor"
        Me.LabelCurrentColor.Size = New System.Drawing.Size(99, 19)
        Me.LabelCurrentColor.TabIndex = 5
        Me.LabelCurrentColor.Text = "Current Color:"
        '
        'UserControlPaintHoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.GroupBoxCurrentPaletteColor)
        Me.Controls.Add(Me.GroupBoxPaletteColor)
        Me.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "UserControlPaintHoles"
        Me.Size = New System.Drawing.Size(267, 334)
        Me.GroupBoxPaletteColor.ResumeLayout(False)
        Me.flpPanelConfigurationsImportExport.ResumeLayout(False)
        Me.flpPanelConfigurationsImportExport.PerformLayout()
        Me.GroupBoxCurrentPaletteColor.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.gbColors.ResumeLayout(False)
        Me.gbColors.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewCategoryHoles As TreeView
    Friend WithEvents ButtonExport As Button
    Friend WithEvents ButtonImport As Button
    Friend WithEvents GroupBoxPaletteColor As GroupBox
    Friend WithEvents GroupBoxCurrentPaletteColor As GroupBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents flpPanelConfigurationsImportExport As FlowLayoutPanel
    Friend WithEvents gbColors As GroupBox
    Friend WithEvents LabelCurrentColor As Label
    Friend WithEvents buttonChangeColor As Button
End Class
