/*
 * Groups one locale object per application section, eleven in all, and builds each one when the
 * instance is created. A path such as SECTIONS.HELP.TITLE therefore reads an empty string instead
 * of throwing on null, unless a caller assigns null to the property.
 */
using SybeTia.CLib.Models.Locales.SECTIONS;

namespace SybeTia.CLib.Models.Locales
{
    public class MCSectionsLocale
    {
        public MCTrainingLocale TRAINING { get; set; } = new MCTrainingLocale();


        public MCSolutionsLocale SOLUTIONS { get; set; } = new MCSolutionsLocale();


        public MCBlogLocale BLOG { get; set; } = new MCBlogLocale();


        public MCWebinarsLocale WEBINARS { get; set; } = new MCWebinarsLocale();


        public MCSupportLocale SUPPORT { get; set; } = new MCSupportLocale();


        public MCLicensesLocale LICENSES { get; set; } = new MCLicensesLocale();


        public MCToolsLocale TOOLS { get; set; } = new MCToolsLocale();


        public MCHelpLocale HELP { get; set; } = new MCHelpLocale();


        public MCSettingsLocale SETTINGS { get; set; } = new MCSettingsLocale();


        public MCPostLocale POSTS { get; set; } = new MCPostLocale();


        public MCNotificationsLocale NOTIFICATIONS { get; set; } = new MCNotificationsLocale();
    }
}
