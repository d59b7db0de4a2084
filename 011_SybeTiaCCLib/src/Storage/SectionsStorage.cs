/*
 * Stores sections keyed by the string form of Id; an update replaces only RequiredLicenses.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class SectionsStorage: BaseStorage<Section>
    {
        public override string GetItemId(Section item)=> item.Id.ToString();

        protected override void UpdateItem(Section existing, Section updated)
        {
            existing.RequiredLicenses = updated.RequiredLicenses;            
        }
    }
}
