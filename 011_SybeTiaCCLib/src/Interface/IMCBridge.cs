using SybeTia.CCLib.Const;
using SybeTia.CLib.Const;
using SybeTia.CCLib.Models;
using System;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCBridge
    {
        public IMCClient CLIENT { set; get; }
        public IMCUserInterface USERINTERFACE { set; get; }

        /// <summary>
        /// Holds temporary data for the UI, and nothing here restricts what is stored.
        /// </summary>
        public Object? ExtraData { set; get; } //<-- This can be used to store temporal data. It can be useful in UI specially.

        /// <summary>
        /// With this attribute, the runtime expects Request to be implemented internally rather
        /// than by the implementing class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public Task<Object?> Request(MCBridgeRequest requestData);

    }
}
