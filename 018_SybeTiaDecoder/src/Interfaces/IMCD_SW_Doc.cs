using SybeTia.Decoder.Models.SW;
using SolidWorks.Interop.sldworks;
using System.Linq;
using System.Text;

namespace SybeTia.Decoder.Interfaces
{
    /// <summary>
    /// Base for all document nodes; the path members throw if SwModel is null, which the resolver
    /// turns into empty.
    /// </summary>
    public interface IMCD_SW_Doc
    {
        /// <summary>
        /// The Property Acessor Of The Related Doc Class.
        /// </summary>
        public MCD_SW_Documents_Properties PROP { get
            {
                return new MCD_SW_Documents_Properties(this);
            } }
        public string Path
        {
            get
            {
                // Unsaved documents have no path, so the path-based members depend on what the
                // helpers return for empty.
                return this.SwModel.GetPathName() ?? string.Empty;
            }
        }
        public string FolderPath
        {
            get
            {
                return CLib.Helpers.FolderHelper.GetFileFolderPath(Path);
            }
        }
        public string Name
        {
            get
            {
                return CLib.Helpers.FolderHelper.GetFileName(Path);
            }
        }
        public string Title
        {
            get
            {
                // Title is the window title, which can differ from the file name.
                return this.SwModel.GetTitle();
            }
        }
        /// <summary>
        /// Grabs the name of the folder from which the file located. (If Solid is saved in C:/An/Important/Part.sldprt, this becomes Important)
        /// </summary>
        public string FolderName
        {
            get
            {
                return CLib.Helpers.FolderHelper.GetFolderName(CLib.Helpers.FolderHelper.GetFileFolderPath(Path));
            }
        }
        [Attributes.MCDIgnoreProperty]
        ModelDoc2 SwModel { get; set; }
    }
}
