/*
 * Holds the current device, starting as a freshly constructed Device.
 */
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class AuthStorage
    {
        public Device CurrentDevice { get; set; } = new Device();        
    }
}
