/*
 * Holds the display text for the tools area as one tree of plain properties. Shared strings that
 * any tool can use sit directly on the class, while each tool, the tool groups, the decoder and
 * the tree view get their own nested locale object. Nothing here computes or formats text, so
 * every value reads back exactly as it was last assigned. A new instance is already complete, with
 * empty strings and newly created nested objects, so callers can walk any path without null
 * checks. Loading real text means assigning over these defaults, in any order.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    using SybeTia.CLib.Models.Locales.SECTIONS.TOOLS;
    using SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.SWTREEVIEW;
    using SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

    /// <summary>
    /// Represents the localization resources for the Tools section of the application.
    /// </summary>
    public class MCToolsLocale() : MCSectionLocaleBase()
    {
        /// <summary>
        /// Every string below defaults to string.Empty, so a key that the loaded text never sets
        /// reads as an empty string rather than null and shows as blank.
        /// </summary>
        public string SECONDARYTITLE { get; set; } = string.Empty;

        /// <summary>
        /// These shared keys live on this class rather than in a tool's own object, so changing one
        /// changes the text for every caller that reads it from here.
        /// </summary>
        public string ASSEMBLY_DOC_TITLE { get; set; } = string.Empty;
        public string PART_DOC_TITLE { get; set; } = string.Empty;
        public string DRAWING_DOC_TITLE { get; set; } = string.Empty;
        public string EXECUTION_ERROR_MESSAGE { get; set; } = string.Empty;
        public string EXECUTION_ERROR_AVAILABLE_DOCUMENTS_MESSAGE { get; set; } = string.Empty;
        public string EXECUTION_ERROR_AVAILABLE_PRODUCTS_MESSAGE { get; set; } = string.Empty;

        public string CONFIGURATIONS_MENU_TITLE { get; set; } = string.Empty;
        public string CONFIGURATIONS_MENU_CURRENT_CONFIGURATION_TITLE { get; set; } = string.Empty;
        public string EXECUTION_VERIFYING_CONFIGURATIONS_DATA_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string EXECUTION_VERIFYING_CONFIGURATIONS_DATA_SUCCEED_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string EXECUTION_DETECTED_TYPE_FILE_MESSAGE { get; set; } = string.Empty;
        public string EXECUTION_END_CONSOLE_MESSAGE { get; set; } = string.Empty;

        public string EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE { get; set; } = string.Empty;
        public string EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// DEFAULT_CONFIGURATION_TITLE is plain text like its neighbours; this class keeps no
        /// configuration list and picks no default on its own.
        /// </summary>
        public string DEFAULT_CONFIGURATION_TITLE { get; set; } = string.Empty;

        public string PROPERTY_TITLE { get; set; } = string.Empty;
        public string VALUE_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// Keys with _OR_ in their names still store a single string each; the class does no
        /// pluralisation, so choosing singular or plural wording is not done here.
        /// </summary>
        public string CELL_OR_CELLS_TITLE { get; set; } = string.Empty;
        public string INVALID_TITLE { get; set; } = string.Empty;
       
        public string COLUMN_TITLE { get; set; } = string.Empty;
        public string ROW_OR_ROWS_TITLE { get; set; } = string.Empty;

        public string REBUILDING_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string ACTION_TITLE { get; set; } = string.Empty;
        public string REBUILD_TITLE { get; set; } = string.Empty;
        public string REBUILDING_FINISHED_CONSOLE_MESSAGE { get; set; } = string.Empty;

        public string VERIFYING_SELECTION_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string LOADING_LIGHTWEIGHT_COMPONENTS_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string LIGHTWEIGHT_COMPONENTS_LOADED_CONSOLE_MESSAGE { get; set; } = string.Empty;

        public string TREATMENT_IN_PROGRESS { get; set; } = string.Empty;
        public string TREATMENT_FINISHED { get; set; } = string.Empty;

        public string FILE_TITLE { get; set; } = string.Empty;
        public string FILE_OR_FILES_TITLE { get; set; } = string.Empty;
        

        public string ADD_TITLE { get; set; } = string.Empty;
        public string DELETE_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// These properties only store the message text; nothing in this class substitutes or
        /// replaces any part of it before it is read.
        /// </summary>
        public string CUSTOM_PROPERTY_CPNAME_WAS_DELETED_MESSAGE { get; set; } = string.Empty;
        public string CUSTOM_PROPERTY_CPNAME_WAS_UPDATED_MESSAGE { get; set; } = string.Empty;

        public string FILE_DOESNT_EXIST_MESSAGE { get; set; } = string.Empty;

        public string ASSEMBLY_RESOLVE_ALL_LIGHTWEIGHT_COMPONENTS_ERROR_MESSAGE { get; set; } = string.Empty;
        public string EXCEL_NOT_INSTALLED_ERROR_MESSAGE { get; set; } = string.Empty;

        public string COMPONENTS_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// DECODER and SWTREEVIEW are created at construction, so paths such as DECODER.TITLE
        /// resolve on a new instance; MCToolsDecoderLocale declares its own TITLE rather than
        /// inheriting one from MCToolLocaleBase.
        /// </summary>
        public MCToolsDecoderLocale DECODER { get; set; } = new MCToolsDecoderLocale();
        public MCToolsSWTreeViewLocale SWTREEVIEW { get; set; } = new MCToolsSWTreeViewLocale();

        /// <summary>
        /// SECTIONS holds the tool group titles declared in MCToolsSectionsLocale and, like the
        /// decoder object, does not derive from MCToolLocaleBase.
        /// </summary>
        public MCToolsSectionsLocale SECTIONS { get; set; } = new MCToolsSectionsLocale();
        /// <summary>
        /// From here on there is one object per tool, each created at construction; every tool
        /// class shown derives from MCToolLocaleBase, so besides its own keys each one exposes
        /// TITLE and START_EXECUTION_BUTTON.
        /// </summary>
        public MCToolBlankDatumsLocale BlankDatums { get; set; } = new MCToolBlankDatumsLocale();
        public MCToolCheckAssemblyLocale CheckAssembly { get; set; } = new MCToolCheckAssemblyLocale();
        public MCToolConvertBodyToSurfacesLocale ConvertBodyToSurfaces { get; set; } = new MCToolConvertBodyToSurfacesLocale();
        public MCToolDeleteAllEquationsLocale DeleteAllEquations { get; set; } = new MCToolDeleteAllEquationsLocale();
        /// <summary>
        /// Display-state removal uses three separate objects; DeleteDisplayStates and
        /// DeleteDisplayStatesPart each declare REMOVING_DISPLAY_STATES_MESSAGE, so that key can
        /// hold different text in each, and setting one leaves the other unchanged.
        /// </summary>
        public MCToolDeleteDisplayStatesAssemblyLocale DeleteDisplayStatesAssembly { get; set; } = new MCToolDeleteDisplayStatesAssemblyLocale();
        public MCToolDeleteDisplayStatesPartLocale DeleteDisplayStatesPart { get; set; } = new MCToolDeleteDisplayStatesPartLocale();
        public MCToolDeleteDisplayStatesLocale DeleteDisplayStates { get; set; } = new MCToolDeleteDisplayStatesLocale();
        public MCToolExportBOMToExcelLocale ExportBOMToExcel { get; set; } = new MCToolExportBOMToExcelLocale();
        public MCToolExportDrawingsDirLocale ExportDrawingsDir { get; set; } = new MCToolExportDrawingsDirLocale();
        public MCToolExportPartConfigurationsToDXFLocale ExportPartConfigurationsToDXF { get; set; } = new MCToolExportPartConfigurationsToDXFLocale();
        public MCToolExportProjectFilesLocale ExportProjectFiles { get; set; } = new MCToolExportProjectFilesLocale();
        public MCToolMaterialsAndEdgeBandsEditorLocale MaterialsAndEdgeBandsEditor { get; set; } = new MCToolMaterialsAndEdgeBandsEditorLocale();
        public MCToolMergeSketchesLocale MergeSketches { get; set; } = new MCToolMergeSketchesLocale();
        public MCToolOneBodyPerConfigLocale OneBodyPerConfig { get; set; } = new MCToolOneBodyPerConfigLocale();
        public MCToolOpenAssociatedDrawingLocale OpenAssociatedDrawing { get; set; } = new MCToolOpenAssociatedDrawingLocale();
        public MCToolOpenComponentFolderLocale OpenComponentFolder { get; set; } = new MCToolOpenComponentFolderLocale();
        public MCToolPaintAllHolesLocale PaintAllHoles { get; set; } = new MCToolPaintAllHolesLocale();
        public MCToolPartsCountSubAssemblyLocale PartsCountSubAssembly { get; set; } = new MCToolPartsCountSubAssemblyLocale();
        public MCToolPartsCountToPropertiesLocale PartsCountToProperties { get; set; } = new MCToolPartsCountToPropertiesLocale();
        public MCToolRebuildAssemblyLocale RebuildAssembly { get; set; } = new MCToolRebuildAssemblyLocale();
        public MCToolRenameAllPartsLocale RenameAllParts { get; set; } = new MCToolRenameAllPartsLocale();
        public MCToolSaveAllLocale SaveAll { get; set; } = new MCToolSaveAllLocale();
        public MCToolSaveAsIndexingLocale SaveAsIndexing { get; set; } = new MCToolSaveAsIndexingLocale();
        public MCToolSaveBodyToPartLocale SaveBodyToPart { get; set; } = new MCToolSaveBodyToPartLocale();
        public MCToolSaveSTEPLocale SaveSTEP { get; set; } = new MCToolSaveSTEPLocale();
        public MCToolSaveSTLLocale SaveSTL { get; set; } = new MCToolSaveSTLLocale();
        public MCToolSaveXTLocale SaveXT { get; set; } = new MCToolSaveXTLocale();
        public MCToolSetPropertiesLocale SetProperties { get; set; } = new MCToolSetPropertiesLocale();
        public MCToolSplitDrawingLocale SplitDrawing { get; set; } = new MCToolSplitDrawingLocale();
        public MCToolStockBoxLocale StockBox { get; set; } = new MCToolStockBoxLocale();

        /// <summary>
        /// Replacing a tool object through its setter swaps that tool's whole set of texts at once;
        /// assigning null instead makes chained reads such as DrawingDimensionsNumbering.TITLE
        /// throw NullReferenceException.
        /// </summary>
        public MCToolDrawingDimensionsNumberingLocale DrawingDimensionsNumbering { get; set; } = new MCToolDrawingDimensionsNumberingLocale();
        
        public MCToolSetDimensionsToMidToleranceLocale SetDimensionsToMidTolerance { get; set; } = new MCToolSetDimensionsToMidToleranceLocale();
        public MCToolDecoderTesterLocale DecoderTester { get; set; } = new MCToolDecoderTesterLocale();
        public MCToolImportRegistryFilesLocale ImportRegistryFiles { get; set; } = new MCToolImportRegistryFilesLocale();
        public MCToolProfileViewsGeneratorLocale ProfileViewsGenerator { get; set; } = new MCToolProfileViewsGeneratorLocale();
        public MCToolVisualizeRenderConfigurationLocale VisualizeRenderConfiguration { get; set; } = new MCToolVisualizeRenderConfigurationLocale();
        public MCToolBOMByGeometryLocale BOMByGeometry { get; set; } = new MCToolBOMByGeometryLocale();

        public MCToolImportPropertiesFromDBLocale ImportPropertiesFromDB { get; set; } = new MCToolImportPropertiesFromDBLocale();

        public MCToolExportCutlistBodiesLocale ExportCutlistBodies { get; set; } = new MCToolExportCutlistBodiesLocale();

        public MCToolExportFacesToDXFOrDWGLocale ExportFacesToDXFOrDWG { get; set; } = new MCToolExportFacesToDXFOrDWGLocale();
    }
}
