/*
 * Holds the display and message texts for a registry-file import tool as a flat set of settable
 * string properties on top of MCToolLocaleBase. The texts cover storage paths, tag editing, import
 * progress, tab and group captions, execution prompts and recovery prompts. The class has no logic
 * of its own. Values come from whatever code assigns the public setters, and an entry that is
 * never assigned keeps its string.Empty default.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolImportRegistryFilesLocale : MCToolLocaleBase
    {
        /// <summary>
        /// Every string here starts as string.Empty, so reading an unassigned entry gives empty
        /// text rather than null; nothing in this class stops a caller from setting null
        /// explicitly.
        /// </summary>
        public string CONFIG_FILES_STORAGE_PATH_TITLE { get; set; } = string.Empty;
        public string RECOVERY_FILES_NAME_COLUMN { get; set; } = string.Empty;

        public string TAG_EDITOR_NAME_LABEL { get; set; } = string.Empty;
        public string TAG_EDITOR_COLOR_LABEL { get; set; } = string.Empty;

        public string TAG_EDITOR_FORM_TITLE { get; set; } = string.Empty;
        public string TAG_EDITOR_PROPERTIES_TITLE { get; set; } = string.Empty;
        public string IMPORTING_REGISTRY_FILE_MESSAGE { get; set; } = string.Empty;
        public string IMPORT_REGISTRY_FILE_SUCCESS_MESSAGE { get; set; } = string.Empty;
        public string IMPORT_REGISTRY_FILE_ERROR_MESSAGE { get; set; } = string.Empty;
        public string SELECTED_TITLE { get; set; } = string.Empty;
        public string SELECTED_TAG_NAME_TITLE { get; set; } = string.Empty;
        public string SELECTED_TAG_PROPERTIES_TITLE { get; set; } = string.Empty;
        public string SELECTED_REG_LINKED_TAGS_TITLE { get; set; } = string.Empty;

        // TAB PAGES
        public string REGISTRY_FILES_LIST_TAB { get; set; } = string.Empty;
        public string TABS_MANAGEMENT_TAB { get; set; } = string.Empty;
        public string REGISTRY_FILES_MANAGEMENT_TAB { get; set; } = string.Empty;
        public string FILTER_BY_TAG_GROUPBOX { get; set; } = string.Empty;
        public string REGISTRY_FILES_TARGETS_GROUPBOX { get; set; } = string.Empty;
        public string RECOVERY_TAB { get; set; } = string.Empty;
        public string RECOVERY_FILES_ACTION_COLUMN { get; set; } = string.Empty;

        public string RECOVERY_FILES_ACTION_BUTTON_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// The confirmation title and message are independent properties, so setting only one
        /// leaves its partner as empty text in any prompt built from both.
        /// </summary>
        public string EXECUTE_CONFIRMATION_TITLE { get; set; } = string.Empty;
        public string EXECUTE_CONFIRMATION_MESSAGE { get; set; } = string.Empty;
        public string EXECUTE_CANCELED_TITLE { get; set; } = string.Empty;
        public string EXECUTE_CANCELED_DURING_EXECUTION_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// The property name is the identifier used to reach this text, so renaming it, spelling
        /// included, means every reference to it must change too.
        /// </summary>
        public string KEY_OUT_OF_PERMITED_ZONE { get; set; } = string.Empty;
        public string RECOVERY_START_CONFIRMATION_MESSAGE { get; set; } = string.Empty;
        public string RECOVERY_START_CONFIRMATION_TITLE { get; set; } = string.Empty;
        public string RECOVERY_STARTING_MESSAGE { get; set; } = string.Empty;
        public string RECOVERY_START_MANUALLY_CANCELED { get; set; } = string.Empty;
    }
}
