/*
 * Keeps an unfiltered master list and exposes a filtered view of it through the BindingSource.
 * SetSource stores the list and rebinds, and setting CustomFilter reruns ApplyFilter. ApplyFilter
 * binds either the master list itself or a new list of the items the predicate accepts, then
 * resets bindings so bound controls refresh.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace SybeTia.CCLib.Helpers {
    public class FilterableBindingSource : BindingSource {
        private IList _masterList;
        private Func<object, bool> _customFilter;

        public IList MasterList => _masterList;

        /// <summary>
        /// Sets the original collection that needs to be preserved.
        /// </summary>
        public void SetSource(IList list) {
            _masterList = list;
            DataSource = list;
            ApplyFilter();
        }

        /// <summary>
        /// The lambda function used for filtering.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Func<object, bool> CustomFilter {
            get => _customFilter;
            set {
                _customFilter = value;
                ApplyFilter();
            }
        }

        public void ApplyFilter() {
            // Until SetSource has run, assigning a filter only stores it and binds nothing.
            if (_masterList == null)
                return;

            if (_customFilter == null) {
                DataSource = _masterList;
            } else {
                // Each call filters the whole master list again into a new List<object>, so edits
                // made through the bound filtered list land in that copy, not in the master list.
                var filtered = _masterList.Cast<object>()
                                          .Where(_customFilter)
                                          .ToList();
                DataSource = filtered;
            }

            ResetBindings(false);
        }
    }
}
