namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the possible run status values for a tool.
	/// </summary>
	/// <remarks>Use this enumeration to indicate the current state of a tool in applications such as task
	/// management, automation, or monitoring. The values can be used to distinguish between ready, active, paused, and
	/// unavailable tools. This supports workflows where tools may need to be activated, paused, or checked for
	/// availability.</remarks>
	public enum ToolRunStatus_e
	{
		/// <summary>
		/// Ready: The tools is ready to run.
		/// </summary>
		Ready = 0,
		/// <summary>
		/// Running: The tool is currently running.
		/// </summary>
		Running = 1,
		/// <summary>
		/// Paused: The tool run is currently paused.
		/// </summary>
		Paused = 2,
		/// <summary>
		/// Unavailable: The tool is currently unavailable.
		/// </summary>
		Unavailable = 3
	}
}
