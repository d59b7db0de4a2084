/*
 * Option selection modes: Single, Multi, SingleSuggestion, with Undefined at zero.
 */
using System;

namespace SybeTia.CCLib.Const
{
    public enum MCPropertyOptionsLogic_e
    {
        Undefined, Single, Multi, SingleSuggestion
    }
}
