/*
 * Holds captions for the decoder tester's code input, preview result and two instance visualizers,
 * plus the error shown when the inserted code cannot be previewed; all start empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolDecoderTesterLocale() : MCToolLocaleBase()
    {
        public string INSERT_CODE_TO_PREVIEW_TITLE { get; set; } = string.Empty;
        public string CODE_PREVIEW_RESULT_TITLE { get; set; } = string.Empty;
        public string INSTANCE_TREE_VISUALIZER_TITLE { get; set; } = string.Empty;      
        public string INSTANCE_VISUALIZER_BY_CODE_TITLE { get; set; } = string.Empty;

        public string INSERTED_CODE_PREVIEW_ERROR_MESSAGE { get; set; } = string.Empty;

    }
}
