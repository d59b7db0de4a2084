namespace SybeTia.Decoder.Interfaces
{
    /// <summary>
    /// A assembly document inside an assembly: its properties, configurations and quantities.
    /// </summary>
    public interface IMCD_SW_Assembly : IMCD_SW_Doc, IMCD_SW_DocWithConfigs, IMCD_SW_DocWithAssemblyParent
    {
    }
}
