/*
 * Holds the configuration captions, action titles and prompts for a save-as tool with indexing.
 * Every entry is a settable string defaulting to string.Empty, with no logic beyond
 * MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSaveAsIndexingLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_ASSEMBLY_CHAR_TYPE_TITLE {  get; set; } = string.Empty;
        public string CONFIG_PART_CHAR_TYPE_TITLE {  get; set; } = string.Empty;
        public string CONFIG_SELECTED_FOLDER_PATH_TITLE {  get; set; } = string.Empty;

        //Console
        public string NEW_DESIGN_ACTION_TITLE {  get; set; } = string.Empty;
        public string NEW_VARIANT_ACTION_TITLE {  get; set; } = string.Empty;
        public string SAVE_OPTION_INVALID_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string ASKING_PERMISSION_TO_CONTINUE_DETECTED_IRREGULARITY_QUESTION {  get; set; } = string.Empty;
        public string SELECT_THE_FOLDER_TITLE {  get; set; } = string.Empty;
        public string CHARACTERS_TITLE {  get; set; } = string.Empty;
        public string THE_FOLDER_NEEDS_AT_LEAST {  get; set; } = string.Empty;
    }
}
