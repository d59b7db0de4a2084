/*
 * Tool controller request pairing a required type with optional untyped data that stays null
 * unless set.
 */
using System;
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    public class MCUIToolControllerRequestData
    {
        public required MCUIToolControllerRequestDataType_e Type { set; get; }
        public Object? Data { set; get; }
    }
}
