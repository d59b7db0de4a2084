using SybeTia.CLib.Models.Locales.SECTIONS.TOOLS;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.DECODER
{
    /// <summary>
    /// Holds the texts for the decoder editor: group box titles and the messages for checking
    /// written code.
    /// </summary>
    public class MCToolsDecoderEditor
    {

        /// <summary>
        /// Represents a localizable resource model used throughout SybeTia Addins.
        /// Provides UI texts, messages, and contextual text used by views or addins.
        /// </summary>
        
        public string ALLOWED_SWOBJECT_OPTION_GROUPBOX_TITLE { get; set; } = string.Empty;
        public string MODEL_PREVIEWER_GROUPBOX_TITLE { get; set; } = string.Empty;
        public string CODE_WRITING_GROUPBOX_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// The four messages cover checking in progress, invalid, valid, and valid with warnings.
        /// </summary>
        public string WRITED_CODE_VALIDATING_CODES_MESSAGE { get; set; } = string.Empty;
        public string WRITED_CODE_INVALID_MESSAGE { get; set; } = string.Empty;
        public string WRITED_CODE_VALID_MESSAGE { get; set; } = string.Empty;
        public string WRITED_CODE_VALID_WITH_WARNINGS_MESSAGE { get; set; } = string.Empty;
    }
}
