using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.ViewModels;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// Webinars as cards; a card's click opens the webinar through GeneralEvents.
    /// </summary>
    internal class WebinarController : IMCUI_WebinarController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private Grid _view;
        private WebinarsViewModel _viewModel = new WebinarsViewModel();
        private bool _isLoaded = false;

        public string SearchText { get => _viewModel.SearchFilter; }

        public async Task<bool> ApplyFilter(object filter)
        {
            if (filter is string searchFilter)
                _viewModel.SearchFilter = searchFilter;

            return true;
        }

        public object GetView()
        {
            return _view ??= SectionViews.TitledList(LocalesManager.CurrentLocale.SECTIONS.WEBINARS.TITLE, _viewModel.FilteredView, new Converters.WebinarToViewConverter(), true);
        }

        /// <summary>
        /// Asks the client for the webinars once; they arrive in StorageManager.WEBINARS,
        /// which the view model follows.
        /// </summary>
        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(Sections_e.Webinars);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-WEBINARCONTROLLER-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
            _view = null;
        }
    }
}
