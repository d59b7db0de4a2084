<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ToolDecoderEditorMenu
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
        Me.gbAcceptedGroups = New System.Windows.Forms.GroupBox()
        Me.flpAllowedSWObjects = New System.Windows.Forms.FlowLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gbModelViewer = New System.Windows.Forms.GroupBox()
        Me.tvModelsView = New System.Windows.Forms.TreeView()
        Me.gbCodeWrite = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.rtbCodeWrittingSatusMessage = New System.Windows.Forms.RichTextBox()
        Me.tbCodeWriting = New System.Windows.Forms.TextBox()
        Me.gbAcceptedGroups.SuspendLayout()
        Me.flpAllowedSWObjects.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbModelViewer.SuspendLayout()
        Me.gbCodeWrite.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbAcceptedGroups
        '
        Me.gbAcceptedGroups.Controls.Add(Me.flpAllowedSWObjects)
        Me.gbAcceptedGroups.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbAcceptedGroups.Location = New System.Drawing.Point(0, 0)
        Me.gbAcceptedGroups.Name = "gbAcceptedGroups"
        Me.gbAcceptedGroups.Size = New System.Drawing.Size(680, 54)
        Me.gbAcceptedGroups.TabIndex = 0
        Me.gbAcceptedGroups.TabStop = False
        Me.gbAcceptedGroups.Text = "gbAcceptedGroups"
        '
        'flpAllowedSWObjects
        '
        Me.flpAllowedSWObjects.Controls.Add(Me.PictureBox1)
        Me.flpAllowedSWObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpAllowedSWObjects.Location = New System.Drawing.Point(3, 27)
        Me.flpAllowedSWObjects.Name = "flpAllowedSWObjects"
        Me.flpAllowedSWObjects.Size = New System.Drawing.Size(674, 24)
        Me.flpAllowedSWObjects.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'gbModelViewer
        '
        Me.gbModelViewer.Controls.Add(Me.tvModelsView)
        Me.gbModelViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbModelViewer.Location = New System.Drawing.Point(0, 54)
        Me.gbModelViewer.Name = "gbModelViewer"
        Me.gbModelViewer.Padding = New System.Windows.Forms.Padding(5)
        Me.gbModelViewer.Size = New System.Drawing.Size(680, 435)
        Me.gbModelViewer.TabIndex = 1
        Me.gbModelViewer.TabStop = False
        Me.gbModelViewer.Text = "ModelViewer"
        '
        'tvModelsView
        '
        Me.tvModelsView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvModelsView.Location = New System.Drawing.Point(5, 29)
        Me.tvModelsView.Name = "tvModelsView"
        Me.tvModelsView.Size = New System.Drawing.Size(670, 401)
        Me.tvModelsView.TabIndex = 2
        '
        'gbCodeWrite
        '
        Me.gbCodeWrite.Controls.Add(Me.rtbCodeWrittingSatusMessage)
        Me.gbCodeWrite.Controls.Add(Me.FlowLayoutPanel1)
        Me.gbCodeWrite.Controls.Add(Me.tbCodeWriting)
        Me.gbCodeWrite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbCodeWrite.Location = New System.Drawing.Point(0, 489)
        Me.gbCodeWrite.Name = "gbCodeWrite"
        Me.gbCodeWrite.Padding = New System.Windows.Forms.Padding(5)
        Me.gbCodeWrite.Size = New System.Drawing.Size(680, 191)
        Me.gbCodeWrite.TabIndex = 2
        Me.gbCodeWrite.TabStop = False
        Me.gbCodeWrite.Text = "Code Writing"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCancel)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnConfirm)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(5, 155)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(670, 31)
        Me.FlowLayoutPanel1.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(634, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(33, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "X"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnConfirm
        '
        Me.btnConfirm.Location = New System.Drawing.Point(595, 3)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(33, 23)
        Me.btnConfirm.TabIndex = 3
        Me.btnConfirm.Text = "V"
        Me.btnConfirm.UseVisualStyleBackColor = True
        '
        'rtbCodeWrittingSatusMessage
        '
        Me.rtbCodeWrittingSatusMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbCodeWrittingSatusMessage.Location = New System.Drawing.Point(5, 60)
        Me.rtbCodeWrittingSatusMessage.Name = "rtbCodeWrittingSatusMessage"
        Me.rtbCodeWrittingSatusMessage.ReadOnly = True
        Me.rtbCodeWrittingSatusMessage.Size = New System.Drawing.Size(670, 126)
        Me.rtbCodeWrittingSatusMessage.TabIndex = 1
        Me.rtbCodeWrittingSatusMessage.Text = "{OK/ERROR} - {MESSAGE}"
        '
        'tbCodeWriting
        '
        Me.tbCodeWriting.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbCodeWriting.Location = New System.Drawing.Point(5, 29)
        Me.tbCodeWriting.Name = "tbCodeWriting"
        Me.tbCodeWriting.Size = New System.Drawing.Size(670, 31)
        Me.tbCodeWriting.TabIndex = 0
        '
        'ToolDecoderEditorMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbModelViewer)
        Me.Controls.Add(Me.gbCodeWrite)
        Me.Controls.Add(Me.gbAcceptedGroups)
        Me.Font = New System.Drawing.Font("3ds", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ToolDecoderEditorMenu"
        Me.Size = New System.Drawing.Size(680, 680)
        Me.gbAcceptedGroups.ResumeLayout(False)
        Me.flpAllowedSWObjects.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbModelViewer.ResumeLayout(False)
        Me.gbCodeWrite.ResumeLayout(False)
        Me.gbCodeWrite.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbAcceptedGroups As GroupBox
    Friend WithEvents gbModelViewer As GroupBox
    Friend WithEvents gbCodeWrite As GroupBox
    Friend WithEvents flpAllowedSWObjects As FlowLayoutPanel
    Friend WithEvents tbCodeWriting As TextBox
    Friend WithEvents rtbCodeWrittingSatusMessage As RichTextBox
    Friend WithEvents tvModelsView As TreeView
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnConfirm As Button
End Class
