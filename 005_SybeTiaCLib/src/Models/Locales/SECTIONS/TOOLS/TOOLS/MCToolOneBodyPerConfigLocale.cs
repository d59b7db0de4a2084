/*
 * Holds the console texts for a tool that works through configurations and bodies. Every entry is
 * a settable string starting as string.Empty. The class adds nothing to MCToolLocaleBase beyond
 * these texts.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolOneBodyPerConfigLocale : MCToolLocaleBase
    {

        public string DETECTED_ACTIVE_CONFIGURATION_NAME_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string NO_DETECTED_BODIES_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string ADDING_CONFIGURATION_TO_BODY_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string ADDING_CONFIGURATION_TO_BODY_SUCCESS_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string SUPRESSING_UNWANTED_BODIES_TO_CONFIGURATION_CONSOLE_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// The body texts on this and the next line are separate entries, each needing its own
        /// value.
        /// </summary>
        public string SUPRESSING_THE_BODY_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string UNSPRESSING_THE_BODY_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string ACTIVATING_THE_ORIGINAL_CONFIGURATION_CONSOLE_MESSAGE { get; set; } = string.Empty;

    }
}
