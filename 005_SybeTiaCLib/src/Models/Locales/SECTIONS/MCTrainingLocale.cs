namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    /// <summary>
    /// Represents the localization resources for the Training section of the application.
    /// </summary>
    public class MCTrainingLocale() : MCSectionLocaleBase()
    {
    }
}
