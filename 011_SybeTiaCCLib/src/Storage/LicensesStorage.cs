/*
 * Stores licenses keyed by ID; an update refreshes the product name, end date, maintenance flag
 * and entity on the instance already held.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class LicensesStorage: BaseStorage<License>
    {
        public override string GetItemId(License item)=> item.ID;

        protected override void UpdateItem(License existing, License updated)
        {
            existing.ProductName = updated.ProductName;
            existing.EndDate = updated.EndDate;
            existing.IsMaintanceActive = updated.IsMaintanceActive;            
            existing.Entity = updated.Entity;
        }
    }
}
