/*
 * Kinds of execution request, from Load and Execute to views and FavoriteToggle.
 */
namespace SybeTia.CCLib.Const
{
    public enum ExecutionRequestType_e
    {
        Undefined, Load,
        Execute, Locale, SetConfig,
        ChangeTab, ConfigView, Info, MainView, ConsoleView, FavoriteToggle
    }
}
