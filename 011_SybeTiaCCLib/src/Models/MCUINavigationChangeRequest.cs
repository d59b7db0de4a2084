namespace SybeTia.CCLib.Models
{
    /// <summary>
    /// Specifies the parameters required to request a navigation change within the application, including the target relative link and optional query string parameters.
    /// </summary>
    public class MCUINavigationChangeRequest
    {
        /// <summary>
        /// Specifies the relative path to the target view or resource within the application. Required to initiate a navigation change.
        /// </summary>
        public required string RelativeLink;

        /// <summary>
        /// Represents the set of query parameters to be included when navigating to the specified relative link.
        /// Keys and values correspond to the parameter names and their respective values in the resulting URL.
        /// </summary>
        public Dictionary<string, string> GetParameters = [];
    }
}
