namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the importance levels used for prioritizing notifications in a system.
	/// </summary>
	/// <remarks>Use this enumeration to indicate the relative priority of notifications, allowing
	/// consistent handling and filtering. The levels can help determine how prominently a notification should be
	/// displayed or whether immediate action is required.</remarks>
	public enum NotificationImportance_e
	{
		/// <summary>
		/// Values rise with importance, so comparisons such as &gt;= High work.
		/// </summary>
		Low = 0,
		Normal = 1,
		High = 2,
		Critical = 3,
	}
}
