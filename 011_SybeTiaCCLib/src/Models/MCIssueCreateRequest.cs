using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Models
{
    /// <summary>
    /// Represents a request to create a new issue.
    /// </summary>
    public class MCIssueCreateRequest
    {
        /// <summary>
        /// Issue data sent when creating an issue.
        /// </summary>
        public required Issue requestedIssue;
    }
}
