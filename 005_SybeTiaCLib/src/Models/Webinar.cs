using SybeTia.CLib.Const;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// WebPost with a status and an optional publish date.
    /// </summary>
    public class Webinar : WebPost
    {

        /// <summary>
        /// <inheritdoc cref="WebinarStatus_e"/>
        /// </summary>
        public WebinarStatus_e Status { get; set; }


        /// <summary>
        /// Publishment date
        /// </summary>
        public DateTime? PublishedDate { get; set; }
    }
}
