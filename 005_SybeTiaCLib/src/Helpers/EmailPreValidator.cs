using System.Text.RegularExpressions;

namespace SybeTia.CLib.Helpers
{
    /// <summary>
    /// A quick shape check only, not a full address check.
    /// </summary>
    public static class EmailPreValidator
    {

        public static bool IsValidEmail(string email)
        {
            // at least one character before the @, then at least two characters, a dot, and at least two more characters
            string emailPattern = @"^[^@\s]+@[^@\s]{2,}\.[^@\s]{2,}$";

            return Regex.IsMatch(email, emailPattern);
        }

    }
}
