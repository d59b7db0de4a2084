using SybeTia.CLib.Const;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// A single reaction, attributed to a user, a device, or both.
    /// </summary>
    public class Reaction
    {
        /// <summary>
        /// <inheritdoc cref="SybeTia.CLib.Const.ReactionType_e"/>
        /// </summary>
        public required ReactionType_e Type { get; set; }


        /// <summary>
        /// Reaction registred user
        /// </summary>
        public UserProfile User { get; set; }


        /// <summary>
        /// Reaction registered device
        /// </summary>
        public DeviceProfile Device { get; set; }

    }
}
