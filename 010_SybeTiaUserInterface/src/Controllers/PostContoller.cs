using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// The Posts section. The client offers no call for it, so its view holds only the section
    /// title.
    /// </summary>
    internal class PostContoller : IMCUI_PostController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        public string SearchText { get; private set; } = string.Empty;

        private Grid _view;

        public async Task<bool> ApplyFilter(object filter)
        {
            if (filter is string searchFilter)
                SearchText = searchFilter;

            return true;
        }

        public object GetView()
        {
            if (_view != null)
                return _view;

            _view = new Grid();
            _view.Children.Add(new Label { FontWeight = FontWeights.Bold, FontSize = 24, Content = LocalesManager.CurrentLocale.SECTIONS.POSTS.TITLE });
            return _view;
        }

        public async Task<bool> OnOpen()
        {
            return true;
        }

        public void Dispose()
        {
            _view = null;
        }
    }
}
