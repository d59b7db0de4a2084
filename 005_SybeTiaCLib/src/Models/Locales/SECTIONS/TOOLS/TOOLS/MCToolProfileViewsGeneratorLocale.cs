/*
 * Holds the texts for a tool that generates profile views on a drawing: one configuration caption
 * for margin padding and console texts for progress, cancellation and failures. Every entry is a
 * settable string initialised to string.Empty. The class adds nothing beyond MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolProfileViewsGeneratorLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_ADDED_MARGIN_PADDING_TITLE { get; set; } = string.Empty;

        //Console
        public string BODY_FEATURE_INVALID_MESSAGE { get; set; } = string.Empty;
        public string NO_BODIES_FOUND_MESSAGE { get; set; } = string.Empty;
        public string ERROR_CONVERTING_STRING_TO_DOUBLE_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// Each kind of view creation failure has its own property, so the texts on this and the
        /// next two lines can differ.
        /// </summary>
        public string ERROR_CREATING_RELATIVE_VIEW_MESSAGE { get; set; } = string.Empty;
        public string ERROR_CREATING_PROJECTED_VIEW_MESSAGE { get; set; } = string.Empty;
        public string ERROR_CREATING_BODY_VIEW_MESSAGE { get; set; } = string.Empty;
        public string ERROR_BODY_VIEWS_DONT_FIT_ON_SHEET_MESSAGE { get; set ; } = string.Empty;
        public string OPERATION_CANCELED_MESSAGE { get; set; } = string.Empty;
        public string POSITIONING_VIEWS_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string SETTING_DIMENSIONS_MESSAGE { get; set; } = string.Empty;
        public string SETTING_DIMENSIONS_FINISHED_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// The two selection checks on this and the next line are separate texts, one per rejected
        /// case.
        /// </summary>
        public string SELECT_ONLY_ONE_DRAWING_VIEW_MESSAGE { get; set; } = string.Empty;
        public string SELECTED_ENTITY_ISNT_VIEW_MESSAGE { get; set; } = string.Empty;
        public string VIEW_DOCUMENT_ISNT_PART_ERROR_MESSAGE { get; set; } = string.Empty;
        public string FAILURE_INSERTING_WELDMENT_FEATURE_MESSAGE { get; set; } = string.Empty;
        public string FAILURE_OBTAINING_CURRENT_DRAWING_SHEET_MESSAGE { get; set; } = string.Empty;
    }
}
