/*
 * Service exposing its singleton client and inner view.
 */
namespace SybeTia.CCLib.Interface
{
    public interface IMCService
    {
        public IMCSingletonClient CLIENT { get; }
        public IMCAppInnerView APPINNERVIEW { get; }
    }
}
