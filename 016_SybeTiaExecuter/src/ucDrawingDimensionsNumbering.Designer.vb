<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDrawingDimensionsNumbering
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
        Me.gbActions = New System.Windows.Forms.GroupBox()
        Me.rbApplyNumberingToAllInSelectedView = New System.Windows.Forms.RadioButton()
        Me.rbClearSelectedDimensions = New System.Windows.Forms.RadioButton()
        Me.rbClearSelectedView = New System.Windows.Forms.RadioButton()
        Me.rbClearAllSheets = New System.Windows.Forms.RadioButton()
        Me.rbClearCurrentSheet = New System.Windows.Forms.RadioButton()
        Me.rbApplyNumberingForSelectedDD = New System.Windows.Forms.RadioButton()
        Me.rbApplyNumberingToAll = New System.Windows.Forms.RadioButton()
        Me.gbActions.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbActions
        '
        Me.gbActions.Controls.Add(Me.rbApplyNumberingToAllInSelectedView)
        Me.gbActions.Controls.Add(Me.rbClearSelectedDimensions)
        Me.gbActions.Controls.Add(Me.rbClearSelectedView)
        Me.gbActions.Controls.Add(Me.rbClearAllSheets)
        Me.gbActions.Controls.Add(Me.rbClearCurrentSheet)
        Me.gbActions.Controls.Add(Me.rbApplyNumberingForSelectedDD)
        Me.gbActions.Controls.Add(Me.rbApplyNumberingToAll)
        Me.gbActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbActions.Location = New System.Drawing.Point(0, 0)
        Me.gbActions.Name = "gbActions"
        Me.gbActions.Size = New System.Drawing.Size(500, 300)
        Me.gbActions.TabIndex = 0
        Me.gbActions.TabStop = False
        Me.gbActions.Text = "{gbAction}"
        '
        'rbApplyNumberingToAllInSelectedView
        '
        Me.rbApplyNumberingToAllInSelectedView.AutoSize = True
        Me.rbApplyNumberingToAllInSelectedView.Location = New System.Drawing.Point(6, 72)
        Me.rbApplyNumberingToAllInSelectedView.Name = "rbApplyNumberingToAllInSelectedView"
        Me.rbApplyNumberingToAllInSelectedView.Size = New System.Drawing.Size(231, 19)
        Me.rbApplyNumberingToAllInSelectedView.TabIndex = 6
        Me.rbApplyNumberingToAllInSelectedView.Text = "{ApplyNumberingToAllInSelectedView}"
        Me.rbApplyNumberingToAllInSelectedView.UseVisualStyleBackColor = True
        '
        'rbClearSelectedDimensions
        '
        Me.rbClearSelectedDimensions.AutoSize = True
        Me.rbClearSelectedDimensions.Location = New System.Drawing.Point(6, 188)
        Me.rbClearSelectedDimensions.Name = "rbClearSelectedDimensions"
        Me.rbClearSelectedDimensions.Size = New System.Drawing.Size(166, 19)
        Me.rbClearSelectedDimensions.TabIndex = 5
        Me.rbClearSelectedDimensions.Text = "{ClearSelectedDimensions}"
        Me.rbClearSelectedDimensions.UseVisualStyleBackColor = True
        '
        'rbClearSelectedView
        '
        Me.rbClearSelectedView.AutoSize = True
        Me.rbClearSelectedView.Location = New System.Drawing.Point(6, 163)
        Me.rbClearSelectedView.Name = "rbClearSelectedView"
        Me.rbClearSelectedView.Size = New System.Drawing.Size(129, 19)
        Me.rbClearSelectedView.TabIndex = 4
        Me.rbClearSelectedView.Text = "{ClearSelectedView}"
        Me.rbClearSelectedView.UseVisualStyleBackColor = True
        '
        'rbClearAllSheets
        '
        Me.rbClearAllSheets.AutoSize = True
        Me.rbClearAllSheets.Location = New System.Drawing.Point(6, 138)
        Me.rbClearAllSheets.Name = "rbClearAllSheets"
        Me.rbClearAllSheets.Size = New System.Drawing.Size(108, 19)
        Me.rbClearAllSheets.TabIndex = 3
        Me.rbClearAllSheets.Text = "{ClearAllSheets}"
        Me.rbClearAllSheets.UseVisualStyleBackColor = True
        '
        'rbClearCurrentSheet
        '
        Me.rbClearCurrentSheet.AutoSize = True
        Me.rbClearCurrentSheet.Location = New System.Drawing.Point(6, 113)
        Me.rbClearCurrentSheet.Name = "rbClearCurrentSheet"
        Me.rbClearCurrentSheet.Size = New System.Drawing.Size(129, 19)
        Me.rbClearCurrentSheet.TabIndex = 2
        Me.rbClearCurrentSheet.Text = "{ClearCurrentSheet}"
        Me.rbClearCurrentSheet.UseVisualStyleBackColor = True
        '
        'rbApplyNumberingForSelectedDD
        '
        Me.rbApplyNumberingForSelectedDD.AutoSize = True
        Me.rbApplyNumberingForSelectedDD.Checked = True
        Me.rbApplyNumberingForSelectedDD.Location = New System.Drawing.Point(6, 47)
        Me.rbApplyNumberingForSelectedDD.Name = "rbApplyNumberingForSelectedDD"
        Me.rbApplyNumberingForSelectedDD.Size = New System.Drawing.Size(202, 19)
        Me.rbApplyNumberingForSelectedDD.TabIndex = 1
        Me.rbApplyNumberingForSelectedDD.TabStop = True
        Me.rbApplyNumberingForSelectedDD.Text = "{ApplyNumberingForSelectedDD}"
        Me.rbApplyNumberingForSelectedDD.UseVisualStyleBackColor = True
        '
        'rbApplyNumberingToAll
        '
        Me.rbApplyNumberingToAll.AutoSize = True
        Me.rbApplyNumberingToAll.Location = New System.Drawing.Point(6, 22)
        Me.rbApplyNumberingToAll.Name = "rbApplyNumberingToAll"
        Me.rbApplyNumberingToAll.Size = New System.Drawing.Size(152, 19)
        Me.rbApplyNumberingToAll.TabIndex = 0
        Me.rbApplyNumberingToAll.Text = "{ApplyNumberingToAll}"
        Me.rbApplyNumberingToAll.UseVisualStyleBackColor = True
        '
        'ucDrawingDimensionsNumbering
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbActions)
        Me.Name = "ucDrawingDimensionsNumbering"
        Me.Size = New System.Drawing.Size(500, 300)
        Me.gbActions.ResumeLayout(False)
        Me.gbActions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbActions As GroupBox
    Friend WithEvents rbApplyNumberingToAll As RadioButton
    Friend WithEvents rbApplyNumberingForSelectedDD As RadioButton
    Friend WithEvents rbClearCurrentSheet As RadioButton
    Friend WithEvents rbClearAllSheets As RadioButton
    Friend WithEvents rbClearSelectedDimensions As RadioButton
    Friend WithEvents rbClearSelectedView As RadioButton
    Friend WithEvents rbApplyNumberingToAllInSelectedView As RadioButton
End Class
