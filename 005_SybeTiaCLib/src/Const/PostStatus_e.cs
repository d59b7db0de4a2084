namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the possible statuses for a post, indicating its publication state and whether it is visible to users.
	/// </summary>
	/// <remarks>Use this enumeration to control how posts are displayed and managed within the application.
	/// Each value determines whether a post is visible to the public, unpublished, or hidden. The enum supports
	/// scenarios such as draft posts, published content, hidden articles, and deleted entries.</remarks>
	public enum PostStatus_e
	{
		/// <summary>
		/// Indicates that the post is pending and not yet available to the public users.
		/// </summary>
		Pending = 0,
		/// <summary>
		/// Indicates that the public can see the post normally.
		/// </summary>
		Published = 1,
		/// <summary>
		/// Indicates that the post is hidden from the public users.
		/// </summary>
		Hidden = 2,
		/// <summary>
		/// Indicates that the post was deleted.
		/// </summary>
		Deleted = 3,
	}
}
