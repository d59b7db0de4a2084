namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    /// <summary>
    /// Holds the texts for the render configuration tool; like the other locale models, each
    /// property defaults to an empty string.
    /// </summary>
    public class MCToolVisualizeRenderConfigurationLocale : MCToolLocaleBase
    {
        /// <summary>
        /// Gets or sets the localized label title used for selecting the image output format, such as JPEG or PNG, in the
        /// configuration interface.
        /// </summary>
        public string CONFIG_IMAGE_FORMAT_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the localized title for the image format option when JPEG is selected in the configuration
        /// settings.
        /// </summary>
        public string CONFIG_IMAGE_FORMAT_OPT_JPEG_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Configuration option
        /// </summary>
        public string CONFIG_IMAGE_FORMAT_OPT_PNG_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Configuration option
        /// </summary>
        public string CONFIG_IMAGE_FORMAT_OPT_BMP_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Configuration option
        /// </summary>
        public string CONFIG_IMAGE_FORMAT_OPT_TIFF_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Configuration option
        /// </summary>
        public string CONFIG_TERMINATION_MODE_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Configuration option
        /// </summary>
        public string CONFIG_TERMINATION_MODE_TIMELIMIT_OPT_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Configuration option
        /// </summary>
        public string CONFIG_TERMINATION_MODE_QUALITYLEVEL_OPT_TITLE { get; set; } = string.Empty;
        
        /// <summary>
        /// Gets the title used to identify the job name in configuration settings.
        /// </summary>
        public string CONFIG_JOB_NAME_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title that identifies the output folder path configuration option in the application's settings or configuration UI.
        /// </summary>
        public string CONFIG_OUTPUT_FOLDER_PATH_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title displayed for the frame count configuration option in the settings or configuration UI.
        /// </summary>
        public string CONFIG_FRAME_COUNT_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title used for the height configuration option in the application's settings or configuration UI.
        /// </summary>
        public string CONFIG_HEIGHT_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title used to identify the width configuration option in the application's settings or configuration UI.
        /// </summary>
        public string CONFIG_WIDTH_TITLE { get; set; } = string.Empty;
   
        /// <summary>
        /// Gets or sets the title used for the counting system configuration in milliseconds.
        /// </summary>
        public string CONFIG_MILLISECONDS_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title associated with the configuration option that enables or disables the denoiser feature.
        /// </summary>
        public string CONFIG_DENOISER_ENABLED_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title used for the initial view type configuration option in the application's settings.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title used for the BACK option in the initial view type configuration suggestions.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_BACK_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title used for the BOTTOM option in the initial view type configuration settings.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_BOTTOM_TITLE { get; set; }= string.Empty;

        /// <summary>
        /// Gets or sets the title used for the DIMETRIC option in the initial view type configuration settings.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_DIMETRIC_TITLE { get; set; }= string.Empty;

        /// <summary>
        /// Gets or sets the title used for the FRONT option in the initial view type configuration settings.
        /// </summary>
        public string  CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_FRONT_TITLE { get; set; }= string.Empty;

        /// <summary>
        /// Gets or sets the title used for the ISOMETRIC view type configuration option.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_ISOMETRIC_TITLE { get; set; }= string.Empty;

        /// <summary>
        /// Gets or sets the title used for the left initial view type configuration option.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_LEFT_TITLE { get; set; }= string.Empty;

        /// <summary>
        /// Gets or sets the title used for the right initial view type configuration option.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_RIGHT_TITLE { get; set; }= string.Empty;

        /// <summary>
        /// Gets or sets the title used for the top initial view type configuration option.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_TOP_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title used for the "Trimetric" initial view type configuration suggestion.
        /// </summary>
        public string CONFIG_INITIAL_VIEW_TYPE_SUGGESTION_TRIMETRIC_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the title associated with the configuration option that enables or disables alpha inclusion in image
        /// outputs generated during rendering.
        /// </summary>
        public string CONFIG_INCLUDE_ALPHA_ENABLED_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Gets or sets the localized message displayed when an error occurs while loading configuration settings.
        /// </summary>
        public string ERROR_LOADING_CONFIGURATION_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the localized message displayed when an error occurs while rendering the current configuration
        /// settings.
        /// </summary>
        public string ERROR_RENDERING_CONFIGURATION_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the localized message displayed when the configuration is successfully rendered.
        /// </summary>
        public string CONFIGURATION_RENDERED_SUCCESSFULLY_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the localized error message displayed when the required add-in could not be loaded.
        /// </summary>
        public string ADDIN_NOT_LOADED_ERROR_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the localized message displayed when the required add-in has been successfully loaded.
        /// </summary>
        public string ADDIN_LOADED_SUCCESS_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the message displayed when no configurations are selected for rendering.
        /// </summary>
        public string NO_SELECTED_CONFIGURATIONS_ERROR_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the localized message displayed while preparing the offline render instance.
        /// </summary>
        public string PREPARING_OFFLINE_RENDER_INSTANCE_MESSAGE { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the message displayed when the preparation of the offline render instance fails.
        /// </summary>
        public string PREPARING_OFFLINE_RENDER_INSTANCE_FAILED_MESSAGE { get; set; } = string.Empty;

    }
}
