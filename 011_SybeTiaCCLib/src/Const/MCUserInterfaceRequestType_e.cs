/*
 * Kinds of user-interface request, such as document changes or section updates, with zero
 * undefined.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCUserInterfaceRequestType_e
    {
        Undefined = 0,
        SldWorksDocChanged = 1,
        UpdateSectionContent = 2,
        OpenAppInnerViewWindow = 3,
        OnChangeSolidWorksDocEventStatus = 4
    }
}
