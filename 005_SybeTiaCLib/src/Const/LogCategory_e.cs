namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the available categories for log entries.
	/// </summary>
	/// <remarks>Use this enumeration to indicate the severity or type of a log entry when recording system
	/// events. The categories help distinguish between errors, warnings, and informational messages for easier
	/// filtering and analysis.</remarks>
	public enum LogCategory_e
	{
		/// <summary>
		/// Undefined: Category is not defined.
		/// </summary>
		Undefined = 0,
		/// <summary>
		/// Error: Indicates that an operation failed.
		/// </summary>
		Error = 1,
		/// <summary>
		/// Warning: Something occurred that might need attention.
		/// </summary>
		Warning = 2,
		/// <summary>
		/// Information: General information on the operation.
		/// </summary>
		Information = 3
	}
}
