/*
 * Support controller told asynchronously of a new issue's status and description.
 */
using SybeTia.CCLib.Const;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_SupportController : IMCUIStandardController
    {
        public Task SetNewIssue_StatusChange(IssueCreateRequestStatus_e status, string description);
    }
}
