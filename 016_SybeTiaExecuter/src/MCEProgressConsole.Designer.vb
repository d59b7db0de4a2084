<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MCEProgressConsole
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        pbProgress = New ProgressBar()
        RichTextBoxData = New RichTextBox()
        SuspendLayout()
        ' 
        ' pbProgress
        ' 
        pbProgress.BackColor = SystemColors.ControlLightLight
        pbProgress.Dock = DockStyle.Bottom
        pbProgress.Location = New Point(0, 69)
        pbProgress.Margin = New Padding(5, 3, 5, 3)
        pbProgress.Name = "pbProgress"
        pbProgress.Size = New Size(347, 11)
        pbProgress.Step = 1
        pbProgress.TabIndex = 0
        ' 
        ' RichTextBoxData
        ' 
        RichTextBoxData.BackColor = SystemColors.ControlLightLight
        RichTextBoxData.BorderStyle = BorderStyle.FixedSingle
        RichTextBoxData.Dock = DockStyle.Fill
        RichTextBoxData.Location = New Point(0, 0)
        RichTextBoxData.Margin = New Padding(5, 3, 5, 3)
        RichTextBoxData.Name = "RichTextBoxData"
        RichTextBoxData.ReadOnly = True
        RichTextBoxData.ScrollBars = RichTextBoxScrollBars.Vertical
        RichTextBoxData.Size = New Size(347, 69)
        RichTextBoxData.TabIndex = 1
        RichTextBoxData.Text = ""
        ' 
        ' MCEProgressConsole
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(RichTextBoxData)
        Controls.Add(pbProgress)
        Margin = New Padding(5, 3, 5, 3)
        Name = "MCEProgressConsole"
        Size = New Size(347, 80)
        ResumeLayout(False)
    End Sub

    Friend WithEvents pbProgress As ProgressBar
    Friend WithEvents RichTextBoxData As RichTextBox
End Class
