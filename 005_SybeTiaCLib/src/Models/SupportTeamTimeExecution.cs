using SybeTia.CLib.Const;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// This structure indicates working rows times in team
    /// </summary>
    public class SupportTeamTimeExecution
    {

        /// <summary>
        /// Team member
        /// </summary>
        public UserProfile TeamMember { get; set; }


        /// <summary>
        /// All sessions periods
        /// </summary>
        public List<TimeExecution> TimeExecutions { get; set; } = [];


        /// <summary>
        /// Sum of sessions in ticks
        /// </summary>
        public long TotalDuration
        {
            // Adds up the durations of all sessions in ticks, where 10,000,000 ticks equal one
            // second. An empty list gives 0, and a session whose EndDate is before its StartDate
            // subtracts from the total.
            get
            {
                long duration = 0;

                this.TimeExecutions.ForEach(t =>
                {
                    duration += t.Duration;
                });

                return duration;
            }
        }
    }
}
