using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.ViewModels;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// The licences with their maintenance signal and days left; the licence button shows the
    /// signal of the licence whose maintenance ends first.
    /// </summary>
    internal class LicenseController : IMCUI_LicenseController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private Grid _view;
        private LicensesViewModel _viewModel = new LicensesViewModel();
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
            return _view ??= SectionViews.TitledList(LocalesManager.CurrentLocale.SECTIONS.LICENSES.TITLE, _viewModel.FilteredView, new Converters.LicenseToViewConverter());
        }

        /// <summary>
        /// Called by the client after each licence update reached StorageManager.LICENSES. Without
        /// a licence the button keeps the plain licences icon.
        /// </summary>
        public void UpdateLicenseStatusIcon()
        {
            var button = UIStaticFunctions.MainInstance?.btnLicenses;
            if (button == null)
                return;

            var firstEnding = _viewModel.UICollection.OrderBy(l => l.MaintanceDaysLeft).FirstOrDefault();
            byte[] icon = firstEnding?.SatusImageBytes ?? Icons.pane_licenses_white;
            button.Content = new Image { Source = icon.ToImageBitmapimage() };
            button.ToolTip = firstEnding?.ProductName;
        }

        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(Sections_e.Licenses);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-LICENSECONTROLLER-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
            _view = null;
        }
    }
}
