namespace SybeTia.CLib.Models
{
    /// <summary>
    /// User session models
    /// </summary>
    public class Session
    {

        /// <summary>
        /// JSON Web token for authenticate requests
        /// </summary>
        public string JwtToken { get; set; } = String.Empty;


        /// <summary>
        /// Encryption response key
        /// </summary>
        public string EncryptKey { get; set; } = String.Empty;


        /// <summary>
        /// Encryption response initialization vector
        /// </summary>
        public string EncryptIV { get; set; } = String.Empty;
    }
}
