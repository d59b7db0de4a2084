using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.ViewModels;
using System.Collections;
using System.Windows.Data;

namespace SybeTia.UserInterface.Controllers
{
    internal class BlogController : CardSectionController, IMCUI_BlogController
    {
        private readonly BlogViewModel _viewModel = new BlogViewModel();

        public BlogController() : base(Sections_e.Blog) { }

        public override string SearchText => _viewModel.SearchFilter;

        protected override void SetSearchText(string searchFilter) => _viewModel.SearchFilter = searchFilter;

        protected override string Title => LocalesManager.CurrentLocale.SECTIONS.BLOG.TITLE;

        protected override IEnumerable Items => _viewModel.FilteredView;

        protected override IValueConverter Converter => new Converters.BlogToViewConverter();
    }
}
