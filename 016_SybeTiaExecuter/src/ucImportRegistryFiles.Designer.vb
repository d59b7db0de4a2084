<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucImportRegistryFiles
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        tcRegistryFiles = New TabControl()
        tpPageRegistryList = New TabPage()
        gbRegsTargets = New GroupBox()
        clbRegs = New CheckedListBox()
        gbFilterByTag = New GroupBox()
        clbTags = New CheckedListBox()
        tbListSearch = New TextBox()
        tpChangeSelectedRegistryFile = New TabPage()
        gbSelectedRegLinkedTags = New GroupBox()
        clbSelectedRegistryTags = New CheckedListBox()
        panelSelectedRegistry = New Panel()
        cbRegManagementRegTargets = New ComboBox()
        lblSelectedRegistryTitle = New Label()
        tpChangeSelectedTag = New TabPage()
        gbSelectedTagProperties = New GroupBox()
        Panel3 = New Panel()
        lblNameTitle = New Label()
        tbNameValue = New TextBox()
        panelSelectedTag = New Panel()
        btnRemoveTag = New Button()
        btnAddTag = New Button()
        cbTagsManagementTagTarget = New ComboBox()
        lblSelectedTag = New Label()
        tpReverseExecution = New TabPage()
        dgvRecovery = New DataGridView()
        dgvRecoveryTxtColName = New DataGridViewTextBoxColumn()
        dgvRecoveryBtnColAction = New DataGridViewButtonColumn()
        tcRegistryFiles.SuspendLayout()
        tpPageRegistryList.SuspendLayout()
        gbRegsTargets.SuspendLayout()
        gbFilterByTag.SuspendLayout()
        tpChangeSelectedRegistryFile.SuspendLayout()
        gbSelectedRegLinkedTags.SuspendLayout()
        panelSelectedRegistry.SuspendLayout()
        tpChangeSelectedTag.SuspendLayout()
        gbSelectedTagProperties.SuspendLayout()
        Panel3.SuspendLayout()
        panelSelectedTag.SuspendLayout()
        tpReverseExecution.SuspendLayout()
        CType(dgvRecovery, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' tcRegistryFiles
        ' 
        tcRegistryFiles.Controls.Add(tpPageRegistryList)
        tcRegistryFiles.Controls.Add(tpChangeSelectedRegistryFile)
        tcRegistryFiles.Controls.Add(tpChangeSelectedTag)
        tcRegistryFiles.Controls.Add(tpReverseExecution)
        tcRegistryFiles.Dock = DockStyle.Fill
        tcRegistryFiles.Location = New Point(0, 0)
        tcRegistryFiles.Name = "tcRegistryFiles"
        tcRegistryFiles.SelectedIndex = 0
        tcRegistryFiles.Size = New Size(514, 264)
        tcRegistryFiles.TabIndex = 0
        ' 
        ' tpPageRegistryList
        ' 
        tpPageRegistryList.Controls.Add(gbRegsTargets)
        tpPageRegistryList.Controls.Add(gbFilterByTag)
        tpPageRegistryList.Controls.Add(tbListSearch)
        tpPageRegistryList.Location = New Point(4, 24)
        tpPageRegistryList.Name = "tpPageRegistryList"
        tpPageRegistryList.Padding = New Padding(3)
        tpPageRegistryList.Size = New Size(506, 236)
        tpPageRegistryList.TabIndex = 0
        tpPageRegistryList.Text = "{List}"
        tpPageRegistryList.UseVisualStyleBackColor = True
        ' 
        ' gbRegsTargets
        ' 
        gbRegsTargets.Controls.Add(clbRegs)
        gbRegsTargets.Dock = DockStyle.Fill
        gbRegsTargets.Location = New Point(3, 105)
        gbRegsTargets.Name = "gbRegsTargets"
        gbRegsTargets.Size = New Size(500, 128)
        gbRegsTargets.TabIndex = 4
        gbRegsTargets.TabStop = False
        gbRegsTargets.Text = "{Targets To Execute}"
        ' 
        ' clbRegs
        ' 
        clbRegs.Dock = DockStyle.Fill
        clbRegs.FormattingEnabled = True
        clbRegs.Items.AddRange(New Object() {"reg1", "reg2", "reg3", "reg4"})
        clbRegs.Location = New Point(3, 19)
        clbRegs.Name = "clbRegs"
        clbRegs.Size = New Size(494, 106)
        clbRegs.TabIndex = 0
        ' 
        ' gbFilterByTag
        ' 
        gbFilterByTag.Controls.Add(clbTags)
        gbFilterByTag.Dock = DockStyle.Top
        gbFilterByTag.Location = New Point(3, 26)
        gbFilterByTag.Name = "gbFilterByTag"
        gbFilterByTag.Size = New Size(500, 79)
        gbFilterByTag.TabIndex = 2
        gbFilterByTag.TabStop = False
        gbFilterByTag.Text = "{Filter By Tag}"
        ' 
        ' clbTags
        ' 
        clbTags.Dock = DockStyle.Fill
        clbTags.FormattingEnabled = True
        clbTags.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6"})
        clbTags.Location = New Point(3, 19)
        clbTags.MultiColumn = True
        clbTags.Name = "clbTags"
        clbTags.Size = New Size(494, 57)
        clbTags.TabIndex = 1
        ' 
        ' tbListSearch
        ' 
        tbListSearch.Dock = DockStyle.Top
        tbListSearch.Location = New Point(3, 3)
        tbListSearch.Name = "tbListSearch"
        tbListSearch.Size = New Size(500, 23)
        tbListSearch.TabIndex = 0
        ' 
        ' tpChangeSelectedRegistryFile
        ' 
        tpChangeSelectedRegistryFile.Controls.Add(gbSelectedRegLinkedTags)
        tpChangeSelectedRegistryFile.Controls.Add(panelSelectedRegistry)
        tpChangeSelectedRegistryFile.Location = New Point(4, 24)
        tpChangeSelectedRegistryFile.Name = "tpChangeSelectedRegistryFile"
        tpChangeSelectedRegistryFile.Padding = New Padding(3)
        tpChangeSelectedRegistryFile.Size = New Size(506, 236)
        tpChangeSelectedRegistryFile.TabIndex = 1
        tpChangeSelectedRegistryFile.Text = "{Reg Management}"
        tpChangeSelectedRegistryFile.UseVisualStyleBackColor = True
        ' 
        ' gbSelectedRegLinkedTags
        ' 
        gbSelectedRegLinkedTags.Controls.Add(clbSelectedRegistryTags)
        gbSelectedRegLinkedTags.Dock = DockStyle.Fill
        gbSelectedRegLinkedTags.Location = New Point(3, 38)
        gbSelectedRegLinkedTags.Name = "gbSelectedRegLinkedTags"
        gbSelectedRegLinkedTags.Size = New Size(500, 195)
        gbSelectedRegLinkedTags.TabIndex = 3
        gbSelectedRegLinkedTags.TabStop = False
        gbSelectedRegLinkedTags.Text = "{Tags}"
        ' 
        ' clbSelectedRegistryTags
        ' 
        clbSelectedRegistryTags.Dock = DockStyle.Fill
        clbSelectedRegistryTags.FormattingEnabled = True
        clbSelectedRegistryTags.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6"})
        clbSelectedRegistryTags.Location = New Point(3, 19)
        clbSelectedRegistryTags.Name = "clbSelectedRegistryTags"
        clbSelectedRegistryTags.Size = New Size(494, 173)
        clbSelectedRegistryTags.TabIndex = 2
        ' 
        ' panelSelectedRegistry
        ' 
        panelSelectedRegistry.Controls.Add(cbRegManagementRegTargets)
        panelSelectedRegistry.Controls.Add(lblSelectedRegistryTitle)
        panelSelectedRegistry.Dock = DockStyle.Top
        panelSelectedRegistry.Location = New Point(3, 3)
        panelSelectedRegistry.Name = "panelSelectedRegistry"
        panelSelectedRegistry.Size = New Size(500, 35)
        panelSelectedRegistry.TabIndex = 3
        ' 
        ' cbRegManagementRegTargets
        ' 
        cbRegManagementRegTargets.FormattingEnabled = True
        cbRegManagementRegTargets.Items.AddRange(New Object() {"reg1", "reg2", "reg3", "reg4"})
        cbRegManagementRegTargets.Location = New Point(99, 6)
        cbRegManagementRegTargets.Name = "cbRegManagementRegTargets"
        cbRegManagementRegTargets.Size = New Size(121, 23)
        cbRegManagementRegTargets.TabIndex = 2
        ' 
        ' lblSelectedRegistryTitle
        ' 
        lblSelectedRegistryTitle.AutoEllipsis = True
        lblSelectedRegistryTitle.Location = New Point(3, 5)
        lblSelectedRegistryTitle.Name = "lblSelectedRegistryTitle"
        lblSelectedRegistryTitle.Size = New Size(90, 23)
        lblSelectedRegistryTitle.TabIndex = 1
        lblSelectedRegistryTitle.Text = "{Selected}: "
        lblSelectedRegistryTitle.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' tpChangeSelectedTag
        ' 
        tpChangeSelectedTag.Controls.Add(gbSelectedTagProperties)
        tpChangeSelectedTag.Controls.Add(panelSelectedTag)
        tpChangeSelectedTag.Location = New Point(4, 24)
        tpChangeSelectedTag.Name = "tpChangeSelectedTag"
        tpChangeSelectedTag.Padding = New Padding(3)
        tpChangeSelectedTag.Size = New Size(506, 236)
        tpChangeSelectedTag.TabIndex = 2
        tpChangeSelectedTag.Text = "{Tags Management}"
        tpChangeSelectedTag.UseVisualStyleBackColor = True
        ' 
        ' gbSelectedTagProperties
        ' 
        gbSelectedTagProperties.Controls.Add(Panel3)
        gbSelectedTagProperties.Dock = DockStyle.Fill
        gbSelectedTagProperties.Location = New Point(3, 38)
        gbSelectedTagProperties.Name = "gbSelectedTagProperties"
        gbSelectedTagProperties.Size = New Size(500, 195)
        gbSelectedTagProperties.TabIndex = 5
        gbSelectedTagProperties.TabStop = False
        gbSelectedTagProperties.Text = "{Properties}"
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(lblNameTitle)
        Panel3.Controls.Add(tbNameValue)
        Panel3.Dock = DockStyle.Top
        Panel3.Location = New Point(3, 19)
        Panel3.Margin = New Padding(10)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(494, 29)
        Panel3.TabIndex = 0
        ' 
        ' lblNameTitle
        ' 
        lblNameTitle.Dock = DockStyle.Left
        lblNameTitle.Location = New Point(0, 0)
        lblNameTitle.Name = "lblNameTitle"
        lblNameTitle.Size = New Size(90, 29)
        lblNameTitle.TabIndex = 3
        lblNameTitle.Text = "{Name}"
        lblNameTitle.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' tbNameValue
        ' 
        tbNameValue.Location = New Point(96, 0)
        tbNameValue.Name = "tbNameValue"
        tbNameValue.Size = New Size(398, 23)
        tbNameValue.TabIndex = 2
        ' 
        ' panelSelectedTag
        ' 
        panelSelectedTag.Controls.Add(btnRemoveTag)
        panelSelectedTag.Controls.Add(btnAddTag)
        panelSelectedTag.Controls.Add(cbTagsManagementTagTarget)
        panelSelectedTag.Controls.Add(lblSelectedTag)
        panelSelectedTag.Dock = DockStyle.Top
        panelSelectedTag.Location = New Point(3, 3)
        panelSelectedTag.Name = "panelSelectedTag"
        panelSelectedTag.Size = New Size(500, 35)
        panelSelectedTag.TabIndex = 4
        ' 
        ' btnRemoveTag
        ' 
        btnRemoveTag.BackColor = Color.MistyRose
        btnRemoveTag.Location = New Point(282, 5)
        btnRemoveTag.Name = "btnRemoveTag"
        btnRemoveTag.Size = New Size(50, 25)
        btnRemoveTag.TabIndex = 4
        btnRemoveTag.Text = "-"
        btnRemoveTag.UseVisualStyleBackColor = False
        ' 
        ' btnAddTag
        ' 
        btnAddTag.BackColor = Color.PaleGreen
        btnAddTag.Location = New Point(226, 5)
        btnAddTag.Name = "btnAddTag"
        btnAddTag.Size = New Size(50, 25)
        btnAddTag.TabIndex = 3
        btnAddTag.Text = "+"
        btnAddTag.UseVisualStyleBackColor = False
        ' 
        ' cbTagsManagementTagTarget
        ' 
        cbTagsManagementTagTarget.FormattingEnabled = True
        cbTagsManagementTagTarget.Items.AddRange(New Object() {"reg1", "reg2", "reg3", "reg4"})
        cbTagsManagementTagTarget.Location = New Point(99, 6)
        cbTagsManagementTagTarget.Name = "cbTagsManagementTagTarget"
        cbTagsManagementTagTarget.Size = New Size(121, 23)
        cbTagsManagementTagTarget.TabIndex = 2
        ' 
        ' lblSelectedTag
        ' 
        lblSelectedTag.Location = New Point(3, 5)
        lblSelectedTag.Name = "lblSelectedTag"
        lblSelectedTag.Size = New Size(90, 23)
        lblSelectedTag.TabIndex = 1
        lblSelectedTag.Text = "{Selected}: "
        lblSelectedTag.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' tpReverseExecution
        ' 
        tpReverseExecution.Controls.Add(dgvRecovery)
        tpReverseExecution.Location = New Point(4, 24)
        tpReverseExecution.Name = "tpReverseExecution"
        tpReverseExecution.Padding = New Padding(3)
        tpReverseExecution.Size = New Size(506, 236)
        tpReverseExecution.TabIndex = 3
        tpReverseExecution.Text = "{Reverse / Recovery}"
        tpReverseExecution.UseVisualStyleBackColor = True
        ' 
        ' dgvRecovery
        ' 
        dgvRecovery.AllowUserToAddRows = False
        dgvRecovery.AllowUserToDeleteRows = False
        dgvRecovery.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvRecovery.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvRecovery.Columns.AddRange(New DataGridViewColumn() {dgvRecoveryTxtColName, dgvRecoveryBtnColAction})
        dgvRecovery.Dock = DockStyle.Fill
        dgvRecovery.Location = New Point(3, 3)
        dgvRecovery.Margin = New Padding(2)
        dgvRecovery.Name = "dgvRecovery"
        dgvRecovery.RowHeadersWidth = 62
        dgvRecovery.Size = New Size(500, 230)
        dgvRecovery.TabIndex = 0
        ' 
        ' dgvRecoveryTxtColName
        ' 
        dgvRecoveryTxtColName.DataPropertyName = "DisplayText"
        dgvRecoveryTxtColName.HeaderText = "{Name}"
        dgvRecoveryTxtColName.MinimumWidth = 8
        dgvRecoveryTxtColName.Name = "dgvRecoveryTxtColName"
        dgvRecoveryTxtColName.ReadOnly = True
        ' 
        ' dgvRecoveryBtnColAction
        ' 
        dgvRecoveryBtnColAction.FillWeight = 25F
        dgvRecoveryBtnColAction.HeaderText = "{Action}"
        dgvRecoveryBtnColAction.MinimumWidth = 8
        dgvRecoveryBtnColAction.Name = "dgvRecoveryBtnColAction"
        dgvRecoveryBtnColAction.UseColumnTextForButtonValue = True
        ' 
        ' ucImportRegistryFiles
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(tcRegistryFiles)
        Name = "ucImportRegistryFiles"
        Size = New Size(514, 264)
        tcRegistryFiles.ResumeLayout(False)
        tpPageRegistryList.ResumeLayout(False)
        tpPageRegistryList.PerformLayout()
        gbRegsTargets.ResumeLayout(False)
        gbFilterByTag.ResumeLayout(False)
        tpChangeSelectedRegistryFile.ResumeLayout(False)
        gbSelectedRegLinkedTags.ResumeLayout(False)
        panelSelectedRegistry.ResumeLayout(False)
        tpChangeSelectedTag.ResumeLayout(False)
        gbSelectedTagProperties.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        panelSelectedTag.ResumeLayout(False)
        tpReverseExecution.ResumeLayout(False)
        CType(dgvRecovery, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents tcRegistryFiles As TabControl
    Friend WithEvents tpPageRegistryList As TabPage
    Friend WithEvents tpChangeSelectedRegistryFile As TabPage
    Friend WithEvents tbListSearch As TextBox
    Friend WithEvents gbRegsTargets As GroupBox
    Friend WithEvents gbFilterByTag As GroupBox
    Friend WithEvents clbTags As CheckedListBox
    Friend WithEvents clbSelectedRegistryTags As CheckedListBox
    Friend WithEvents lblSelectedRegistryTitle As Label
    Friend WithEvents panelSelectedRegistry As Panel
    Friend WithEvents tpChangeSelectedTag As TabPage
    Friend WithEvents clbRegs As CheckedListBox
    Friend WithEvents cbRegManagementRegTargets As ComboBox
    Friend WithEvents panelSelectedTag As Panel
    Friend WithEvents cbTagsManagementTagTarget As ComboBox
    Friend WithEvents lblSelectedTag As Label
    Friend WithEvents gbSelectedRegLinkedTags As GroupBox
    Friend WithEvents gbSelectedTagProperties As GroupBox
    Friend WithEvents Panel3 As Panel
    Friend WithEvents lblNameTitle As Label
    Friend WithEvents tbNameValue As TextBox
    Friend WithEvents btnAddTag As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents btnRemoveTag As Button
    Friend WithEvents tpReverseExecution As TabPage
    Friend WithEvents dgvRecovery As DataGridView
    Friend WithEvents dgvRecoveryTxtColName As DataGridViewTextBoxColumn
    Friend WithEvents dgvRecoveryBtnColAction As DataGridViewButtonColumn
End Class
