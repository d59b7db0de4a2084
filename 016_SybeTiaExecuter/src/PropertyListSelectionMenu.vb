' Edits a list-valued property in a dialog whose list box and button strip are built in code. The
' list is filled from the property's current Value, and the user can add, edit or remove entries.
' On OK, the whole list is written back to Value. IntNumber properties keep their entries as
' Integer and write a List(Of Integer); every other type keeps strings and writes a List(Of
' String). Cancel leaves Value unchanged.
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CLib
Imports SybeTia.CLib.Helpers

Public Class PropertyListSelectionMenu
  Public Sub New(prop As MCProperty)
    InitializeComponent()
    ' _property has to be assigned before InitializeList, because that method reads Title and
    ' Value.
    _property = prop
    InitializeList()
  End Sub

  Private Sub InitializeList()
    Me.Text = _property.Title
    Me.Width = 500
    Me.Height = 400
    Me.StartPosition = FormStartPosition.CenterParent

    lstValues.Dock = DockStyle.Fill
    ' These are icon-only buttons: their text is cleared so that only the 16x16 images set below
    ' show. Cancel keeps its text and is made wider to fit it.
    btnAdd.Text = ""
    btnEdit.Text = ""
    btnRemove.Text = ""
    btnOk.Text = ""
    btnCancel.Text = "Cancel"
    btnCancel.UseCompatibleTextRendering = false

    btnAdd.Width = 32
    btnEdit.Width = 32
    btnRemove.Width = 32
    btnOk.Width = 32
    btnCancel.Width = 75
    btnAdd.Height = 30
    btnEdit.Height = 30
    btnRemove.Height = 30
    btnOk.Height = 30
    btnCancel.Height = 30

    btnAdd.Image = ResizeButtonIcon(Icons.icon_add)
    btnEdit.Image = ResizeButtonIcon(Icons.icon_edit)
    btnRemove.Image = ResizeButtonIcon(Icons.icon_remove)
    btnOk.Image = ResizeButtonIcon(Icons.icon_check)

    btnAdd.ImageAlign = ContentAlignment.MiddleCenter
    btnEdit.ImageAlign = ContentAlignment.MiddleCenter
    btnRemove.ImageAlign = ContentAlignment.MiddleCenter
    btnOk.ImageAlign = ContentAlignment.MiddleCenter

    Dim pnlButtons As New FlowLayoutPanel With {
                        .Dock = DockStyle.Bottom,
                        .Height = 45,
                        .FlowDirection = FlowDirection.LeftToRight
        }
    pnlButtons.Controls.Add(btnAdd)
    pnlButtons.Controls.Add(btnEdit)
    pnlButtons.Controls.Add(btnRemove)
    pnlButtons.Controls.Add(btnOk)
    pnlButtons.Controls.Add(btnCancel)

    Me.Controls.Add(lstValues)
    Me.Controls.Add(pnlButtons)
    LoadCurrentValues()

    ' The controls are plain fields, not WithEvents, so Handles clauses cannot be used and the
    ' handlers are attached here.
    AddHandler btnAdd.Click, AddressOf BtnAdd_Click
    AddHandler btnEdit.Click, AddressOf BtnEdit_Click
    AddHandler btnRemove.Click, AddressOf BtnRemove_Click
    AddHandler btnOk.Click, AddressOf BtnOk_Click
    AddHandler btnCancel.Click, AddressOf BtnCancel_Click
  End Sub

  Private Sub LoadCurrentValues()
    lstValues.Items.Clear()

    ' The list loads nothing unless IsList is set. It also stays empty, without error, when Value
    ' is not the expected list type, for example a List(Of String) on an IntNumber property.
    If _property.IsList Then
      If _property.Type = [Const].MCPropertyType_e.IntNumber Then
        Dim intList = TryCast(_property.Value, List(Of Integer))
        If intList IsNot Nothing Then
          For Each val As Integer In intList
            lstValues.Items.Add(val)
          Next
        End If
      Else
        Dim strList = TryCast(_property.Value, List(Of String))
        If strList IsNot Nothing Then
          For Each val As String In strList
            lstValues.Items.Add(val)
          Next
        End If
      End If
    End If
  End Sub

  Private Sub BtnAdd_Click(sender As Object, e As EventArgs)
    ' Only the FolderPath, OpenFilePath, Text and IntNumber types add a value; any other type does
    ' nothing.
    Select Case _property.Type
      Case [Const].MCPropertyType_e.FolderPath
        Using dialog As New FolderBrowserDialog
          If dialog.ShowDialog(Me) = DialogResult.OK Then
            AddStringValue(dialog.SelectedPath)
          End If
        End Using

      Case [Const].MCPropertyType_e.OpenFilePath
        Using dialog As New OpenFileDialog
          ' Only FilePathAllowedExtension logic feeds the Dependencies into the file filter; any other
          ' logic passes an empty list.
          dialog.Filter = TextUtil.GetSelectFilePathFilter(
                      If(_property.DependencyLogic = [Const].MCPropertyDependencyLogic_e.FilePathAllowedExtension,
                         _property.Dependencies,
                         New List(Of String)))

          If dialog.ShowDialog(Me) = DialogResult.OK Then
            AddStringValue(dialog.FileName)
          End If
        End Using

      Case [Const].MCPropertyType_e.Text
        ' InputBox returns an empty string when cancelled, and the whitespace check drops it.
        Dim value As String = InputBox("Enter a value:", _property.Title)
        If Not String.IsNullOrWhiteSpace(value) Then
          AddStringValue(value)
        End If

      Case [Const].MCPropertyType_e.IntNumber
        Dim value As String = InputBox("Enter an integer:", _property.Title)
        Dim intValue As Integer
        ' Input such as "12a", or an overflowing "3000000000", fails TryParse and is ignored.
        ' Integers are added without the duplicate check that AddStringValue applies to strings.
        If Integer.TryParse(value, intValue) Then
          lstValues.Items.Add(intValue)
        End If
      Case [Const].MCPropertyType_e.Text
    End Select
  End Sub

  Private Sub AddStringValue(value As String)
    ' Contains compares with String equality, so the match is case-sensitive: "C:\A" and "c:\a"
    ' are both kept.
    If Not String.IsNullOrWhiteSpace(value) AndAlso Not lstValues.Items.Contains(value) Then
      lstValues.Items.Add(value)
    End If
  End Sub

  Private Sub BtnRemove_Click(sender As Object, e As EventArgs)
    ' SelectedIndex is -1 when nothing is selected, so this button does nothing in that case.
    If lstValues.SelectedIndex >= 0 Then
      lstValues.Items.RemoveAt(lstValues.SelectedIndex)
    End If
  End Sub

  Private Sub BtnOk_Click(sender As Object, e As EventArgs)
    ' Convert.ToInt32 works here because IntNumber entries were stored as Integer. An empty list
    ' box writes an empty list, not Nothing.
    If _property.Type = [Const].MCPropertyType_e.IntNumber Then
      Dim intList As New List(Of Integer)
      For Each item As Object In lstValues.Items
        intList.Add(Convert.ToInt32(item))
      Next
      _property.Value = intList
    Else
      Dim strList As New List(Of String)
      For Each item As Object In lstValues.Items
        strList.Add(Convert.ToString(item))
      Next
      _property.Value = strList
    End If

    Me.DialogResult = DialogResult.OK
    Me.Close()
  End Sub

  Private Sub BtnCancel_Click(sender As Object, e As EventArgs)
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub
  'end of list logic implementation

  'button resizing
  Private Function ResizeButtonIcon(iconData As Byte()) As Image
    Dim fullImage As Image = ImageProcessor.ToImageBitmap(iconData)
    ' The Bitmap constructor draws the image into a new 16x16 bitmap, so the decoded full-size
    ' image can be disposed straight away.
    Dim resizedImage As New Bitmap(fullImage, New Size(16, 16))
    fullImage.Dispose()
    Return resizedImage
  End Function

  Private ReadOnly _property As Models.MCProperty

  Private ReadOnly lstValues As New ListBox
  Private ReadOnly btnAdd As New Button
  Private ReadOnly btnRemove As New Button
  Private ReadOnly btnOk As New Button
  Private ReadOnly btnCancel As New Button
  Private ReadOnly btnEdit As New Button


  Private Sub BtnEdit_Click(sender As Object, e As EventArgs)
    ' Edit functionality for folder property type
    If _property.Type = [Const].MCPropertyType_e.FolderPath AndAlso lstValues.SelectedIndex >= 0 Then
      Dim selectedIndex As Integer = lstValues.SelectedIndex
      Dim oldValue As String = Convert.ToString(lstValues.Items(selectedIndex))

      Using dialog As New FolderBrowserDialog()
        dialog.SelectedPath = oldValue
        If dialog.ShowDialog(Me) = DialogResult.OK Then
          If Not lstValues.Items.Contains(dialog.SelectedPath) Then
            lstValues.Items(selectedIndex) = dialog.SelectedPath
          End If
        End If
      End Using
    End If
  End Sub
End Class
