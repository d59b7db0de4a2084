/*
 * Maps solutions from the shared SOLUTIONS storage into UI solution models, converting each one
 * with ObjectHelper, and filters them by a case-insensitive substring search on their keywords
 * text.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Helpers;
using System;
using System.Linq;

namespace SybeTia.UserInterface.ViewModels
{
    public class SolutionsViewModel : MergeableViewModel<CLib.Models.Solution, Models.Solution>
    {
        public SolutionsViewModel() : base(StorageManager.Instance.SOLUTIONS)
        {

        }

        protected override bool Filter(Models.Solution item)
        {
            // A null or empty filter accepts every item, so the whole list shows until text is
            // entered.
            if (string.IsNullOrEmpty(SearchFilter))
            {
                return true;
            }
            
            // Ordinal ignore-case substring test: a filter of "WELD" accepts keywords text
            // containing "weld".
            return item.GetSearchKeywords().Contains(SearchFilter, StringComparison.OrdinalIgnoreCase);
        }

        protected override Models.Solution? CreateUIItem(CLib.Models.Solution item)
        {
            return ObjectHelper.GetConvertedObject<Models.Solution>(item);
        }

        protected override void UpdateUIItem(Models.Solution uiItem, CLib.Models.Solution newItem)
        {
            Models.Solution? convertedObject = ObjectHelper.GetConvertedObject<Models.Solution>(newItem);
            if (convertedObject != null)
            {
                uiItem = convertedObject;
            }
        }
    }
}
