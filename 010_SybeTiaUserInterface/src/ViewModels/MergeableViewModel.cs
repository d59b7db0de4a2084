/*
 * Base for view models that mirror one storage collection as UI models: each storage item is
 * converted by the subclass's CreateUIItem and kept both in UICollection and in UIMap under its
 * storage id, so removals and replacements can find the matching UI item. Storage change events
 * raised off the UI thread are replayed on the UI dispatcher, and a reset rebuilds everything.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Storage;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows.Data;

namespace SybeTia.UserInterface.ViewModels;

public abstract class MergeableViewModel<TClib, TUi> : INotifyPropertyChanged where TClib : class where TUi : class
{
	protected BaseStorage<TClib> BaseStorage { get; }
	protected ObservableCollection<TClib> SharedCollection => BaseStorage.Content;
	public ObservableCollection<TUi> UICollection { get; } = [];
	protected Dictionary<string, TUi> UIMap { get; } = [];

	private string _searchFilter = string.Empty;
	public ICollectionView FilteredView { get; }

	public string SearchFilter
	{
		get => _searchFilter;
		set
		{
			if(_searchFilter != value)
			{
				_searchFilter = value;
				OnPropertyChanged(nameof(SearchFilter));
				// Refreshes on the UI dispatcher; when no dispatcher is reachable, nothing
				// refreshes.
				MCContext.APPINSTANCE?.USERINTERFACE?.Dispatcher?.Invoke(() => FilteredView.Refresh());
			}
		}
	}

	protected MergeableViewModel(BaseStorage<TClib> baseStorage)
	{
		BaseStorage = baseStorage;
		SharedCollection.CollectionChanged += OnSharedCollectionChanged;

		FilteredView = CollectionViewSource.GetDefaultView(UICollection);
		// Filter defaults to accepting all items; subclasses override it to narrow this default
		// view.
		FilteredView.Filter = item => Filter(item as TUi);

		// CreateUIItem runs here, inside the base constructor and before any derived constructor
		// body, so overrides must not rely on derived instance fields.
		MergeAll();
	}

	private void OnSharedCollectionChanged(object? sender, NotifyCollectionChangedEventArgs e)
	{
		var dispatcher = MCContext.APPINSTANCE.USERINTERFACE.Dispatcher;

		// Dispatcher.Invoke is synchronous, so a background writer waits until the UI collection
		// has been updated.
		if(dispatcher is not null && dispatcher.CheckAccess() == false)
		{
			var d = dispatcher;
			d.Invoke(() => HandleCollectionChanged(e));
			return;
		}

		HandleCollectionChanged(e);
	}

	private void HandleCollectionChanged(NotifyCollectionChangedEventArgs e)
	{
		switch (e.Action)
		{
			case NotifyCollectionChangedAction.Add:
				foreach (TClib newItem in e.NewItems!)
				{
					var uiItem = CreateUIItem(newItem);
					if (uiItem is not null)
					{
						string key = GetKey(newItem);
						UIMap[key] = uiItem;
						UICollection.Add(uiItem);
					}
				}
				break;

			case NotifyCollectionChangedAction.Remove:
				foreach (TClib oldItem in e.OldItems!)
				{
					string key = GetKey(oldItem);
					if (UIMap.TryGetValue(key, out var uiItem))
					{
						UICollection.Remove(uiItem);
						UIMap.Remove(key);
					}
				}
				break;

			case NotifyCollectionChangedAction.Replace:
				for (int i = 0; i < e.NewItems!.Count; i++)
				{
					var newItem = (TClib)e.NewItems[i]!;
					string key = GetKey(newItem);
					// Only items already mapped are replaced; an item whose earlier conversion
					// returned null stays absent, and a failed reconversion keeps the old UI item.
					if (UIMap.TryGetValue(key, out var oldUiItem))
					{
						var newUiItem = CreateUIItem(newItem);
						if (newUiItem is not null)
						{
							int idx = UICollection.IndexOf(oldUiItem);
							if (idx >= 0)
								UICollection[idx] = newUiItem;
							else
								UICollection.Add(newUiItem);

							UIMap[key] = newUiItem;
						}
					}
				}
				break;

			// Reset carries no item lists, so the whole mirror is rebuilt from storage.
			case NotifyCollectionChangedAction.Reset:
				UICollection.Clear();
				UIMap.Clear();
				MergeAll();
				break;
		}
	}

	private void MergeAll()
	{
		foreach (var item in SharedCollection)
		{
			var uiItem = CreateUIItem(item);
			if (uiItem is not null)
			{
				string key = GetKey(item);
				UIMap[key] = uiItem;
				UICollection.Add(uiItem);
			}
		}
	}

	protected string GetKey(TClib item) => BaseStorage.GetItemId(item);
	protected virtual bool Filter(TUi item) => true;

	protected abstract TUi? CreateUIItem(TClib item);
	protected abstract void UpdateUIItem(TUi uiItem, TClib newItem);

	public event PropertyChangedEventHandler? PropertyChanged;

	protected void OnPropertyChanged(string propertyName)
	{
		PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
	}
}
