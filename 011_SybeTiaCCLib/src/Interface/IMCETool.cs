/*
 * Contract for one tool. It holds its Tool data, loads against a SldWorks instance, and supplies
 * locale, main, console and config views as untyped objects. It also gives a default config,
 * accepts a current config and executes.
 */
using SybeTia.CCLib.Models;
using SybeTia.CLib.Models;
using SolidWorks.Interop.sldworks;
using System.Collections.Generic;

namespace SybeTia.CCLib.Interface
{
    public interface IMCETool
    {
        public Tool ToolData { get; set; }
        public object GetLocale();
        public void Load(SldWorks SwApp);
        public object GetConsoleView();
        public MCEToolConfig GetDefaultConfig();
        public void Execute();
        public object GetMainView();
        public void SetCurrentConfig(MCEToolConfig config);
        public object GetConfigView(List<MCEToolConfig> configs);
    }
}
