/*
 * Stores blog entries keyed by Title and URL joined with a hyphen. An entry whose title or address
 * changes counts as new, so Set removes the old one.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class BlogStorage: BaseStorage<Blog>
    {
        public override string GetItemId(Blog item) => $"{item.Title}-{item.URL}";

        protected override void UpdateItem(Blog existing, Blog updated)
        {
            existing.Title = updated.Title;
            existing.Tag = updated.Tag;
            existing.URL = updated.URL;
            existing.Image = updated.Image;
            existing.ImageUrl = updated.ImageUrl;
            existing.ImageBase64 = updated.ImageBase64;
        }
    }
}
