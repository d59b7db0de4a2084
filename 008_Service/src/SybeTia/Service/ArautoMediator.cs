/*
 * Routes ArautoMessage traffic between two parties that register themselves. One handler receives
 * messages sent to the service side, another receives messages sent to the Arauto connection, and
 * an event carries inbound messages to its subscribers. Each send path waits on its own one-slot
 * semaphore, so calls to the same handler run one at a time while the two paths never block each
 * other. Handler exceptions come back as Error responses rather than being thrown.
 */
using System.Collections.Concurrent;
using System.Collections.Generic;
using SybeTia.Arauto.Client.SharedLib.Passavante;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Helpers;
using System.Threading;
using System.Threading.Tasks;
using System;

namespace SybeTia.Service
{
    public class ArautoMediator : IArautoMediator
    {
        /// <summary>
        /// Each slot holds one handler. A later registration replaces the earlier one, and null is
        /// rejected when registering.
        /// </summary>
        private Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>>? _serviceHandler;
        private Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>>? _arautoHandler;
        private readonly Dictionary<string, Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>>> _arautoInstanceHandlers = new();
        private readonly SemaphoreSlim _serviceHandlerLock = new(1, 1);
        private readonly SemaphoreSlim _arautoHandlerLock = new(1, 1);

        public event Func<ArautoMessage, Task>? OnArautoMessageReceived;

        public void RegisterServiceHandler(Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>> handler)
        {
            _serviceHandler = handler ?? throw new ArgumentNullException(nameof(handler));
        }

        public void RegisterArautoHandler(Func<ArautoMessage, CancellationToken, Task<ArautoMediatorResponse>> handler)
        {
            _arautoHandler = handler ?? throw new ArgumentNullException(nameof(handler));
        }

        public async Task<ArautoMediatorResponse> SendToServiceAsync(ArautoMessage message, CancellationToken cancellationToken = default)
        {
            if (_serviceHandler is null)
            {
                // Without a handler the call fails fast with an Error response that carries the
                // message id, and no lock is taken.
                return ArautoMediatorResponse.Error("MCService handler not registered.", message.Id.ToString());
            }

            // The wait sits outside the try block. If the token cancels here,
            // OperationCanceledException reaches the caller, and Release is never called for a
            // slot that was never taken.
            await _serviceHandlerLock.WaitAsync(cancellationToken);
            try
            {
                return await _serviceHandler(message, cancellationToken);
            }
            catch (Exception ex)
            {
                // Handler exceptions become an Error response, so callers only see exceptions that
                // come from cancelling the wait.
                return ArautoMediatorResponse.Error($"Error in MCService handler: {ex.Message}", message.Id.ToString());
            }
            finally
            {
                _serviceHandlerLock.Release();
            }
        }

        public async Task<ArautoMediatorResponse> SendToArautoAsync(ArautoMessage message, CancellationToken cancellationToken = default)
        {
            if (_arautoHandler is null)
            {
                return ArautoMediatorResponse.Error("MCArautoConnection handler not registered.", message.Id.ToString());
            }

            // This path has its own semaphore, so one Arauto send and one service send can run at
            // the same time.
            await _arautoHandlerLock.WaitAsync(cancellationToken);
            try
            {
                return await _arautoHandler(message, cancellationToken);
            }
            catch (Exception ex)
            {
                return ArautoMediatorResponse.Error($"Error in Arauto handler: {ex.Message}", message.Id.ToString());
            }
            finally
            {
                _arautoHandlerLock.Release();
            }
        }

        public async Task ForwardArautoMessageToServiceAsync(ArautoMessage message)
        {
            // Copying the event to a local keeps a concurrent unsubscribe from nulling it between
            // the check and the call. With several subscribers each one is invoked, but only the
            // task returned by the last one is awaited.
            var handler = OnArautoMessageReceived;
            if (handler is not null)
            {
                await handler(message);
            }
        }
    }
}
