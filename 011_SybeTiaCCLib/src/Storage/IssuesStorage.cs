/*
 * Stores issues keyed by the string form of Id, so two issues with an equal Id collapse into one
 * entry.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class IssuesStorage: BaseStorage<Issue>
    {        
        public override string GetItemId(Issue item) => item.Id.ToString();

        /// <summary>
        /// Copies every listed field, including dates, contact data and license, onto the kept
        /// instance; Id is not copied because a match already implies an equal key.
        /// </summary>
        protected override void UpdateItem(Issue existing, Issue updated)
        {
            existing.Title = updated.Title;
            existing.TaskOrTicketTitle = updated.TaskOrTicketTitle;
            existing.RelatedProduct = updated.RelatedProduct;
            existing.RelatedProductName = updated.RelatedProductName;
            existing.RequesterName = updated.RequesterName;
            existing.Description = updated.Description;
            existing.Status = updated.Status;
            existing.PhoneContact = updated.PhoneContact;
            existing.EmailContact = updated.EmailContact;
            existing.RegistryDate = updated.RegistryDate;
            existing.ClosedDate = updated.ClosedDate;
            existing.SupportTeamTimeExecutions = updated.SupportTeamTimeExecutions;
            existing.License = updated.License;
        }
    }
}
