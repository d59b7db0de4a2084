/*
 * Internal record of an issue ID and its last notification time, which default to the empty GUID
 * and DateTime.MinValue.
 */
using System;

namespace SybeTia.CCLib.Models
{
    class PendingEvaluationIssueNotificationInfo
    {
        public Guid IssueId {  set; get; } = Guid.Empty;
        public DateTime LastNotificationDate { set; get; } = DateTime.MinValue;
    }
}
