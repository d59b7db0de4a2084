/*
 * Action kinds, grouped by name prefix into tool, support issue, notification, setting and tab
 * section actions, plus None and DefaultAction. Values are implicit and start at zero.
 */
namespace SybeTia.CCLib.Const
{
    public enum EventActionType_e
    {
        None, DefaultAction, 
        Tool_SectionChange,
        Tool_Execute, Tool_Open, Tool_Collapse, Tool_Configuration,
        Support_Issue_OpenRemoteAccess, Support_Issue_ChangeSelectedProduct, Support_Issue_CountryCode, Support_Issue_Error, Support_Issue_Info, Support_Issue_EvaluateForm,

        Notification_Close, Notification_Open, Setting_Change,
        TabSection_Change

    }
}
