/*
 * Models a device that starts with its own random identifier and an offline status.
 */
using SybeTia.CLib.Const;
using System;

namespace SybeTia.CLib.Models
{
    public class Device
    {
        /// <summary>
        /// Each new instance gets a new Guid unless an initializer replaces it.
        /// </summary>
        public Guid Identifier { get; set; } = Guid.NewGuid();

        public DeviceStatus_e Status { get; set; } = DeviceStatus_e.OFFLINE;

    }

}
