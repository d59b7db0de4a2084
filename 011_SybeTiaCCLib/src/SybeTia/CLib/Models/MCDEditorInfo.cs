/*
 * Pairs a property with the ComboBox that edits its value; both are required.
 */
using SybeTia.CCLib.Models;
using System.Windows.Forms;

namespace SybeTia.CLib.Models
{
    public class MCDEditorInfo
    {
        public required MCProperty PropertyInfo {  get; set; }
        public required ComboBox ComboBoxTargetValue { get; set; }        
    }
}
