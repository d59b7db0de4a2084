/*
 * UI update actions, from adding or removing content to reloading, with zero undefined.
 */
namespace SybeTia.CCLib.Const
{
    public enum UpdateRequestAction_e
    {
        Undefined = 0,
        AddContent = 1,
        UpdateContent = 2,
        RemoveContent = 3,
        ApplySearchFilter = 4,
        Reload = 5,
        Request = 6,
        Load = 7
    }
}
