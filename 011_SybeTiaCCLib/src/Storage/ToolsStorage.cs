/*
 * Stores tools keyed by ID. An update copies the title, required version, module, associated
 * sections, document and product availability, the running-instance requirement and the status
 * onto the kept instance.
 */
using SybeTia.CLib;
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class ToolsStorage: BaseStorage<Tool>
    {
        public override string GetItemId(Tool item) => item.ID;

        protected override void UpdateItem(Tool existing, Tool updated)
        {
            existing.Title = updated.Title;
            existing.RequiredSWVersion = updated.RequiredSWVersion;
            existing.ModuleID = updated.ModuleID;
            existing.AssociatedSections = updated.AssociatedSections;
            existing.AvailabledInDocuments = updated.AvailabledInDocuments;
            existing.RequireSolidWorksInstance = updated.RequireSolidWorksInstance;
            existing.AvailabledInProducts = updated.AvailabledInProducts;
            existing.Status = updated.Status;
        }
    }
}
