/*
 * Holds one title per tool group, each empty until assigned; it has no base class, so unlike the
 * tool locales it carries no TITLE or START_EXECUTION_BUTTON.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
{
    public class MCToolsSectionsLocale()
    {
        public string ALL_TITLE { get; set; } = string.Empty;
        public string PROPERTIES_TITLE { get; set; } = string.Empty;
        public string MANAGEMENT_TITLE { get; set; } = string.Empty;
        public string DRAWINGS_TITLE { get; set; } = string.Empty;
        public string IMPORTEXPORT_TITLE { get; set; } = string.Empty;
        public string CAM_TITLE { get; set; } = string.Empty;
        public string PRINT_TITLE { get; set; } = string.Empty;
        public string MYMACROS_TITLE { get; set; } = string.Empty;
        public string FAVOURITE_TITLE { get; set; } = string.Empty;
    }
}
