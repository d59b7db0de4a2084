/*
 * Mutable settings object for the client; PipeName is the only property that callers must set when
 * they create one.
 */
using System.Collections.Generic;

namespace SybeTia.Arauto.Client
{
    public class ArautoClientOptions
    {
        /// <summary>
        /// Url, SessionToken and Headers have no defaults, so they stay null unless assigned.
        /// </summary>
        public string                     Url                   { get; set; }
        public string                     SessionToken          { get; set; }
        public IDictionary<string,string> Headers               { get; set; }
        public required string            PipeName              { get; set; }
        public int                        ReconnectDelaySeconds { get; set; } = 5;

    }
}
