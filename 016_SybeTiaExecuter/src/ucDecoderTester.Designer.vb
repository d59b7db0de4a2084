<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDecoderTester
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.gbTree = New System.Windows.Forms.GroupBox()
        Me.tvMCDModelTree = New System.Windows.Forms.TreeView()
        Me.gbCodePreview = New System.Windows.Forms.GroupBox()
        Me.tbInsertedCodePreview = New System.Windows.Forms.TextBox()
        Me.lblCodeResultPreview = New System.Windows.Forms.Label()
        Me.tbInsertCode = New System.Windows.Forms.TextBox()
        Me.lblInsertCode = New System.Windows.Forms.Label()
        Me.gbTree.SuspendLayout()
        Me.gbCodePreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTree
        '
        Me.gbTree.Controls.Add(Me.tvMCDModelTree)
        Me.gbTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbTree.Location = New System.Drawing.Point(0, 0)
        Me.gbTree.Name = "gbTree"
        Me.gbTree.Padding = New System.Windows.Forms.Padding(5)
        Me.gbTree.Size = New System.Drawing.Size(500, 381)
        Me.gbTree.TabIndex = 0
        Me.gbTree.TabStop = False
        Me.gbTree.Text = "{MCDModelObjectTree}"
        '
        'tvMCDModelTree
        '
        Me.tvMCDModelTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvMCDModelTree.Location = New System.Drawing.Point(5, 21)
        Me.tvMCDModelTree.Name = "tvMCDModelTree"
        Me.tvMCDModelTree.Size = New System.Drawing.Size(490, 355)
        Me.tvMCDModelTree.TabIndex = 0
        '
        'gbCodePreview
        '
        Me.gbCodePreview.Controls.Add(Me.tbInsertedCodePreview)
        Me.gbCodePreview.Controls.Add(Me.lblCodeResultPreview)
        Me.gbCodePreview.Controls.Add(Me.tbInsertCode)
        Me.gbCodePreview.Controls.Add(Me.lblInsertCode)
        Me.gbCodePreview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbCodePreview.Location = New System.Drawing.Point(0, 381)
        Me.gbCodePreview.Name = "gbCodePreview"
        Me.gbCodePreview.Padding = New System.Windows.Forms.Padding(5)
        Me.gbCodePreview.Size = New System.Drawing.Size(500, 119)
        Me.gbCodePreview.TabIndex = 1
        Me.gbCodePreview.TabStop = False
        Me.gbCodePreview.Text = "{By Code}"
        '
        'tbInsertedCodePreview
        '
        Me.tbInsertedCodePreview.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tbInsertedCodePreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbInsertedCodePreview.Location = New System.Drawing.Point(5, 84)
        Me.tbInsertedCodePreview.Name = "tbInsertedCodePreview"
        Me.tbInsertedCodePreview.ReadOnly = True
        Me.tbInsertedCodePreview.Size = New System.Drawing.Size(490, 23)
        Me.tbInsertedCodePreview.TabIndex = 3
        '
        'lblCodeResultPreview
        '
        Me.lblCodeResultPreview.AutoSize = True
        Me.lblCodeResultPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCodeResultPreview.Location = New System.Drawing.Point(5, 64)
        Me.lblCodeResultPreview.Name = "lblCodeResultPreview"
        Me.lblCodeResultPreview.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.lblCodeResultPreview.Size = New System.Drawing.Size(122, 20)
        Me.lblCodeResultPreview.TabIndex = 2
        Me.lblCodeResultPreview.Text = "{Code Result Preview}"
        '
        'tbInsertCode
        '
        Me.tbInsertCode.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbInsertCode.Location = New System.Drawing.Point(5, 41)
        Me.tbInsertCode.Name = "tbInsertCode"
        Me.tbInsertCode.Size = New System.Drawing.Size(490, 23)
        Me.tbInsertCode.TabIndex = 1
        '
        'lblInsertCode
        '
        Me.lblInsertCode.AutoSize = True
        Me.lblInsertCode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInsertCode.Location = New System.Drawing.Point(5, 21)
        Me.lblInsertCode.Name = "lblInsertCode"
        Me.lblInsertCode.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.lblInsertCode.Size = New System.Drawing.Size(75, 20)
        Me.lblInsertCode.TabIndex = 0
        Me.lblInsertCode.Text = "{Insert Code}"
        '
        'ucDecoderTester
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbTree)
        Me.Controls.Add(Me.gbCodePreview)
        Me.Name = "ucDecoderTester"
        Me.Size = New System.Drawing.Size(500, 500)
        Me.gbTree.ResumeLayout(False)
        Me.gbCodePreview.ResumeLayout(False)
        Me.gbCodePreview.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbTree As GroupBox
    Friend WithEvents gbCodePreview As GroupBox
    Friend WithEvents tvMCDModelTree As TreeView
    Friend WithEvents tbInsertCode As TextBox
    Friend WithEvents lblInsertCode As Label
    Friend WithEvents tbInsertedCodePreview As TextBox
    Friend WithEvents lblCodeResultPreview As Label
End Class
