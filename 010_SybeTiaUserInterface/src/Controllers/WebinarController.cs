using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.ViewModels;
using System.Collections;
using System.Windows.Data;

namespace SybeTia.UserInterface.Controllers
{
    internal class WebinarController : CardSectionController, IMCUI_WebinarController
    {
        private readonly WebinarsViewModel _viewModel = new WebinarsViewModel();

        public WebinarController() : base(Sections_e.Webinars) { }

        public override string SearchText => _viewModel.SearchFilter;

        protected override void SetSearchText(string searchFilter) => _viewModel.SearchFilter = searchFilter;

        protected override string Title => LocalesManager.CurrentLocale.SECTIONS.WEBINARS.TITLE;

        protected override IEnumerable Items => _viewModel.FilteredView;

        protected override IValueConverter Converter => new Converters.WebinarToViewConverter();
    }
}
