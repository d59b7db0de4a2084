using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;

namespace SybeTia.Client.Controllers
{
    /// <summary>
    /// Writes each log to a monthly local file and also sends it to the server; either path may
    /// fail without stopping the other.
    /// </summary>
    internal class MCLogger : IMCLogger
    {
        /// <summary>
        /// Nombre de la carpeta dedicada a contener los ficheros de log
        /// </summary>
        private const string LOGS_FOLDER_NAME = "Logs";

        /// <summary>
        /// Ruta completa donde se guardan los logs
        /// </summary>
        private readonly string LOGS_FOLDER;

        /// <summary>
        /// Ruta donde se guardan los logs ACTUALMENTE
        /// </summary>
        private string CURRENT_LOGS_FILE;

        /// <summary>
        /// Cliente de SybeTia
        /// </summary>
        private readonly MCClient _MCClient;

        #region constructor
        /// <summary>
        /// Constructor de la clase
        /// </summary>
        /// <param name="mcclient">Cliente de SybeTia donde recuperar datos y métodos necesarios para la resolución de peticiones</param>
        /// <exception cref="ArgumentNullException"></exception>
        public MCLogger(MCClient mcclient)
        {
            this._MCClient = mcclient ?? throw new ArgumentNullException(nameof(mcclient));
            this.LOGS_FOLDER = Path.Combine(CGenerals.AppDataFolder, LOGS_FOLDER_NAME);
            // Until ContructLoggingFile runs, logs go to logs.log instead of the monthly file.
            this.CURRENT_LOGS_FILE = Path.Combine(this.LOGS_FOLDER, "logs.log");
        }
        #endregion

        #region internal
        /// <summary>
        /// Construye la carpeta y fichero de salida de los registros de log
        /// </summary>
        public void ContructLoggingFile()
        {
            Directory.CreateDirectory(this.LOGS_FOLDER);
            // The monthly name is fixed when this runs, so a process running past month end keeps
            // writing to the earlier month's file.
            this.CURRENT_LOGS_FILE = GenerateLogFileName();

            if (!File.Exists(this.CURRENT_LOGS_FILE))
            {
                // The created stream is disposed at once so the file is not held open for later
                // appends.
                using (File.Create(this.CURRENT_LOGS_FILE)) { }
            }
        }

        /// <summary>
        /// Genera el nombre del fichero de logs en función de la fecha actual, siguiendo el formato "LOG_YYYY-MM.log"
        /// </summary>
        /// <returns>La ruta completa hasta el fichero de logs del mes actual</returns>
        private string GenerateLogFileName()
        {
            var now = DateTime.Now;
            // For example, a call in March 2025 gives LOG_2025-03.log.
            var name = $"LOG_{now:yyyy-MM}.log";

            return Path.Combine(LOGS_FOLDER, name);
        }
        #endregion

        #region external
        /// <summary>
        /// Registra un nuevo log notificandolo vía escritura en fichero local y en el canal de comunicación de errores
        /// </summary>
        /// <param name="log">Registro de tipo Log a registrar.</param>
        /// <returns>Un booleano indicando el éxito de la operación.</returns>
        public async Task<bool> RegisterNewLog(Log log)
        {
            if (log == null)
                return false;

            bool fileWriteSuccess = false;
            bool serverSendSuccess = false;

            // Escritura en fichero local — tolerante a fallos
            try
            {
                // Each entry is the log's ToString text followed by a newline.
                await File.AppendAllTextAsync(CURRENT_LOGS_FILE, $"{log}{Environment.NewLine}");
                fileWriteSuccess = true;
            }
            catch (Exception)
            {
                // Logger principal de SybeTia, no puede loguear sus propios fallos
            }

            // Envío al servidor — tolerante a fallos independientemente del anterior
            try
            {
                serverSendSuccess = await _MCClient.SendLog(log);
            }
            catch (Exception)
            {
                // Logger principal de SybeTia, no puede loguear sus propios fallos
            }

            // Success means at least one destination accepted the log; false only when both failed
            // or the log was null.
            return fileWriteSuccess || serverSendSuccess;
        }

        /// <summary>
        /// Notifica un nuevo log con la información recibida vía escritura en fichero local y en el canal de comunicación de errores
        /// </summary>
        /// <param name="value">Contenido del registro</param>
        /// <param name="name">Descripción del registro</param>
        /// <param name="category">Categoría del registro (va a definir la severidad del mismo) </param>
        /// <returns>Un booleano indicando el éxito de la operación.</returns>
        public Task<bool> RegisterNewLog(string value, string name, LogCategory_e? category)
        {
            // Builds the Log and reuses the same file-and-server path as the object overload.
            Log toRegister = Log.FromContent(value, name, category);
            return RegisterNewLog(toRegister);
        }
        #endregion
    }
}
