/*
 * Shows the trainings from the shared TRAININGS storage through a filtered WPF collection view,
 * converting each to a UI training with ObjectHelper. The search text is the only filter, and
 * setting it refreshes the view.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Helpers;
using System.ComponentModel;
using System.Windows.Data;
using UI = SybeTia.UserInterface.Models;

namespace SybeTia.UserInterface.ViewModels
{
    public class TrainingsViewModel : MergeableViewModel<CLib.Models.Training, UI.Training>
    {
        private CollectionViewSource? _collectionViewSource;
        private string _searchFilter = string.Empty;
        
        public TrainingsViewModel() : base(StorageManager.Instance.TRAININGS)
        {
            // Wrapping UICollection lets the view follow the base collection, while OnFilterItem
            // decides per item what is visible.
            _collectionViewSource = new CollectionViewSource { Source = UICollection };
            _collectionViewSource.Filter += OnFilterItem;
        }

        public ICollectionView? FilteredView => _collectionViewSource?.View;

        public string SearchFilter
        {
            get => _searchFilter;
            set
            {
                if (_searchFilter != value)
                {
                    _searchFilter = value;
                    OnPropertyChanged(nameof(SearchFilter));
                    // The view does not re-run its filter on its own when the search text changes,
                    // so the setter refreshes it.
                    RefreshFilter();
                }
            }
        }

        public void RefreshFilter()
        {
            _collectionViewSource?.View?.Refresh();
        }

        private void OnFilterItem(object sender, FilterEventArgs e)
        {
            if (e.Item is UI.Training training)
            {
                // Unlike the tools filter, an empty search text is also passed to the keyword
                // check, so its result alone decides visibility.
                e.Accepted = GeneralsBase.DoesKeywordsAllMatchSearch(training.GetSearchKeywords(), _searchFilter);
            }
            else
            {
                // Any item that is not a UI training stays visible.
                e.Accepted = true;
            }
        }

        #region MergeableViewModel Implementation
        protected override UI.Training? CreateUIItem(CLib.Models.Training item)
        {
            return ObjectHelper.GetConvertedObject<UI.Training>(item);
        }

        protected override void UpdateUIItem(UI.Training uiItem, CLib.Models.Training newItem)
        {
            UI.Training? convertedObject = ObjectHelper.GetConvertedObject<UI.Training>(newItem);
            if (convertedObject != null)
            {
                uiItem = convertedObject;
            }
        }
        #endregion
    }
}
