/*
 * Request sent to a bridge: a required type plus an optional body that is null by default.
 */
using System;
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    public class MCBridgeRequest
    {
        public required MCBridgeRequestType_e Type { set; get; }
        public Object? Body { set; get; } = null;
    }
}
