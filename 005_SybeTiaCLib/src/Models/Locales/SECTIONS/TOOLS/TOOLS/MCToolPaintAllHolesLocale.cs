/*
 * Holds the texts for a tool that colours holes. The entries are configuration captions for an
 * auto-load path and an apply type with two options, console progress and error lines, JSON open
 * and save texts, and captions for categories, colours, palette, import and export. Every entry is
 * a settable string defaulting to string.Empty. The class adds no behaviour to MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolPaintAllHolesLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_AUTO_LOAD_CONFIG_PATH_TITLE {  get; set; } = string.Empty;
        public string CONFIG_APPLY_TYPE_TITLE {  get; set; } = string.Empty;
        /// <summary>
        /// The apply type caption above has one caption per option, here and on the next line, so
        /// adding an option means adding another property.
        /// </summary>
        public string CONFIG_APPLY_TYPE_APPLY_TO_SELECTED_TITLE {  get; set; } = string.Empty;
        public string CONFIG_APPLY_TYPE_APPLY_TO_ALL_TITLE {  get; set; } = string.Empty;

        //Console
        public string APPLYING_COLOR_TO_ALL_HOLES_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string APPLYING_COLOR_TO_SELECTED_HOLES_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string NO_APPLICATION_DEFINED_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string ERROR_OCCURED_WHEN_APPLYING_FINAL_TREATMENT_WASNT_DONE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        /// <summary>
        /// This question has no matching title property in this class, so any dialog showing it
        /// takes its title from elsewhere.
        /// </summary>
        public string ASKING_PERMISSION_TO_APPLY_THE_COLOR_TO_ALL_DESCENDANTS_TO_CATEGORY_QUESTION {  get; set; } = string.Empty;
        /// <summary>
        /// Open and save JSON texts come as title, success and error groups of three; each is set
        /// on its own, so a missing one reads as empty.
        /// </summary>
        public string OPEN_JSON_FILE_TITLE {  get; set; } = string.Empty;
        public string LOAD_JSON_FILE_SUCCESS_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string LOAD_JSON_FILE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string SAVE_JSON_FILE_TITLE {  get; set; } = string.Empty;
        public string SAVE_JSON_FILE_SUCCESS_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SAVE_JSON_FILE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string NO_CATEGORY_OR_HOLE_FOUND_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string NO_DETECTED_HOLES_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string DETECTED_HOLES_COUNT_CONSOLE_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// The remaining entries are captions for the tool's interface rather than console lines,
        /// with the same string.Empty default.
        /// </summary>
        public string CATEGORY_OR_CATEGORIES_TITLE { get; set; } = string.Empty;
        public string CURRENT_COLOR_TITLE { get; set; } = string.Empty;
        public string COLORS_TITLE {  get; set; } = string.Empty;
        public string CURRENT_PALETTE_COLOR_TITLE { get; set; } = string.Empty;
        public string EXPORT_TITLE { get; set; } = string.Empty;
        public string IMPORT_TITLE { get; set; } = string.Empty;
        public string PALETTE_COLOR_TITLE { get; set; } = string.Empty;
        public string PROCESSING_TITLE {  get; set; } = string.Empty;
    }
}
