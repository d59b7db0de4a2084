namespace SybeTia.CLib.Models.Locales
{
    /// <summary>
    /// Title shared by every section locale.
    /// </summary>
    public class MCSectionLocaleBase
    {
        /// <summary>
        /// Section title
        /// </summary>
        public string TITLE { get; set; } = string.Empty;
    }
}
