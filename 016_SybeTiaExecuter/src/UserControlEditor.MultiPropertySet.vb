' Sets one named property to one value on every material or every edge band in the editor grids at
' once. Each button handler collects the known property names from currentDoc and asks for a name
' and value through FormSelectNewProperty. It then rewrites the property list of each bound row.
' Finally it rebinds the grid to currentDoc and reruns the grid's selection and filter handlers,
' so the controls that depend on them match the new data.
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Helpers
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks

Partial Public Class UserControlEditor
    Inherits System.Windows.Forms.UserControl

    Private Sub buttonMultiPropertySetMaterials_Click(sender As Object, e As EventArgs) Handles buttonMultiPropertySetMaterials.Click
        With adgvMaterials
            ' At least two rows are needed; with fewer, nothing changes and only a console message
            ' is shown.
            If .Rows.Count > 1 Then
                Dim propertyNames As New List(Of String)

                For Each prop In currentDoc.MaterialsProperties
                    propertyNames.Add(prop.Name)
                Next

                Dim pForm As New FormSelectNewProperty()
                ' Index 0 holds the chosen property name and index 1 the new value; a blank or
                ' whitespace name leaves every row unchanged, but the grid is still rebound below.
                Dim selectedPropAndNewValue = pForm.AskForSelecion(propertyNames, True)

                If Not String.IsNullOrEmpty(selectedPropAndNewValue(0)) AndAlso Not String.IsNullOrWhiteSpace(selectedPropAndNewValue(0)) Then
                    ' Every row in the grid is changed, not only the selected ones.
                    For Each selectedRow As DataGridViewRow In .Rows
                        Dim material As SWOODMatMaterial = TryCast(selectedRow.DataBoundItem, SWOODMatMaterial)
                        Dim propList As List(Of SWOODMatMaterialProperty) = If(material.Properties IsNot Nothing, material.Properties.ToList(), New List(Of SWOODMatMaterialProperty))

                        ' Removing by name before adding keeps one entry per name and moves it to
                        ' the end, so [A=1, B=2] with A set to 5 becomes [B=2, A=5].
                        propList.RemoveAll(Function(props) props.Name = selectedPropAndNewValue(0))
                        propList.Add(New SWOODMatMaterialProperty With {.Name = selectedPropAndNewValue(0), .Value = selectedPropAndNewValue(1)})

                        material.Properties = propList.ToArray()

                        ' Stores the item back at the position Array.IndexOf finds for it in
                        ' currentDoc.Materials.
                        currentDoc.Materials(Array.IndexOf(currentDoc.Materials, material)) = material
                    Next
                End If

                'Re apply. no other way. 
                ADGVMaterials.DataSource = Nothing
                ' Rebinding to the array makes the grid show the changed property lists, and the
                ' handlers below are called directly to refresh the controls that depend on
                ' selection and filter.
                adgvMaterials.DataSource = currentDoc.Materials
                btnAddMaterialProperty.Enabled = True

                adgvMaterials_SelectionChanged(Nothing, Nothing)
                adgvMaterials_FilterStringChanged(Nothing, Nothing)

            Else
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.FEATURE_ONLY_AVAILABLE_WITH_MORE_THAN_ONE_ROW_ERROR_MESSAGE, Nothing)
            End If
        End With
    End Sub

    Private Sub buttonMultiPropertySetEdgeBands_Click(sender As Object, e As EventArgs) Handles buttonMultiPropertySetEdgeBands.Click
        With adgvEdgeBands
            If .Rows.Count > 1 Then
                Dim propertyNames As New List(Of String)

                For Each prop In currentDoc.EdgeBandsProperties
                    propertyNames.Add(prop.Name)
                Next

                Dim pForm As New FormSelectNewProperty()
                Dim selectedPropAndNewValue = pForm.AskForSelecion(propertyNames, True)

                ' Follows the same flow as for materials, applied to currentDoc.EdgeBands and its
                ' property names.
                If Not String.IsNullOrEmpty(selectedPropAndNewValue(0)) AndAlso Not String.IsNullOrWhiteSpace(selectedPropAndNewValue(0)) Then
                    For Each selectedRow As DataGridViewRow In .Rows
                        Dim EdgeBand As SWOODMatEdgeBand = TryCast(selectedRow.DataBoundItem, SWOODMatEdgeBand)
                        Dim propList As List(Of SWOODMatEdgeBandProperty) = If(EdgeBand.Properties IsNot Nothing, EdgeBand.Properties.ToList(), New List(Of SWOODMatEdgeBandProperty))

                        propList.RemoveAll(Function(props) props.Name = selectedPropAndNewValue(0))
                        propList.Add(New SWOODMatEdgeBandProperty With {.Name = selectedPropAndNewValue(0), .Value = selectedPropAndNewValue(1)})

                        EdgeBand.Properties = propList.ToArray()

                        currentDoc.EdgeBands(Array.IndexOf(currentDoc.EdgeBands, EdgeBand)) = EdgeBand
                    Next
                End If

                'Re apply. no other way. 
                adgvEdgeBands.DataSource = Nothing
                adgvEdgeBands.DataSource = currentDoc.EdgeBands
                btnAddEdgeBandProperty.Enabled = True

                adgvEdgeBands_SelectionChanged(Nothing, Nothing)
                adgvEdgeBands_FilterStringChanged(Nothing, Nothing)
            Else
                ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.MaterialsAndEdgeBandsEditor.FEATURE_ONLY_AVAILABLE_WITH_MORE_THAN_ONE_ROW_ERROR_MESSAGE, Nothing)
            End If
        End With
    End Sub

    Private Sub flpMaterialsActions_Paint(sender As Object, e As PaintEventArgs) Handles flpMaterialsActions.Paint

    End Sub
End Class
