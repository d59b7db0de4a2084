' Modal picker that lets the user choose a property name from a supplied list and type a value for
' it, returning both as a two-element array. AskForSelecion fills the combo box, stores the
' multiset flag in form state and blocks on ShowDialog. The confirm handler writes selecion and
' value before closing, so the caller reads them only after the dialog has ended. When multiset is
' on, a Yes/No prompt can blank both results.
Imports SybeTia.CCLib
Public Class FormSelectNewProperty
    Private selecion As String
    Private value As String

    Private MULTISET_ENABLED As Boolean = False
    ''' <summary>
    ''' Returns {property, value}. Cancel closes without touching selecion or value, so the pair
    ''' returned is whatever those fields held when the dialog closed, and both are Nothing if
    ''' nothing was ever confirmed.
    ''' </summary>
    Public Function AskForSelecion(options As List(Of String), Optional multiset As Boolean = False) As String()
        MULTISET_ENABLED = multiset
        comboBoxSelectionOptions.Items.Clear()
        For Each option_ As String In options
            comboBoxSelectionOptions.Items.Add(option_)
        Next
        ShowDialog()
        Return {selecion, value}
    End Function

    Private Sub FormSelectNewProperty_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelSelectNewPropertyLabel.UseCompatibleTextRendering = False
        buttonCancel.UseCompatibleTextRendering = False
        ButtonConfirm.UseCompatibleTextRendering = False
        LabelPropertyValue.UseCompatibleTextRendering = False

        LabelPropertyValue.Text = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.SELECT_NEW_PROPERTY_VALUE_TITLE
        LabelSelectNewPropertyLabel.Text = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.SELECT_NEW_PROPERTY_NAME_TITLE
        buttonCancel.Text = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.SELECT_NEW_PROPERTY_CANCEL_BUTTON_TITLE
        ButtonConfirm.Text = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.SELECT_NEW_PROPERTY_CONFIRM_BUTTON_TITLE
        ' Places the dialog at the current cursor position, in screen coordinates.
        SetDesktopLocation(MousePosition.X, MousePosition.Y)
    End Sub

    Private Sub ButtonConfirm_Click(sender As Object, e As EventArgs) Handles ButtonConfirm.Click

        ' Both values are captured before any prompt so the confirmation message below can show
        ' them.
        selecion = comboBoxSelectionOptions.Text
        value = TextBox1.Text

        If MULTISET_ENABLED Then
            Dim result As DialogResult = MessageBox.Show($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.SELECT_NEW_PROPERTY_CONFIRM_ASKING_PERMISSION_TO_ALL_VISIBLE_LINES_QUESTION}  
                                {Environment.NewLine} 
                                {Environment.NewLine} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PROPERTY_TITLE}: {selecion} 
                                {Environment.NewLine} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.VALUE_TITLE}: {value} 
                                ", Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.SELECT_NEW_PROPERTY_CONFIRM_ASKING_PERMISSION_TO_ALL_VISIBLE_LINES_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' Answering No empties both results instead of keeping the dialog open, so the caller
            ' sees a declined change as an empty property and value.
            If result = DialogResult.No Then
                selecion = ""
                value = ""
            End If
        End If

        Close()

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Close()
    End Sub
End Class
