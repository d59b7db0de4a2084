/*
 * Lists webinars from the shared WEBINARS storage in a filtered WPF collection view, each
 * converted into a UI webinar by ObjectHelper, with the search text as its single filter.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Helpers;
using System.ComponentModel;
using System.Windows.Data;
using UI = SybeTia.UserInterface.Models;

namespace SybeTia.UserInterface.ViewModels
{
    public class WebinarsViewModel : MergeableViewModel<CLib.Models.Webinar, UI.Webinar>
    {
        private CollectionViewSource? _collectionViewSource;
        private string _searchFilter = string.Empty;
        
        public WebinarsViewModel() : base(StorageManager.Instance.WEBINARS)
        {
            // The source is the base class UICollection; hooking Filter here makes every refresh
            // evaluate OnFilterItem for each item.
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
                    // Refreshing is needed because a collection view keeps its last filter result
                    // until told to re-evaluate.
                    RefreshFilter();
                }
            }
        }

        public void RefreshFilter()
        {
            // The null-conditional calls make this a no-op if the source or view is absent.
            _collectionViewSource?.View?.Refresh();
        }

        private void OnFilterItem(object sender, FilterEventArgs e)
        {
            if (e.Item is UI.Webinar webinar)
            {
                // Visibility depends only on GeneralsBase.DoesKeywordsAllMatchSearch over the
                // webinar's keywords, even when the search text is empty.
                e.Accepted = GeneralsBase.DoesKeywordsAllMatchSearch(webinar.GetSearchKeywords(), _searchFilter);
            }
            else
            {
                // Items of another type are let through unchanged.
                e.Accepted = true;
            }
        }

        #region MergeableViewModel Implementation
        protected override UI.Webinar? CreateUIItem(CLib.Models.Webinar item)
        {
            return ObjectHelper.GetConvertedObject<UI.Webinar>(item);
        }

        protected override void UpdateUIItem(UI.Webinar uiItem, CLib.Models.Webinar newItem)
        {
            UI.Webinar? convertedObject = ObjectHelper.GetConvertedObject<UI.Webinar>(newItem);
            if (convertedObject != null)
            {
                uiItem = convertedObject;
            }
        }
        #endregion
    }
}
