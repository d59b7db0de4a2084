/*
 * Logging contract: ContructLoggingFile prepares the file, and each RegisterNewLog overload takes
 * a Log or its parts and reports success asynchronously.
 */
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCLogger
    {
        public void ContructLoggingFile();
        public Task<bool> RegisterNewLog(Log log);
        public Task<bool> RegisterNewLog(string value, string Name, LogCategory_e? Category);
    }
}
