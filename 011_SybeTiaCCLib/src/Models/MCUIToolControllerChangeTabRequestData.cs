/*
 * Tab-change payload naming a tool by its string ID and the tab to switch to.
 */
using System;
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    public class MCUIToolControllerChangeTabRequestData
    {
        public required String ToolID { get; set; }
        public required MCUIToolTab_e Tab { get; set; }
    }
}
