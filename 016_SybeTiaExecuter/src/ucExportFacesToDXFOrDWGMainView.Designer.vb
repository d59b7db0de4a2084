<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucExportFacesToDXFOrDWGMainView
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
        Me.gbSelectedFaces = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        '
        'gbSelectedFaces
        '
        Me.gbSelectedFaces.Location = New System.Drawing.Point(13, 17)
        Me.gbSelectedFaces.Name = "gbSelectedFaces"
        Me.gbSelectedFaces.Size = New System.Drawing.Size(675, 377)
        Me.gbSelectedFaces.TabIndex = 0
        Me.gbSelectedFaces.TabStop = False
        '
        'ucExportFacesToDXFOrDWGMainView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbSelectedFaces)
        Me.Name = "ucExportFacesToDXFOrDWGMainView"
        Me.Size = New System.Drawing.Size(702, 410)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbSelectedFaces As GroupBox
End Class
