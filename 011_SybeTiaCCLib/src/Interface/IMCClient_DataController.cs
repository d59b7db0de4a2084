/*
 * Async data operations: load with a success flag, check for updates, update by an integer version
 * type, and fetch or send one section's data.
 */
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCClient_DataController : IMCClient_CLControllerBase
    {
        public Task<bool> Load();
        public Task CheckForUpdates();
        public Task UpdateNow(int versionType);
        public Task GetSectionInformation(Sections_e targetSection);
        /// <summary>
        /// DataToSend is optional and defaults to null.
        /// </summary>
        public Task SendSectionInformation(Sections_e targetSection, object DataToSend = null);
    }
}
