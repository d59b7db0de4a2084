/*
 * Three tool tab states: Collapsed, Opened and Configurations.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCUIToolTab_e
    {
        Collapsed, Opened, Configurations
    }
}
