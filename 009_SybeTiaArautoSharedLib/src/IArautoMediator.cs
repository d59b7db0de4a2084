/*
 * Contract for a two-way mediator. Each direction has a send method returning an
 * ArautoMediatorResponse and a registered handler, and incoming messages are also raised through
 * an event.
 */
using System;
using System.Threading;
using System.Threading.Tasks;

namespace SybeTia.Arauto.SharedLib
{
    public interface IArautoMediator
    {
        Task<ArautoMediatorResponse> SendToArautoAsync(ArautoMessage message, CancellationToken cancellationToken = default);
        Task<ArautoMediatorResponse> SendToServiceAsync(ArautoMessage message, CancellationToken cancellationToken = default);
        
        void RegisterServiceHandler(Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>> handler);
        void RegisterArautoHandler(Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>> handler);
        
        /// <summary>
        /// Returns a plain Task with no response, unlike the two send methods.
        /// </summary>
        Task ForwardArautoMessageToServiceAsync(ArautoMessage message);
        event Func<ArautoMessage, Task>? OnArautoMessageReceived;
        
    }
}
