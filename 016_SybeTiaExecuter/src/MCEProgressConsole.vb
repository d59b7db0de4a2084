' Shows a step progress bar above a coloured, timestamped message log, for long-running work.
' Callers set the maximum at construction or through Reset or SetNewMaximum, call AddStep per step
' and AddMessage for log lines, then Finish. Each of these calls RefreshProgress, which redraws
' the control immediately.
Imports SybeTia.CCLib.Helpers

Public Class MCEProgressConsole
    Public Sub New(Optional maxVal As Integer = 5)
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        pbProgress.Minimum = 0
        pbProgress.Maximum = maxVal
    End Sub
    Public Sub SetNewMaximum(maxVal As Integer)
        ' A new maximum is taken only if above 1 and above the current value; with value 3, maxVal
        ' 3 is ignored.
        If maxVal > 1 AndAlso pbProgress.Value < maxVal Then
            pbProgress.Maximum = maxVal
        End If
    End Sub
    Public Sub Reset(maxVal As Integer)
        ' The maximum changes before the value is cleared, so the check uses the old value.
        SetNewMaximum(maxVal)
        Reset()
    End Sub
    Public Sub Reset()
        pbProgress.Value = 0
    End Sub
    Private Sub MCEProgressConsole_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RichTextBoxData.ScrollBars = RichTextBoxScrollBars.Vertical

    End Sub
    Public Sub AddMessage(message As String, Optional forecolor As Drawing.Color = Nothing)
        ' Nothing here is an empty Color, so an omitted colour becomes black.
        If forecolor = Nothing Then
            forecolor = Drawing.Color.Black
        End If
        ' The line break comes first, so each entry starts on its own line.
        Dim msg As String = $"{Environment.NewLine}[{DateTime.Now:dd-MM HH:mm:ss}] {message}"
        ' An empty selection at the end makes SelectionColor apply only to the appended text.
        RichTextBoxData.SelectionStart = RichTextBoxData.TextLength
        RichTextBoxData.SelectionLength = 0
        RichTextBoxData.SelectionColor = forecolor
        RichTextBoxData.AppendText(msg)
        ' The caret moves to the new end, so ScrollToCaret shows the latest entry.
        RichTextBoxData.SelectionStart = RichTextBoxData.TextLength
        RichTextBoxData.SelectionLength = 0
        RichTextBoxData.ScrollToCaret()
        RefreshProgress()
    End Sub
    Public Sub AddStep()
        ' The value stops one below Maximum; with Maximum 5 it tops at 4 until Finish fills the
        ' bar.
        If pbProgress.Value < pbProgress.Maximum - 1 Then
            pbProgress.Value += 1
        End If
        RefreshProgress()
    End Sub
    Public Sub Finish()
        pbProgress.Value = pbProgress.Maximum
        Me.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_END_CONSOLE_MESSAGE, Drawing.Color.Blue)
        RefreshProgress()
    End Sub
    Public Sub RefreshProgress()
        Me.Update()
        Me.Refresh()
    End Sub

    Private Sub RichTextBoxData_TextChanged(sender As Object, e As EventArgs) Handles RichTextBoxData.TextChanged

    End Sub
End Class
