namespace SybeTia.CLib.Models
{
    /// <summary>
    /// One working session. Duration is negative when EndDate comes before StartDate.
    /// </summary>
    public class TimeExecution
    {

        /// <summary>
        /// Start date of the spent session
        /// </summary>
        public required DateTime StartDate { get; set; }


        /// <summary>
        /// End date of the spent session
        /// </summary>
        public required DateTime EndDate { get; set; }


        /// <summary>
        /// Spent session duration in ticks
        /// </summary>
        public long Duration { get { return (this.EndDate - this.StartDate).Ticks; } }
    }
}
