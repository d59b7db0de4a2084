using System;

namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the available sections within the system.
	/// </summary>
	/// <remarks>Use this enumeration to specify or retrieve the current section in scenarios such as
	/// navigation, access control, or context management. Each value represents a distinct area or functional
	/// group.</remarks>
	public enum Sections_e
	{
		Undefined = 0,
		Training = 1,
		Solutions = 2,
		Blog = 3,
		Webinars = 4,
		Support = 5,
		Licenses = 6,
		Tools = 7,
		Help = 8,
		Settings = 9,
		Posts = 10,
		/// <summary>
		/// Code that uses this member gets an obsolete warning. Value 11 is still defined, so
		/// existing numbers keep mapping to it.
		/// </summary>
		[Obsolete("This section is deprecated and will be removed in future versions.")]
		SolidCAMChatBot = 11,
	}
}
