using System;

namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the type of version for a SybeTia release.
	/// </summary>
	/// <remarks>Use this enumeration to indicate whether a version is undefined, the latest available,
	/// stable for production use, or obsolete. - Latest versions consolidate new functionalities and improvements,
	/// that should usually be installed on development PCs or for testing purposes.
	/// - Stable versions (Premium) are tested and consolidated for productivity and reliability, should be used by VALRITOR clients using signal to access it.
	/// - Obsolete versions are outdated and should be uninstalled (they also do not accept new licenses).</remarks>
	public enum MCVersionType_e
	{
		/// <summary>
		/// Undefined: Indicates that the version type is not specified.
		/// </summary>
		Undefined = 0,
		/// <summary>
		/// Latest: The most recent version of SybeTia.
		/// </summary>
		Latest = 1,
		/// <summary>
		/// Stable: The most reliable version for production use of SybeTia.
		/// </summary>
		/// <remarks>Signal allowed</remarks>
		Stable = 2,
		/// <summary>
		/// Obsolete: An outdated version of SybeTia that should not be used.
		/// </summary>
		Obsolete = 3
	}
}
