<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveAsIndexingMenu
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
        rbNewDesign = New RadioButton()
        rbNewVariant = New RadioButton()
        FlowLayoutPanel1 = New FlowLayoutPanel()
        FlowLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' rbNewDesign
        ' 
        rbNewDesign.AutoSize = True
        rbNewDesign.Location = New Point(3, 3)
        rbNewDesign.Name = "rbNewDesign"
        rbNewDesign.Size = New Size(103, 19)
        rbNewDesign.TabIndex = 3
        rbNewDesign.TabStop = True
        rbNewDesign.Text = "Novo Desenho"
        rbNewDesign.UseVisualStyleBackColor = True
        ' 
        ' rbNewVariant
        ' 
        rbNewVariant.AutoSize = True
        rbNewVariant.Location = New Point(3, 28)
        rbNewVariant.Name = "rbNewVariant"
        rbNewVariant.Size = New Size(98, 19)
        rbNewVariant.TabIndex = 4
        rbNewVariant.TabStop = True
        rbNewVariant.Text = "Nova Variante"
        rbNewVariant.UseVisualStyleBackColor = True
        ' 
        ' FlowLayoutPanel1
        ' 
        FlowLayoutPanel1.AutoSize = True
        FlowLayoutPanel1.Controls.Add(rbNewDesign)
        FlowLayoutPanel1.Controls.Add(rbNewVariant)
        FlowLayoutPanel1.Dock = DockStyle.Fill
        FlowLayoutPanel1.FlowDirection = FlowDirection.TopDown
        FlowLayoutPanel1.Location = New Point(0, 0)
        FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        FlowLayoutPanel1.Size = New Size(148, 50)
        FlowLayoutPanel1.TabIndex = 5
        ' 
        ' SaveAsIndexingMenu
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = SystemColors.ControlLightLight
        Controls.Add(FlowLayoutPanel1)
        Margin = New Padding(4, 3, 4, 3)
        Name = "SaveAsIndexingMenu"
        Size = New Size(148, 50)
        FlowLayoutPanel1.ResumeLayout(False)
        FlowLayoutPanel1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents rbNewDesign As RadioButton
    Friend WithEvents rbNewVariant As RadioButton
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
End Class
