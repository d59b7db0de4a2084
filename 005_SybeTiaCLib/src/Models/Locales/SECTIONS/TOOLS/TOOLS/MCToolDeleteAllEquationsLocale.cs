/*
 * Holds the delete-all-equations tool's text: one setting label for deleting only broken
 * equations, then the messages and question used while asking to continue and while processing a
 * document and its equations. Each starts empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolDeleteAllEquationsLocale() : MCToolLocaleBase()
    {
        // Locale keys
        public string CONFIG_DELETE_BROKEN_ONLY_TITLE { get; set; } = string.Empty;
        public string ASKING_PERMISSION_TO_CONTINUE_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string ASKING_PERMISSION_TO_CONTINUE_QUESTION { get; set; } = string.Empty;
        public string PERMISSION_GRANTED_MESSAGE { get; set; } = string.Empty;
        public string CLEANING_MEMORY_DATA_MESSAGE { get; set; } = string.Empty;
        public string STARTING_PROCESSING_DOCUMENT_MESSAGE { get; set; } = string.Empty;
        public string PROCESSING_EQUATIONS_MESSAGE { get; set; } = string.Empty;
    }
}
