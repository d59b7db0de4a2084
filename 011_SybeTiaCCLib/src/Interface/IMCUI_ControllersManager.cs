/*
 * Gathers one typed controller per section and also exposes them together as the CONTROLLERS
 * sequence. A controller can be looked up by Sections_e, and InitializeView places a section's
 * view into a content area passed untyped.
 */
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using System.Collections.Generic;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_ControllersManager
    {
        public IMCUI_ToolController ToolController { get; }
        public IMCUI_LicenseController LicenseController { get; }
        public IMCUI_SolutionController SolutionController { get; }
        public IMCUI_SupportController SupportController { get; }
        public IMCUI_BlogController BlogController { get; }
        public IMCUI_TrainingController TrainingController { get; }
        public IMCUI_WebinarController WebinarController { get; }
        public IMCUI_SettingController SettingController { get; }
        public IMCUI_HelpController HelpController { get; }
        public IMCUI_PostController PostController { get; }
        public IMCUI_SolidCAMBotController SolidCAMBotController { get; }

        /// <summary>
        /// This sequence lets callers act on every controller through the shared base contract, for
        /// example to dispose them all, since IMCUIControllerBase extends IDisposable.
        /// </summary>
        public IEnumerable<IMCUIControllerBase> CONTROLLERS { get; }


        /// <summary>
        /// Both lookups take a section; this one returns the base interface and
        /// GetSectionController returns object.
        /// </summary>
        public IMCUIControllerBase IGetSectionController(Sections_e section);
        public object GetSectionController(Sections_e section);
        public void InitializeView(Sections_e section, object contentArea);
    }
}
