/*
 * Holds the configuration captions and console error texts for a sketch-merging tool as string
 * properties on MCToolLocaleBase, each starting as string.Empty so an unset text reads as empty,
 * not null.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolMergeSketchesLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_DELETE_SOURCES_SKETCHES_TITLE {  get; set; } = string.Empty;
        public string CONFIG_NEW_SKETCH_NAME_TITLE {  get; set; } = string.Empty;

        //Console
        public string ONLY_3D_SKETCHES_IS_SUPPORTED_AS_TARGET_SKETCH_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SELECTING_SKETCHES_FAILURE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SELECTING_SKETCHES_TO_DELETE_FAILURE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
    }
}
