namespace SybeTia.CCLib.Storage
{
    public class ConfigurationsStorage
    {
        /// <summary>
        /// Must end with a slash; the API URI is built by plain concatenation.
        /// </summary>
        public string SERVER_ENDPOINT = "https://api-server.example/";
        public string WEB_INNERVIEW_API_ENDPOINT = "https://web-panel.example/";        
        public string SUPPORT_FILE_PATH { get; set; }

        public string HELP_ENDPOINT = "https://docs-site.example/";
        public Uri SERVER_ENDPOINT_API_URI
        {
            get
            {
                return new Uri(SERVER_ENDPOINT + "api/");
            }
        }
    }
}
