/*
 * Expands a template string by replacing each angle-bracket code such as <X> with the value found
 * at that property path in an MCDInstance_Model. Get_Decoded_Value drives the flow.
 * Get_Codes_To_Decode checks the bracket counts and collects the distinct codes.
 * Decode_Model_ByCode then resolves each code through MCD_PropertyPathResolver and turns any
 * failure into an empty string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SybeTia.Decoder.Helper
{
    public static partial class MCD_ObjectHelper
    {

        private static string Decode_Model_ByCode(string CODE, MCDInstance_Model InstanceModel)
        {
            // Any exception is swallowed, so one bad code blanks only its own placeholder and the
            // rest of the template still decodes.
            try
            {
                return MCD_PropertyPathResolver.GetPropertyPathValueAsString(InstanceModel, CODE);
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }
        public static string Get_Decoded_Value(string Property_String_Value, MCDInstance_Model DecoderInstanceModel)
        {
            if (DecoderInstanceModel == null)
            {
                throw new ArgumentNullException(nameof(DecoderInstanceModel), "Decoder Model Not Loaded");
            }

            var pathes = Get_Codes_To_Decode(Property_String_Value);

            foreach (var code in pathes)
            {
                var valueToRepalce = Decode_Model_ByCode(code, DecoderInstanceModel);
                // Replace swaps every occurrence, so 'A<x>B<x>' with x resolving to 7 becomes
                // 'A7B7'. Codes are distinct, so no placeholder is looked up twice.
                Property_String_Value = Property_String_Value.Replace($"<{code}>", valueToRepalce);
            }

            return Property_String_Value;
        }
        private static List<string> Get_Codes_To_Decode(string Property_String_Value)
        {
            // Split yields one more piece than there are separators, so comparing lengths compares
            // the counts of '<' and '>'. Their order is not checked.
            int openBracketCount = Property_String_Value.Split('<').Length;
            int closeBracketCount = Property_String_Value.Split('>').Length;

            if (openBracketCount != closeBracketCount)
            {
                throw new InvalidOperationException("Invalid Code Sections (Unmatched angle brackets.)");
            }

            // Only innermost pairs match: in '<a<b>>' just 'b' is captured, and '<>' yields an
            // empty code that resolves to an empty string.
            Regex regex = new Regex("<([^<>]*)>");
            System.Text.RegularExpressions.MatchCollection matches = regex.Matches(Property_String_Value);

            var values = new List<string>();

            foreach (System.Text.RegularExpressions.Match match in matches)
            {
                string innerValue = match.Groups[1].Value;
                if (!values.Contains(innerValue))
                {
                    values.Add(innerValue);
                }
            }

            return values;
        }

    }
}
