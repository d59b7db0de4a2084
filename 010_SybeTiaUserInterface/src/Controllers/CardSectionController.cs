using SybeTia.CCLib;
using SybeTia.CLib.Const;
using System.Collections;
using System.Windows.Controls;
using System.Windows.Data;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// A section of cards (blog, trainings, webinars); a card's click opens its item through
    /// GeneralEvents.
    /// </summary>
    internal abstract class CardSectionController
    {
        private readonly Sections_e _section;
        private Grid _view;
        private bool _isLoaded = false;

        protected CardSectionController(Sections_e section) { _section = section; }

        public Guid Identifier { get; set; } = Guid.NewGuid();

        public abstract string SearchText { get; }

        protected abstract void SetSearchText(string searchFilter);

        protected abstract string Title { get; }

        protected abstract IEnumerable Items { get; }

        protected abstract IValueConverter Converter { get; }

        public async Task<bool> ApplyFilter(object filter)
        {
            if (filter is string searchFilter)
                SetSearchText(searchFilter);

            return true;
        }

        public object GetView()
        {
            return _view ??= SectionViews.TitledList(Title, Items, Converter, true);
        }

        /// <summary>
        /// Asks the client for the section's items once; they arrive in StorageManager, which the
        /// view model follows.
        /// </summary>
        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(_section);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = $"MCUI-{GetType().Name.ToUpperInvariant()}-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
            _view = null;
        }
    }
}
