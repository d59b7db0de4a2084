/*
 * Stores notifications keyed by the string form of Id. An update copies title, category,
 * description, importance, date and the read flag, so a batch can change an item's read state in
 * place.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class NotificationsStorage: BaseStorage<Notification>
    {        
        public override string GetItemId(Notification item) => item.Id.ToString();

        protected override void UpdateItem(Notification existing, Notification updated)
        {
            existing.Title = updated.Title;
            existing.Category = updated.Category;
            existing.Description = updated.Description;
            existing.Importance = updated.Importance;
            existing.RegistryDate = updated.RegistryDate;
            existing.ItsRead = updated.ItsRead;
        }
    }
}
