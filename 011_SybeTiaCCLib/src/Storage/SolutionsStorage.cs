/*
 * Stores solutions keyed by ID; an update replaces title, description, URL and the Childs
 * reference instead of merging the child lists.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class SolutionsStorage: BaseStorage<Solution>
    {        
        public override string GetItemId(Solution item) => item.ID;

        protected override void UpdateItem(Solution existing, Solution updated)
        {
            existing.Title = updated.Title;
            existing.Description = updated.Description;
            existing.URL = updated.URL;
            existing.Childs = updated.Childs;
        }
    }
}
