using SybeTia.CCLib.Helpers;
using SybeTia.CLib.Enums;
using SybeTia.CLib.Models;
using System;
using System.IO;
using System.Threading.Tasks;

namespace SybeTia.Client
{
    /// <summary>
    /// Log entries are written to a local monthly file first and only then sent to the remote
    /// service; RegisterNewLog reports true only when both steps succeed.
    /// </summary>
    public static class MCLogger
    {
        private static readonly string LOGS_FOLDER_NAME = "Logs";
        private static readonly string LOGS_FOLDER = Path.Combine(CGenerals.AppDataFolder, LOGS_FOLDER_NAME);
        private static string CURRENT_LOGS_FILE = Path.Combine(LOGS_FOLDER, "logs.log");

        /// <summary>
        ///     Creates the log folder and the current month's log file if doesnt exists.
        /// </summary>
        public static void LoadLogger()
        {
            //Create the logs folder.
            _ = Directory.CreateDirectory(LOGS_FOLDER);

            // The file name is fixed when LoadLogger runs, so a process that stays open into a new
            // month keeps appending to the previous month's file.
            CURRENT_LOGS_FILE = GenerateLogFileName();

            //If the current log file doesnt exists, create it.
            if (!File.Exists(CURRENT_LOGS_FILE))
            {
                File.Create(CURRENT_LOGS_FILE).Dispose();
            }
        }

        private static string GenerateLogFileName()
        {
            DateTime currentTime = DateTime.Now;

            // The name has one file per month, for example LOG_2024-03.log.
            string fileName = $"LOG_{currentTime:yyyy-MM}.log";

            string route = Path.Combine(LOGS_FOLDER, fileName);

            return route;
        }

        /// <summary>
        ///  Registers a new log.
        /// </summary>
        /// <param name="log">The Log to record.</param>
        /// <returns> true if operation succeded.</returns>
        public static async Task<bool> RegisterNewLog(Log log)
        {
            bool result = false;
            try
            {
                File.AppendAllText(CURRENT_LOGS_FILE, log.ToString());
                result = true;
            }
            catch (Exception)
            {
                result = false;
            }

            try
            {
                // A log that could not be written locally is never sent.
                if (result)
                {
                    // A failed or throwing send makes the whole call return false even though the
                    // entry is already on disk.
                    result = await CLRoute.SendLog(log);
                }
            }
            catch (Exception)
            {
                result = false;
            }

            return result;
        }
    }
}
