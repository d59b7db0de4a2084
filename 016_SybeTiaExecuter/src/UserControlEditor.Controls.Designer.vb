Partial Class UserControlEditor
    Inherits System.Windows.Forms.UserControl

    Private WithEvents toolStripLabelSelectXMLFile As ToolStripLabel
    Private WithEvents toolStripTextBoxPath As ToolStripTextBox
    Private WithEvents toolStripbtnMaterialsMultipleReplace As ToolStripButton

    Private WithEvents tableLayoutPanelMain As TableLayoutPanel
    Private WithEvents sWOODMatMaterialBindingSource As BindingSource
    Private WithEvents SWOODMatMaterialPropertiesPropertyBindingSource As BindingSource
    Public WithEvents tabControlContent As TabControl
    Private WithEvents tabPageMaterials As TabPage
    Private WithEvents gbMaterials As GroupBox
    Private WithEvents adgvMaterials As Zuby.ADGV.AdvancedDataGridView
    Private WithEvents gbMaterialProperties As GroupBox
    Private WithEvents tabPageEdgeBands As TabPage
    Private WithEvents gbEdgeBands As GroupBox
    Private WithEvents adgvEdgeBands As Zuby.ADGV.AdvancedDataGridView
    Private WithEvents gbEdgeBandsProperties As GroupBox
    Private WithEvents colorDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Private WithEvents sWOODMatEdgeBandBindingSource As BindingSource
    Private WithEvents sWOODMatEdgeBandPropertyBindingSource As BindingSource
    Private WithEvents adgvMaterialProperties As Zuby.ADGV.AdvancedDataGridView
    Private WithEvents adgvEdgeBandProperties As Zuby.ADGV.AdvancedDataGridView
    Private WithEvents flpMaterialsActions As FlowLayoutPanel
    Private WithEvents btnDeleteMaterial As Button
    Private WithEvents btnAddMaterial As Button
    Private WithEvents flpMaterialPropertiesActions As FlowLayoutPanel
    Private WithEvents btnDeleteMaterialProperty As Button
    Private WithEvents btnAddMaterialProperty As Button
    Private WithEvents flpEdgeBandsActions As FlowLayoutPanel
    Private WithEvents btnDeleteEdgeBand As Button
    Private WithEvents btnAddEdgeBand As Button
    Private WithEvents flpEdgeBandPropertiesActions As FlowLayoutPanel
    Private WithEvents btnDeleteEdgeBandProperty As Button
    Private WithEvents btnAddEdgeBandProperty As Button
    Private WithEvents btnDragCellMaterials As Button
    Private WithEvents btnDragCellEdgeBands As Button
    Friend WithEvents VersionDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents LengthUnitDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents NameDataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents IDDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DescriptionDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PathDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents CostDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents ReferenceDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ThicknessDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents ImagePathDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents CreationCorpsDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents StockOffsetDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
End Class
