' Shows a grid of property entries, each with a checkbox, and returns the checked entries to the
' caller. Every row keeps its source item in its Tag. On Import, those items are marked Selected
' and collected into SelectedProperties, and the dialog closes with OK. Cancel closes without
' filling the list.
Imports SybeTia.Decoder
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Windows.Forms

Public Class ImportPropertiesDialog
  Private ReadOnly _properties As List(Of PropertyInfoItem)
  Public ReadOnly Property SelectedProperties As List(Of PropertyInfoItem)
 Public Sub New(properties As List(Of PropertyInfoItem))
    InitializeComponent()
    _properties = properties
    _SelectedProperties = New List(Of PropertyInfoItem)
    LoadProperties()
  End Sub

  Private Sub LoadProperties()
    dgvProperties.Rows.Clear()

    For Each prop In _properties
      Dim scopeText As String = If(prop.IsConfigurationSpecific, "Configuration Specific", "Custom Property")
      ' Values go to the grid's columns in order: the checkbox (starting unchecked), name, type
      ' without its "swCustomInfo" prefix, scope and value.
      Dim rowIndex = dgvProperties.Rows.Add(
        False,
        prop.Name,
        prop.Type.ToString().Replace("swCustomInfo", ""),
        scopeText,
        prop.Value
      )
      ' The Tag lets btnImport_Click recover the original object rather than rebuilding it from
      ' cell text.
      dgvProperties.Rows(rowIndex).Tag = prop
    Next
  End Sub
  Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
    ' The list is cleared first so that it holds only the rows checked at this click.
    SelectedProperties.Clear()

    For Each row As DataGridViewRow In dgvProperties.Rows
      If row.IsNewRow Then Continue For

      ' Convert.ToBoolean turns a Nothing cell value into False, so a checkbox that was never
      ' touched counts as unchecked.
      Dim isChecked = Convert.ToBoolean(row.Cells("PropertyImport").Value)
      If isChecked Then
        Dim prop = TryCast(row.Tag, PropertyInfoItem)
        If prop IsNot Nothing Then
          prop.Selected = True
          SelectedProperties.Add(prop)
        End If
      End If
    Next

    Me.DialogResult = DialogResult.OK
    Me.Close()
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub ImportPropertiesDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

  End Sub
End Class
