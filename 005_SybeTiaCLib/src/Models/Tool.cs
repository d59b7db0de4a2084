using SybeTia.CLib.Const;
using SolidWorks.Interop.swconst;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Runnable tool, together with the sections, document types and products in which it is
    /// offered.
    /// </summary>
    public class Tool
    {

        /// <summary>
        /// Uniqued identifiier in hexadecimal
        /// </summary>
        public required string ID { get; set; }


        /// <summary>
        /// Tool title
        /// </summary>
        public required string Title { get; set; }


        /// <summary>
        /// Required SolidWorks version. E.g: "408"
        /// </summary>
        public required string RequiredSWVersion { get; set; }


        /// <summary>
        /// Unity test id
        /// </summary>
        public required string ModuleID { get; set; }


        /// <summary>
        /// Indicates that the tool need a online solidwoks instance
        /// </summary>
        public bool RequireSolidWorksInstance { get; set; } = true;


        /// <summary>
        /// Indicates in which sections this tool can be performed
        /// </summary>
        public ToolsSections_e[] AssociatedSections { get; set; } = new ToolsSections_e[1];


        /// <summary>
        /// Availabled in SolidWorks documents
        /// </summary>
        public swDocumentTypes_e[] AvailabledInDocuments { get; set; } = new swDocumentTypes_e[1] { swDocumentTypes_e.swDocNONE };


        /// <summary>
        /// Availabled in SolidWorks products
        /// </summary>
        public Products_e[] AvailabledInProducts { get; set; } = [];


        /// <summary>
        /// Tool execution status
        /// </summary>
        public ToolRunStatus_e Status { get; set; }


        /// <summary>
        /// Splits the title on single spaces, so double spaces produce empty keywords. A null title
        /// yields one empty keyword.
        /// </summary>
        public string[] GetSearchKeywords() => (this.Title ?? "").Split(" ");


        public override string ToString() => this.Title;
    }
}
