namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Define the Reaction Types for product versions, NEWS, Webinars, Blog Post and etc...
	/// </summary>
	/// <remarks>This enumeration provides structured values for representing reactions that users 
	/// can make (emojis reactions - like, love, haha, wow, sad, angry). It can be used in applications requiring consistent categorization and selection of reaction types.</remarks>
	public enum ReactionType_e
	{
		/// <summary>
		/// None is 0, so an unset reaction reads as no reaction.
		/// </summary>
		None = 0,
		Like = 1,
		Love = 2,
		Haha = 3,
		Wow = 4,
		Sad = 5,
		Angry = 6
	}
}
