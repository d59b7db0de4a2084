namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Shared title and HTML content for posts.
    /// </summary>
    public class PostBase
    {
        /// <summary>
        /// Post tittle
        /// </summary>
        public string Title { get; set; }


        /// <summary>
        /// User html post content
        /// </summary>
        public string Content { get; set; }
    }
}
