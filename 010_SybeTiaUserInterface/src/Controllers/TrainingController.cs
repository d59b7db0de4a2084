using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.ViewModels;
using System.Collections;
using System.Windows.Data;

namespace SybeTia.UserInterface.Controllers
{
    internal class TrainingController : CardSectionController, IMCUI_TrainingController
    {
        private readonly TrainingsViewModel _viewModel = new TrainingsViewModel();

        public TrainingController() : base(Sections_e.Training) { }

        public override string SearchText => _viewModel.SearchFilter;

        protected override void SetSearchText(string searchFilter) => _viewModel.SearchFilter = searchFilter;

        protected override string Title => LocalesManager.CurrentLocale.SECTIONS.TRAINING.TITLE;

        protected override IEnumerable Items => _viewModel.FilteredView;

        protected override IValueConverter Converter => new Converters.TrainingToViewConverter();
    }
}
