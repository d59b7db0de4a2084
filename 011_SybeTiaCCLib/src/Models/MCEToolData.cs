/*
 * Pairs a tool's execution instance with its configurations.
 */
using SybeTia.CCLib.Interface;

namespace SybeTia.CCLib.Models
{
    public class MCEToolData
    {
        public required IMCETool toolExecuteInstance { get; set; }
        public required List<MCEToolConfig> ToolConfigurations { get; set; }
    }
}
