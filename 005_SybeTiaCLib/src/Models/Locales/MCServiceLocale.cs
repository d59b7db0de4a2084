/*
 * Empty locale group for service strings, declaring no properties.
 */
namespace SybeTia.CLib.Models.Locales
{
    public class MCServiceLocale
    {
    }
}
