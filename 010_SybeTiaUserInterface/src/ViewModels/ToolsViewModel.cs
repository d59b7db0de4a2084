/*
 * Shows the tools held in the shared TOOLS storage through a filtered WPF collection view. Each
 * stored tool is converted into a UI tool by ObjectHelper. The view keeps only tools linked to the
 * current section that also pass GeneralsBase.DoesKeywordsAllMatchSearch against the search text.
 * Changing the section, the opened document type or the search text refreshes the view so the
 * filter runs again.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SolidWorks.Interop.swconst;
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Data;
using UI = SybeTia.UserInterface.Models;

namespace SybeTia.UserInterface.ViewModels
{
    public class ToolsViewModel : MergeableViewModel<CLib.Models.Tool, UI.Tool>
    {
        private CollectionViewSource? _collectionViewSource;
        private ToolsSections_e _currentToolSection;
        private swDocumentTypes_e _currentOpenedDoc;
        private string _searchFilter = string.Empty;
        
        public ToolsViewModel() : base(StorageManager.Instance.TOOLS)
        {
            // The view source wraps UICollection from the base class, and its Filter event sends
            // each item through OnFilterItem whenever the view is built or refreshed.
            _collectionViewSource = new CollectionViewSource { Source = UICollection };
            _collectionViewSource.Filter += OnFilterItem;
        }

        public ICollectionView? FilteredView => _collectionViewSource?.View;

        public ToolsSections_e CurrentToolSection
        {
            get => _currentToolSection;
            set
            {
                if (_currentToolSection != value)
                {
                    _currentToolSection = value;
                    OnPropertyChanged(nameof(CurrentToolSection));
                    // A collection view does not re-filter on its own when a value read by the
                    // filter changes, so each setter forces a refresh.
                    RefreshFilter();
                }
            }
        }

        public swDocumentTypes_e CurrentOpenedDoc
        {
            get => _currentOpenedDoc;
            set
            {
                if (_currentOpenedDoc != value)
                {
                    _currentOpenedDoc = value;
                    OnPropertyChanged(nameof(CurrentOpenedDoc));
                    RefreshFilter();
                }
            }
        }

        public string SearchFilter
        {
            get => _searchFilter;
            set
            {
                if (_searchFilter != value)
                {
                    _searchFilter = value;
                    OnPropertyChanged(nameof(SearchFilter));
                    RefreshFilter();
                }
            }
        }

        public void RefreshFilter()
        {
            // Does nothing when the source or its view is null.
            _collectionViewSource?.View?.Refresh();
        }

        private void OnFilterItem(object sender, FilterEventArgs e)
        {
            // Items that are not UI tools are accepted, so this filter never hides them.
            if (e.Item is UI.Tool tool)
            {
                // Filter by current section
                bool matchesSectionFilter = tool.AssociatedSections.Contains(_currentToolSection);

                // Filter by search
                bool matchesSearchFilter = string.IsNullOrEmpty(_searchFilter) || 
                    GeneralsBase.DoesKeywordsAllMatchSearch(tool.GetSearchKeywords(), _searchFilter);

                // Both tests must pass: a tool matching the search text but not listed under the
                // current section stays hidden.
                e.Accepted = matchesSectionFilter && matchesSearchFilter;
            }
            else
            {
                e.Accepted = true;
            }
        }

        #region MergeableViewModel Implementation
        protected override UI.Tool? CreateUIItem(CLib.Models.Tool item)
        {
            return ObjectHelper.GetConvertedObject<UI.Tool>(item);
        }

        protected override void UpdateUIItem(UI.Tool uiItem, CLib.Models.Tool newItem)
        {
            UI.Tool? convertedObject = ObjectHelper.GetConvertedObject<UI.Tool>(newItem);
            if (convertedObject != null)
            {
                uiItem = convertedObject;
            }
        }
        #endregion
    }
}
