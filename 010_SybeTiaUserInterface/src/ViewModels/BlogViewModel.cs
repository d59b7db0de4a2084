/*
 * Presents blog entries from shared storage as UI models with a text search. The base class
 * mirrors storage into UICollection, this class wraps that collection in its own
 * CollectionViewSource, and each change to SearchFilter re-runs OnFilterItem over every item.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.Models;
using System.ComponentModel;
using System.Windows.Data;

namespace SybeTia.UserInterface.ViewModels;

public class BlogViewModel : MergeableViewModel<CLib.Models.Blog, Blog>
{
	private readonly CollectionViewSource _collectionViewSource;
	private string _searchFilter = string.Empty;

	public BlogViewModel() : base(StorageManager.Instance.BLOG)
	{
		_collectionViewSource = new CollectionViewSource { Source = UICollection };
		_collectionViewSource.Filter += OnFilterItem;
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
		if(e.Item is Blog blog)
		{
			// An item is shown only when its keywords all match the current search text, as
			// decided by DoesKeywordsAllMatchSearch; items of another type are always accepted.
			e.Accepted = GeneralsBase.DoesKeywordsAllMatchSearch(blog.GetSearchKeywords(), _searchFilter);
		}
		else
		{
			e.Accepted = true;
		}
	}

	protected override Blog? CreateUIItem(CLib.Models.Blog item)
	{
		return ObjectHelper.GetConvertedObject<Blog>(item);
	}

	protected override void UpdateUIItem(Blog uiItem, CLib.Models.Blog newItem)
	{
		if(ObjectHelper.GetConvertedObject<Blog>(newItem) is Blog converted)
		{
			uiItem = converted;
		}
	}
}
