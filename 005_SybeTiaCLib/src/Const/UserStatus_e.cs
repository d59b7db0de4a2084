namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the available status values for a user account.
	/// </summary>
	/// <remarks>Use this enumeration to represent the operational state of a user, such as whether the
	/// account is active, blocked, or inactive. This can be useful for access control, administration, and reporting
	/// purposes.</remarks>
	public enum UserStatus_e
	{
		/// <summary>
		/// INACTIVE is 0, so it is the default value of an uninitialised status.
		/// </summary>
		INACTIVE = 0,
		BLOCKED = 1,
		ACTIVE = 2,
	}
}
