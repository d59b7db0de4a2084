namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Help article that can hold child articles in a tree. ID is a public field, not a property,
    /// and gets a fresh GUID on every construction.
    /// </summary>
    public class Solution
    {
        /// <summary>
        /// Article ID
        /// </summary>
        public string ID = Guid.NewGuid().ToString();


        /// <summary>
        /// Article title
        /// </summary>
        public string? Title { get; set; }


        /// <summary>
        /// html/raw description
        /// </summary>
        public string? Description { get; set; }


        /// <summary>
        /// External URL if not nulled
        /// </summary>
        public string? URL { get; set; }


        /// <summary>
        /// Subarticles
        /// </summary>
        public Solution[]? Childs { get; set; }
    }
}
