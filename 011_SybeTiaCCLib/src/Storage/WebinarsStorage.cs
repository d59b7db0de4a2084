/*
 * Stores webinars keyed by Title and Tag joined with an underscore, unlike the hyphen used for
 * trainings and blog. URL is not part of the key, and an update also copies Status.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class WebinarsStorage: BaseStorage<Webinar>
    {
        public override string GetItemId(Webinar item) => $"{item.Title}_{item.Tag}";

        protected override void UpdateItem(Webinar existing, Webinar updated)
        {
            existing.Title = updated.Title;
            existing.Tag = updated.Tag;
            existing.URL = updated.URL;
            existing.Image = updated.Image;
            existing.ImageUrl = updated.ImageUrl;
            existing.ImageBase64 = updated.ImageBase64;
            existing.Status = updated.Status;
        }
    }
}
