Partial Class UserControlEditor
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.toolStripTextBoxPath = New System.Windows.Forms.ToolStripTextBox()
        Me.toolStripLabelSelectXMLFile = New System.Windows.Forms.ToolStripLabel()
        Me.toolStripbtnMaterialsMultipleReplace = New System.Windows.Forms.ToolStripButton()
        Me.tableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.tabControlContent = New System.Windows.Forms.TabControl()
        Me.tabPageMaterials = New System.Windows.Forms.TabPage()
        Me.gbMaterials = New System.Windows.Forms.GroupBox()
        Me.adgvMaterials = New Zuby.ADGV.AdvancedDataGridView()
        Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PathDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThicknessDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FiberMaterialDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DensityDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextureDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextureDirectionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SawStockDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SawReferenceDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SawFiberDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FiberSpeedFactorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTextureDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MaterialTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MaterialCostingTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopColorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopTextureDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopTextureAngleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomColorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomTextureDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomTextureAngleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SWMaterialDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MachiningCostFactorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SWTextureHeightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopTextureHeightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomTextureHeightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EdgeBandListDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ImageDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransparencyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.sWOODMatMaterialBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.flpMaterialsActions = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnDeleteMaterial = New System.Windows.Forms.Button()
        Me.btnAddMaterial = New System.Windows.Forms.Button()
        Me.btnDragCellMaterials = New System.Windows.Forms.Button()
        Me.buttonMultiPropertySetMaterials = New System.Windows.Forms.Button()
        Me.gbMaterialProperties = New System.Windows.Forms.GroupBox()
        Me.adgvMaterialProperties = New Zuby.ADGV.AdvancedDataGridView()
        Me.nameDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.valueDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SWOODMatMaterialPropertiesPropertyBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.flpMaterialPropertiesActions = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnDeleteMaterialProperty = New System.Windows.Forms.Button()
        Me.btnAddMaterialProperty = New System.Windows.Forms.Button()
        Me.tabPageEdgeBands = New System.Windows.Forms.TabPage()
        Me.gbEdgeBands = New System.Windows.Forms.GroupBox()
        Me.adgvEdgeBands = New Zuby.ADGV.AdvancedDataGridView()
        Me.NameDataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PathDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ReferenceDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThicknessDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImagePathDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreationCorpsDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StockOffsetDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthMinDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthMaxDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ForceStockExclusionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShapeIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShapingIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndShapeIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseMitreCutDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextureHeightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sWOODMatEdgeBandBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.flpEdgeBandsActions = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnDeleteEdgeBand = New System.Windows.Forms.Button()
        Me.btnAddEdgeBand = New System.Windows.Forms.Button()
        Me.btnDragCellEdgeBands = New System.Windows.Forms.Button()
        Me.buttonMultiPropertySetEdgeBands = New System.Windows.Forms.Button()
        Me.gbEdgeBandsProperties = New System.Windows.Forms.GroupBox()
        Me.adgvEdgeBandProperties = New Zuby.ADGV.AdvancedDataGridView()
        Me.nameDataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.valueDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sWOODMatEdgeBandPropertyBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.flpEdgeBandPropertiesActions = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnDeleteEdgeBandProperty = New System.Windows.Forms.Button()
        Me.btnAddEdgeBandProperty = New System.Windows.Forms.Button()
        Me.tableLayoutPanelMain.SuspendLayout()
        Me.tabControlContent.SuspendLayout()
        Me.tabPageMaterials.SuspendLayout()
        Me.gbMaterials.SuspendLayout()
        CType(Me.adgvMaterials, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sWOODMatMaterialBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpMaterialsActions.SuspendLayout()
        Me.gbMaterialProperties.SuspendLayout()
        CType(Me.adgvMaterialProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SWOODMatMaterialPropertiesPropertyBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpMaterialPropertiesActions.SuspendLayout()
        Me.tabPageEdgeBands.SuspendLayout()
        Me.gbEdgeBands.SuspendLayout()
        CType(Me.adgvEdgeBands, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sWOODMatEdgeBandBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpEdgeBandsActions.SuspendLayout()
        Me.gbEdgeBandsProperties.SuspendLayout()
        CType(Me.adgvEdgeBandProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sWOODMatEdgeBandPropertyBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpEdgeBandPropertiesActions.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStripTextBoxPath
        '
        Me.toolStripTextBoxPath.Name = "toolStripTextBoxPath"
        Me.toolStripTextBoxPath.Size = New System.Drawing.Size(100, 25)
        '
        'toolStripLabelSelectXMLFile
        '
        Me.toolStripLabelSelectXMLFile.Name = "toolStripLabelSelectXMLFile"
        Me.toolStripLabelSelectXMLFile.Size = New System.Drawing.Size(55, 22)
        Me.toolStripLabelSelectXMLFile.Text = "XML FIle:"
        '
        'toolStripbtnMaterialsMultipleReplace
        '
        Me.toolStripbtnMaterialsMultipleReplace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripbtnMaterialsMultipleReplace.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripbtnMaterialsMultipleReplace.Name = "toolStripbtnMaterialsMultipleReplace"
        Me.toolStripbtnMaterialsMultipleReplace.Size = New System.Drawing.Size(23, 22)
        Me.toolStripbtnMaterialsMultipleReplace.Text = "..."
        '
        'tableLayoutPanelMain
        '
        Me.tableLayoutPanelMain.ColumnCount = 2
        Me.tableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanelMain.Controls.Add(Me.tabControlContent, 0, 0)
        Me.tableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(2)
        Me.tableLayoutPanelMain.Name = "tableLayoutPanelMain"
        Me.tableLayoutPanelMain.RowCount = 1
        Me.tableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanelMain.Size = New System.Drawing.Size(1013, 494)
        Me.tableLayoutPanelMain.TabIndex = 6
        '
        'tabControlContent
        '
        Me.tableLayoutPanelMain.SetColumnSpan(Me.tabControlContent, 2)
        Me.tabControlContent.Controls.Add(Me.tabPageMaterials)
        Me.tabControlContent.Controls.Add(Me.tabPageEdgeBands)
        Me.tabControlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControlContent.Location = New System.Drawing.Point(2, 2)
        Me.tabControlContent.Margin = New System.Windows.Forms.Padding(2)
        Me.tabControlContent.Name = "tabControlContent"
        Me.tabControlContent.SelectedIndex = 0
        Me.tabControlContent.Size = New System.Drawing.Size(1009, 490)
        Me.tabControlContent.TabIndex = 9
        '
        'tabPageMaterials
        '
        Me.tabPageMaterials.Controls.Add(Me.gbMaterials)
        Me.tabPageMaterials.Controls.Add(Me.gbMaterialProperties)
        Me.tabPageMaterials.Location = New System.Drawing.Point(4, 24)
        Me.tabPageMaterials.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.tabPageMaterials.Name = "tabPageMaterials"
        Me.tabPageMaterials.Padding = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.tabPageMaterials.Size = New System.Drawing.Size(1001, 462)
        Me.tabPageMaterials.TabIndex = 0
        Me.tabPageMaterials.Text = "Materials"
        Me.tabPageMaterials.UseVisualStyleBackColor = True
        '
        'gbMaterials
        '
        Me.gbMaterials.Controls.Add(Me.adgvMaterials)
        Me.gbMaterials.Controls.Add(Me.flpMaterialsActions)
        Me.gbMaterials.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbMaterials.Location = New System.Drawing.Point(1, 2)
        Me.gbMaterials.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbMaterials.Name = "gbMaterials"
        Me.gbMaterials.Padding = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbMaterials.Size = New System.Drawing.Size(822, 458)
        Me.gbMaterials.TabIndex = 0
        Me.gbMaterials.TabStop = False
        Me.gbMaterials.Text = "List Of Materials"
        '
        'adgvMaterials
        '
        Me.adgvMaterials.AllowUserToAddRows = False
        Me.adgvMaterials.AllowUserToDeleteRows = False
        Me.adgvMaterials.AutoGenerateColumns = False
        Me.adgvMaterials.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvMaterials.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameDataGridViewTextBoxColumn, Me.DescriptionDataGridViewTextBoxColumn, Me.PathDataGridViewTextBoxColumn, Me.ThicknessDataGridViewTextBoxColumn, Me.FiberMaterialDataGridViewTextBoxColumn, Me.CostDataGridViewTextBoxColumn, Me.DensityDataGridViewTextBoxColumn, Me.ColorDataGridViewTextBoxColumn, Me.TextureDataGridViewTextBoxColumn, Me.TextureDirectionDataGridViewTextBoxColumn, Me.SawStockDataGridViewTextBoxColumn, Me.SawReferenceDataGridViewTextBoxColumn, Me.SawFiberDataGridViewTextBoxColumn, Me.FiberSpeedFactorDataGridViewTextBoxColumn, Me.FiberAngleCorrectionDataGridViewTextBoxColumn, Me.EndTextureDataGridViewTextBoxColumn, Me.MaterialTypeDataGridViewTextBoxColumn, Me.MaterialCostingTypeDataGridViewTextBoxColumn, Me.TopColorDataGridViewTextBoxColumn, Me.TopTextureDataGridViewTextBoxColumn, Me.TopTextureAngleDataGridViewTextBoxColumn, Me.TopTextureImageDirectionDataGridViewTextBoxColumn, Me.BottomColorDataGridViewTextBoxColumn, Me.BottomTextureDataGridViewTextBoxColumn, Me.BottomTextureAngleDataGridViewTextBoxColumn, Me.BottomTextureImageDirectionDataGridViewTextBoxColumn, Me.SWMaterialDataGridViewTextBoxColumn, Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn, Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn, Me.MinThicknessCalibrationDataGridViewTextBoxColumn, Me.MachiningCostFactorDataGridViewTextBoxColumn, Me.SWTextureHeightDataGridViewTextBoxColumn, Me.TopTextureHeightDataGridViewTextBoxColumn, Me.BottomTextureHeightDataGridViewTextBoxColumn, Me.EdgeBandListDataGridViewTextBoxColumn, Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn, Me.ImageDataGridViewTextBoxColumn, Me.TransparencyDataGridViewTextBoxColumn, Me.TransparencySpecifiedDataGridViewCheckBoxColumn})
        Me.adgvMaterials.DataSource = Me.sWOODMatMaterialBindingSource
        Me.adgvMaterials.Dock = System.Windows.Forms.DockStyle.Fill
        Me.adgvMaterials.FilterAndSortEnabled = True
        Me.adgvMaterials.FilterStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvMaterials.Location = New System.Drawing.Point(1, 52)
        Me.adgvMaterials.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.adgvMaterials.MaxFilterButtonImageHeight = 23
        Me.adgvMaterials.Name = "adgvMaterials"
        Me.adgvMaterials.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvMaterials.RowHeadersWidth = 62
        Me.adgvMaterials.Size = New System.Drawing.Size(820, 404)
        Me.adgvMaterials.SortStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvMaterials.TabIndex = 1
        '
        'NameDataGridViewTextBoxColumn
        '
        Me.NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.NameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.NameDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
        Me.NameDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.NameDataGridViewTextBoxColumn.Width = 150
        '
        'DescriptionDataGridViewTextBoxColumn
        '
        Me.DescriptionDataGridViewTextBoxColumn.DataPropertyName = "Description"
        Me.DescriptionDataGridViewTextBoxColumn.HeaderText = "Description"
        Me.DescriptionDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.DescriptionDataGridViewTextBoxColumn.Name = "DescriptionDataGridViewTextBoxColumn"
        Me.DescriptionDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DescriptionDataGridViewTextBoxColumn.Width = 150
        '
        'PathDataGridViewTextBoxColumn
        '
        Me.PathDataGridViewTextBoxColumn.DataPropertyName = "Path"
        Me.PathDataGridViewTextBoxColumn.HeaderText = "Path"
        Me.PathDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.PathDataGridViewTextBoxColumn.Name = "PathDataGridViewTextBoxColumn"
        Me.PathDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.PathDataGridViewTextBoxColumn.Width = 150
        '
        'ThicknessDataGridViewTextBoxColumn
        '
        Me.ThicknessDataGridViewTextBoxColumn.DataPropertyName = "Thickness"
        Me.ThicknessDataGridViewTextBoxColumn.HeaderText = "Thickness"
        Me.ThicknessDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ThicknessDataGridViewTextBoxColumn.Name = "ThicknessDataGridViewTextBoxColumn"
        Me.ThicknessDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ThicknessDataGridViewTextBoxColumn.Width = 150
        '
        'FiberMaterialDataGridViewTextBoxColumn
        '
        Me.FiberMaterialDataGridViewTextBoxColumn.DataPropertyName = "FiberMaterial"
        Me.FiberMaterialDataGridViewTextBoxColumn.HeaderText = "FiberMaterial"
        Me.FiberMaterialDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.FiberMaterialDataGridViewTextBoxColumn.Name = "FiberMaterialDataGridViewTextBoxColumn"
        Me.FiberMaterialDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.FiberMaterialDataGridViewTextBoxColumn.Width = 150
        '
        'CostDataGridViewTextBoxColumn
        '
        Me.CostDataGridViewTextBoxColumn.DataPropertyName = "Cost"
        Me.CostDataGridViewTextBoxColumn.HeaderText = "Cost"
        Me.CostDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.CostDataGridViewTextBoxColumn.Name = "CostDataGridViewTextBoxColumn"
        Me.CostDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.CostDataGridViewTextBoxColumn.Width = 150
        '
        'DensityDataGridViewTextBoxColumn
        '
        Me.DensityDataGridViewTextBoxColumn.DataPropertyName = "Density"
        Me.DensityDataGridViewTextBoxColumn.HeaderText = "Density"
        Me.DensityDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.DensityDataGridViewTextBoxColumn.Name = "DensityDataGridViewTextBoxColumn"
        Me.DensityDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DensityDataGridViewTextBoxColumn.Width = 150
        '
        'ColorDataGridViewTextBoxColumn
        '
        Me.ColorDataGridViewTextBoxColumn.DataPropertyName = "Color"
        Me.ColorDataGridViewTextBoxColumn.HeaderText = "Color"
        Me.ColorDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ColorDataGridViewTextBoxColumn.Name = "ColorDataGridViewTextBoxColumn"
        Me.ColorDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ColorDataGridViewTextBoxColumn.Width = 150
        '
        'TextureDataGridViewTextBoxColumn
        '
        Me.TextureDataGridViewTextBoxColumn.DataPropertyName = "Texture"
        Me.TextureDataGridViewTextBoxColumn.HeaderText = "Texture"
        Me.TextureDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TextureDataGridViewTextBoxColumn.Name = "TextureDataGridViewTextBoxColumn"
        Me.TextureDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TextureDataGridViewTextBoxColumn.Width = 150
        '
        'TextureDirectionDataGridViewTextBoxColumn
        '
        Me.TextureDirectionDataGridViewTextBoxColumn.DataPropertyName = "TextureDirection"
        Me.TextureDirectionDataGridViewTextBoxColumn.HeaderText = "TextureDirection"
        Me.TextureDirectionDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TextureDirectionDataGridViewTextBoxColumn.Name = "TextureDirectionDataGridViewTextBoxColumn"
        Me.TextureDirectionDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TextureDirectionDataGridViewTextBoxColumn.Width = 150
        '
        'SawStockDataGridViewTextBoxColumn
        '
        Me.SawStockDataGridViewTextBoxColumn.DataPropertyName = "SawStock"
        Me.SawStockDataGridViewTextBoxColumn.HeaderText = "SawStock"
        Me.SawStockDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.SawStockDataGridViewTextBoxColumn.Name = "SawStockDataGridViewTextBoxColumn"
        Me.SawStockDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SawStockDataGridViewTextBoxColumn.Width = 150
        '
        'SawReferenceDataGridViewTextBoxColumn
        '
        Me.SawReferenceDataGridViewTextBoxColumn.DataPropertyName = "SawReference"
        Me.SawReferenceDataGridViewTextBoxColumn.HeaderText = "SawReference"
        Me.SawReferenceDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.SawReferenceDataGridViewTextBoxColumn.Name = "SawReferenceDataGridViewTextBoxColumn"
        Me.SawReferenceDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SawReferenceDataGridViewTextBoxColumn.Width = 150
        '
        'SawFiberDataGridViewTextBoxColumn
        '
        Me.SawFiberDataGridViewTextBoxColumn.DataPropertyName = "SawFiber"
        Me.SawFiberDataGridViewTextBoxColumn.HeaderText = "SawFiber"
        Me.SawFiberDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.SawFiberDataGridViewTextBoxColumn.Name = "SawFiberDataGridViewTextBoxColumn"
        Me.SawFiberDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SawFiberDataGridViewTextBoxColumn.Width = 150
        '
        'FiberSpeedFactorDataGridViewTextBoxColumn
        '
        Me.FiberSpeedFactorDataGridViewTextBoxColumn.DataPropertyName = "FiberSpeedFactor"
        Me.FiberSpeedFactorDataGridViewTextBoxColumn.HeaderText = "FiberSpeedFactor"
        Me.FiberSpeedFactorDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.FiberSpeedFactorDataGridViewTextBoxColumn.Name = "FiberSpeedFactorDataGridViewTextBoxColumn"
        Me.FiberSpeedFactorDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.FiberSpeedFactorDataGridViewTextBoxColumn.Width = 150
        '
        'FiberAngleCorrectionDataGridViewTextBoxColumn
        '
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn.DataPropertyName = "FiberAngleCorrection"
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn.HeaderText = "FiberAngleCorrection"
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn.Name = "FiberAngleCorrectionDataGridViewTextBoxColumn"
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.FiberAngleCorrectionDataGridViewTextBoxColumn.Width = 150
        '
        'EndTextureDataGridViewTextBoxColumn
        '
        Me.EndTextureDataGridViewTextBoxColumn.DataPropertyName = "EndTexture"
        Me.EndTextureDataGridViewTextBoxColumn.HeaderText = "EndTexture"
        Me.EndTextureDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.EndTextureDataGridViewTextBoxColumn.Name = "EndTextureDataGridViewTextBoxColumn"
        Me.EndTextureDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EndTextureDataGridViewTextBoxColumn.Width = 150
        '
        'MaterialTypeDataGridViewTextBoxColumn
        '
        Me.MaterialTypeDataGridViewTextBoxColumn.DataPropertyName = "MaterialType"
        Me.MaterialTypeDataGridViewTextBoxColumn.HeaderText = "MaterialType"
        Me.MaterialTypeDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.MaterialTypeDataGridViewTextBoxColumn.Name = "MaterialTypeDataGridViewTextBoxColumn"
        Me.MaterialTypeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.MaterialTypeDataGridViewTextBoxColumn.Width = 150
        '
        'MaterialCostingTypeDataGridViewTextBoxColumn
        '
        Me.MaterialCostingTypeDataGridViewTextBoxColumn.DataPropertyName = "MaterialCostingType"
        Me.MaterialCostingTypeDataGridViewTextBoxColumn.HeaderText = "MaterialCostingType"
        Me.MaterialCostingTypeDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.MaterialCostingTypeDataGridViewTextBoxColumn.Name = "MaterialCostingTypeDataGridViewTextBoxColumn"
        Me.MaterialCostingTypeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.MaterialCostingTypeDataGridViewTextBoxColumn.Width = 150
        '
        'TopColorDataGridViewTextBoxColumn
        '
        Me.TopColorDataGridViewTextBoxColumn.DataPropertyName = "TopColor"
        Me.TopColorDataGridViewTextBoxColumn.HeaderText = "TopColor"
        Me.TopColorDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TopColorDataGridViewTextBoxColumn.Name = "TopColorDataGridViewTextBoxColumn"
        Me.TopColorDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TopColorDataGridViewTextBoxColumn.Width = 150
        '
        'TopTextureDataGridViewTextBoxColumn
        '
        Me.TopTextureDataGridViewTextBoxColumn.DataPropertyName = "TopTexture"
        Me.TopTextureDataGridViewTextBoxColumn.HeaderText = "TopTexture"
        Me.TopTextureDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TopTextureDataGridViewTextBoxColumn.Name = "TopTextureDataGridViewTextBoxColumn"
        Me.TopTextureDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TopTextureDataGridViewTextBoxColumn.Width = 150
        '
        'TopTextureAngleDataGridViewTextBoxColumn
        '
        Me.TopTextureAngleDataGridViewTextBoxColumn.DataPropertyName = "TopTextureAngle"
        Me.TopTextureAngleDataGridViewTextBoxColumn.HeaderText = "TopTextureAngle"
        Me.TopTextureAngleDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TopTextureAngleDataGridViewTextBoxColumn.Name = "TopTextureAngleDataGridViewTextBoxColumn"
        Me.TopTextureAngleDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TopTextureAngleDataGridViewTextBoxColumn.Width = 150
        '
        'TopTextureImageDirectionDataGridViewTextBoxColumn
        '
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn.DataPropertyName = "TopTextureImageDirection"
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn.HeaderText = "TopTextureImageDirection"
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn.Name = "TopTextureImageDirectionDataGridViewTextBoxColumn"
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TopTextureImageDirectionDataGridViewTextBoxColumn.Width = 150
        '
        'BottomColorDataGridViewTextBoxColumn
        '
        Me.BottomColorDataGridViewTextBoxColumn.DataPropertyName = "BottomColor"
        Me.BottomColorDataGridViewTextBoxColumn.HeaderText = "BottomColor"
        Me.BottomColorDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.BottomColorDataGridViewTextBoxColumn.Name = "BottomColorDataGridViewTextBoxColumn"
        Me.BottomColorDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.BottomColorDataGridViewTextBoxColumn.Width = 150
        '
        'BottomTextureDataGridViewTextBoxColumn
        '
        Me.BottomTextureDataGridViewTextBoxColumn.DataPropertyName = "BottomTexture"
        Me.BottomTextureDataGridViewTextBoxColumn.HeaderText = "BottomTexture"
        Me.BottomTextureDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.BottomTextureDataGridViewTextBoxColumn.Name = "BottomTextureDataGridViewTextBoxColumn"
        Me.BottomTextureDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.BottomTextureDataGridViewTextBoxColumn.Width = 150
        '
        'BottomTextureAngleDataGridViewTextBoxColumn
        '
        Me.BottomTextureAngleDataGridViewTextBoxColumn.DataPropertyName = "BottomTextureAngle"
        Me.BottomTextureAngleDataGridViewTextBoxColumn.HeaderText = "BottomTextureAngle"
        Me.BottomTextureAngleDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.BottomTextureAngleDataGridViewTextBoxColumn.Name = "BottomTextureAngleDataGridViewTextBoxColumn"
        Me.BottomTextureAngleDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.BottomTextureAngleDataGridViewTextBoxColumn.Width = 150
        '
        'BottomTextureImageDirectionDataGridViewTextBoxColumn
        '
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn.DataPropertyName = "BottomTextureImageDirection"
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn.HeaderText = "BottomTextureImageDirection"
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn.Name = "BottomTextureImageDirectionDataGridViewTextBoxColumn"
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.BottomTextureImageDirectionDataGridViewTextBoxColumn.Width = 150
        '
        'SWMaterialDataGridViewTextBoxColumn
        '
        Me.SWMaterialDataGridViewTextBoxColumn.DataPropertyName = "SWMaterial"
        Me.SWMaterialDataGridViewTextBoxColumn.HeaderText = "SWMaterial"
        Me.SWMaterialDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.SWMaterialDataGridViewTextBoxColumn.Name = "SWMaterialDataGridViewTextBoxColumn"
        Me.SWMaterialDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SWMaterialDataGridViewTextBoxColumn.Width = 150
        '
        'LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn
        '
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn.DataPropertyName = "LaminateImpactOnPanelThickness"
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn.HeaderText = "LaminateImpactOnPanelThickness"
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn.Name = "LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn"
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.LaminateImpactOnPanelThicknessDataGridViewTextBoxColumn.Width = 150
        '
        'AllowThicknessCalibrationDataGridViewCheckBoxColumn
        '
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn.DataPropertyName = "AllowThicknessCalibration"
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn.HeaderText = "AllowThicknessCalibration"
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn.MinimumWidth = 24
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn.Name = "AllowThicknessCalibrationDataGridViewCheckBoxColumn"
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.AllowThicknessCalibrationDataGridViewCheckBoxColumn.Width = 150
        '
        'MinThicknessCalibrationDataGridViewTextBoxColumn
        '
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn.DataPropertyName = "MinThicknessCalibration"
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn.HeaderText = "MinThicknessCalibration"
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn.Name = "MinThicknessCalibrationDataGridViewTextBoxColumn"
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.MinThicknessCalibrationDataGridViewTextBoxColumn.Width = 150
        '
        'MachiningCostFactorDataGridViewTextBoxColumn
        '
        Me.MachiningCostFactorDataGridViewTextBoxColumn.DataPropertyName = "MachiningCostFactor"
        Me.MachiningCostFactorDataGridViewTextBoxColumn.HeaderText = "MachiningCostFactor"
        Me.MachiningCostFactorDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.MachiningCostFactorDataGridViewTextBoxColumn.Name = "MachiningCostFactorDataGridViewTextBoxColumn"
        Me.MachiningCostFactorDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.MachiningCostFactorDataGridViewTextBoxColumn.Width = 150
        '
        'SWTextureHeightDataGridViewTextBoxColumn
        '
        Me.SWTextureHeightDataGridViewTextBoxColumn.DataPropertyName = "SWTextureHeight"
        Me.SWTextureHeightDataGridViewTextBoxColumn.HeaderText = "SWTextureHeight"
        Me.SWTextureHeightDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.SWTextureHeightDataGridViewTextBoxColumn.Name = "SWTextureHeightDataGridViewTextBoxColumn"
        Me.SWTextureHeightDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SWTextureHeightDataGridViewTextBoxColumn.Width = 150
        '
        'TopTextureHeightDataGridViewTextBoxColumn
        '
        Me.TopTextureHeightDataGridViewTextBoxColumn.DataPropertyName = "TopTextureHeight"
        Me.TopTextureHeightDataGridViewTextBoxColumn.HeaderText = "TopTextureHeight"
        Me.TopTextureHeightDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TopTextureHeightDataGridViewTextBoxColumn.Name = "TopTextureHeightDataGridViewTextBoxColumn"
        Me.TopTextureHeightDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TopTextureHeightDataGridViewTextBoxColumn.Width = 150
        '
        'BottomTextureHeightDataGridViewTextBoxColumn
        '
        Me.BottomTextureHeightDataGridViewTextBoxColumn.DataPropertyName = "BottomTextureHeight"
        Me.BottomTextureHeightDataGridViewTextBoxColumn.HeaderText = "BottomTextureHeight"
        Me.BottomTextureHeightDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.BottomTextureHeightDataGridViewTextBoxColumn.Name = "BottomTextureHeightDataGridViewTextBoxColumn"
        Me.BottomTextureHeightDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.BottomTextureHeightDataGridViewTextBoxColumn.Width = 150
        '
        'EdgeBandListDataGridViewTextBoxColumn
        '
        Me.EdgeBandListDataGridViewTextBoxColumn.DataPropertyName = "EdgeBandList"
        Me.EdgeBandListDataGridViewTextBoxColumn.HeaderText = "EdgeBandList"
        Me.EdgeBandListDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.EdgeBandListDataGridViewTextBoxColumn.Name = "EdgeBandListDataGridViewTextBoxColumn"
        Me.EdgeBandListDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EdgeBandListDataGridViewTextBoxColumn.Width = 150
        '
        'EdgeBandListSpecifiedDataGridViewCheckBoxColumn
        '
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn.DataPropertyName = "EdgeBandListSpecified"
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn.HeaderText = "EdgeBandListSpecified"
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn.MinimumWidth = 24
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn.Name = "EdgeBandListSpecifiedDataGridViewCheckBoxColumn"
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EdgeBandListSpecifiedDataGridViewCheckBoxColumn.Width = 150
        '
        'ImageDataGridViewTextBoxColumn
        '
        Me.ImageDataGridViewTextBoxColumn.DataPropertyName = "Image"
        Me.ImageDataGridViewTextBoxColumn.HeaderText = "Image"
        Me.ImageDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ImageDataGridViewTextBoxColumn.Name = "ImageDataGridViewTextBoxColumn"
        Me.ImageDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ImageDataGridViewTextBoxColumn.Width = 150
        '
        'TransparencyDataGridViewTextBoxColumn
        '
        Me.TransparencyDataGridViewTextBoxColumn.DataPropertyName = "Transparency"
        Me.TransparencyDataGridViewTextBoxColumn.HeaderText = "Transparency"
        Me.TransparencyDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TransparencyDataGridViewTextBoxColumn.Name = "TransparencyDataGridViewTextBoxColumn"
        Me.TransparencyDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TransparencyDataGridViewTextBoxColumn.Width = 150
        '
        'TransparencySpecifiedDataGridViewCheckBoxColumn
        '
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn.DataPropertyName = "TransparencySpecified"
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn.HeaderText = "TransparencySpecified"
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn.MinimumWidth = 24
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn.Name = "TransparencySpecifiedDataGridViewCheckBoxColumn"
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TransparencySpecifiedDataGridViewCheckBoxColumn.Width = 150
        '
        'sWOODMatMaterialBindingSource
        '
        Me.sWOODMatMaterialBindingSource.DataSource = GetType(SWOODMatMaterial)
        '
        'flpMaterialsActions
        '
        Me.flpMaterialsActions.Controls.Add(Me.btnDeleteMaterial)
        Me.flpMaterialsActions.Controls.Add(Me.btnAddMaterial)
        Me.flpMaterialsActions.Controls.Add(Me.btnDragCellMaterials)
        Me.flpMaterialsActions.Controls.Add(Me.buttonMultiPropertySetMaterials)
        Me.flpMaterialsActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpMaterialsActions.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpMaterialsActions.Location = New System.Drawing.Point(1, 18)
        Me.flpMaterialsActions.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.flpMaterialsActions.Name = "flpMaterialsActions"
        Me.flpMaterialsActions.Size = New System.Drawing.Size(820, 34)
        Me.flpMaterialsActions.TabIndex = 2
        '
        'btnDeleteMaterial
        '
        Me.btnDeleteMaterial.AutoSize = True
        Me.btnDeleteMaterial.Location = New System.Drawing.Point(769, 2)
        Me.btnDeleteMaterial.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnDeleteMaterial.Name = "btnDeleteMaterial"
        Me.btnDeleteMaterial.Size = New System.Drawing.Size(50, 25)
        Me.btnDeleteMaterial.TabIndex = 0
        Me.btnDeleteMaterial.Text = "Delete"
        Me.btnDeleteMaterial.UseVisualStyleBackColor = True
        '
        'btnAddMaterial
        '
        Me.btnAddMaterial.AutoSize = True
        Me.btnAddMaterial.Location = New System.Drawing.Point(728, 2)
        Me.btnAddMaterial.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnAddMaterial.Name = "btnAddMaterial"
        Me.btnAddMaterial.Size = New System.Drawing.Size(39, 25)
        Me.btnAddMaterial.TabIndex = 1
        Me.btnAddMaterial.Text = "Add"
        Me.btnAddMaterial.UseVisualStyleBackColor = True
        '
        'btnDragCellMaterials
        '
        Me.btnDragCellMaterials.AutoSize = True
        Me.btnDragCellMaterials.Location = New System.Drawing.Point(661, 2)
        Me.btnDragCellMaterials.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnDragCellMaterials.Name = "btnDragCellMaterials"
        Me.btnDragCellMaterials.Size = New System.Drawing.Size(65, 25)
        Me.btnDragCellMaterials.TabIndex = 2
        Me.btnDragCellMaterials.Text = "Drag Cell"
        Me.btnDragCellMaterials.UseVisualStyleBackColor = True
        '
        'buttonMultiPropertySetMaterials
        '
        Me.buttonMultiPropertySetMaterials.AutoSize = True
        Me.buttonMultiPropertySetMaterials.Location = New System.Drawing.Point(547, 2)
        Me.buttonMultiPropertySetMaterials.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.buttonMultiPropertySetMaterials.Name = "buttonMultiPropertySetMaterials"
        Me.buttonMultiPropertySetMaterials.Size = New System.Drawing.Size(112, 25)
        Me.buttonMultiPropertySetMaterials.TabIndex = 4
        Me.buttonMultiPropertySetMaterials.Text = "Multi Property Set"
        Me.buttonMultiPropertySetMaterials.UseVisualStyleBackColor = True
        '
        'gbMaterialProperties
        '
        Me.gbMaterialProperties.Controls.Add(Me.adgvMaterialProperties)
        Me.gbMaterialProperties.Controls.Add(Me.flpMaterialPropertiesActions)
        Me.gbMaterialProperties.Dock = System.Windows.Forms.DockStyle.Right
        Me.gbMaterialProperties.Location = New System.Drawing.Point(823, 2)
        Me.gbMaterialProperties.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbMaterialProperties.Name = "gbMaterialProperties"
        Me.gbMaterialProperties.Padding = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbMaterialProperties.Size = New System.Drawing.Size(177, 458)
        Me.gbMaterialProperties.TabIndex = 1
        Me.gbMaterialProperties.TabStop = False
        Me.gbMaterialProperties.Text = "Material's Properties"
        '
        'adgvMaterialProperties
        '
        Me.adgvMaterialProperties.AllowUserToAddRows = False
        Me.adgvMaterialProperties.AutoGenerateColumns = False
        Me.adgvMaterialProperties.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.adgvMaterialProperties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvMaterialProperties.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.nameDataGridViewTextBoxColumn1, Me.valueDataGridViewTextBoxColumn})
        Me.adgvMaterialProperties.DataSource = Me.SWOODMatMaterialPropertiesPropertyBindingSource
        Me.adgvMaterialProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.adgvMaterialProperties.FilterAndSortEnabled = False
        Me.adgvMaterialProperties.FilterStringChangedInvokeBeforeDatasourceUpdate = False
        Me.adgvMaterialProperties.Location = New System.Drawing.Point(1, 52)
        Me.adgvMaterialProperties.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.adgvMaterialProperties.MaxFilterButtonImageHeight = 23
        Me.adgvMaterialProperties.Name = "adgvMaterialProperties"
        Me.adgvMaterialProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvMaterialProperties.RowHeadersWidth = 62
        Me.adgvMaterialProperties.Size = New System.Drawing.Size(175, 404)
        Me.adgvMaterialProperties.SortStringChangedInvokeBeforeDatasourceUpdate = False
        Me.adgvMaterialProperties.TabIndex = 0
        '
        'nameDataGridViewTextBoxColumn1
        '
        Me.nameDataGridViewTextBoxColumn1.DataPropertyName = "Name"
        Me.nameDataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.nameDataGridViewTextBoxColumn1.MinimumWidth = 24
        Me.nameDataGridViewTextBoxColumn1.Name = "nameDataGridViewTextBoxColumn1"
        Me.nameDataGridViewTextBoxColumn1.ReadOnly = True
        Me.nameDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.nameDataGridViewTextBoxColumn1.Width = 150
        '
        'valueDataGridViewTextBoxColumn
        '
        Me.valueDataGridViewTextBoxColumn.DataPropertyName = "Value"
        Me.valueDataGridViewTextBoxColumn.HeaderText = "Value"
        Me.valueDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.valueDataGridViewTextBoxColumn.Name = "valueDataGridViewTextBoxColumn"
        Me.valueDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.valueDataGridViewTextBoxColumn.Width = 150
        '
        'SWOODMatMaterialPropertiesPropertyBindingSource
        '
        Me.SWOODMatMaterialPropertiesPropertyBindingSource.DataSource = GetType(SWOODMatMaterialProperty)
        '
        'flpMaterialPropertiesActions
        '
        Me.flpMaterialPropertiesActions.Controls.Add(Me.btnDeleteMaterialProperty)
        Me.flpMaterialPropertiesActions.Controls.Add(Me.btnAddMaterialProperty)
        Me.flpMaterialPropertiesActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpMaterialPropertiesActions.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpMaterialPropertiesActions.Location = New System.Drawing.Point(1, 18)
        Me.flpMaterialPropertiesActions.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.flpMaterialPropertiesActions.Name = "flpMaterialPropertiesActions"
        Me.flpMaterialPropertiesActions.Size = New System.Drawing.Size(175, 34)
        Me.flpMaterialPropertiesActions.TabIndex = 3
        '
        'btnDeleteMaterialProperty
        '
        Me.btnDeleteMaterialProperty.AutoSize = True
        Me.btnDeleteMaterialProperty.Location = New System.Drawing.Point(124, 2)
        Me.btnDeleteMaterialProperty.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnDeleteMaterialProperty.Name = "btnDeleteMaterialProperty"
        Me.btnDeleteMaterialProperty.Size = New System.Drawing.Size(50, 25)
        Me.btnDeleteMaterialProperty.TabIndex = 0
        Me.btnDeleteMaterialProperty.Text = "Delete"
        Me.btnDeleteMaterialProperty.UseVisualStyleBackColor = True
        '
        'btnAddMaterialProperty
        '
        Me.btnAddMaterialProperty.AutoSize = True
        Me.btnAddMaterialProperty.Location = New System.Drawing.Point(83, 2)
        Me.btnAddMaterialProperty.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnAddMaterialProperty.Name = "btnAddMaterialProperty"
        Me.btnAddMaterialProperty.Size = New System.Drawing.Size(39, 25)
        Me.btnAddMaterialProperty.TabIndex = 1
        Me.btnAddMaterialProperty.Text = "Add"
        Me.btnAddMaterialProperty.UseVisualStyleBackColor = True
        '
        'tabPageEdgeBands
        '
        Me.tabPageEdgeBands.Controls.Add(Me.gbEdgeBands)
        Me.tabPageEdgeBands.Controls.Add(Me.gbEdgeBandsProperties)
        Me.tabPageEdgeBands.Location = New System.Drawing.Point(4, 24)
        Me.tabPageEdgeBands.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.tabPageEdgeBands.Name = "tabPageEdgeBands"
        Me.tabPageEdgeBands.Padding = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.tabPageEdgeBands.Size = New System.Drawing.Size(1001, 462)
        Me.tabPageEdgeBands.TabIndex = 1
        Me.tabPageEdgeBands.Text = "EdgeBands"
        Me.tabPageEdgeBands.UseVisualStyleBackColor = True
        '
        'gbEdgeBands
        '
        Me.gbEdgeBands.Controls.Add(Me.adgvEdgeBands)
        Me.gbEdgeBands.Controls.Add(Me.flpEdgeBandsActions)
        Me.gbEdgeBands.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbEdgeBands.Location = New System.Drawing.Point(1, 2)
        Me.gbEdgeBands.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbEdgeBands.Name = "gbEdgeBands"
        Me.gbEdgeBands.Padding = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbEdgeBands.Size = New System.Drawing.Size(822, 458)
        Me.gbEdgeBands.TabIndex = 2
        Me.gbEdgeBands.TabStop = False
        Me.gbEdgeBands.Text = "List Of EdgeBands"
        '
        'adgvEdgeBands
        '
        Me.adgvEdgeBands.AllowUserToAddRows = False
        Me.adgvEdgeBands.AutoGenerateColumns = False
        Me.adgvEdgeBands.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvEdgeBands.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameDataGridViewTextBoxColumn3, Me.IDDataGridViewTextBoxColumn, Me.DescriptionDataGridViewTextBoxColumn1, Me.PathDataGridViewTextBoxColumn1, Me.CostDataGridViewTextBoxColumn1, Me.ReferenceDataGridViewTextBoxColumn, Me.ThicknessDataGridViewTextBoxColumn1, Me.ImagePathDataGridViewTextBoxColumn, Me.CreationCorpsDataGridViewTextBoxColumn, Me.StockOffsetDataGridViewTextBoxColumn, Me.WidthMinDataGridViewTextBoxColumn, Me.WidthMaxDataGridViewTextBoxColumn, Me.WidthDataGridViewTextBoxColumn, Me.ForceStockExclusionDataGridViewTextBoxColumn, Me.ShapeIDDataGridViewTextBoxColumn, Me.ShapingIDDataGridViewTextBoxColumn, Me.EndShapeIDDataGridViewTextBoxColumn, Me.UseMitreCutDataGridViewTextBoxColumn, Me.TextureHeightDataGridViewTextBoxColumn, Me.EBAdditionalShapeIDDataGridViewTextBoxColumn, Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn, Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn})
        Me.adgvEdgeBands.DataSource = Me.sWOODMatEdgeBandBindingSource
        Me.adgvEdgeBands.Dock = System.Windows.Forms.DockStyle.Fill
        Me.adgvEdgeBands.FilterAndSortEnabled = True
        Me.adgvEdgeBands.FilterStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvEdgeBands.Location = New System.Drawing.Point(1, 52)
        Me.adgvEdgeBands.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.adgvEdgeBands.MaxFilterButtonImageHeight = 23
        Me.adgvEdgeBands.Name = "adgvEdgeBands"
        Me.adgvEdgeBands.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvEdgeBands.RowHeadersWidth = 62
        Me.adgvEdgeBands.Size = New System.Drawing.Size(820, 404)
        Me.adgvEdgeBands.SortStringChangedInvokeBeforeDatasourceUpdate = True
        Me.adgvEdgeBands.TabIndex = 2
        '
        'NameDataGridViewTextBoxColumn3
        '
        Me.NameDataGridViewTextBoxColumn3.DataPropertyName = "Name"
        Me.NameDataGridViewTextBoxColumn3.HeaderText = "Name"
        Me.NameDataGridViewTextBoxColumn3.MinimumWidth = 24
        Me.NameDataGridViewTextBoxColumn3.Name = "NameDataGridViewTextBoxColumn3"
        Me.NameDataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.NameDataGridViewTextBoxColumn3.Width = 150
        '
        'IDDataGridViewTextBoxColumn
        '
        Me.IDDataGridViewTextBoxColumn.DataPropertyName = "ID"
        Me.IDDataGridViewTextBoxColumn.HeaderText = "ID"
        Me.IDDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.IDDataGridViewTextBoxColumn.Name = "IDDataGridViewTextBoxColumn"
        Me.IDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.IDDataGridViewTextBoxColumn.Width = 150
        '
        'DescriptionDataGridViewTextBoxColumn1
        '
        Me.DescriptionDataGridViewTextBoxColumn1.DataPropertyName = "Description"
        Me.DescriptionDataGridViewTextBoxColumn1.HeaderText = "Description"
        Me.DescriptionDataGridViewTextBoxColumn1.MinimumWidth = 24
        Me.DescriptionDataGridViewTextBoxColumn1.Name = "DescriptionDataGridViewTextBoxColumn1"
        Me.DescriptionDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DescriptionDataGridViewTextBoxColumn1.Width = 150
        '
        'PathDataGridViewTextBoxColumn1
        '
        Me.PathDataGridViewTextBoxColumn1.DataPropertyName = "Path"
        Me.PathDataGridViewTextBoxColumn1.HeaderText = "Path"
        Me.PathDataGridViewTextBoxColumn1.MinimumWidth = 24
        Me.PathDataGridViewTextBoxColumn1.Name = "PathDataGridViewTextBoxColumn1"
        Me.PathDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.PathDataGridViewTextBoxColumn1.Width = 150
        '
        'CostDataGridViewTextBoxColumn1
        '
        Me.CostDataGridViewTextBoxColumn1.DataPropertyName = "Cost"
        Me.CostDataGridViewTextBoxColumn1.HeaderText = "Cost"
        Me.CostDataGridViewTextBoxColumn1.MinimumWidth = 24
        Me.CostDataGridViewTextBoxColumn1.Name = "CostDataGridViewTextBoxColumn1"
        Me.CostDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.CostDataGridViewTextBoxColumn1.Width = 150
        '
        'ReferenceDataGridViewTextBoxColumn
        '
        Me.ReferenceDataGridViewTextBoxColumn.DataPropertyName = "Reference"
        Me.ReferenceDataGridViewTextBoxColumn.HeaderText = "Reference"
        Me.ReferenceDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ReferenceDataGridViewTextBoxColumn.Name = "ReferenceDataGridViewTextBoxColumn"
        Me.ReferenceDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ReferenceDataGridViewTextBoxColumn.Width = 150
        '
        'ThicknessDataGridViewTextBoxColumn1
        '
        Me.ThicknessDataGridViewTextBoxColumn1.DataPropertyName = "Thickness"
        Me.ThicknessDataGridViewTextBoxColumn1.HeaderText = "Thickness"
        Me.ThicknessDataGridViewTextBoxColumn1.MinimumWidth = 24
        Me.ThicknessDataGridViewTextBoxColumn1.Name = "ThicknessDataGridViewTextBoxColumn1"
        Me.ThicknessDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ThicknessDataGridViewTextBoxColumn1.Width = 150
        '
        'ImagePathDataGridViewTextBoxColumn
        '
        Me.ImagePathDataGridViewTextBoxColumn.DataPropertyName = "ImagePath"
        Me.ImagePathDataGridViewTextBoxColumn.HeaderText = "ImagePath"
        Me.ImagePathDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ImagePathDataGridViewTextBoxColumn.Name = "ImagePathDataGridViewTextBoxColumn"
        Me.ImagePathDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ImagePathDataGridViewTextBoxColumn.Width = 150
        '
        'CreationCorpsDataGridViewTextBoxColumn
        '
        Me.CreationCorpsDataGridViewTextBoxColumn.DataPropertyName = "CreationCorps"
        Me.CreationCorpsDataGridViewTextBoxColumn.HeaderText = "CreationCorps"
        Me.CreationCorpsDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.CreationCorpsDataGridViewTextBoxColumn.Name = "CreationCorpsDataGridViewTextBoxColumn"
        Me.CreationCorpsDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.CreationCorpsDataGridViewTextBoxColumn.Width = 150
        '
        'StockOffsetDataGridViewTextBoxColumn
        '
        Me.StockOffsetDataGridViewTextBoxColumn.DataPropertyName = "StockOffset"
        Me.StockOffsetDataGridViewTextBoxColumn.HeaderText = "StockOffset"
        Me.StockOffsetDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.StockOffsetDataGridViewTextBoxColumn.Name = "StockOffsetDataGridViewTextBoxColumn"
        Me.StockOffsetDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.StockOffsetDataGridViewTextBoxColumn.Width = 150
        '
        'WidthMinDataGridViewTextBoxColumn
        '
        Me.WidthMinDataGridViewTextBoxColumn.DataPropertyName = "WidthMin"
        Me.WidthMinDataGridViewTextBoxColumn.HeaderText = "WidthMin"
        Me.WidthMinDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.WidthMinDataGridViewTextBoxColumn.Name = "WidthMinDataGridViewTextBoxColumn"
        Me.WidthMinDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.WidthMinDataGridViewTextBoxColumn.Width = 150
        '
        'WidthMaxDataGridViewTextBoxColumn
        '
        Me.WidthMaxDataGridViewTextBoxColumn.DataPropertyName = "WidthMax"
        Me.WidthMaxDataGridViewTextBoxColumn.HeaderText = "WidthMax"
        Me.WidthMaxDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.WidthMaxDataGridViewTextBoxColumn.Name = "WidthMaxDataGridViewTextBoxColumn"
        Me.WidthMaxDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.WidthMaxDataGridViewTextBoxColumn.Width = 150
        '
        'WidthDataGridViewTextBoxColumn
        '
        Me.WidthDataGridViewTextBoxColumn.DataPropertyName = "Width"
        Me.WidthDataGridViewTextBoxColumn.HeaderText = "Width"
        Me.WidthDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.WidthDataGridViewTextBoxColumn.Name = "WidthDataGridViewTextBoxColumn"
        Me.WidthDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.WidthDataGridViewTextBoxColumn.Width = 150
        '
        'ForceStockExclusionDataGridViewTextBoxColumn
        '
        Me.ForceStockExclusionDataGridViewTextBoxColumn.DataPropertyName = "ForceStockExclusion"
        Me.ForceStockExclusionDataGridViewTextBoxColumn.HeaderText = "ForceStockExclusion"
        Me.ForceStockExclusionDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ForceStockExclusionDataGridViewTextBoxColumn.Name = "ForceStockExclusionDataGridViewTextBoxColumn"
        Me.ForceStockExclusionDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ForceStockExclusionDataGridViewTextBoxColumn.Width = 150
        '
        'ShapeIDDataGridViewTextBoxColumn
        '
        Me.ShapeIDDataGridViewTextBoxColumn.DataPropertyName = "ShapeID"
        Me.ShapeIDDataGridViewTextBoxColumn.HeaderText = "ShapeID"
        Me.ShapeIDDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ShapeIDDataGridViewTextBoxColumn.Name = "ShapeIDDataGridViewTextBoxColumn"
        Me.ShapeIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ShapeIDDataGridViewTextBoxColumn.Width = 150
        '
        'ShapingIDDataGridViewTextBoxColumn
        '
        Me.ShapingIDDataGridViewTextBoxColumn.DataPropertyName = "ShapingID"
        Me.ShapingIDDataGridViewTextBoxColumn.HeaderText = "ShapingID"
        Me.ShapingIDDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.ShapingIDDataGridViewTextBoxColumn.Name = "ShapingIDDataGridViewTextBoxColumn"
        Me.ShapingIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ShapingIDDataGridViewTextBoxColumn.Width = 150
        '
        'EndShapeIDDataGridViewTextBoxColumn
        '
        Me.EndShapeIDDataGridViewTextBoxColumn.DataPropertyName = "EndShapeID"
        Me.EndShapeIDDataGridViewTextBoxColumn.HeaderText = "EndShapeID"
        Me.EndShapeIDDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.EndShapeIDDataGridViewTextBoxColumn.Name = "EndShapeIDDataGridViewTextBoxColumn"
        Me.EndShapeIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EndShapeIDDataGridViewTextBoxColumn.Width = 150
        '
        'UseMitreCutDataGridViewTextBoxColumn
        '
        Me.UseMitreCutDataGridViewTextBoxColumn.DataPropertyName = "UseMitreCut"
        Me.UseMitreCutDataGridViewTextBoxColumn.HeaderText = "UseMitreCut"
        Me.UseMitreCutDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.UseMitreCutDataGridViewTextBoxColumn.Name = "UseMitreCutDataGridViewTextBoxColumn"
        Me.UseMitreCutDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.UseMitreCutDataGridViewTextBoxColumn.Width = 150
        '
        'TextureHeightDataGridViewTextBoxColumn
        '
        Me.TextureHeightDataGridViewTextBoxColumn.DataPropertyName = "TextureHeight"
        Me.TextureHeightDataGridViewTextBoxColumn.HeaderText = "TextureHeight"
        Me.TextureHeightDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.TextureHeightDataGridViewTextBoxColumn.Name = "TextureHeightDataGridViewTextBoxColumn"
        Me.TextureHeightDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TextureHeightDataGridViewTextBoxColumn.Width = 150
        '
        'EBAdditionalShapeIDDataGridViewTextBoxColumn
        '
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn.DataPropertyName = "EBAdditionalShapeID"
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn.HeaderText = "EBAdditionalShapeID"
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn.Name = "EBAdditionalShapeIDDataGridViewTextBoxColumn"
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EBAdditionalShapeIDDataGridViewTextBoxColumn.Width = 150
        '
        'EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn
        '
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn.DataPropertyName = "EBAdditionalShape_UserCanChangeIt"
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn.HeaderText = "EBAdditionalShape_UserCanChangeIt"
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn.Name = "EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn"
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EBAdditionalShapeUserCanChangeItDataGridViewTextBoxColumn.Width = 150
        '
        'EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn
        '
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn.DataPropertyName = "EBAdditionalShape_NotAllowedEdgeBehavior"
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn.HeaderText = "EBAdditionalShape_NotAllowedEdgeBehavior"
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn.MinimumWidth = 24
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn.Name = "EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn"
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.EBAdditionalShapeNotAllowedEdgeBehaviorDataGridViewTextBoxColumn.Width = 150
        '
        'sWOODMatEdgeBandBindingSource
        '
        Me.sWOODMatEdgeBandBindingSource.DataSource = GetType(SWOODMatEdgeBand)
        '
        'flpEdgeBandsActions
        '
        Me.flpEdgeBandsActions.Controls.Add(Me.btnDeleteEdgeBand)
        Me.flpEdgeBandsActions.Controls.Add(Me.btnAddEdgeBand)
        Me.flpEdgeBandsActions.Controls.Add(Me.btnDragCellEdgeBands)
        Me.flpEdgeBandsActions.Controls.Add(Me.buttonMultiPropertySetEdgeBands)
        Me.flpEdgeBandsActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpEdgeBandsActions.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpEdgeBandsActions.Location = New System.Drawing.Point(1, 18)
        Me.flpEdgeBandsActions.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.flpEdgeBandsActions.Name = "flpEdgeBandsActions"
        Me.flpEdgeBandsActions.Size = New System.Drawing.Size(820, 34)
        Me.flpEdgeBandsActions.TabIndex = 3
        '
        'btnDeleteEdgeBand
        '
        Me.btnDeleteEdgeBand.AutoSize = True
        Me.btnDeleteEdgeBand.Location = New System.Drawing.Point(769, 2)
        Me.btnDeleteEdgeBand.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnDeleteEdgeBand.Name = "btnDeleteEdgeBand"
        Me.btnDeleteEdgeBand.Size = New System.Drawing.Size(50, 25)
        Me.btnDeleteEdgeBand.TabIndex = 0
        Me.btnDeleteEdgeBand.Text = "Delete"
        Me.btnDeleteEdgeBand.UseVisualStyleBackColor = True
        '
        'btnAddEdgeBand
        '
        Me.btnAddEdgeBand.AutoSize = True
        Me.btnAddEdgeBand.Location = New System.Drawing.Point(728, 2)
        Me.btnAddEdgeBand.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnAddEdgeBand.Name = "btnAddEdgeBand"
        Me.btnAddEdgeBand.Size = New System.Drawing.Size(39, 25)
        Me.btnAddEdgeBand.TabIndex = 1
        Me.btnAddEdgeBand.Text = "Add"
        Me.btnAddEdgeBand.UseVisualStyleBackColor = True
        '
        'btnDragCellEdgeBands
        '
        Me.btnDragCellEdgeBands.AutoSize = True
        Me.btnDragCellEdgeBands.Location = New System.Drawing.Point(661, 2)
        Me.btnDragCellEdgeBands.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnDragCellEdgeBands.Name = "btnDragCellEdgeBands"
        Me.btnDragCellEdgeBands.Size = New System.Drawing.Size(65, 25)
        Me.btnDragCellEdgeBands.TabIndex = 2
        Me.btnDragCellEdgeBands.Text = "Drag Cell"
        Me.btnDragCellEdgeBands.UseVisualStyleBackColor = True
        '
        'buttonMultiPropertySetEdgeBands
        '
        Me.buttonMultiPropertySetEdgeBands.AutoSize = True
        Me.buttonMultiPropertySetEdgeBands.Location = New System.Drawing.Point(547, 2)
        Me.buttonMultiPropertySetEdgeBands.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.buttonMultiPropertySetEdgeBands.Name = "buttonMultiPropertySetEdgeBands"
        Me.buttonMultiPropertySetEdgeBands.Size = New System.Drawing.Size(112, 25)
        Me.buttonMultiPropertySetEdgeBands.TabIndex = 3
        Me.buttonMultiPropertySetEdgeBands.Text = "Multi Property Set"
        Me.buttonMultiPropertySetEdgeBands.UseVisualStyleBackColor = True
        '
        'gbEdgeBandsProperties
        '
        Me.gbEdgeBandsProperties.Controls.Add(Me.adgvEdgeBandProperties)
        Me.gbEdgeBandsProperties.Controls.Add(Me.flpEdgeBandPropertiesActions)
        Me.gbEdgeBandsProperties.Dock = System.Windows.Forms.DockStyle.Right
        Me.gbEdgeBandsProperties.Location = New System.Drawing.Point(823, 2)
        Me.gbEdgeBandsProperties.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbEdgeBandsProperties.Name = "gbEdgeBandsProperties"
        Me.gbEdgeBandsProperties.Padding = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.gbEdgeBandsProperties.Size = New System.Drawing.Size(177, 458)
        Me.gbEdgeBandsProperties.TabIndex = 3
        Me.gbEdgeBandsProperties.TabStop = False
        Me.gbEdgeBandsProperties.Text = "EdgeBand's Properties"
        '
        'adgvEdgeBandProperties
        '
        Me.adgvEdgeBandProperties.AllowUserToAddRows = False
        Me.adgvEdgeBandProperties.AutoGenerateColumns = False
        Me.adgvEdgeBandProperties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvEdgeBandProperties.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.nameDataGridViewTextBoxColumn2, Me.valueDataGridViewTextBoxColumn1})
        Me.adgvEdgeBandProperties.DataSource = Me.sWOODMatEdgeBandPropertyBindingSource
        Me.adgvEdgeBandProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.adgvEdgeBandProperties.FilterAndSortEnabled = False
        Me.adgvEdgeBandProperties.FilterStringChangedInvokeBeforeDatasourceUpdate = False
        Me.adgvEdgeBandProperties.Location = New System.Drawing.Point(1, 52)
        Me.adgvEdgeBandProperties.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.adgvEdgeBandProperties.MaxFilterButtonImageHeight = 23
        Me.adgvEdgeBandProperties.Name = "adgvEdgeBandProperties"
        Me.adgvEdgeBandProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvEdgeBandProperties.RowHeadersWidth = 62
        Me.adgvEdgeBandProperties.Size = New System.Drawing.Size(175, 404)
        Me.adgvEdgeBandProperties.SortStringChangedInvokeBeforeDatasourceUpdate = False
        Me.adgvEdgeBandProperties.TabIndex = 0
        '
        'nameDataGridViewTextBoxColumn2
        '
        Me.nameDataGridViewTextBoxColumn2.DataPropertyName = "Name"
        Me.nameDataGridViewTextBoxColumn2.HeaderText = "Name"
        Me.nameDataGridViewTextBoxColumn2.MinimumWidth = 24
        Me.nameDataGridViewTextBoxColumn2.Name = "nameDataGridViewTextBoxColumn2"
        Me.nameDataGridViewTextBoxColumn2.ReadOnly = True
        Me.nameDataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.nameDataGridViewTextBoxColumn2.Width = 150
        '
        'valueDataGridViewTextBoxColumn1
        '
        Me.valueDataGridViewTextBoxColumn1.DataPropertyName = "Value"
        Me.valueDataGridViewTextBoxColumn1.HeaderText = "Value"
        Me.valueDataGridViewTextBoxColumn1.MinimumWidth = 24
        Me.valueDataGridViewTextBoxColumn1.Name = "valueDataGridViewTextBoxColumn1"
        Me.valueDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.valueDataGridViewTextBoxColumn1.Width = 150
        '
        'sWOODMatEdgeBandPropertyBindingSource
        '
        Me.sWOODMatEdgeBandPropertyBindingSource.DataSource = GetType(SWOODMatEdgeBandProperty)
        '
        'flpEdgeBandPropertiesActions
        '
        Me.flpEdgeBandPropertiesActions.Controls.Add(Me.btnDeleteEdgeBandProperty)
        Me.flpEdgeBandPropertiesActions.Controls.Add(Me.btnAddEdgeBandProperty)
        Me.flpEdgeBandPropertiesActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpEdgeBandPropertiesActions.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpEdgeBandPropertiesActions.Location = New System.Drawing.Point(1, 18)
        Me.flpEdgeBandPropertiesActions.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.flpEdgeBandPropertiesActions.Name = "flpEdgeBandPropertiesActions"
        Me.flpEdgeBandPropertiesActions.Size = New System.Drawing.Size(175, 34)
        Me.flpEdgeBandPropertiesActions.TabIndex = 3
        '
        'btnDeleteEdgeBandProperty
        '
        Me.btnDeleteEdgeBandProperty.AutoSize = True
        Me.btnDeleteEdgeBandProperty.Location = New System.Drawing.Point(124, 2)
        Me.btnDeleteEdgeBandProperty.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnDeleteEdgeBandProperty.Name = "btnDeleteEdgeBandProperty"
        Me.btnDeleteEdgeBandProperty.Size = New System.Drawing.Size(50, 25)
        Me.btnDeleteEdgeBandProperty.TabIndex = 0
        Me.btnDeleteEdgeBandProperty.Text = "Delete"
        Me.btnDeleteEdgeBandProperty.UseVisualStyleBackColor = True
        '
        'btnAddEdgeBandProperty
        '
        Me.btnAddEdgeBandProperty.AutoSize = True
        Me.btnAddEdgeBandProperty.Location = New System.Drawing.Point(83, 2)
        Me.btnAddEdgeBandProperty.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnAddEdgeBandProperty.Name = "btnAddEdgeBandProperty"
        Me.btnAddEdgeBandProperty.Size = New System.Drawing.Size(39, 25)
        Me.btnAddEdgeBandProperty.TabIndex = 1
        Me.btnAddEdgeBandProperty.Text = "Add"
        Me.btnAddEdgeBandProperty.UseVisualStyleBackColor = True
        '
        'UserControlEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.tableLayoutPanelMain)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "UserControlEditor"
        Me.Size = New System.Drawing.Size(1013, 494)
        Me.tableLayoutPanelMain.ResumeLayout(False)
        Me.tabControlContent.ResumeLayout(False)
        Me.tabPageMaterials.ResumeLayout(False)
        Me.gbMaterials.ResumeLayout(False)
        CType(Me.adgvMaterials, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sWOODMatMaterialBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpMaterialsActions.ResumeLayout(False)
        Me.flpMaterialsActions.PerformLayout()
        Me.gbMaterialProperties.ResumeLayout(False)
        CType(Me.adgvMaterialProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SWOODMatMaterialPropertiesPropertyBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpMaterialPropertiesActions.ResumeLayout(False)
        Me.flpMaterialPropertiesActions.PerformLayout()
        Me.tabPageEdgeBands.ResumeLayout(False)
        Me.gbEdgeBands.ResumeLayout(False)
        CType(Me.adgvEdgeBands, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sWOODMatEdgeBandBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpEdgeBandsActions.ResumeLayout(False)
        Me.flpEdgeBandsActions.PerformLayout()
        Me.gbEdgeBandsProperties.ResumeLayout(False)
        CType(Me.adgvEdgeBandProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sWOODMatEdgeBandPropertyBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpEdgeBandPropertiesActions.ResumeLayout(False)
        Me.flpEdgeBandPropertiesActions.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
End Class
