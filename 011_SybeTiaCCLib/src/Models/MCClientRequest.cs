/*
 * Client request whose type and untyped body must both be set when the object is initialized.
 */
using SybeTia.CCLib.Const;
using System;
using System.Text.Json;
using System.Text.Json.Nodes;

namespace SybeTia.CCLib.Models
{
    public class MCClientRequest
    {
        public required MCClientRequestType_e Type { set; get; }
        public required object Body { set; get; }
    }
}
