/*
 * Names a tool by ID, the execution kind and an optional untyped payload.
 */
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{

    public class MCExecutionRequest
    {
        public required string ToolID { get; set; }
        public required ExecutionRequestType_e Type { get; set; }
        public object? Data { get; set; }
    }
}
