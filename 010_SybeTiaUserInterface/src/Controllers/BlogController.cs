using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.ViewModels;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// Blog posts as cards; a card's click opens the post through GeneralEvents.
    /// </summary>
    internal class BlogController : IMCUI_BlogController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private Grid _view;
        private BlogViewModel _viewModel = new BlogViewModel();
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
            return _view ??= SectionViews.TitledList(LocalesManager.CurrentLocale.SECTIONS.BLOG.TITLE, _viewModel.FilteredView, new Converters.BlogToViewConverter(), true);
        }

        /// <summary>
        /// Asks the client for the posts once; they arrive in StorageManager.BLOG, which the view
        /// model follows.
        /// </summary>
        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(Sections_e.Blog);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-BLOGCONTROLLER-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
            _view = null;
        }
    }
}
