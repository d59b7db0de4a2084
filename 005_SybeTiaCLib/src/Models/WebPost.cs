namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Base for web content. The thumbnail can come from a URL, a base64 string or raw bytes.
    /// </summary>
    public class WebPost
    {
        /// <summary>
        /// Thumbnail image file url
        /// </summary>
        public string ImageUrl { get; set; } = string.Empty;


        /// <summary>
        /// Thumbnail base64 string
        /// </summary>
        public string ImageBase64 { get; set; } = String.Empty;


        /// <summary>
        /// Thumbnail image bytes
        /// </summary>
        public byte[]? Image { get; set; }


        /// <summary>
        /// Text title, Ex: "Webinar Mastercam 2025"
        /// </summary>
        public string? Title { get; set; }


        /// <summary>
        /// Searching tag, eventually tutorial or webinar associated software. Ex: "Gibbscam"
        /// </summary>
        public string? Tag { get; set; }


        /// <summary>
        /// External link if isn't null
        /// </summary>
        public string? URL { get; set; }


        /// <summary>
        /// Null Title or Tag interpolate as empty text, which adds empty keywords. Both null gives
        /// ["", ""].
        /// </summary>
        public string[] GetSearchKeywords() => $"{this.Title} {this.Tag}".Split(" ");
    }
}
