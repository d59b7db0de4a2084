/*
 * Holds the convert-body-to-surfaces tool's no-selection error and per-face progress message, each
 * empty until assigned.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolConvertBodyToSurfacesLocale() : MCToolLocaleBase()
    {
        public string NO_SELECTED_BODIES_ERROR_MESSAGE { get; set; } = string.Empty;

        public string FACE_TREATMENT_PROGRESS_MESSAGE { get; set; } = string.Empty;
    }
}
