/*
 * Stores locales keyed by LocaleCode, one entry per code. An update swaps the GENERAL and SECTIONS
 * references and the title, description and version texts of the kept instance.
 */
using SybeTia.CLib.Models.Locales;
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class LocalesStorage: BaseStorage<MCLocale>
    {
        public override string GetItemId(MCLocale item) => item.LocaleCode;

        protected override void UpdateItem(MCLocale existing, MCLocale updated)
        {
            existing.GENERAL = updated.GENERAL;
            existing.SECTIONS = updated.SECTIONS;
            existing.Title = updated.Title;
            existing.ShortTitle = updated.ShortTitle;
            existing.Description = updated.Description;
            existing.Version = updated.Version;
        }
    }
}
