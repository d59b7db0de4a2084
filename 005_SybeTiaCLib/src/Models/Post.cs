using SybeTia.CLib.Const;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Persisted post. A PublishmentDate of DateTime.MinValue means no publish date has been set.
    /// </summary>
    public class Post : PostBase
    {
        /// <summary>
        /// Post internal ID
        /// </summary>
        public Guid Id { get; set; } = Guid.NewGuid();


        /// <summary>
        /// Post publishment date
        /// </summary>
        public DateTime PublishmentDate { get; set; } = DateTime.MinValue;


        /// <summary>
        /// Post wiriting status
        /// </summary>
        public PostStatus_e Status { get; set; }


        /// <summary>
        /// Registry User Id
        /// </summary>
        public Guid UserId { get; set; }


        /// <summary>
        /// Registry User
        /// </summary>
        public UserProfile User { get; set; }


        /// <summary>
        /// User/Forum comments
        /// </summary>
        public List<Comment> Comments { get; set; } = [];


        /// <summary>
        /// List of User/Device reactions
        /// </summary>
        public List<Reaction> Reactions { get; set; } = [];
    }
}
