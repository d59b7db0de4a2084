/*
 * Three states of an issue creation request: Processing, Success, Failed.
 */
namespace SybeTia.CCLib.Const
{
    public enum IssueCreateRequestStatus_e
    {
        Processing, Success, Failed
    }
}
