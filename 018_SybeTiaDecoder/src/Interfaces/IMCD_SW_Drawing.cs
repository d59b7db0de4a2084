namespace SybeTia.Decoder.Interfaces
{
    /// <summary>
    /// A drawing document.
    /// </summary>
    public interface IMCD_SW_Drawing : IMCD_SW_Doc
    {
    }
}
