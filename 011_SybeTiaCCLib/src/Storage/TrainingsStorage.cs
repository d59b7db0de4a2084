/*
 * Stores trainings keyed by Title and URL joined with a hyphen: title T and address U give the key
 * T-U, and changing either one produces a new entry.
 */
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class TrainingsStorage: BaseStorage<Training>
    {
        public override string GetItemId(Training item) => $"{item.Title}-{item.URL}";

        protected override void UpdateItem(Training existing, Training updated)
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
