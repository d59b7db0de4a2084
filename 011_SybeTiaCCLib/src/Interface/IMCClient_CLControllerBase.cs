namespace SybeTia.CCLib.Interface
{
    /// <summary>
    /// Common base of the client's controllers (auth, data, executer).
    /// </summary>
    public interface IMCClient_CLControllerBase
    {
    }
}
