namespace SybeTia.CCLib.Storage
{
    public class ConfigurationsStorage
    {
        /// <summary>
        /// Must end with a slash; the API URI is built by plain concatenation. The environment
        /// variable SYBETIA_SERVER_ENDPOINT, when set, replaces the default address.
        /// </summary>
        public string SERVER_ENDPOINT = Environment.GetEnvironmentVariable("SYBETIA_SERVER_ENDPOINT") is { Length: > 0 } endpoint ? endpoint : "https://api-server.example/";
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
