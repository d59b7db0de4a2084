/*
 * Tool controller with resize and section-change click handlers, and an async switch of one tool,
 * by ID, to a tab state.
 */
using SybeTia.CCLib.Const;
using System;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_ToolController : IMCUIStandardController
    {
        public void OnResize(object sender, EventArgs e);
        public void OnToolSectionChange_Click_Event(object sender, EventArgs e);
        /// <summary>
        /// The tab is one of Collapsed, Opened or Configurations.
        /// </summary>
        public Task ChangeToolTab(string ToolID, MCUIToolTab_e tab);
        
    }
}
