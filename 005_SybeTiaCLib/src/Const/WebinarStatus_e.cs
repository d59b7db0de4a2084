namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the possible states for a webinar event, indicating its current availability or recording status.
	/// </summary>
	public enum WebinarStatus_e
	{
		/// <summary>
		/// Undefined is 0, so it is the default value of an unset status.
		/// </summary>
		Undefined = 0,
		Scheduled = 1,
		Briefly = 2,
		Recorded = 3
	}
}
