<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucVisualizeRenderConfiguration
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        clbConfigs = New CheckedListBox()
        SuspendLayout()
        ' 
        ' clbConfigs
        ' 
        clbConfigs.Dock = DockStyle.Fill
        clbConfigs.FormattingEnabled = True
        clbConfigs.Location = New Point(0, 0)
        clbConfigs.Name = "clbConfigs"
        clbConfigs.Size = New Size(397, 405)
        clbConfigs.TabIndex = 0
        ' 
        ' ucVisualizeRenderConfiguration
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(clbConfigs)
        Name = "ucVisualizeRenderConfiguration"
        Size = New Size(397, 405)
        ResumeLayout(False)
    End Sub

    Friend WithEvents clbConfigs As CheckedListBox
End Class
