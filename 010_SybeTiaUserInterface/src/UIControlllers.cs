/*
 * Maps each Sections_e value to one of eleven controllers created once with the manager, and
 * exposes them through interface properties and the CONTROLLERS sequence. InitializeView fills a
 * tab on the UI dispatcher. It either registers a web controller with SharedWebView2Manager and
 * reuses the shared tab view, or asks a standard controller for a new view. Load failures are
 * shown in the tab and sent to the client logger. Dispose disposes each controller that implements
 * IDisposable, once.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Controllers;
using System;
using System.Collections.Generic;
using System.Windows.Controls;
using SybeTia.UserInterface.Helpers;

namespace SybeTia.UserInterface
{
    public class UIControlllers : IMCUI_ControllersManager, IDisposable
    {
        /// <summary>
        /// Set at the end of Dispose so that repeated calls return without touching the controllers
        /// again.
        /// </summary>
        private bool _disposed = false;

        public IMCUI_ToolController ToolController => _toolControlller;
        public IMCUI_LicenseController LicenseController => _licenseController;
        public IMCUI_SolutionController SolutionController => _solutionController;
        public IMCUI_SupportController SupportController => _supportController;
        public IMCUI_BlogController BlogController => _blogController;
        public IMCUI_TrainingController TrainingController => _trainingController;
        public IMCUI_WebinarController WebinarController => _webinarController;
        public IMCUI_SettingController SettingController => _settingController;
        public IMCUI_HelpController HelpController => _helpController;
        public IMCUI_PostController PostController => _postController;
        public IMCUI_SolidCAMBotController SolidCAMBotController => _solidCAMBotController;

        /// <summary>
        /// Each controller is built by its initializer when the manager is constructed, and the
        /// public properties above return these same instances, so every caller shares one
        /// controller per section.
        /// </summary>
        private ToolController _toolControlller { get; init; } = new ToolController();
        private LicenseController _licenseController { get; init; } = new LicenseController();
        private SolutionController _solutionController { get; init; } = new SolutionController();
        private SupportController _supportController { get; init; } = new SupportController();
        private BlogController _blogController { get; init; } = new BlogController();
        private TrainingController _trainingController { get; init; } = new TrainingController();
        private WebinarController _webinarController { get; init; } = new WebinarController();
        private SettingController _settingController { get; init; } = new SettingController();
        private HelpController _helpController { get; init; } = new HelpController();
        private PostContoller _postController { get; init; } = new PostContoller();
        private SolidCAMBotController _solidCAMBotController { get; init; } = new SolidCAMBotController();

        /// <summary>
        /// Because the property is expression-bodied, each read builds a new sequence over the same
        /// eleven instances; Dispose reaches the controllers only through this list.
        /// </summary>
        public IEnumerable<IMCUIControllerBase> CONTROLLERS => [
                _toolControlller,
                _licenseController,
                _solutionController,
                _supportController,
                _blogController,
                _trainingController,
                _webinarController,
                _settingController,
                _helpController,
                _postController,
                _solidCAMBotController,
            ];

        /// <summary>
        /// Returns null both for sections that GetSectionController does not map and for a
        /// controller that does not implement IMCUIControllerBase, because of the as cast.
        /// </summary>
        public IMCUIControllerBase IGetSectionController(Sections_e section)
        {
            return GetSectionController(section) as IMCUIControllerBase;
        }

        /// <summary>
        /// Blog goes to the blog controller, while Posts goes to the post controller. Any
        /// other value returns null, and InitializeView then leaves the tab untouched.
        /// </summary>
        public object GetSectionController(Sections_e section)
        {
            switch (section)
            {
                case Sections_e.Training:
                    return _trainingController;
                case Sections_e.Solutions:
                    return _solutionController;
                case Sections_e.Blog:
                    return _blogController;
                case Sections_e.Webinars:
                    return _webinarController;
                case Sections_e.Support:
                    return _supportController;
                case Sections_e.Licenses:
                    return _licenseController;
                case Sections_e.Tools:
                    return _toolControlller;
                case Sections_e.Help:
                    return _helpController;
                case Sections_e.Settings:
                    return _settingController;
                case Sections_e.Posts:
                    return _postController;
                case Sections_e.SolidCAMChatBot:
                    return _solidCAMBotController;
                default:
                    return null;
            }
        }

        public void InitializeView(Sections_e section, object contentArea)
        {
            // The cast runs before the dispatcher call and outside the try block, so a contentArea
            // that is not a TabItem throws to the caller instead of showing a message in the tab.
            var tabArea = (TabItem)contentArea;
            // Invoke runs the work on the UI thread and waits for it. When APPINSTANCE is null,
            // the null-conditional skips the whole update and leaves the tab as it was.
            MCContext.APPINSTANCE?.USERINTERFACE.Dispatcher.Invoke(() =>
            {
                try
                {
                    var controller = GetSectionController(section);
                    if (controller is IMCUIWebController webController)
                    {
                        SharedWebView2Manager.RegisterWebController(section, webController);

                        // Only an empty tab receives the shared view; existing content, including
                        // an earlier error message, is kept even though registration above happens
                        // on every call.
                        if (tabArea.Content == null)
                        {
                            var tabView = SharedWebView2Manager.GetTabView();
                            tabArea.Content = tabView;
                        }
                    }
                    else if (controller is IMCUIStandardController standardController)
                    {
                        tabArea.Content = null; //important to clear old native content params
                        // Unlike the web path, a standard controller builds its view again on each
                        // call.
                        var tabContent = standardController.GetView();
                        tabArea.Content = tabContent;
                    }
                }
                catch (Exception APIex)
                {
                    // The section name goes into both the log source and the text shown in the
                    // tab, so the failing section can be found from either.
                    string section_name = Enum.GetName(section);
                    var log = SybeTia.CLib.Models.Log.FromContent($"Error while loading tab area: {APIex}", "UIController, section: " + section_name, CLib.Const.LogCategory_e.Error);
                    tabArea.Content = "Unable to load the controller. Please contact the system administrator at support@vendor.example \n" +
                    $"                    Section: ({section_name})";
                    MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(log);
                }
            });
        }

        public void Dispose()
        {
            if (_disposed)
                return;

            try
            {
                // An exception from any controller's Dispose leaves the loop, so the controllers
                // after it are not disposed; the empty catch discards the exception and the flag
                // is still set below.
                foreach (var controller in CONTROLLERS)
                {
                    if (controller is IDisposable disposable)
                    {
                        disposable.Dispose();
                    }
                }
            }
            catch (Exception)
            {
            }

            _disposed = true;
        }
    }
}
