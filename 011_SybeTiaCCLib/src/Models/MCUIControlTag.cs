using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    /// <summary>
    /// Represents metadata and action context for a UI control tag, including identification, action type, and associated data.
    /// </summary>
    public class MCUIControlTag
    {
        /// <summary>
        /// Unique identifier for a control element in the user interface.
        /// </summary>
        public string Identifier { get; set; } = Guid.NewGuid().ToString();

        /// <summary>
        /// Gets or sets the identifier of the parent element associated with this instance. Defaults to "Undefined" if not specified.
        /// </summary>
        public string ParentIdentifier { get; set; } = "Undefined";

        /// <summary>
        /// Gets or sets the data associated with this object. The nature of the data depends on the context in which the object is used.
        /// </summary>
        public object? Data { get; set; }

        /// <summary>
        /// Specifies the type of action performed by the event, indicating how the event should be executed.
        /// </summary>
        public EventActionType_e ActionType { get; set; }
    }
}
