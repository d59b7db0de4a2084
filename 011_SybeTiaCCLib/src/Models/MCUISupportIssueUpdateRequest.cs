/*
 * Support issue update request carrying a required list of Issue records.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib.Models;
using System.Collections.Generic;

namespace SybeTia.CCLib.Models
{
    public class MCUISupportIssueUpdateRequest
    {
        public required List<Issue> IssuesData { set; get; }
    }
}
