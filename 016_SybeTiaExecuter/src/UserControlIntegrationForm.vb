''' <summary>
''' Hosts a given user control in a window with a given title, docked to fill the form. Buttons
''' passed to AddCloseEventHandler, singly or as an array, close the form through CloseForm when
''' clicked.
''' </summary>
Public Class UserControlIntegrationForm
    'Proprietà dello User Control
    Private Property TargetUserControl As UserControl
    Public Sub New(ByRef TargetUC As UserControl, Title As String)
        InitializeComponent()
        Me.TargetUserControl = TargetUC
        ' Fill docking makes the hosted control resize with the form.
        TargetUserControl.Dock = DockStyle.Fill
        Me.Text = Title
        Me.Controls.Add(TargetUserControl)
    End Sub
    Private Sub UserControlIntegrationForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Public Sub AddCloseEventHandler(ByRef ControlToClose As Button)
        AddHandler ControlToClose.Click, AddressOf CloseForm
    End Sub
    Public Sub AddCloseEventHandler(ByRef ControlsToClose As Button())
        For Each ctc In ControlsToClose
            AddCloseEventHandler(ctc)
        Next
    End Sub
    Public Sub CloseForm(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub UserControlIntegrationForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub
End Class
