/*
 * Holds one configuration caption and several console texts for a tool that opens a related
 * drawing, all as string properties defaulting to string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolOpenAssociatedDrawingLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_OPEN_DRAWING_DETAILING_TITLE { get; set; } = string.Empty;

        //Console
        public string LISTING_DOCUMENT_RELATED_FILES_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        /// <summary>
        /// This is plain text only; any count shown with it is supplied by the reading code, since
        /// this class holds no numbers.
        /// </summary>
        public string NUMBER_OF_RELATED_DOCUMENTS_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string OPENING_DRAWING_DOCUMENT_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string OPENING_DRAWING_DOCUMENT_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string NO_DRAWING_FILES_DETECTED_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
    }
}
