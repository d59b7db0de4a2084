/*
 * Base UI controller request: a required action plus optional untyped data, extended by section
 * requests.
 */
using System;
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    public class MCUIControllerRequestBase
    {
        public required UpdateRequestAction_e Action { get; set; }
        public Object? Data { get; set; }
    }
}
