namespace SybeTia.CLib.Models.Locales
{
    /// <summary>
    /// Root of one translation. The nested groups are created up front so that missing sections
    /// stay non-null.
    /// </summary>
    public class MCLocale
    {
        /// <summary>
        /// Translation entry name
        /// </summary>
        public string Title { get; set; } = string.Empty;


        /// <summary>
        /// Translation entry short entry
        /// </summary>
        public string ShortTitle { get; set; } = string.Empty;


        /// <summary>
        /// Translation description entry
        /// </summary>
        public string Description { get; set; } = string.Empty;


        /// <summary>
        /// Translation code
        /// </summary>
        public string LocaleCode { get; set; } = string.Empty;


        public int Version { get; set; }


        public MCSectionsLocale SECTIONS { get; set; } = new MCSectionsLocale();


        public MCGeneralLocale GENERAL { get; set; } = new MCGeneralLocale();


        public MCServiceLocale SERVICE { get; set; } = new MCServiceLocale();


        /// <summary>
        /// Joins the two titles with a space, leaving a stray space if either one is empty.
        /// </summary>
        public override string ToString() => $"{this.Title} {this.ShortTitle}";
    }
}
