namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the possible status values for an issue.
	/// </summary>
	/// <remarks>This enumeration is used to indicate the current state of an issue, which can be useful for
	/// tracking progress and determining next steps in the issue resolution process. Each value represents a distinct
	/// phase in the lifecycle of an issue, from initial creation through to resolution or cancellation.
	/// - Undefined: Status is not defined
	/// - Opened: Issue is new and has not been evaluated yet.
	/// - Evaluation: Issue is being reviewed.
	/// - Closed: Issue is completed and marked as resolved.
	/// - Cancelled: Issue is no longer relevant and has been cancelled.
	/// - Processing: Issue is being actively worked on.</remarks>
	public enum IssueStatus_e
	{
		/// <summary>
		/// Numeric order does not follow the lifecycle, since Processing is 5, after Closed. Do not
		/// compare statuses with &lt; or &gt;.
		/// </summary>
		Undefined = 0,
		Opened = 1,
		Evaluation = 2,
		Closed = 3,
		Cancelled = 4,
		Processing = 5
	}
}
