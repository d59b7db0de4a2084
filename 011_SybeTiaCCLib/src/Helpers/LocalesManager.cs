using SybeTia.CCLib.Const;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Holds the translation in use; the chosen locale code is kept in the registry.
    /// </summary>
    public static class LocalesManager
    {
        public static MCLocale CurrentLocale { get; private set; } = new MCLocale();

        public static string GetCurrentLocaleCode() =>
            string.IsNullOrEmpty(CurrentLocale.LocaleCode) ? RegManager.GetPropValue(MCRegKey_e.CurrentLocale) : CurrentLocale.LocaleCode;

        /// <summary>
        /// Stores the given locales (null keeps the stored ones) and selects the saved locale, or
        /// the first one when the saved code is not among them.
        /// </summary>
        public static void LoadLocales(Dictionary<string, MCLocale>? locales)
        {
            if (locales != null) StorageManager.Instance.LOCALES.Set(locales.Values);
            if (!SetLocaleByCode(RegManager.GetPropValue(MCRegKey_e.CurrentLocale)))
            {
                var first = StorageManager.Instance.LOCALES.Content.FirstOrDefault();
                if (first != null) SetLocale(first);
            }
        }

        public static void SetLocale(MCLocale locale)
        {
            CurrentLocale = locale;
            RegManager.SetPropValue(MCRegKey_e.CurrentLocale, locale.LocaleCode);
        }

        /// <summary>
        /// Selects a stored locale by its code; false when no stored locale has it.
        /// </summary>
        public static bool SetLocaleByCode(string code)
        {
            var locale = StorageManager.Instance.LOCALES.Content.FirstOrDefault(l => string.Equals(l.LocaleCode, code, StringComparison.OrdinalIgnoreCase));
            if (locale == null) return false;
            SetLocale(locale);
            return true;
        }

        /// <summary>
        /// Replaces each key (such as CPNAME) in the text with its value.
        /// </summary>
        public static string InjectPropertyValues(string text, Dictionary<string, string> values)
        {
            foreach (var value in values) text = text.Replace(value.Key, value.Value);
            return text;
        }
    }
}
