/*
 * User-interface request: a required type and an optional body that defaults to null.
 */
using System;
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    public class MCUserInterfaceRequest
    {
        public required MCUserInterfaceRequestType_e Type { set; get; }
        public Object? Body { set; get; } = null;
    }
}
