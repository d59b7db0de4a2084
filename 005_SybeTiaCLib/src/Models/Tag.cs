namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Named label.
    /// </summary>
    public class Tag
    {
        /// <summary>
        /// Tag name
        /// </summary>
        public string Name { get; set; } = String.Empty;
    }
}
