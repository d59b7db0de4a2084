using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using System;
using System.IO;
using System.Threading.Tasks;

namespace SybeTia.SingletonClient
{
    /// <summary>
    /// Writes each log to a monthly file under the app's data folder and submits it to the server;
    /// either may fail without stopping the other.
    /// </summary>
    internal class MCLogger : IMCLogger
    {
        private const string LOGS_FOLDER_NAME = "Logs";

        private readonly MCSingletonClient _MCSingletonClient;
        private string CURRENT_LOGS_FILE;

        public string LogsFolderPath { get; }

        public MCLogger(MCSingletonClient mcSingletonClient)
        {
            _MCSingletonClient = mcSingletonClient ?? throw new ArgumentNullException(nameof(mcSingletonClient));
            LogsFolderPath = Path.Combine(CGenerals.AppDataFolder, LOGS_FOLDER_NAME);
            CURRENT_LOGS_FILE = Path.Combine(LogsFolderPath, "logs.log");
        }

        public void ContructLoggingFile()
        {
            Directory.CreateDirectory(LogsFolderPath);
            CURRENT_LOGS_FILE = Path.Combine(LogsFolderPath, $"LOG_{DateTime.Now:yyyy-MM}.log");
            if (!File.Exists(CURRENT_LOGS_FILE))
                using (File.Create(CURRENT_LOGS_FILE)) { }
        }

        public async Task<bool> RegisterNewLog(Log log)
        {
            if (log == null)
                return false;

            bool fileWriteSuccess = false;
            bool serverSendSuccess = false;
            try
            {
                await File.AppendAllTextAsync(CURRENT_LOGS_FILE, $"{log}{Environment.NewLine}");
                fileWriteSuccess = true;
            }
            catch (Exception)
            {
            }

            try
            {
                serverSendSuccess = await _MCSingletonClient.SendLog(log);
            }
            catch (Exception)
            {
            }

            return fileWriteSuccess || serverSendSuccess;
        }

        public Task<bool> RegisterNewLog(string value, string Name, LogCategory_e? Category) =>
            RegisterNewLog(Log.FromContent(value, Name, Category));
    }
}
