<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSWTreeView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node0", New System.Windows.Forms.TreeNode() {TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node3")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node4")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node6")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node7")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node9")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node10")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node8", New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode11})
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node5", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9, TreeNode12})
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node2", New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7, TreeNode13})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSWTreeView))
        Me.tvFiles = New System.Windows.Forms.TreeView()
        Me.imgNodeSWIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.gbFastSelection = New System.Windows.Forms.GroupBox()
        Me.flpFastSelection = New System.Windows.Forms.FlowLayoutPanel()
        Me.cbAssembly = New System.Windows.Forms.CheckBox()
        Me.cbPart = New System.Windows.Forms.CheckBox()
        Me.cbSheetMetal = New System.Windows.Forms.CheckBox()
        Me.cbWeldments = New System.Windows.Forms.CheckBox()
        Me.cbSolidBody = New System.Windows.Forms.CheckBox()
        Me.gbTree = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnFilter = New System.Windows.Forms.Button()
        Me.imgActions = New System.Windows.Forms.ImageList(Me.components)
        Me.btnRebuild = New System.Windows.Forms.Button()
        Me.gbComponentCount = New System.Windows.Forms.GroupBox()
        Me.flpComponentCount = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblAssemblyCount = New System.Windows.Forms.Label()
        Me.lblPartCount = New System.Windows.Forms.Label()
        Me.lblSheetMetalCount = New System.Windows.Forms.Label()
        Me.lblWeldmentsCount = New System.Windows.Forms.Label()
        Me.lblSolidBodyCount = New System.Windows.Forms.Label()
        Me.gbFastSelection.SuspendLayout()
        Me.flpFastSelection.SuspendLayout()
        Me.gbTree.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.gbComponentCount.SuspendLayout()
        Me.flpComponentCount.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvFiles
        '
        Me.tvFiles.CheckBoxes = True
        Me.tvFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFiles.ImageIndex = 0
        Me.tvFiles.ImageList = Me.imgNodeSWIcons
        Me.tvFiles.Location = New System.Drawing.Point(4, 77)
        Me.tvFiles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvFiles.Name = "tvFiles"
        TreeNode4.Name = "Node1"
        TreeNode4.Text = "Node1"
        TreeNode5.Checked = True
        TreeNode5.Name = "Node0"
        TreeNode5.Text = "Node0"
        TreeNode6.Name = "Node3"
        TreeNode6.Text = "Node3"
        TreeNode7.Name = "Node4"
        TreeNode7.Text = "Node4"
        TreeNode8.Name = "Node6"
        TreeNode8.Text = "Node6"
        TreeNode9.Name = "Node7"
        TreeNode9.Text = "Node7"
        TreeNode10.Name = "Node9"
        TreeNode10.Text = "Node9"
        TreeNode11.Name = "Node10"
        TreeNode11.Text = "Node10"
        TreeNode12.Name = "Node8"
        TreeNode12.Text = "Node8"
        TreeNode13.Name = "Node5"
        TreeNode13.Text = "Node5"
        TreeNode14.Name = "Node2"
        TreeNode14.Text = "Node2"
        Me.tvFiles.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode14})
        Me.tvFiles.SelectedImageIndex = 0
        Me.tvFiles.Size = New System.Drawing.Size(841, 602)
        Me.tvFiles.TabIndex = 0
        '
        'imgNodeSWIcons
        '
        Me.imgNodeSWIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgNodeSWIcons.ImageStream = CType(resources.GetObject("imgNodeSWIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgNodeSWIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imgNodeSWIcons.Images.SetKeyName(0, "sw_assembly.png")
        Me.imgNodeSWIcons.Images.SetKeyName(1, "sw_part.png")
        Me.imgNodeSWIcons.Images.SetKeyName(2, "sw_cutlist_sheetmetal.png")
        Me.imgNodeSWIcons.Images.SetKeyName(3, "sw_cutlist_weldments.png")
        Me.imgNodeSWIcons.Images.SetKeyName(4, "sw_cutlist_solidbody.png")
        '
        'gbFastSelection
        '
        Me.gbFastSelection.Controls.Add(Me.flpFastSelection)
        Me.gbFastSelection.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbFastSelection.Location = New System.Drawing.Point(0, 0)
        Me.gbFastSelection.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbFastSelection.Name = "gbFastSelection"
        Me.gbFastSelection.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbFastSelection.Size = New System.Drawing.Size(849, 93)
        Me.gbFastSelection.TabIndex = 1
        Me.gbFastSelection.TabStop = False
        Me.gbFastSelection.Text = "{Fast Selecion}"
        '
        'flpFastSelection
        '
        Me.flpFastSelection.Controls.Add(Me.cbAssembly)
        Me.flpFastSelection.Controls.Add(Me.cbPart)
        Me.flpFastSelection.Controls.Add(Me.cbSheetMetal)
        Me.flpFastSelection.Controls.Add(Me.cbWeldments)
        Me.flpFastSelection.Controls.Add(Me.cbSolidBody)
        Me.flpFastSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpFastSelection.Location = New System.Drawing.Point(4, 29)
        Me.flpFastSelection.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.flpFastSelection.Name = "flpFastSelection"
        Me.flpFastSelection.Size = New System.Drawing.Size(841, 59)
        Me.flpFastSelection.TabIndex = 0
        '
        'cbAssembly
        '
        Me.cbAssembly.ImageKey = "sw_assembly.png"
        Me.cbAssembly.ImageList = Me.imgNodeSWIcons
        Me.cbAssembly.Location = New System.Drawing.Point(0, 0)
        Me.cbAssembly.Margin = New System.Windows.Forms.Padding(0)
        Me.cbAssembly.Name = "cbAssembly"
        Me.cbAssembly.Size = New System.Drawing.Size(64, 50)
        Me.cbAssembly.TabIndex = 0
        Me.cbAssembly.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cbAssembly.ThreeState = True
        Me.cbAssembly.UseVisualStyleBackColor = True
        '
        'cbPart
        '
        Me.cbPart.ImageKey = "sw_part.png"
        Me.cbPart.ImageList = Me.imgNodeSWIcons
        Me.cbPart.Location = New System.Drawing.Point(64, 0)
        Me.cbPart.Margin = New System.Windows.Forms.Padding(0)
        Me.cbPart.Name = "cbPart"
        Me.cbPart.Size = New System.Drawing.Size(64, 50)
        Me.cbPart.TabIndex = 1
        Me.cbPart.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cbPart.ThreeState = True
        Me.cbPart.UseVisualStyleBackColor = True
        '
        'cbSheetMetal
        '
        Me.cbSheetMetal.ImageKey = "sw_cutlist_sheetmetal.png"
        Me.cbSheetMetal.ImageList = Me.imgNodeSWIcons
        Me.cbSheetMetal.Location = New System.Drawing.Point(128, 0)
        Me.cbSheetMetal.Margin = New System.Windows.Forms.Padding(0)
        Me.cbSheetMetal.Name = "cbSheetMetal"
        Me.cbSheetMetal.Size = New System.Drawing.Size(64, 50)
        Me.cbSheetMetal.TabIndex = 2
        Me.cbSheetMetal.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cbSheetMetal.ThreeState = True
        Me.cbSheetMetal.UseVisualStyleBackColor = True
        '
        'cbWeldments
        '
        Me.cbWeldments.ImageKey = "sw_cutlist_weldments.png"
        Me.cbWeldments.ImageList = Me.imgNodeSWIcons
        Me.cbWeldments.Location = New System.Drawing.Point(192, 0)
        Me.cbWeldments.Margin = New System.Windows.Forms.Padding(0)
        Me.cbWeldments.Name = "cbWeldments"
        Me.cbWeldments.Size = New System.Drawing.Size(64, 50)
        Me.cbWeldments.TabIndex = 3
        Me.cbWeldments.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cbWeldments.ThreeState = True
        Me.cbWeldments.UseVisualStyleBackColor = True
        '
        'cbSolidBody
        '
        Me.cbSolidBody.ImageKey = "sw_cutlist_solidbody.png"
        Me.cbSolidBody.ImageList = Me.imgNodeSWIcons
        Me.cbSolidBody.Location = New System.Drawing.Point(256, 0)
        Me.cbSolidBody.Margin = New System.Windows.Forms.Padding(0)
        Me.cbSolidBody.Name = "cbSolidBody"
        Me.cbSolidBody.Size = New System.Drawing.Size(64, 50)
        Me.cbSolidBody.TabIndex = 4
        Me.cbSolidBody.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cbSolidBody.ThreeState = True
        Me.cbSolidBody.UseVisualStyleBackColor = True
        '
        'gbTree
        '
        Me.gbTree.Controls.Add(Me.tvFiles)
        Me.gbTree.Controls.Add(Me.FlowLayoutPanel1)
        Me.gbTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbTree.Location = New System.Drawing.Point(0, 93)
        Me.gbTree.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbTree.Name = "gbTree"
        Me.gbTree.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbTree.Size = New System.Drawing.Size(849, 684)
        Me.gbTree.TabIndex = 2
        Me.gbTree.TabStop = False
        Me.gbTree.Text = "{TreeView}"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.btnFilter)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnRebuild)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(4, 29)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(841, 48)
        Me.FlowLayoutPanel1.TabIndex = 1
        '
        'btnFilter
        '
        Me.btnFilter.BackColor = System.Drawing.Color.Transparent
        Me.btnFilter.ImageKey = "filter-action.png"
        Me.btnFilter.ImageList = Me.imgActions
        Me.btnFilter.Location = New System.Drawing.Point(4, 5)
        Me.btnFilter.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(60, 43)
        Me.btnFilter.TabIndex = 4
        Me.btnFilter.UseVisualStyleBackColor = False
        '
        'imgActions
        '
        Me.imgActions.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgActions.ImageStream = CType(resources.GetObject("imgActions.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgActions.TransparentColor = System.Drawing.Color.Transparent
        Me.imgActions.Images.SetKeyName(0, "filter-action.png")
        Me.imgActions.Images.SetKeyName(1, "vertical-traffic-light.png")
        '
        'btnRebuild
        '
        Me.btnRebuild.BackColor = System.Drawing.Color.Transparent
        Me.btnRebuild.ImageKey = "vertical-traffic-light.png"
        Me.btnRebuild.ImageList = Me.imgActions
        Me.btnRebuild.Location = New System.Drawing.Point(72, 5)
        Me.btnRebuild.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRebuild.Name = "btnRebuild"
        Me.btnRebuild.Size = New System.Drawing.Size(60, 43)
        Me.btnRebuild.TabIndex = 5
        Me.btnRebuild.UseVisualStyleBackColor = False
        '
        'gbComponentCount
        '
        Me.gbComponentCount.Controls.Add(Me.flpComponentCount)
        Me.gbComponentCount.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbComponentCount.Location = New System.Drawing.Point(0, 777)
        Me.gbComponentCount.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbComponentCount.Name = "gbComponentCount"
        Me.gbComponentCount.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gbComponentCount.Size = New System.Drawing.Size(849, 83)
        Me.gbComponentCount.TabIndex = 3
        Me.gbComponentCount.TabStop = False
        Me.gbComponentCount.Text = "{Selected Counts}"
        '
        'flpComponentCount
        '
        Me.flpComponentCount.AutoSize = True
        Me.flpComponentCount.Controls.Add(Me.lblAssemblyCount)
        Me.flpComponentCount.Controls.Add(Me.lblPartCount)
        Me.flpComponentCount.Controls.Add(Me.lblSheetMetalCount)
        Me.flpComponentCount.Controls.Add(Me.lblWeldmentsCount)
        Me.flpComponentCount.Controls.Add(Me.lblSolidBodyCount)
        Me.flpComponentCount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpComponentCount.Location = New System.Drawing.Point(4, 29)
        Me.flpComponentCount.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.flpComponentCount.Name = "flpComponentCount"
        Me.flpComponentCount.Size = New System.Drawing.Size(841, 49)
        Me.flpComponentCount.TabIndex = 0
        '
        'lblAssemblyCount
        '
        Me.lblAssemblyCount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblAssemblyCount.ImageIndex = 0
        Me.lblAssemblyCount.ImageList = Me.imgNodeSWIcons
        Me.lblAssemblyCount.Location = New System.Drawing.Point(14, 5)
        Me.lblAssemblyCount.Margin = New System.Windows.Forms.Padding(14, 5, 14, 5)
        Me.lblAssemblyCount.Name = "lblAssemblyCount"
        Me.lblAssemblyCount.Size = New System.Drawing.Size(87, 27)
        Me.lblAssemblyCount.TabIndex = 0
        Me.lblAssemblyCount.Text = "0/0"
        Me.lblAssemblyCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPartCount
        '
        Me.lblPartCount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPartCount.ImageIndex = 1
        Me.lblPartCount.ImageList = Me.imgNodeSWIcons
        Me.lblPartCount.Location = New System.Drawing.Point(129, 5)
        Me.lblPartCount.Margin = New System.Windows.Forms.Padding(14, 5, 14, 5)
        Me.lblPartCount.Name = "lblPartCount"
        Me.lblPartCount.Size = New System.Drawing.Size(87, 27)
        Me.lblPartCount.TabIndex = 1
        Me.lblPartCount.Text = "0/0"
        Me.lblPartCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSheetMetalCount
        '
        Me.lblSheetMetalCount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSheetMetalCount.ImageIndex = 2
        Me.lblSheetMetalCount.ImageList = Me.imgNodeSWIcons
        Me.lblSheetMetalCount.Location = New System.Drawing.Point(244, 5)
        Me.lblSheetMetalCount.Margin = New System.Windows.Forms.Padding(14, 5, 14, 5)
        Me.lblSheetMetalCount.Name = "lblSheetMetalCount"
        Me.lblSheetMetalCount.Size = New System.Drawing.Size(87, 27)
        Me.lblSheetMetalCount.TabIndex = 2
        Me.lblSheetMetalCount.Text = "0/0"
        Me.lblSheetMetalCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWeldmentsCount
        '
        Me.lblWeldmentsCount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWeldmentsCount.ImageIndex = 3
        Me.lblWeldmentsCount.ImageList = Me.imgNodeSWIcons
        Me.lblWeldmentsCount.Location = New System.Drawing.Point(359, 5)
        Me.lblWeldmentsCount.Margin = New System.Windows.Forms.Padding(14, 5, 14, 5)
        Me.lblWeldmentsCount.Name = "lblWeldmentsCount"
        Me.lblWeldmentsCount.Size = New System.Drawing.Size(87, 27)
        Me.lblWeldmentsCount.TabIndex = 3
        Me.lblWeldmentsCount.Text = "0/0"
        Me.lblWeldmentsCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSolidBodyCount
        '
        Me.lblSolidBodyCount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSolidBodyCount.ImageIndex = 4
        Me.lblSolidBodyCount.ImageList = Me.imgNodeSWIcons
        Me.lblSolidBodyCount.Location = New System.Drawing.Point(474, 5)
        Me.lblSolidBodyCount.Margin = New System.Windows.Forms.Padding(14, 5, 14, 5)
        Me.lblSolidBodyCount.Name = "lblSolidBodyCount"
        Me.lblSolidBodyCount.Size = New System.Drawing.Size(87, 27)
        Me.lblSolidBodyCount.TabIndex = 4
        Me.lblSolidBodyCount.Text = "0/0"
        Me.lblSolidBodyCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucSWTreeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbTree)
        Me.Controls.Add(Me.gbComponentCount)
        Me.Controls.Add(Me.gbFastSelection)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "ucSWTreeView"
        Me.Size = New System.Drawing.Size(849, 860)
        Me.gbFastSelection.ResumeLayout(False)
        Me.flpFastSelection.ResumeLayout(False)
        Me.gbTree.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.gbComponentCount.ResumeLayout(False)
        Me.gbComponentCount.PerformLayout()
        Me.flpComponentCount.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvFiles As TreeView
    Friend WithEvents gbFastSelection As GroupBox
    Friend WithEvents flpFastSelection As FlowLayoutPanel
    Friend WithEvents cbAssembly As CheckBox
    Friend WithEvents gbTree As GroupBox
    Friend WithEvents cbPart As CheckBox
    Friend WithEvents cbSheetMetal As CheckBox
    Friend WithEvents cbWeldments As CheckBox
    Friend WithEvents cbSolidBody As CheckBox
    Friend WithEvents imgNodeSWIcons As ImageList
    Friend WithEvents gbComponentCount As GroupBox
    Friend WithEvents flpComponentCount As FlowLayoutPanel
    Friend WithEvents lblAssemblyCount As Label
    Friend WithEvents lblPartCount As Label
    Friend WithEvents lblSheetMetalCount As Label
    Friend WithEvents lblWeldmentsCount As Label
    Friend WithEvents lblSolidBodyCount As Label
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents imgActions As ImageList
    Friend WithEvents btnFilter As Button
    Friend WithEvents btnRebuild As Button
End Class
