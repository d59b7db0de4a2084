/*
 * Holds localized text as three plain classes of string properties, named for an issue form's
 * labels and validation messages, the notifications of a submitted issue, and an issue list's
 * statuses, sorting, tooltips, headers and paging. Every property starts as an empty string, so a
 * key never filled in shows as blank text, not null.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.SUPPORT
{
    /// <summary>
    /// Represents a localizable resource model used throughout SybeTia Addins.
    /// Provides UI texts, messages, and contextual text used by views or addins.
    /// </summary>
    public class MCIssueFormLocale
    {
        
        /// <summary>
        /// Most labels here sit next to a matching _INVALID text, such as PRODUCT and
        /// PRODUCT_INVALID.
        /// </summary>
        public string NOTES{ get; set; } = string.Empty;
        public string TITLE { get; set; } = string.Empty;
        public string TITLE_ERROR { get; set; } = string.Empty;
        public string PRODUCT { get; set; } = string.Empty;
        public string PRODUCT_INVALID { get; set; } = string.Empty;
        public string DESCRIPTION { get; set; } = string.Empty;
        public string DESCRIPTION_INVALID { get; set; } = string.Empty;
        public string REQUESTER_NAME { get; set; } = string.Empty;
        public string REQUESTER_NAME_INVALID { get; set; } = string.Empty;
        public string PHONE_CONTACT { get; set; } = string.Empty;
        public string PHONE_CONTACT_INVALID { get; set; } = string.Empty;
        public string EMAIL_CONTACT { get; set; } = string.Empty;
        public string EMAIL_CONTACT_INVALID { get; set; } = string.Empty;
        /// <summary>
        /// SCHEDULE_INFO is followed by texts for its ASAP and SCHEDULEMENT choices and the date
        /// label.
        /// </summary>
        public string SCHEDULE_INFO { get; set; } = string.Empty;
        public string SCHEDULE_INFO_ASAP { get; set; } = string.Empty;
        public string SCHEDULE_INFO_SCHEDULEMENT { get; set; } = string.Empty;
        public string SCHEDULE_INFO_SCHEDULEMENT_DATE { get; set; } = string.Empty;
        public string SUBMIT { get; set; } = string.Empty;
        public string OPTIONAL_TITLE { get; set; } = string.Empty;
        public string REASON_TITLE { get; set; } = string.Empty;

    }

    /// <summary>
    /// Three title and description pairs, one for each stage named in the keys: processing,
    /// succeeded and error.
    /// </summary>
    public class MCIssueFormOnSubmitLocale
    {
        public string NEW_ISSUE_PROCESSING_NOTIFICATION_TITLE { get; set; } = string.Empty;
        public string NEW_ISSUE_PROCESSING_NOTIFICATION_DESCRIPTION { get; set; } = string.Empty;
        public string NEW_ISSUE_SUCCEED_NOTIFICATION_TITLE { get; set; } = string.Empty;
        public string NEW_ISSUE_SUCCEED_NOTIFICATION_DESCRIPTION { get; set; } = string.Empty;
        public string NEW_ISSUE_ERROR_NOTIFICATION_TITLE { get; set; } = string.Empty;
        public string NEW_ISSUE_ERROR_NOTIFICATION_DESCRIPTION { get; set; } = string.Empty;
    }

    /// <summary>
    /// Status, sort, tooltip, header and paging texts; it shares no members with the two classes
    /// above.
    /// </summary>
    public class MCIssueListLocale
    {
        public string PAGE_SIZE_LABEL { get; set; } = string.Empty;

        public string STATUS_ALL { get; set; } = string.Empty;
        public string STATUS_OPENED { get; set; } = string.Empty;
        public string STATUS_EVALUATION { get; set; } = string.Empty;
        public string STATUS_CLOSED { get; set; } = string.Empty;
        public string STATUS_CANCELLED { get; set; } = string.Empty;
        public string STATUS_PROCESSING { get; set; } = string.Empty;

        public string SORT_DATE { get; set; } = string.Empty;
        public string SORT_STATUS { get; set; } = string.Empty;

        public string SORT_BY_DATE_TOOLTIP { get; set; } = string.Empty;
        public string SORT_BY_STATUS_TOOLTIP { get; set; } = string.Empty;
        public string PREVIOUS_PAGE_TOOLTIP { get; set; } = string.Empty;
        public string NEXT_PAGE_TOOLTIP { get; set; } = string.Empty;

        public string HEADER_ISSUE { get; set; } = string.Empty;
        public string HEADER_DATE { get; set; } = string.Empty;
        public string HEADER_ACTION { get; set; } = string.Empty;
        public string HEADER_STATUS { get; set; } = string.Empty;

        public string PAGINATION_TEXT { get; set; } = string.Empty;
    }
}
