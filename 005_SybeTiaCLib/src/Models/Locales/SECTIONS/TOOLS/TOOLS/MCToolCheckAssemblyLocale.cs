/*
 * Holds the check-assembly tool's start message and the two column headers of its file list, on
 * top of the inherited title and button text.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolCheckAssemblyLocale() : MCToolLocaleBase()
    {
        public string STARTING_CHECK_CONSOLE_MESSAGE { get; set; } = string.Empty;

        public string FILES_LIST_FILENAME_COLUMN_TITLE { get; set; } = string.Empty;
        public string FILES_LIST_NFAULTS_COLUMN_TITLE { get; set; } = string.Empty;
    }
}
