/*
 * Presents licenses from shared storage as UI models, optionally with a text search. The base
 * class keeps UICollection in step with storage; this class builds its own CollectionViewSource
 * over it, and OnFilterItem is attached only when enableFiltering is true, so SearchFilter changes
 * narrow the view only then.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.Models;
using License = SybeTia.UserInterface.Models.License;
using System.ComponentModel;
using System.Windows.Data;

namespace SybeTia.UserInterface.ViewModels;

public class LicensesViewModel : MergeableViewModel<CLib.Models.License, License>
{
	private readonly CollectionViewSource _collectionViewSource;
	private readonly bool _enableFiltering;
	private string _searchFilter = string.Empty;

	/// <summary>
	/// IssuesViewModel creates an instance with filtering off, using only its UICollection to
	/// derive support products.
	/// </summary>
	public LicensesViewModel(bool enableFiltering = true) : base(StorageManager.Instance.LICENSES)
	{
		_enableFiltering = enableFiltering;
		_collectionViewSource = new CollectionViewSource { Source = UICollection };
		if(_enableFiltering)
		{
			_collectionViewSource.Filter += OnFilterItem;
		}
	}

	public ICollectionView FilteredView => _collectionViewSource.View;

	public string SearchFilter
	{
		get => _searchFilter;
		set
		{
			if(_searchFilter != value)
			{
				_searchFilter = value;
				OnPropertyChanged(nameof(SearchFilter));
				RefreshFilter();
			}
		}
	}

	public void RefreshFilter() => _collectionViewSource?.View?.Refresh();

	private void OnFilterItem(object sender, FilterEventArgs e)
	{
		if(e.Item is License thislic)
		{
			// Same matching as the blog view: keywords against the search text, and non-license
			// items pass.
			e.Accepted = GeneralsBase.DoesKeywordsAllMatchSearch(thislic.GetSearchKeywords(), _searchFilter);
		}
		else
		{
			e.Accepted = true;
		}
	}

	protected override License? CreateUIItem(CLib.Models.License item)
	{
		return ObjectHelper.GetConvertedObject<License>(item);
	}

	protected override void UpdateUIItem(License uiItem, CLib.Models.License newItem)
	{
		if(ObjectHelper.GetConvertedObject<License>(newItem) is License converted)
		{
			uiItem = converted;
		}
	}
}
