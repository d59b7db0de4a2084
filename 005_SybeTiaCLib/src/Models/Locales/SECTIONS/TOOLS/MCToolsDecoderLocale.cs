/*
 * Holds the decoder's title and its nested editor texts; EDITORUI is created at construction, so
 * it is not null on a new instance.
 */
using SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.DECODER;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
{
    public class MCToolsDecoderLocale()
    {
        public string TITLE { get; set; } = string.Empty;
        public MCToolsDecoderEditor EDITORUI { get; set; } = new MCToolsDecoderEditor();
    }
}
