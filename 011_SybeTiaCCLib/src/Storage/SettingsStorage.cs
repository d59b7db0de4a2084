/*
 * Stores settings keyed by ID. An update replaces the name, title, type, option and dependency
 * data and SerializedValue of the kept instance, so an incoming batch also overwrites any value
 * changed locally.
 */
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Storage
{    
    public class SettingsStorage: BaseStorage<Setting>
    {        
        public override string GetItemId(Setting item)=> item.ID;

        protected override void UpdateItem(Setting existing, Setting updated)
        {     
            existing.Name = updated.Name;
            existing.Title = updated.Title;
            existing.Type = updated.Type;
            existing.DecoderAllowedSWObjects = updated.DecoderAllowedSWObjects;
            existing.DependencyLogic = updated.DependencyLogic;
            existing.OptionsLogic = updated.OptionsLogic;
            existing.Options = updated.Options;
            existing.Dependencies = updated.Dependencies;
            existing.SerializedValue = updated.SerializedValue;
        }
    }
}
