/*
 * Keeps the service connected to the Arauto hub and relays messages between the hub, local
 * instances connected over the Passavante pipe, and the rest of the service through the shared
 * mediator. The constructor registers a handler so other components can push messages out through
 * this connection. ExecuteAsync then builds the client, waits until the stored device is
 * authenticated, and connects. If the attempt throws, it retries after a delay. Connection state,
 * pending-message counts and running-instance counts are reported back to the service as status
 * messages through the mediator.
 */
using Microsoft.Extensions.Hosting;
using SybeTia.Arauto.Client;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using System;
using System.Threading;
using System.Threading.Tasks;

namespace SybeTia.Service
{
    public class MCArautoConnection : BackgroundService
    {
        /// <summary>
        /// Five minutes, which the failure status text shows as 300 seconds.
        /// </summary>
        private static readonly TimeSpan ReconnectDelay = TimeSpan.FromMinutes(5);
        /// <summary>
        /// Poll interval used while waiting for the stored device to become ready.
        /// </summary>
        private static readonly TimeSpan DeviceWaitPollDelay = TimeSpan.FromMilliseconds(500);

        private readonly IArautoMediator _mediator;
        /// <summary>
        /// Stays null until ExecuteAsync creates it, so the mediator handler and the status helpers
        /// check for null before using it.
        /// </summary>
        ArautoClient client;

        public MCArautoConnection(IArautoMediator mediator)
        {
            // The handler is registered at construction, before ExecuteAsync creates the client. A
            // request that arrives that early finds the client null.
            _mediator = mediator ?? throw new ArgumentNullException(nameof(mediator));

            // Register the handler so other components can request actions on this connection via the mediator
            _mediator.RegisterArautoHandler(HandleMediatorRequestAsync);
        }

        // handler invoked by the mediator when other parts of the service want to send messages to the Arauto client
        private async Task<ArautoMediatorResponse> HandleMediatorRequestAsync(ArautoMessage message, CancellationToken cancellationToken)
        {
            // Calls arrive one at a time through the mediator's Arauto semaphore. A server send
            // that throws is ignored so the local broadcast still happens. With no client yet,
            // nothing is sent but the result is still Ok. Only a failure in the broadcast itself
            // becomes an Error response carrying the message id.
            try
            {
                _ = message.EventName; // messageType not needed here
                if (client is not null)
                {
                    // Always send the message to the server
                    try
                    {
                        await client.SendMessageWithConfirmationAsync(message);
                    }
                    catch (Exception)
                    {
                        // Do not fail the passavante broadcast
                    }
                    // Always broadcast the message to all local clients, regardless of server result
                    if (client.ChildsTransmitter is not null)
                    {
                        await client.ChildsTransmitter.BroadcastMessageAsync(message);
                    }
                }

                return ArautoMediatorResponse.Ok("Sent to clients and server");
            }
            catch (Exception ex)
            {
                Console.WriteLine($"MCArautoConnection mediator handler error: {ex}");
                return ArautoMediatorResponse.Error(ex.Message, message.Id.ToString());
            }
        }

        protected override async Task ExecuteAsync(CancellationToken stoppingToken)
        {
            Console.WriteLine("MCArautoConnection background service starting.");

            // The hub path is appended to the configured endpoint with no separator, so any slash
            // between the two has to come from the configured value.
            var opts = new ArautoClientOptions
            {
                Url = $"{SybeTia.CCLib.Storage.StorageManager.Instance.CONFIGS.SERVER_ENDPOINT}arautoHub",
                PipeName = SybeTia.Arauto.Client.SharedLib.Passavante.Consts.Service_PipeName
            };

            client = new ArautoClient(opts);
            // Handlers are attached before the first connection attempt and detached only after
            // the retry loop ends.
            client.DefaultMethod += OnMessageReceived;
            client.InstanceTargetMessageReceived += OnInstanceTargetMessageReceived;
            client.PassavanteMessageReceived += OnPassavanteMessageReceived;
            client.ConnectionClosed += OnArautoConnectionClosed;
            client.ConnectionReconnected += OnArautoConnectionReconnected;

            // Subscribe to client connection events (instances)
            client.ChildsTransmitter.OnNewClientConnected += OnPassavanteClientConnected;
            client.ChildsTransmitter.OnClientDisconnected += OnPassavanteClientDisconnected;
            Console.WriteLine("Arauto client created. ChildsTransmitter ready for local IPC.");

            // Update Passavante server status immediately after creation
            await UpdatePassavanteStatus(isActive: true);
            // These are sent before any hub connection, so the service first sees the pipe server
            // as active and the hub as offline.
            await UpdateArautoHubStatus(isConnected: false, message: "Offline - awaiting authentication");

            // Update running instances count at startup
            await UpdateRunningInstancesCount();

            // outer retry loop: if initial connection fails, keep trying periodically until cancellation
            while (!stoppingToken.IsCancellationRequested)
            {
                // Wait for device to be online
                bool deviceIsOnline = false;
                try
                {
                    // The device is ready only when it exists, its status is not OFFLINE, and the
                    // session holds a non-empty "Bearer" token. Anything else, including an
                    // exception while checking, means polling again after the short delay.
                    var currentDevice = SybeTia.CCLib.Storage.StorageManager.Instance.AUTH.CurrentDevice;
                    if (currentDevice is null)
                    {
                        Console.WriteLine("CurrentDevice not yet initialized. Waiting...");
                    }
                    else if (currentDevice.Status == SybeTia.CLib.Const.DeviceStatus_e.OFFLINE)
                    {
                        Console.WriteLine("Device is OFFLINE. Waiting for authentication...");
                    }
                    else if (!currentDevice.SessionContext.ContainsKey("Bearer") || string.IsNullOrEmpty(currentDevice.SessionContext["Bearer"]))
                    {
                        Console.WriteLine("Device session token not available. Waiting...");
                    }
                    else
                    {
                        string token = currentDevice.SessionContext["Bearer"];
                        // On every pass that finds the device ready, the session token is written
                        // through RegManager under MCRegKey_e.Session before the connection
                        // attempt.
                        RegManager.SetPropValue(MCRegKey_e.Session, token);
                        deviceIsOnline = true;
                        Console.WriteLine($"Device is {currentDevice.Status}. Session token available. Ready to connect.");
                    }
                }
                catch (Exception ex)
                {
                    Console.WriteLine($"Error checking device status: {ex.Message}");
                }

                if (!deviceIsOnline)
                {
                    try
                    {
                        // Cancellation during this poll ends the loop instead of throwing out of
                        // ExecuteAsync.
                        await Task.Delay(DeviceWaitPollDelay, stoppingToken);
                    }
                    catch (OperationCanceledException)
                    {
                        break;
                    }
                    continue; // Check device status again
                }

                // Device is online with valid device token, now connect
                var connectionTcs = new TaskCompletionSource<object?>(TaskCreationOptions.RunContinuationsAsynchronously);
                using var registration = stoppingToken.Register(() => connectionTcs.TrySetCanceled(stoppingToken));

                try
                {
                    Console.WriteLine("Attempting to connect to Arauto hub...");
                    await UpdateArautoHubStatus(isConnected: false, message: "Connecting to Arauto Hub...");
                    // If StartAsync throws, the generic catch reports the failure, the finally
                    // block stops the client, and the loop waits ReconnectDelay before trying
                    // again.
                    await client.StartAsync(stoppingToken);
                    Console.WriteLine("Arauto client started and connected to hub.");
                    
                    // Update status: connected to hub
                    await UpdateArautoHubStatus(isConnected: true, message: "Connected to Arauto Hub");

                    // inner loop that only monitors pending message count while connection is alive
                    var queueMonitoringCts = CancellationTokenSource.CreateLinkedTokenSource(stoppingToken);
                    var queueMonitoringTask = MonitorQueueCountAsync(queueMonitoringCts.Token);

                    try
                    {
                        // TrySetCanceled makes this await throw TaskCanceledException, which is an
                        // OperationCanceledException. The filter below accepts it because the
                        // stopping token is set.
                        await connectionTcs.Task;
                    }
                    catch (OperationCanceledException) when (stoppingToken.IsCancellationRequested)
                    {
                        // host requested shutdown - handled below
                    }
                    finally
                    {
                        // stop monitoring
                        queueMonitoringCts.Cancel();
                        try
                        {
                            // Awaiting the monitor makes sure it has stopped sending queue updates
                            // before StopAsync runs in the outer finally block.
                            await queueMonitoringTask;
                        }
                        catch (OperationCanceledException)
                        {
                            // ignore
                        }
                    }

                    if (stoppingToken.IsCancellationRequested)
                    {
                        Console.WriteLine("Stop requested - shutting down Arauto client.");
                        break;
                    }

                    Console.WriteLine("Connection ended unexpectedly, will attempt reconnect after delay.");
                    await UpdateArautoHubStatus(isConnected: false, message: "Connection lost - reconnecting...");
                }
                catch (OperationCanceledException) when (stoppingToken.IsCancellationRequested)
                {
                    Console.WriteLine("Operation canceled by host shutdown.");
                    // fallthrough to cleanup
                }
                catch (Exception ex)
                {
                    Console.WriteLine($"Arauto client connection failed: {ex.Message}");
                    Console.WriteLine(ex);
                    // fallthrough to cleanup and retry
                    await UpdateArautoHubStatus(isConnected: false, message: $"Connection failed - will retry in {ReconnectDelay.TotalSeconds}s");
                }
                finally
                {
                    // StopAsync runs after every attempt, whether it connected, was cancelled or
                    // failed, so the next pass starts from a stopped client. Errors from StopAsync
                    // itself are only logged.
                    try
                    {
                        Console.WriteLine("Stopping Arauto hub connection (if active)...");
                        await client.StopAsync();
                        Console.WriteLine("Arauto hub connection stopped.");
                    }
                    catch (Exception stopEx)
                    {
                        Console.WriteLine($"Exception while stopping Arauto connection: {stopEx}");
                    }
                }

                if (stoppingToken.IsCancellationRequested)
                {
                    break;
                }

                try
                {
                    Console.WriteLine($"Waiting {ReconnectDelay} before next reconnect attempt...");
                    await Task.Delay(ReconnectDelay, stoppingToken);
                }
                catch (OperationCanceledException)
                {
                    break;
                }
            }

            // Detaching here stops client events from reaching this instance once the loop has
            // ended.
            client.DefaultMethod -= OnMessageReceived;
            client.InstanceTargetMessageReceived -= OnInstanceTargetMessageReceived;
            client.PassavanteMessageReceived -= OnPassavanteMessageReceived;
            client.ConnectionClosed -= OnArautoConnectionClosed;
            client.ConnectionReconnected -= OnArautoConnectionReconnected;
            client.ChildsTransmitter.OnNewClientConnected -= OnPassavanteClientConnected;
            client.ChildsTransmitter.OnClientDisconnected -= OnPassavanteClientDisconnected;
            Console.WriteLine("MCArautoConnection background service stopping.");
        }

        private async Task UpdateArautoHubStatus(bool isConnected, string message)
        {
            // Builds a connectionStatusChanged message whose payload holds the hub state, the text
            // and the current pending count (0 when there is no client), then sends it to the
            // service handler. The response is ignored and any exception is swallowed, so status
            // reporting cannot break the connection loop.
            try
            {
                var arautoMessage = new ArautoMessage
                {
                    EventName = "service:connectionStatusChanged",
                    SenderName = nameof(MCArautoConnection)
                };
                var trayUpdatePayload = new TrayIconUpdatePayload
                {
                    IsConnected = isConnected,
                    Message = message,
                    PendingMessagesCount = client?.PendingMessageCount ?? 0
                };
                arautoMessage.SetContent(trayUpdatePayload);

                var response = await _mediator.SendToServiceAsync(arautoMessage);
            }
            catch (Exception)
            {
            }
        }

        private async Task UpdatePassavanteStatus(bool isActive)
        {
            // Uses the same event name but sets only PassavanteServerActive, leaving the other
            // payload fields at their defaults.
            try
            {
                var arautoMessage = new ArautoMessage
                {
                    EventName = "service:connectionStatusChanged",
                    SenderName = nameof(MCArautoConnection)
                };
                var trayUpdatePayload = new TrayIconUpdatePayload
                {
                    PassavanteServerActive = isActive
                };
                arautoMessage.SetContent(trayUpdatePayload);

                var response = await _mediator.SendToServiceAsync(arautoMessage);
            }
            catch (Exception)
            {
            }
        }

        private async Task MonitorQueueCountAsync(CancellationToken cancellationToken)
        {
            // Starting at -1 makes the first poll send whatever count exists, for example 0. After
            // that a message goes out only when the count changes: polls reading 3, 3, 5 send 3
            // and then 5.
            int lastQueueCount = -1;
            while (!cancellationToken.IsCancellationRequested)
            {
                try
                {
                    var currentQueueCount = client?.PendingMessageCount ?? 0;
                    if (currentQueueCount != lastQueueCount)
                    {
                        var arautoMessage = new ArautoMessage
                        {
                            EventName = "service:connectionStatusChanged",
                            SenderName = nameof(MCArautoConnection)
                        };
                        var trayUpdatePayload = new TrayIconUpdatePayload
                        {
                            PendingMessagesCount = currentQueueCount
                        };
                        arautoMessage.SetContent(trayUpdatePayload);

                        await _mediator.SendToServiceAsync(arautoMessage);
                        // Updated only after the send returns, so a send that throws is retried on
                        // the next pass.
                        lastQueueCount = currentQueueCount;
                    }

                    // Cancellation of this delay is caught below and ends the loop.
                    await Task.Delay(TimeSpan.FromSeconds(2), cancellationToken);
                }
                catch (OperationCanceledException)
                {
                    break;
                }
                catch (Exception)
                {
                }
            }
        }

        private async Task OnMessageReceived(ArautoMessage msg)
        {
            // Both the notification:new branch and the general path pass the message unchanged to
            // the mediator's OnArautoMessageReceived subscribers. Errors are logged and not
            // rethrown to the client.
            try
            {
                // Handle special notification messages for tray icon
                if (msg.EventName == "notification:new")
                {
                    await _mediator.ForwardArautoMessageToServiceAsync(msg);
                    return;
                }

                // Forward message to MCSingletonClient for processing
                await _mediator.ForwardArautoMessageToServiceAsync(msg);
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error processing message: {ex}");
            }
        }

        private async Task OnInstanceTargetMessageReceived(string instanceId, ArautoMessage msg)
        {
            // The target instance comes from the message's ContextReference, not from instanceId.
            // A reference that parses as a Guid is sent to that one local instance. Anything else,
            // such as an empty reference, is broadcast to every connected local instance.
            try
            {
                // Forward message directly to the specific instance
                if (Guid.TryParse(msg.ContextReference, out var targetClientId))
                {
                    if (client?.ChildsTransmitter is not null)
                    {
                        await client.ChildsTransmitter.SendMessageToInstanceAsync(targetClientId, msg);
                    }
                }
                else
                {
                    // Fallback: broadcast if ID is invalid
                    if (client?.ChildsTransmitter is not null)
                    {
                        await client.ChildsTransmitter.BroadcastMessageAsync(msg);
                    }
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error processing instance message: {ex}");
            }
        }

        private async Task OnPassavanteMessageReceived(Guid senderId, ArautoMessage msg)
        {
            try
            {
                // Messages from local instances go to the same service event as hub messages.
                // senderId is only logged and is not passed on.
                Console.WriteLine($"Received Passavante message {msg.EventName} from local instance {senderId}");
                
                // Forward to MCService for processing
                Console.WriteLine($"Forwarding Passavante message {msg.EventName} from {senderId} to MCService for processing");
                await _mediator.ForwardArautoMessageToServiceAsync(msg);
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error processing Passavante message: {ex}");
            }
        }

        private async Task OnPassavanteClientConnected(Guid clientId)
        {
            // Connect and disconnect both recount the live total instead of adjusting a counter,
            // so a missed or repeated event cannot skew the reported number.
            await UpdateRunningInstancesCount();
        }

        private async Task OnPassavanteClientDisconnected(Guid clientId)
        {
            await UpdateRunningInstancesCount();
        }

        private async Task UpdateRunningInstancesCount()
        {
            try
            {
                // The count is read only when the transmitter is the concrete PassavanteServer;
                // otherwise no update is sent. At startup this runs before the hub connects, so it
                // reports local instances that are already attached.
                if (client?.ChildsTransmitter is Arauto.Client.Passavante.PassavanteServer passavanteClient)
                {
                    int instanceCount = passavanteClient.ConnectedClientsCount;
                    var arautoMessage = new ArautoMessage
                    {
                        EventName = "local:service:updateRunningInstances",
                        SenderName = nameof(MCArautoConnection)
                    };
                    var runninginstancesPayload = new RunningInstancesPayload
                    {
                        Count = instanceCount
                    };
                    arautoMessage.SetContent(runninginstancesPayload);

                    var response = await _mediator.SendToServiceAsync(arautoMessage);
                }
            }
            catch (Exception)
            {
            }
        }

        private async Task OnArautoConnectionClosed(Exception? error)
        {
            try
            {
                // A close without an exception reports "Connection lost: Unknown reason".
                string message = $"{error?.Message ?? "Unknown reason"}";
                await UpdateArautoHubStatus(isConnected: false, message: $"Connection lost: {message}");
            }
            catch (Exception)
            {
            }
        }

        private async Task OnArautoConnectionReconnected(string? connectionId)
        {
            try
            {
                await UpdateArautoHubStatus(isConnected: true, message: "Reconnected to Arauto Hub");
            }
            catch (Exception)
            {
            }
        }
    }
}
