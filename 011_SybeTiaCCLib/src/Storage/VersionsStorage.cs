/*
 * Stores versions keyed by the text form of Version; an update copies only Type onto the kept
 * instance.
 */
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class VersionsStorage : BaseStorage<SybeTia.CCLib.Models.MCVersion>
    {
        public override string GetItemId(SybeTia.CCLib.Models.MCVersion item)=> item.Version.ToString();

        protected override void UpdateItem(SybeTia.CCLib.Models.MCVersion existing, SybeTia.CCLib.Models.MCVersion updated)
        {
            existing.Type = updated.Type;
        }
    }
}
