/*
 * Toast actions; IssueEvaluationResponse takes the implicit value one, following OpenFile.
 */
namespace SybeTia.CCLib.Const
{
    public enum ToastContentAction_e
    {
        OpenFile = 0,
        IssueEvaluationResponse
    }
}
