/*
 * Holds the texts for a tool that writes part counts and sequential references into properties. It
 * has nine configuration captions, covering property names, masks and a joining character, plus
 * console progress and error texts. Every entry is a settable string defaulting to string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolPartsCountToPropertiesLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_QUANTITY_PROPERTY_NAME_TITLE {  get; set; } = string.Empty;
        public string CONFIG_ROOT_ASSEMBLY_PROPERTY_NAME_TITLE { get; set; } = string.Empty;
        public string CONFIG_ROOT_ASSEMBLY_PROPERTY_VALUE_CODE_TITLE { get; set; } = string.Empty;
        public string CONFIG_PART_SEQUENTIAL_REF_PROPERTY_NAME_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// Mask and joining character entries are only captions; the mask and joining values
        /// themselves are not stored in this class.
        /// </summary>
        public string CONFIG_PART_SEQUENTIAL_REF_MASK_VALUE_TITLE { get; set; } = string.Empty;
        public string CONFIG_BODY_SEQUENTIAL_REF_PROPERTY_NAME_TITLE { get; set; } = string.Empty;
        public string CONFIG_BODY_SEQUENTIAL_REF_MASK_VALUE_TITLE { get; set; } = string.Empty;
        public string CONFIG_BODY_QUANTITY_PROPERTY_NAME_TITLE { get; set; } = string.Empty;
        public string CONFIG_PART_BODY_JOINING_CHAR_TITLE { get; set; } = string.Empty;

        //Console
        public string PROCESSING_BODY_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string PROGRESS_X_OF_Y_COMPLETED_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string INVALID_ROOT_NODE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string INVALID_COMPONENT_REFERENCE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string INVALID_BODY_REFERENCE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// The invalid root, component, body and mask cases each have their own property, so each
        /// failure can carry different wording.
        /// </summary>
        public string INVALID_MASK_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    }
}
