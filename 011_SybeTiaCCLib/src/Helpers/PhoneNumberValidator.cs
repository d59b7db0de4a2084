using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;

namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Phone numbers kept as "+code number".
    /// </summary>
    public static class PhoneNumberValidator
    {
        public static string GetStringByNumber(CountryCallingCodes_e code, string number) => $"+{(int)code} {number}";

        public static KeyValuePair<CountryCallingCodes_e, string> GetNumberCodeByString(string phone)
        {
            var parts = (phone ?? string.Empty).Trim().Split(new[] { ' ' }, 2);
            if (parts.Length == 2 && int.TryParse(parts[0].TrimStart('+'), out int code))
                return new KeyValuePair<CountryCallingCodes_e, string>((CountryCallingCodes_e)code, parts[1]);
            return new KeyValuePair<CountryCallingCodes_e, string>(CountryCallingCodes_e.Undefined, phone ?? string.Empty);
        }

        /// <summary>
        /// Valid when the calling code is known and the number holds 6 to 14 digits once spaces,
        /// dots, dashes and brackets are removed.
        /// </summary>
        public static PhoneNumberValidatorResponse VerifyPhoneNumber(CountryCallingCodes_e code, string number)
        {
            var cleaned = new string((number ?? string.Empty).Where(c => !" .-()".Contains(c)).ToArray());
            bool valid = code != CountryCallingCodes_e.Undefined && Enum.IsDefined(typeof(CountryCallingCodes_e), code)
                && cleaned.Length >= 6 && cleaned.Length <= 14 && cleaned.All(char.IsDigit);
            return new PhoneNumberValidatorResponse
            {
                CountryCallingCode = code,
                CleanedPhoneNumber = cleaned,
                TreatedPhoneNumber = GetStringByNumber(code, cleaned),
                IsValid = valid,
                Message = valid ? string.Empty : LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM.PHONE_CONTACT_INVALID
            };
        }

        /// <summary>
        /// Splits the digits into groups of the given size: "912345678" gives "912 345 678".
        /// </summary>
        public static string FormatPhoneNumber(string number, int group)
        {
            var groups = new List<string>();
            for (int i = 0; i < number.Length; i += group) groups.Add(number.Substring(i, Math.Min(group, number.Length - i)));
            return string.Join(" ", groups);
        }
    }
}
