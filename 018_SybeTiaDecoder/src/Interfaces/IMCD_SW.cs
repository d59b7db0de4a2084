using SybeTia.CCLib.Models.solidworksapi;

namespace SybeTia.Decoder.Interfaces
{
    /// <summary>
    /// Interface représentant une instance SOLID WORKS complète (Classe Alias : SW)
    /// </summary>
    public interface IMCD_SW
    {
        /// <summary>
        /// Version de SOLID WORKS
        /// </summary>
        public SWVersion VERSION { get; set; }
        /// <summary>
        /// Document courant
        /// </summary>
        public IMCD_SW_Doc DOC { get; set; }
        /// <summary>
        /// Cutlist du document courant
        /// </summary>
        public IMCD_SW_CutList CUTLIST { get; set; }
        /// <summary>
        /// Feuille courante du document courant
        /// </summary>
        public IMCD_SW_Sheet SHEET { get; set; }
    }

    /// <summary>
    /// Interface représentant un document avec un <see cref="IMCD_SW_Assembly"/> parent
    /// </summary>
    public interface IMCD_SW_DocWithAssemblyParent
    {
        /// <summary>
        /// Assemblage parent du document courant
        /// </summary>
        public IMCD_SW_Assembly PARENTDOC { get; set; }
    }

    /// <summary>
    /// Interface représentant un document avec un <see cref="IMCD_SW_Part"/> parent
    /// </summary>
    public interface IMCD_SW_DocWithPartParent
    {
        /// <summary>
        /// Pièce parent du document courant
        /// </summary>
        public IMCD_SW_Part PARENTDOC { get; set; }
    }
}
