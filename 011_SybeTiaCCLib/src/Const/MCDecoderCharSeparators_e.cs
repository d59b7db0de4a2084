/*
 * Separator choices; each member's Description attribute holds its literal character, and member
 * values run 0 to 8 in declared order.
 */
using System.ComponentModel;

namespace SybeTia.CCLib.Const
{
    public enum MCDecoderCharSeparators_e
    {
        [Description(":")] Colon,
        [Description("|")] Pipe,
        [Description("\\")] Backslash,
        [Description("/")] ForwardSlash,
        [Description("~")] Tilde,
        [Description("*")] Asterisk,
        [Description("-")] Hyphen,
        [Description("+")] Plus,
        [Description("»")] DoubleAngleQuote
    }
}
