// Stand-in for Zuby.ADGV's AdvancedDataGridView: a DataGridView that keeps a filter string and a sort
// string and tells when they change. A click on a column header sorts by that column, a second click
// reverses it; LoadFilterAndSort sets both. The owner applies them to its data source.
using System.Windows.Forms;

namespace Zuby.ADGV
{
    public class AdvancedDataGridView : DataGridView
    {
        public class FilterEventArgs : EventArgs
        {
            public string FilterString { get; set; }
            public bool Cancel { get; set; }
        }

        public class SortEventArgs : EventArgs
        {
            public string SortString { get; set; }
            public bool Cancel { get; set; }
        }

        public event EventHandler<FilterEventArgs> FilterStringChanged;
        public event EventHandler<SortEventArgs> SortStringChanged;

        public string FilterString { get; private set; } = string.Empty;
        public string SortString { get; private set; } = string.Empty;
        public bool FilterAndSortEnabled { get; set; } = true;
        public bool FilterStringChangedInvokeBeforeDatasourceUpdate { get; set; } = true;
        public bool SortStringChangedInvokeBeforeDatasourceUpdate { get; set; } = true;
        public int MaxFilterButtonImageHeight { get; set; } = 16;

        /// <summary>Sets the filter, e.g. "([Name] LIKE '%oak%')", and the sort, e.g. "[Name] ASC".</summary>
        public void LoadFilterAndSort(string filter, string sorting)
        {
            if (filter != FilterString)
            {
                FilterString = filter ?? string.Empty;
                FilterStringChanged?.Invoke(this, new FilterEventArgs { FilterString = FilterString });
            }
            if (sorting != SortString)
            {
                SortString = sorting ?? string.Empty;
                SortStringChanged?.Invoke(this, new SortEventArgs { SortString = SortString });
            }
        }

        public void CleanFilterAndSort() => LoadFilterAndSort(string.Empty, string.Empty);

        protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnColumnHeaderMouseClick(e);
            if (!FilterAndSortEnabled || e.ColumnIndex < 0) return;
            var column = Columns[e.ColumnIndex].DataPropertyName;
            if (string.IsNullOrEmpty(column)) column = Columns[e.ColumnIndex].Name;
            var ascending = $"[{column}] ASC";
            LoadFilterAndSort(FilterString, SortString == ascending ? $"[{column}] DESC" : ascending);
        }
    }
}
