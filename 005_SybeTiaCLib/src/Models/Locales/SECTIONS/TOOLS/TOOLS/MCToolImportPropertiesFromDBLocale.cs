/*
 * Holds the strings for one tool as public string properties that default to empty, layered on
 * MCToolLocaleBase with no methods. The #region blocks only fold the source in an editor and have
 * no effect on the compiled class, so moving a property between regions changes nothing. An
 * unassigned property reads as an empty string, never null.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolImportPropertiesFromDBLocale : MCToolLocaleBase
{
    #region UI Tab Titles

    /// <summary>
    /// The two tab titles are plain strings like every other member. The class knows nothing of
    /// tabs or which one is shown.
    /// </summary>
    public string TAB_PREVIEW_TITLE { get; set; } = string.Empty;
    public string TAB_PROPERTIES_LINK_TITLE { get; set; } = string.Empty;

    #endregion UI Tab Titles

    #region UI Group Titles

    /// <summary>
    /// The group and field labels here lack the _TITLE suffix that the other sections use. The
    /// names are all a reader has to go by, so keep them as they are unless every reference changes
    /// too.
    /// </summary>
    public string PROPERTIES_PREVIEW_GROUP { get; set; } = string.Empty;
    public string QUERY_PARAMETERS { get; set; } = string.Empty;
    public string UNIQUE_VALUE_CONDITION { get; set; } = string.Empty;
    public string UNIQUE_COLUMN_NAME { get; set; } = string.Empty;
    public string FIELDS { get; set; } = string.Empty;
    public string DB_STRUCTURE { get; set; } = string.Empty;
    public string TABLE { get; set; } = string.Empty;

    #endregion UI Group Titles

    #region Configuration Options

    /// <summary>
    /// The server type heading has two option titles. Adding a server kind needs another property
    /// here, since the class holds no list to extend.
    /// </summary>
    public string CONFIG_DB_SERVER_TYPE_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_SERVER_TYPE_SQLSERVER_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_SERVER_TYPE_MYSQL_TITLE { get; set; } = string.Empty;

    public string CONFIG_DB_SERVER_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_SERVER_PORT_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_DATABASE_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_USER_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_PASSWORD_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_INTEGRATED_SECURITY_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_TRUST_CERTIFICATE_TITLE { get; set; } = string.Empty;

    /// <summary>
    /// The SSL mode heading and its three option titles are independent strings. None of them sets
    /// or checks a connection setting, since the class has no methods.
    /// </summary>
    public string CONFIG_DB_SSL_MODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_SSL_MODE_PREFERRED_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_SSL_MODE_NONE_TITLE { get; set; } = string.Empty;
    public string CONFIG_DB_SSL_MODE_REQUIRED_TITLE { get; set; } = string.Empty;

    /// <summary>
    /// These three titles stand for separate settings by name only. The depth limit title carries
    /// no number and imposes no limit itself.
    /// </summary>
    public string CONFIG_DB_OVERRIDE_STRING_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPAND_FOREIGN_KEYS_TITLE { get; set; } = string.Empty;
    public string CONFIG_FK_EXPANSION_DEPTH_LIMIT_TITLE { get; set; } = string.Empty;

    #endregion Configuration Options

    #region Status and Error Messages

    /// <summary>
    /// Status and error messages are returned exactly as assigned. The class inserts no table name,
    /// count or value into any of them.
    /// </summary>
    public string ERROR_LOADING_CONFIGURATION { get; set; } = string.Empty;
    public string NO_CONFIGURATION_LOADED { get; set; } = string.Empty;
    public string ERROR_SAVING_CONFIGURATION { get; set; } = string.Empty;
    public string ERROR_APPLYING_CONFIGURATION { get; set; } = string.Empty;
    public string DATABASE_CONNECTION_ERROR { get; set; } = string.Empty;
    public string DATABASE_CONNECTION_ERROR_DETAILS { get; set; } = string.Empty;
    public string LOADED_TABLES_FROM_DATABASE { get; set; } = string.Empty;
    public string NO_TABLES_FOUND_IN_DATABASE { get; set; } = string.Empty;
    public string ERROR_LOADING_TABLES { get; set; } = string.Empty;
    public string LOADED_COLUMNS_FROM_TABLE { get; set; } = string.Empty;
    public string NO_COLUMNS_FOUND_IN_TABLE { get; set; } = string.Empty;
    public string ERROR_LOADING_COLUMNS { get; set; } = string.Empty;
    public string LOADING_SCHEMA_WITH_FK_EXPANSION { get; set; } = string.Empty;
    public string LOADED_FIELD_TEMPLATES_FROM_SCHEMA { get; set; } = string.Empty;
    public string REMOVED_OBSOLETE_FIELDS { get; set; } = string.Empty;
    public string ADDED_NEW_FIELDS_FROM_SCHEMA { get; set; } = string.Empty;
    public string SCHEMA_VALIDATED_ALL_FIELDS_UP_TO_DATE { get; set; } = string.Empty;
    public string ERROR_LOADING_SCHEMA_HEADERS { get; set; } = string.Empty;
    public string PLEASE_SELECT_TABLE_FIRST { get; set; } = string.Empty;
    public string PLEASE_SELECT_UNIQUE_COLUMN_FIRST { get; set; } = string.Empty;
    public string ENTER_UNIQUE_VALUE_TO_LOAD_ROW { get; set; } = string.Empty;
    public string LOADED_ROW_WITH_FK_EXPANSION { get; set; } = string.Empty;
    /// <summary>
    /// Warning and error messages for the same step, such as this one and NO_ROW_FOUND_WITH_VALUE,
    /// are separate properties. Each case needs its own assigned text to appear non-empty.
    /// </summary>
    public string WARNING_FOUND_MULTIPLE_ROWS { get; set; } = string.Empty;
    public string PREVIEWING_FIELDS_FROM_DATABASE_ROW { get; set; } = string.Empty;
    public string NO_ROW_FOUND_WITH_VALUE { get; set; } = string.Empty;
    public string ERROR_LOADING_DATABASE_ROW { get; set; } = string.Empty;
    public string NO_CONFIGURATION_LOADED_CANNOT_GET_PROPERTIES { get; set; } = string.Empty;
    public string NO_FIELDS_AVAILABLE_FOR_IMPORT { get; set; } = string.Empty;
    public string PREPARED_PROPERTIES_FOR_IMPORT { get; set; } = string.Empty;
    public string ERROR_PREPARING_IMPORT_PROPERTIES { get; set; } = string.Empty;
    public string NO_PROPERTIES_SELECTED_FOR_IMPORT { get; set; } = string.Empty;
    public string WARNING_DRAWINGS_NO_CONFIG_PROPERTIES { get; set; } = string.Empty;
    public string SETTING_PROPERTY { get; set; } = string.Empty;
    public string ERROR_SETTING_PROPERTY { get; set; } = string.Empty;
    public string SUCCESSFULLY_IMPORTED_PROPERTY { get; set; } = string.Empty;
    /// <summary>
    /// The FAILED_ messages are four separate strings, one per name. The class maps no result code
    /// to them, so choosing among them happens in whatever reads this locale.
    /// </summary>
    public string FAILED_GENERIC_FAILURE { get; set; } = string.Empty;
    public string FAILED_MISMATCH_EXISTING_TYPE { get; set; } = string.Empty;
    public string FAILED_MISMATCH_SPECIFIED_TYPE { get; set; } = string.Empty;
    public string FAILED_MISMATCH_LEGACY_TYPES { get; set; } = string.Empty;
    public string UNKNOWN_RESULT_FOR_PROPERTY { get; set; } = string.Empty;
    public string ERROR_HANDLING_TABLE_SELECTION { get; set; } = string.Empty;
    public string ERROR_HANDLING_COLUMN_SELECTION { get; set; } = string.Empty;
    public string ERROR_HANDLING_UNIQUE_VALUE_CHANGE { get; set; } = string.Empty;

    #endregion Status and Error Messages
}
