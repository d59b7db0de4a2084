<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmStockBoxResults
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
        Me.btnAddToProperties = New System.Windows.Forms.Button()
        Me.gbRealWeight = New System.Windows.Forms.GroupBox()
        Me.txFinalWeight = New System.Windows.Forms.TextBox()
        Me.gbBlockWeight = New System.Windows.Forms.GroupBox()
        Me.txBlockWeight = New System.Windows.Forms.TextBox()
        Me.gbDims = New System.Windows.Forms.GroupBox()
        Me.txDims = New System.Windows.Forms.TextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbRealWeight.SuspendLayout()
        Me.gbBlockWeight.SuspendLayout()
        Me.gbDims.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAddToProperties
        '
        Me.btnAddToProperties.AutoSize = True
        Me.btnAddToProperties.Location = New System.Drawing.Point(5, 4)
        Me.btnAddToProperties.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.btnAddToProperties.Name = "btnAddToProperties"
        Me.btnAddToProperties.Size = New System.Drawing.Size(109, 25)
        Me.btnAddToProperties.TabIndex = 6
        Me.btnAddToProperties.Text = "Add to properties"
        Me.btnAddToProperties.UseVisualStyleBackColor = True
        '
        'gbRealWeight
        '
        Me.gbRealWeight.Controls.Add(Me.txFinalWeight)
        Me.gbRealWeight.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbRealWeight.Location = New System.Drawing.Point(0, 109)
        Me.gbRealWeight.Margin = New System.Windows.Forms.Padding(23, 4, 23, 4)
        Me.gbRealWeight.Name = "gbRealWeight"
        Me.gbRealWeight.Padding = New System.Windows.Forms.Padding(15, 4, 15, 4)
        Me.gbRealWeight.Size = New System.Drawing.Size(664, 50)
        Me.gbRealWeight.TabIndex = 4
        Me.gbRealWeight.TabStop = False
        Me.gbRealWeight.Text = "Peso Real"
        '
        'txFinalWeight
        '
        Me.txFinalWeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txFinalWeight.Location = New System.Drawing.Point(15, 20)
        Me.txFinalWeight.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.txFinalWeight.Name = "txFinalWeight"
        Me.txFinalWeight.Size = New System.Drawing.Size(634, 23)
        Me.txFinalWeight.TabIndex = 1
        '
        'gbBlockWeight
        '
        Me.gbBlockWeight.Controls.Add(Me.txBlockWeight)
        Me.gbBlockWeight.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbBlockWeight.Location = New System.Drawing.Point(0, 55)
        Me.gbBlockWeight.Margin = New System.Windows.Forms.Padding(23, 4, 23, 4)
        Me.gbBlockWeight.Name = "gbBlockWeight"
        Me.gbBlockWeight.Padding = New System.Windows.Forms.Padding(15, 4, 15, 4)
        Me.gbBlockWeight.Size = New System.Drawing.Size(664, 54)
        Me.gbBlockWeight.TabIndex = 5
        Me.gbBlockWeight.TabStop = False
        Me.gbBlockWeight.Text = "Peso do Bloco"
        '
        'txBlockWeight
        '
        Me.txBlockWeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txBlockWeight.Location = New System.Drawing.Point(15, 20)
        Me.txBlockWeight.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.txBlockWeight.Name = "txBlockWeight"
        Me.txBlockWeight.Size = New System.Drawing.Size(634, 23)
        Me.txBlockWeight.TabIndex = 1
        '
        'gbDims
        '
        Me.gbDims.Controls.Add(Me.txDims)
        Me.gbDims.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbDims.Location = New System.Drawing.Point(0, 0)
        Me.gbDims.Margin = New System.Windows.Forms.Padding(23, 4, 23, 4)
        Me.gbDims.Name = "gbDims"
        Me.gbDims.Padding = New System.Windows.Forms.Padding(15, 4, 15, 4)
        Me.gbDims.Size = New System.Drawing.Size(664, 55)
        Me.gbDims.TabIndex = 3
        Me.gbDims.TabStop = False
        Me.gbDims.Text = "Dimensões XYZ"
        '
        'txDims
        '
        Me.txDims.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txDims.Location = New System.Drawing.Point(15, 20)
        Me.txDims.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.txDims.Name = "txDims"
        Me.txDims.Size = New System.Drawing.Size(634, 23)
        Me.txDims.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAddToProperties)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 159)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(664, 105)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'FrmStockBoxResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.gbRealWeight)
        Me.Controls.Add(Me.gbBlockWeight)
        Me.Controls.Add(Me.gbDims)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "FrmStockBoxResults"
        Me.Size = New System.Drawing.Size(300, 210)
        Me.gbRealWeight.ResumeLayout(False)
        Me.gbRealWeight.PerformLayout()
        Me.gbBlockWeight.ResumeLayout(False)
        Me.gbBlockWeight.PerformLayout()
        Me.gbDims.ResumeLayout(False)
        Me.gbDims.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnAddToProperties As Button
    Friend WithEvents gbRealWeight As GroupBox
    Friend WithEvents txFinalWeight As TextBox
    Friend WithEvents gbBlockWeight As GroupBox
    Friend WithEvents txBlockWeight As TextBox
    Friend WithEvents gbDims As GroupBox
    Friend WithEvents txDims As TextBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
End Class
