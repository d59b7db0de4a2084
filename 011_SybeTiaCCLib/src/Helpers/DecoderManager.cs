/*
 * Reads and writes the decoder separator setting through RegManager under one key, and gives it as
 * both an enum value and that value's description text.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Helpers
{
    public static class DecoderManager
    {
        public static MCDecoderCharSeparators_e SeparatorCharID
        {
            get
            {
                MCDecoderCharSeparators_e value
                    = RegManager.GetPropValue<MCDecoderCharSeparators_e>(MCRegKey_e.DecoderCharSeparatorID);

                // Every read stores back the value it just got, so calling the getter also writes.
                RegManager.SetPropValue(MCRegKey_e.DecoderCharSeparatorID, value);
                return value;
            }
            set => RegManager.SetPropValue(MCRegKey_e.DecoderCharSeparatorID, value);
        }

        public static string SeparatorCharString => SeparatorCharID.GetDescription();
    }
}
