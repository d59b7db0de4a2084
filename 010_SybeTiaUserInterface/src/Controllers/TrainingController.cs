using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.ViewModels;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// Trainings as cards; a card's click opens the training through GeneralEvents.
    /// </summary>
    internal class TrainingController : IMCUI_TrainingController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private Grid _view;
        private TrainingsViewModel _viewModel = new TrainingsViewModel();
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
            return _view ??= SectionViews.TitledList(LocalesManager.CurrentLocale.SECTIONS.TRAINING.TITLE, _viewModel.FilteredView, new Converters.TrainingToViewConverter(), true);
        }

        /// <summary>
        /// Asks the client for the trainings once; they arrive in StorageManager.TRAININGS,
        /// which the view model follows.
        /// </summary>
        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(Sections_e.Training);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-TRAININGCONTROLLER-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
            _view = null;
        }
    }
}
