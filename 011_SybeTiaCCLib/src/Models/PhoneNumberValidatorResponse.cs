/*
 * Result of a phone validation: the calling code, treated and cleaned number forms, validity and
 * an optional message.
 */
using SybeTia.CLib.Const;

namespace SybeTia.CCLib.Models
{
    public class PhoneNumberValidatorResponse
    {
        public CountryCallingCodes_e CountryCallingCode { get; set; }
        public required string TreatedPhoneNumber { get; set; }
        public required string CleanedPhoneNumber { get; set; }
        public required bool IsValid { get; set; }
        public string Message { get; set; } = string.Empty;
    }
}
