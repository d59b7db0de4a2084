/*
 * Holds the texts for an editor of materials and edge bands: configuration captions, console
 * lines, dialog questions with their titles, and headings for the material and edge band lists and
 * property panels. Every entry is a public string property initialised to string.Empty, so
 * unassigned ones read as empty rather than null. The class adds no behaviour to MCToolLocaleBase
 * and only groups these strings under one type.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolMaterialsAndEdgeBandsEditorLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_SELECTED_FILE_PATH_TITLE { get; set; } = string.Empty;
        public string CONFIG_BACKUP_FILES_FOLDER_PATH_TITLE { get; set; } = string.Empty;

        //Console
        public string ASKING_FOR_SAVING_FILE_LOCATION_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string FILE_LOAD_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;

        //Messages
        public string FILE_SAVING_SUCCESS_MESSAGE { get; set; } = string.Empty;
        public string FILE_SAVING_ERROR_MESSAGE { get; set; } = string.Empty;
        public string NO_SELECTED_ROWS_ERROR_MESSAGE { get; set; } = string.Empty;
        public string NO_SELECTED_CELLS_ERROR_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// Questions and their dialog titles come as separate properties, such as this one and the
        /// next; each is set on its own, so filling only one leaves the other empty.
        /// </summary>
        public string ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_QUESTION { get; set; } = string.Empty;
        public string ASKING_PERMISSION_TO_DELETE_MULTIPLE_ROWS_TITLE { get; set; } = string.Empty;
        public string ASKING_PERMISSION_TO_REPLACE_MULTIPLE_CELLS_QUESTION { get; set; } = string.Empty;
        public string ASKING_PERMISSION_TO_REPLACE_MULTIPLE_CELLS_TITLE { get; set; } = string.Empty;
        public string VALUE_TO_SET_TITLE { get; set; } = string.Empty;
        public string FEATURE_ONLY_AVAILABLE_WITH_MORE_THAN_ONE_ROW_ERROR_MESSAGE { get; set; } = string.Empty;
        public string INCOMPATIBLE_SELECTED_FILE_ERROR_MESSAGE { get;  set; } = string.Empty;
        public string INVALID_FILTER_STRING_FORMAT_MESSAGE {  get; set; } = string.Empty;
        public string SELECT_NEW_PROPERTY_NAME_TITLE {  get; set; } = string.Empty;
        public string SELECT_NEW_PROPERTY_VALUE_TITLE {  get; set; } = string.Empty;
        public string SELECT_NEW_PROPERTY_CONFIRM_BUTTON_TITLE {  get; set; } = string.Empty;
        public string SELECT_NEW_PROPERTY_CANCEL_BUTTON_TITLE {  get; set; } = string.Empty;
        /// <summary>
        /// This title and the question below it form another such pair, with the same rule that
        /// each needs its own value.
        /// </summary>
        public string SELECT_NEW_PROPERTY_CONFIRM_ASKING_PERMISSION_TO_ALL_VISIBLE_LINES_TITLE {  get; set; } = string.Empty;
        public string SELECT_NEW_PROPERTY_CONFIRM_ASKING_PERMISSION_TO_ALL_VISIBLE_LINES_QUESTION {  get; set; } = string.Empty;

        /// <summary>
        /// The materials and edge bands headings are kept as parallel pairs, one property per list,
        /// so the two lists can carry different wording.
        /// </summary>
        public string MATERIALS_TITLE {  get; set; } = string.Empty;
        public string EDGEBANDS_TITLE {  get; set; } = string.Empty;
        public string LIST_OF_MATERIALS_TITLE {  get; set; } = string.Empty;
        public string LIST_OF_EDGEBANDS_TITLE {  get; set; } = string.Empty;
        public string MATERIAL_PROPERTIES_TITLE {  get; set; } = string.Empty;
        public string EDGEBAND_PROPERTIES_TITLE { get; set; } = string.Empty;
        public string MULTI_PROPERTY_SET_TITLE {  get; set; } = string.Empty;
        /// <summary>
        /// A new text for this editor is added as another string property here, initialised the
        /// same way so it never starts out null.
        /// </summary>
        public string DRAG_CELL_SET_TITLE {  get; set; } = string.Empty;
    }
}
