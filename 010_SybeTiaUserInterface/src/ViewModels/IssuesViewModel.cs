/*
 * Drives the issues list: issues mirrored from storage are filtered by search text and status,
 * sorted by status or registry date, then cut into pages copied into CurrentPageIssues. Filter,
 * sort, page-size and collection changes all go through RefreshFilter or ApplySorting, which reset
 * to page 1 and call UpdatePagination to rebuild the page. It also derives product lists, support
 * products from a private LicensesViewModel and not-listed products from storage, rebuilding each
 * when its source changes.
 */
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.Models;
using License = SybeTia.UserInterface.Models.License;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows.Data;

namespace SybeTia.UserInterface.ViewModels;

public class IssuesViewModel : MergeableViewModel<CLib.Models.Issue, Issue>
{
	private readonly CollectionViewSource _collectionViewSource;
	private readonly LicensesViewModel _licensesViewModel;
	private ObservableCollection<SupportProduct> _supportProducts;
	private ObservableCollection<NotListedProduct> _notlistedProducts;
	private NotListedProduct _defaultNotListedProduct;
	private IssueStatus_e? _statusFilter;
    private string _searchFilter = string.Empty;
	private string _sortBy = "Date";
	private bool _sortDescending = true;

	private int _currentPage = 1;
	private int _pageSize = 10;

	/// <summary>
	/// Holds only the current page's issues, while FilteredView holds every filtered issue;
	/// UpdatePagination clears and refills it.
	/// </summary>
	public ObservableCollection<Issue> CurrentPageIssues { get; } = [];

	public IssuesViewModel() : base(StorageManager.Instance.ISSUES)
	{
		_collectionViewSource = new CollectionViewSource { Source = UICollection };
		_collectionViewSource.Filter += OnFilterItem;

		// Sorting starts with the defaults, registry date descending, and the view keeps it until
		// SortBy or SortDescending change.
		ApplySorting();
		// Subscribed after the base constructor has already merged existing storage, so only later
		// changes trigger a refresh and a jump back to page 1.
		UICollection.CollectionChanged += (s, e) => RefreshFilter();

		// Filtering off: only the license list is needed, as the source for SupportProducts.
		_licensesViewModel = new LicensesViewModel(false);

		_licensesViewModel.UICollection.CollectionChanged += (s, e) =>
		{
			OnPropertyChanged(nameof(IsUpdatingSupportProducts));
			// The flag is true only while the list is rebuilt; a new collection replaces the old
			// one, so bindings are told through SupportProducts.
			IsUpdatingSupportProducts = true;
			_supportProducts = CalculateSupportProducts();
			OnPropertyChanged(nameof(SupportProducts));
			IsUpdatingSupportProducts = false;
			OnPropertyChanged(nameof(IsUpdatingSupportProducts));
		};

		StorageManager.Instance.NOTLISTEDPRODUCTS.Content.CollectionChanged += (s, e) =>
		{
			OnPropertyChanged(nameof(IsUpdatingNotListedProducts));
			IsUpdatingNotListedProducts = true;
			_notlistedProducts = CalculateNotLitedProducts();
			OnPropertyChanged(nameof(NotListedProducts));
			// The default is the SOLIDWORKS entry, or null when storage holds none.
			_defaultNotListedProduct = _notlistedProducts.FirstOrDefault(np => np.Product == Products_e.SOLIDWORKS);
			OnPropertyChanged(nameof(DefaultNotListedProduct));
			IsUpdatingNotListedProducts = false;
			OnPropertyChanged(nameof(IsUpdatingNotListedProducts));
		};

		_notlistedProducts = CalculateNotLitedProducts();
		_supportProducts = CalculateSupportProducts();
		_defaultNotListedProduct = _notlistedProducts.FirstOrDefault(np => np.Product == Products_e.SOLIDWORKS);
	}

	public bool IsUpdatingSupportProducts { get; private set; }
	public bool IsUpdatingNotListedProducts { get; private set; }

	#region properties

	public ICollectionView FilteredView => _collectionViewSource.View;
	public ObservableCollection<License> ActiveLicenses => _licensesViewModel.UICollection;
	public ObservableCollection<SupportProduct> SupportProducts => _supportProducts;
	public ObservableCollection<NotListedProduct> NotListedProducts => _notlistedProducts;
	public NotListedProduct DefaultNotListedProduct => _defaultNotListedProduct;

	#endregion

	#region manage properties

	private ObservableCollection<NotListedProduct> CalculateNotLitedProducts()
	{
		var notlistedProducts = new ObservableCollection<NotListedProduct>();
		foreach (var item in StorageManager.Instance.NOTLISTEDPRODUCTS.Content)
		{
			var uiItem = ObjectHelper.GetConvertedObject<NotListedProduct>(item);
			if(uiItem is not null)
			{
				notlistedProducts.Add(uiItem);
			}
		}
		return notlistedProducts;
	}

	private ObservableCollection<SupportProduct> CalculateSupportProducts()
	{
		var result = new ObservableCollection<SupportProduct>();
		// Each product appears once, e.g. two active licenses for one product yield one entry; a
		// product is marked only after a successful conversion, so a later license can still
		// supply it.
		var addedProducts = new HashSet<Products_e>();

		foreach (var license in ActiveLicenses.Where(l => l.IsMaintanceActive))
		{
			if (!addedProducts.Contains(license.Product))
			{
				var supportProduct = ObjectHelper.GetConvertedObject<SupportProduct>(license);
				if (supportProduct is not null)
				{
					result.Add(supportProduct);
					addedProducts.Add(license.Product);
				}
			}
		}

		// SOLIDWORKS is always offered, as a bare entry when no active license covers it.
		if (!addedProducts.Contains(Products_e.SOLIDWORKS))
		{
			result.Add(new SupportProduct { Product = Products_e.SOLIDWORKS });
		}

		return new ObservableCollection<SupportProduct>(result.OrderByDescending(s => s.Product));
	}
	#endregion

	#region filtering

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

	public void RefreshFilter()
	{
		if (_collectionViewSource?.View is null) return;
		_collectionViewSource.View.Refresh();
		// A new filter can shrink the result, so paging restarts at the first page before the page
		// is rebuilt.
		CurrentPage = 1;
		UpdatePagination();
	}
	#endregion

	#region sorting

	private void ApplySorting()
	{
		var view = _collectionViewSource?.View;
		if (view is null) return;

		using (view.DeferRefresh())
		{
			view.SortDescriptions.Clear();
			// Any SortBy other than "Status", including the default "Date", sorts by RegistryDate.
			string item1 = SortBy == "Status" ? "Status" : "RegistryDate";
			view.SortDescriptions.Add(new SortDescription(item1, SortDescending
				? ListSortDirection.Descending
				: ListSortDirection.Ascending));
		}

		CurrentPage = 1;
		UpdatePagination();
	}
	#endregion

	#region pagination

	private void UpdatePagination()
	{
		if (_collectionViewSource?.View is null) return;

		int total = TotalItems;
		// Page count is never below 1: 23 issues at 10 per page give ceil(2.3) = 3 pages, and 0
		// issues still give 1.
		int totalPages = Math.Max(1, (int)Math.Ceiling((double)total / PageSize));
		// Keeps the page in range when filtering shrank the result, e.g. page 5 becomes 3 above.
		int currentPage = Math.Clamp(CurrentPage, 1, totalPages);
		
		if(CurrentPage != currentPage)
		{
			CurrentPage = currentPage;
		}

		// Page 3 of 23 issues skips (3-1)*10 = 20 and takes the remaining 3; the cast requires the
		// view to hold only Issue items.
		var items = FilteredView
			.Cast<Issue>()
			.Skip((CurrentPage - 1) * PageSize)
			.Take(PageSize)
			.ToList();

		CurrentPageIssues.Clear();
		foreach (var issue in items)
			CurrentPageIssues.Add(issue);

		OnPropertyChanged(nameof(TotalItems));
		OnPropertyChanged(nameof(TotalPages));
		OnPropertyChanged(nameof(HasPreviousPage));
		OnPropertyChanged(nameof(HasNextPage));
		OnPropertyChanged(nameof(PaginationText));
	}
	#endregion

	private void OnFilterItem(object sender, FilterEventArgs e)
	{
		var thisobjext = e.Item as Issue;
		if(thisobjext is null)
		{
			e.Accepted = true;
			return;
		}
		// Accepted only when the keywords match the search text and, if StatusFilter is set, the
		// status equals it; a null StatusFilter lets any status through.
		e.Accepted = GeneralsBase.DoesKeywordsAllMatchSearch(thisobjext.GetSearchKeywords(), _searchFilter)
			&& (_statusFilter is null || thisobjext.Status == _statusFilter.Value);
	}

	public IssueStatus_e? StatusFilter
	{
		get => _statusFilter;
		set
		{
			if (_statusFilter != value)
			{
				_statusFilter = value;
				OnPropertyChanged(nameof(StatusFilter));
				RefreshFilter();
			}
		}
	}

	public string SortBy
	{
		get => _sortBy;
		set
		{
			if (_sortBy != value)
			{
				_sortBy = value;
				OnPropertyChanged(nameof(SortBy));
				ApplySorting();
			}
		}
	}

	public bool SortDescending
	{
		get => _sortDescending;
		set
		{
			if (_sortDescending != value)
			{
				_sortDescending = value;
				OnPropertyChanged(nameof(SortDescending));
				ApplySorting();
			}
		}
	}

	public int CurrentPage
	{
		get => _currentPage;
		// Private: pages change only through GoToPage, NextPage, PreviousPage or the resets, and
		// each path also runs UpdatePagination to refill CurrentPageIssues.
		private set
		{
			if (_currentPage != value)
			{
				_currentPage = value;
				OnPropertyChanged(nameof(CurrentPage));
				OnPropertyChanged(nameof(TotalPages));
				OnPropertyChanged(nameof(HasPreviousPage));
				OnPropertyChanged(nameof(HasNextPage));
			}
		}
	}

	public int PageSize
	{
		get => _pageSize;
		set
		{
			// Values below 1 are ignored, which keeps the page-count division valid.
			if (value < 1 || _pageSize == value) return;
			_pageSize = value;
			OnPropertyChanged(nameof(PageSize));
			CurrentPage = 1;
			UpdatePagination();
		}
	}

	public void GoToPage(int page)
	{
		// Clamped to 1..TotalPages, so GoToPage(99) with 3 pages lands on 3; the page is rebuilt
		// even when unchanged.
		var current = Math.Clamp(page, 1, TotalPages);
		if (CurrentPage != current)
			CurrentPage = current;
		UpdatePagination();
	}

	public void NextPage()
	{
		if (HasNextPage)
			GoToPage(CurrentPage + 1);
	}

	public void PreviousPage()
	{
		if (HasPreviousPage)
			GoToPage(CurrentPage - 1);
	}

	public int TotalItems => FilteredView?.Cast<object>().Count() ?? 0;
	public int TotalPages => Math.Max(1, (int)Math.Ceiling((double)TotalItems / PageSize));
	public bool HasPreviousPage => CurrentPage > 1;
	public bool HasNextPage => CurrentPage < TotalPages;
	public string PaginationText => LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST.PAGINATION_TEXT, new() 
	{ 
		{"CurrentPage", CurrentPage.ToString() }, 
		{"TotalPages", TotalPages.ToString() },
		{"TotalItems", TotalItems.ToString() } 
	});

	protected override Issue? CreateUIItem(CLib.Models.Issue item)
	{
		return ObjectHelper.GetConvertedObject<Issue>(item);
	}

	protected override void UpdateUIItem(Issue uiItem, CLib.Models.Issue newItem)
	{
		if (ObjectHelper.GetConvertedObject<Issue>(newItem) is Issue converted)
		{
			uiItem = converted;
		}
	}
}
