namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.SWTREEVIEW
{
    /// <summary>
    /// Holds the texts for the tree view tool: group box titles, the filter menu items and an error
    /// message.
    /// </summary>
    public class MCToolsSWTreeViewLocale
    {

        /// <summary>
        /// Represents a localizable resource model used throughout SybeTia Addins.
        /// Provides UI texts, messages, and contextual text used by views or addins.
        /// </summary>

        public string FAST_SELECTION_GROUPBOX_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Title of the group box that holds the tree itself.
        /// </summary>
        public string TREEVIEW_GROUPBOX_TITLE { get; set; } = string.Empty;

        public string SELECTED_COUNTS_GROUPBOX_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// The filter titles, one for each kind of document or body the tree can be filtered by.
        /// </summary>
        public string FILTER_ASSEMBLY_MENU_TITLE { get; set; } = string.Empty;

        public string FILTER_PART_MENU_TITLE { get; set; } = string.Empty;

        public string FILTER_SHEETMETAL_MENU_TITLE { get; set; } = string.Empty;

        public string FILTER_WELDMENTS_MENU_TITLE { get; set; } = string.Empty;

        public string FILTER_SOLIDBODY_MENU_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Shown when lightweight components in an assembly cannot all be resolved.
        /// </summary>
        public string ASSEMBLY_RESOLVE_ALL_LIGHTWEIGHT_COMPONENTS_ERROR_MESSAGE { get; set; } = string.Empty;

    }
}
