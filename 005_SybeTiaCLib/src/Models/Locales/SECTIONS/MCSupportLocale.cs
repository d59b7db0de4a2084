using SybeTia.CLib.Models.Locales.SECTIONS.SUPPORT;

namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    /// <summary>
    /// Support issue texts. The nested groups are created on construction, so a partial locale
    /// still leaves every group non-null. Strings that the data does not supply stay empty rather
    /// than null, which lets callers use them without null checks. The status, confirmation and
    /// toggle texts cover the full issue lifecycle: opening, closing, refusing and reopening.
    /// </summary>
    public class MCSupportLocale : MCSectionLocaleBase
    {
        /// <summary>
        /// Description title
        /// </summary>
        public string DESCRIPTION { get; set; } = String.Empty;


        /// <summary>
        /// Open issue title
        /// </summary>
        public string ISSUE_STATUS_OPENED { get; set; } = String.Empty;


        /// <summary>
        /// Closed issue title
        /// </summary>
        public string ISSUE_STATUS_CLOSED { get; set; } = String.Empty;


        /// <summary>
        /// No pending issues message title
        /// </summary>
        public string NO_PENDING_ISSUES_TITLE { get; set; } = String.Empty;


        /// <summary>
        /// New issue button title
        /// </summary>
        public string NEW_ISSUE_TOGGLE_TITLE { get; set; } = String.Empty;


        /// <summary>
        /// New issue but back title
        /// </summary>
        public string NEW_ISSUE_TOGGLE_BACK_TITLE { get; set; } = String.Empty;


        /// <summary>
        ///  Issue closured confirmation title
        /// </summary>
        public string ISSUE_CLOSED_CONFIRMATION_MESSAGE { get; set; } = String.Empty;


        /// <summary>
        /// Issue closed and reopened title
        /// </summary>
        public string ISSUE_REFUSED_AND_REOPENED_MESSAGE { get; set; } = String.Empty;


        /// <summary>
        /// Issuess list section text
        /// </summary>
        public MCIssueListLocale ISSUES_LIST { get; set; } = new MCIssueListLocale();


        /// <summary>
        /// New issue form section text
        /// </summary>
        public MCIssueFormLocale ISSUE_FORM { get; set; } = new MCIssueFormLocale();


        /// <summary>
        /// New issue OnSubmit section text
        /// </summary>
        public MCIssueFormOnSubmitLocale ISSUE_FORM_ONSUBMIT { get; set; } = new MCIssueFormOnSubmitLocale();
    }
}
