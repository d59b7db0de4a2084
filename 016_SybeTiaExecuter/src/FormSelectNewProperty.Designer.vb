<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectNewProperty
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        comboBoxSelectionOptions = New ComboBox()
        LabelSelectNewPropertyLabel = New Label()
        ButtonConfirm = New Button()
        buttonCancel = New Button()
        TextBox1 = New TextBox()
        LabelPropertyValue = New Label()
        SuspendLayout()
        ' comboBoxSelectionOptions
        comboBoxSelectionOptions.FormattingEnabled = True
        comboBoxSelectionOptions.Location = New Point(8, 22)
        comboBoxSelectionOptions.Margin = New Padding(2, 2, 2, 2)
        comboBoxSelectionOptions.Name = "comboBoxSelectionOptions"
        comboBoxSelectionOptions.Size = New Size(208, 23)
        comboBoxSelectionOptions.TabIndex = 1
        ' LabelSelectNewPropertyLabel
        LabelSelectNewPropertyLabel.AutoSize = True
        LabelSelectNewPropertyLabel.Location = New Point(8, 5)
        LabelSelectNewPropertyLabel.Margin = New Padding(2, 0, 2, 0)
        LabelSelectNewPropertyLabel.Name = "LabelSelectNewPropertyLabel"
        LabelSelectNewPropertyLabel.Size = New Size(162, 15)
        LabelSelectNewPropertyLabel.TabIndex = 2
        LabelSelectNewPropertyLabel.Text = "Seleciona a nova propriedade"
        ' ButtonConfirm
        ButtonConfirm.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        ButtonConfirm.Location = New Point(146, 93)
        ButtonConfirm.Margin = New Padding(2, 2, 2, 2)
        ButtonConfirm.Name = "ButtonConfirm"
        ButtonConfirm.Size = New Size(69, 25)
        ButtonConfirm.TabIndex = 3
        ButtonConfirm.Text = "Confirmar"
        ButtonConfirm.UseVisualStyleBackColor = False
        ' buttonCancel
        buttonCancel.BackColor = Color.FromArgb(CByte(255), CByte(192), CByte(192))
        buttonCancel.Location = New Point(76, 93)
        buttonCancel.Margin = New Padding(2, 2, 2, 2)
        buttonCancel.Name = "buttonCancel"
        buttonCancel.Size = New Size(65, 25)
        buttonCancel.TabIndex = 4
        buttonCancel.Text = "Cancelar"
        buttonCancel.UseVisualStyleBackColor = False
        ' TextBox1
        TextBox1.Location = New Point(8, 65)
        TextBox1.Margin = New Padding(2, 2, 2, 2)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(208, 23)
        TextBox1.TabIndex = 5
        ' LabelPropertyValue
        LabelPropertyValue.AutoSize = True
        LabelPropertyValue.Location = New Point(8, 48)
        LabelPropertyValue.Margin = New Padding(2, 0, 2, 0)
        LabelPropertyValue.Name = "LabelPropertyValue"
        LabelPropertyValue.Size = New Size(159, 15)
        LabelPropertyValue.TabIndex = 6
        LabelPropertyValue.Text = "Valor a atribuir à propriedade"
        ' FormSelectNewProperty
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = SystemColors.ControlLightLight
        ClientSize = New Size(244, 125)
        Controls.Add(LabelPropertyValue)
        Controls.Add(TextBox1)
        Controls.Add(buttonCancel)
        Controls.Add(ButtonConfirm)
        Controls.Add(LabelSelectNewPropertyLabel)
        Controls.Add(comboBoxSelectionOptions)
        FormBorderStyle = FormBorderStyle.None
        Margin = New Padding(2, 2, 2, 2)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FormSelectNewProperty"
        StartPosition = FormStartPosition.CenterParent
        Text = "SybeTia - Selection Confirm"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents comboBoxSelectionOptions As ComboBox
    Friend WithEvents LabelSelectNewPropertyLabel As Label
    Friend WithEvents ButtonConfirm As Button
    Friend WithEvents buttonCancel As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents LabelPropertyValue As Label
End Class
