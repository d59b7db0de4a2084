<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class toolSettingsMenu
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        PanelConfigurationsHeader = New Panel()
        tlHeader = New TableLayoutPanel()
        LabelConfigsTitle = New Label()
        cbConfigs = New ComboBox()
        btnAddNewConfig = New Button()
        btnDeleteConfig = New Button()
        tlPanelCurrentConfigurationValues = New TableLayoutPanel()
        PanelConfigurationsHeader.SuspendLayout()
        tlHeader.SuspendLayout()
        SuspendLayout()
        ' 
        ' PanelConfigurationsHeader
        ' 
        PanelConfigurationsHeader.Controls.Add(tlHeader)
        PanelConfigurationsHeader.Dock = DockStyle.Top
        PanelConfigurationsHeader.Location = New Point(0, 0)
        PanelConfigurationsHeader.Name = "PanelConfigurationsHeader"
        PanelConfigurationsHeader.Padding = New Padding(15)
        PanelConfigurationsHeader.Size = New Size(610, 59)
        PanelConfigurationsHeader.TabIndex = 10
        ' 
        ' tlHeader
        ' 
        tlHeader.ColumnCount = 4
        tlHeader.ColumnStyles.Add(New ColumnStyle())
        tlHeader.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        tlHeader.ColumnStyles.Add(New ColumnStyle())
        tlHeader.ColumnStyles.Add(New ColumnStyle())
        tlHeader.Controls.Add(LabelConfigsTitle)
        tlHeader.Controls.Add(cbConfigs)
        tlHeader.Controls.Add(btnAddNewConfig)
        tlHeader.Controls.Add(btnDeleteConfig)
        tlHeader.Dock = DockStyle.Fill
        tlHeader.Location = New Point(15, 15)
        tlHeader.Name = "tlHeader"
        tlHeader.RowCount = 1
        tlHeader.RowStyles.Add(New RowStyle(SizeType.Absolute, 28F))
        tlHeader.Size = New Size(580, 29)
        tlHeader.TabIndex = 0
        ' 
        ' LabelConfigsTitle
        ' 
        LabelConfigsTitle.AutoSize = True
        LabelConfigsTitle.BackColor = Color.Transparent
        LabelConfigsTitle.Dock = DockStyle.Fill
        LabelConfigsTitle.Location = New Point(0, 6)
        LabelConfigsTitle.Margin = New Padding(0, 6, 0, 0)
        LabelConfigsTitle.Name = "LabelConfigsTitle"
        LabelConfigsTitle.Size = New Size(127, 23)
        LabelConfigsTitle.TabIndex = 4
        LabelConfigsTitle.Text = "Current Configuration:"
        ' 
        ' cbConfigs
        ' 
        cbConfigs.Dock = DockStyle.Fill
        cbConfigs.FormattingEnabled = True
        cbConfigs.Location = New Point(129, 2)
        cbConfigs.Margin = New Padding(2)
        cbConfigs.Name = "cbConfigs"
        cbConfigs.Size = New Size(346, 23)
        cbConfigs.TabIndex = 8
        ' 
        ' btnAddNewConfig
        ' 
        btnAddNewConfig.AutoSize = True
        btnAddNewConfig.Dock = DockStyle.Fill
        btnAddNewConfig.Location = New Point(479, 2)
        btnAddNewConfig.Margin = New Padding(2)
        btnAddNewConfig.Name = "btnAddNewConfig"
        btnAddNewConfig.Size = New Size(39, 25)
        btnAddNewConfig.TabIndex = 3
        btnAddNewConfig.Text = "Add"
        btnAddNewConfig.UseVisualStyleBackColor = True
        ' 
        ' btnDeleteConfig
        ' 
        btnDeleteConfig.AutoSize = True
        btnDeleteConfig.Dock = DockStyle.Fill
        btnDeleteConfig.Location = New Point(522, 2)
        btnDeleteConfig.Margin = New Padding(2)
        btnDeleteConfig.Name = "btnDeleteConfig"
        btnDeleteConfig.Size = New Size(56, 25)
        btnDeleteConfig.TabIndex = 6
        btnDeleteConfig.Text = "Delete"
        btnDeleteConfig.UseVisualStyleBackColor = True
        ' 
        ' tlPanelCurrentConfigurationValues
        ' 
        tlPanelCurrentConfigurationValues.AutoScroll = True
        tlPanelCurrentConfigurationValues.ColumnCount = 3
        tlPanelCurrentConfigurationValues.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        tlPanelCurrentConfigurationValues.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        tlPanelCurrentConfigurationValues.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 33F))
        tlPanelCurrentConfigurationValues.Dock = DockStyle.Fill
        tlPanelCurrentConfigurationValues.Location = New Point(0, 59)
        tlPanelCurrentConfigurationValues.Name = "tlPanelCurrentConfigurationValues"
        tlPanelCurrentConfigurationValues.RowCount = 1
        tlPanelCurrentConfigurationValues.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        tlPanelCurrentConfigurationValues.Size = New Size(610, 358)
        tlPanelCurrentConfigurationValues.TabIndex = 11
        ' 
        ' toolSettingsMenu
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(tlPanelCurrentConfigurationValues)
        Controls.Add(PanelConfigurationsHeader)
        Margin = New Padding(2)
        Name = "toolSettingsMenu"
        Size = New Size(610, 417)
        PanelConfigurationsHeader.ResumeLayout(False)
        tlHeader.ResumeLayout(False)
        tlHeader.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents lblApplyToConfig As Label
    Friend WithEvents PanelConfigurationsHeader As Panel
    Friend WithEvents tlPanelCurrentConfigurationValues As TableLayoutPanel
    Friend WithEvents tlHeader As TableLayoutPanel
    Friend WithEvents LabelConfigsTitle As Label
    Friend WithEvents cbConfigs As ComboBox
    Friend WithEvents btnAddNewConfig As Button
    Friend WithEvents btnDeleteConfig As Button
End Class
