/*
 * Bridges a SignalR hub connection and a local pipe server of child instances. Messages from child
 * instances are tagged with their sender id and forwarded to the hub through a retrying queue, and
 * hub events from a fixed list are raised to subscribers. The hub URL carries the stored session
 * token in its query, so a token change needs a fresh connection. On a 401 during start, or after
 * the connection closes, the client logs in again, rebuilds and restarts the connection, and sends
 * the new token to every child instance. Construction starts the pipe server and the queue loop
 * but not the hub, so StartAsync must follow.
 */
namespace SybeTia.Arauto.Client;

using System.Text;
using System.Text.Json;
using System.Web;
using Microsoft.AspNetCore.SignalR.Client;
using SybeTia.Arauto.Client.Passavante;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib;
using SybeTia.CCLib.Storage;

public class ArautoClient : IAsyncDisposable
{
    /// <summary>
    /// Replaced, not reused, by each BuildConnection call, so any code holding it must read the
    /// field again after a session renewal.
    /// </summary>
    private HubConnection _connection;
    /// <summary>
    /// Hub address as last built, with the session token in its query.
    /// </summary>
    private Uri _hubUri;
    private readonly PassavanteServer _passavanteTransmitter;
    private readonly ArautoClientOptions _options;

    // Message Queue Variables
    private readonly Queue<PendingMessage> _messageQueue = new();
    /// <summary>
    /// Guards _messageQueue, which is touched by callers, the background loop, the reconnect
    /// handler and delayed retry tasks alike.
    /// </summary>
    private readonly SemaphoreSlim _queueLock = new(1, 1);
    /// <summary>
    /// Cancelled and then awaited in DisposeAsync to end the 100 ms drain loop.
    /// </summary>
    private CancellationTokenSource _processingCts;
    private Task _queueProcessingTask;
    /// <summary>
    /// Attempts per message, with timeouts and other errors counted together; the fifth failure
    /// faults the sender's task.
    /// </summary>
    private readonly int _maxRetries = 5;
    /// <summary>
    /// Base of the retry backoff, doubled for each further failed attempt.
    /// </summary>
    private readonly int _baseRetryDelayMs = 1000;

    public IPassavanteServer ChildsTransmitter => _passavanteTransmitter;

    /// <summary>
    /// Options and the connection are checked and built first, so a bad Url throws before the pipe
    /// server starts listening.
    /// </summary>
    public ArautoClient(ArautoClientOptions options)
    {
        _options = options ?? throw new ArgumentNullException(nameof(options));
        
        if (string.IsNullOrWhiteSpace(_options.Url))
        {
            throw new ArgumentException("Url must be provided in ArautoClientOptions", nameof(options));
        }

        // Build the initial Hub Connection
        BuildConnection();

        // Initializing passavantes
        _passavanteTransmitter = new PassavanteServer(options.PipeName);
        // Handlers are attached before Start, so no early message or connection arrives unhandled.
        _passavanteTransmitter.MessageReceived += OnMessageReceivedFromPassavante;
        _passavanteTransmitter.OnNewClientConnected += OnNewClientConnected;
        _passavanteTransmitter.OnClientDisconnected += OnClientDisconnected;
        _passavanteTransmitter.Start();

        // Start background queue processor
        _processingCts = new CancellationTokenSource();
        // The loop only sends while connected, so messages queued before StartAsync wait until the
        // hub is up.
        _queueProcessingTask = Task.Run(() => ProcessMessageQueueAsync(_processingCts.Token));
    }

    /// <summary>
    /// Creates or Refreshes the HubConnection using current SybeTia Access Tokens.
    /// </summary>
    private void BuildConnection()
    {
        if (!Uri.TryCreate(_options.Url, UriKind.Absolute, out var uri))
        {
            throw new ArgumentException($"Invalid URL provided: '{_options.Url}'", nameof(_options));
        }

        var builder = new UriBuilder(uri);
        var query = HttpUtility.ParseQueryString(builder.Query);

        // Grab the latest token from SybeTia storage
        var currentToken = CCLib.Helpers.RegManager.GetPropValue(CCLib.Const.MCRegKey_e.Session);

        // With no stored token the URL goes out without access_token, and a 401 on start is then
        // handled by StartAsync.
        if (!string.IsNullOrEmpty(currentToken))
        {
            // This will automatically URL-encode the raw JWT base64 string
            query["access_token"] = currentToken;
        }

        builder.Query = query.ToString();
        _hubUri = builder.Uri;

        // Each build registers the Closed, Reconnecting and Reconnected handlers and all routes on
        // the new instance, because subscriptions on the old instance do not carry over.
        _connection = new HubConnectionBuilder()
            .WithUrl(_hubUri, httpOptions =>
            {
                if (_options.Headers != null)
                {
                    foreach (var header in _options.Headers)
                    {
                        // Option headers apply to the hub's HTTP requests, while the token travels
                        // in the query.
                        httpOptions.Headers.Add(header.Key, header.Value);
                    }
                }
            })
            .WithAutomaticReconnect(new InfiniteRetryPolicy())
            .Build();

        _connection.Closed += OnConnectionClosedAsync;
        _connection.Reconnecting += OnConnectionReconnectingAsync;
        _connection.Reconnected += OnConnectionReconnectedAsync;

        RegisterEventRoutes();
    }

    /// <summary>
    /// Handles when the SignalR client is definitively closed and evaluates errors for session expiration.
    /// </summary>
    private async Task OnConnectionClosedAsync(Exception? error)
    {
        // Subscribers are told first, and their exceptions are logged so that the renewal below
        // still runs.
        if (ConnectionClosed is not null)
        {
            try
            {
                await ConnectionClosed.Invoke(error);
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error in ConnectionClosed event handler: {ex}");
            }
        }

        // 401 Unauthorized / Session Expired check. A reconnect refused with 401 ends the
        // retries, and SignalR then closes with an OperationCanceledException.
        if (error is HttpRequestException httpEx && httpEx.Message.Contains("401") || error is OperationCanceledException)
        {
            // Any OperationCanceledException also takes this path, not only one following a
            // refused reconnect.
            Console.WriteLine("Connection closed due to possible expired session. Attempting to renew session...");

            try
            {
                // LogIn is expected to leave the new token in storage, which is read back on the
                // next line; BuildConnection later reads the same stored value.
                var renewalSucceeded = await MCContext.SERVICE?.CLIENT.AuthController.LogIn();
                var newToken = CCLib.Helpers.RegManager.GetPropValue(CCLib.Const.MCRegKey_e.Session);

                if (renewalSucceeded && !string.IsNullOrEmpty(newToken))
                {
                    Console.WriteLine("Session renewed successfully. Rebuilding and restarting connection...");

                    await MCContext.SERVICE?.CLIENT.DataController.Load();

                    // Writes back the value just read, so the stored session matches the token
                    // broadcast below.
                    CCLib.Helpers.RegManager.SetPropValue(CCLib.Const.MCRegKey_e.Session, newToken);

                    // 1. Dispose the old dead connection instance
                    await _connection.DisposeAsync();

                    // 2. Rebuild the connection (pulls the new token + updates URL)
                    BuildConnection();

                    // 3. Start the connection again
                    await StartAsync();
                    // Flushes at once rather than waiting for the next 100 ms tick of the
                    // background loop.
                    await ProcessQueuedMessagesAsync();

                    var renewMessage = new ArautoMessage{EventName = "device:sessionRenew" };
                    renewMessage.SetContent(newToken);
                    // Every connected child instance receives the renewed token.
                    await _passavanteTransmitter.BroadcastMessageAsync(renewMessage);
                }
                else
                {
                    Console.WriteLine("Failed to renew session. Connection will remain closed.");
                }

                newToken = null; // minimize token memory lifespan
            }
            catch (Exception ex)
            {
                Console.WriteLine($"An error occurred during session renewal or reconnection: {ex.Message}");
            }
        }
        else
        {
            // A null error means the connection was stopped rather than lost, as after StopAsync,
            // and no renewal is tried.
            if (error is not null)
            {
                Console.WriteLine($"Connection closed due to an error: {error.Message}");
            }
            else
            {
                Console.WriteLine("Connection closed without an error.");
            }
        }
    }

    #region PASSAVANTE MESSAGE DISPATCHERS ------

    /// <summary>
    /// Each message from a child instance gets the sender's id in ContextReference. locales:getAll
    /// is answered from StorageManager to that instance alone and never reaches the hub. Other
    /// messages are raised to subscribers and then forwarded. The await lasts until the hub accepts
    /// the message or its retries run out, and a failed send rethrows its TimeoutException or last
    /// error here.
    /// </summary>
    private async Task OnMessageReceivedFromPassavante(Guid senderId, ArautoMessage message)
    {
        message.ContextReference = senderId.ToString();


        if(message.EventName == "locales:getAll")
        {
            ArautoMessage response = message.CreateVariation("locales", 
                "locales:getAll:response", 
                 StorageManager.Instance.LOCALES.Content.ToList()) ;

            await _passavanteTransmitter.SendMessageToInstanceAsync(senderId, response);
            return;
        }

        // Raised fire-and-forget, so a slow or failing subscriber neither delays nor stops the
        // forward below.
        RaisePassavanteMessageReceived(senderId, message);

        await SendMessageWithConfirmationAsync(message);
    }

    /// <summary>
    /// A newly connected instance gets the current stored token at once, in the same
    /// device:sessionRenew form used for renewals.
    /// </summary>
    private async Task OnNewClientConnected(Guid connectionId)
    {
        ArautoMessage message = new ArautoMessage { EventName = "device:sessionRenew" };
        message.SetContent(CCLib.Helpers.RegManager.GetPropValue(CCLib.Const.MCRegKey_e.Session));
        await _passavanteTransmitter.SendMessageToInstanceAsync(connectionId, message);
    }

    private async Task OnClientDisconnected(Guid connectionId)
    {
    }

    /// <summary>
    /// Handler exceptions are caught inside the task and logged, because nothing awaits that task.
    /// </summary>
    private void RaisePassavanteMessageReceived(Guid senderId, ArautoMessage message)
    {
        if (PassavanteMessageReceived is null)
            return;

        _ = Task.Run(async () =>
        {
            try
            {
                await PassavanteMessageReceived.Invoke(senderId, message);
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error in PassavanteMessageReceived handler: {ex}");
            }
        });
    }

    #endregion [END] PASSAVANTE MESSAGE DISPATCHERS ------


    #region COMM SERVER ------

    /// <summary>
    /// Only a 401 HttpRequestException is handled; other start failures propagate to the caller. On
    /// 401 the session is renewed, the connection rebuilt and StartAsync called again with the same
    /// token, so a 401 on that call goes through this same catch. If renewal fails, the method
    /// returns normally with the connection not started.
    /// </summary>
    public async Task StartAsync(CancellationToken ct = default)
    {
        try
        {
            await _connection.StartAsync(ct);
        }
        catch (HttpRequestException ex) when (ex.Message.Contains("401"))
        {
            Console.WriteLine("Unauthorized! It might be expired. Attempting to refresh the session...");

            var renewalSuccessful = await MCContext.SERVICE?.CLIENT.AuthController.LogIn();
            var newToken = CCLib.Helpers.RegManager.GetPropValue(CCLib.Const.MCRegKey_e.Session);

            if (renewalSuccessful && !string.IsNullOrEmpty(newToken))
            {
                Console.WriteLine("Session refreshed! Rebuilding connection...");

                await MCContext.SERVICE?.CLIENT.DataController.Load();

                // Dispose the old dead connection
                await _connection.DisposeAsync();

                // Rebuild the connection (this re-applies the updated token from storage)
                BuildConnection();

                // Try restarting the connection
                await StartAsync(ct);

                // Notify instances that the session was renewed
                var renewMessage = new ArautoMessage { EventName = "device:sessionRenew" };
                renewMessage.SetContent(newToken);
                // Reached once the nested StartAsync returns without throwing.
                await _passavanteTransmitter.BroadcastMessageAsync(renewMessage);
            }
            else
            {
                Console.WriteLine("Session refresh failed. Unable to connect.");
            }
        }
    }

    /// <summary>
    /// Queued messages stay in the queue after a stop, because the loop sends only while connected.
    /// </summary>
    public async Task StopAsync(CancellationToken ct = default) => await _connection.StopAsync(ct);

    #endregion [END] COMM SERVER ------

    #region MESSAGE QUEUE SYSTEM ------

    /// <summary>
    /// The returned task completes with true once InvokeAsync succeeds, or faults with a
    /// TimeoutException or the last error after five failed attempts. It never completes with
    /// false. ct only bounds the wait for the queue lock, and once queued the message cannot be
    /// withdrawn through it. While the hub is disconnected, the task stays pending.
    /// </summary>
    public async Task<bool> SendMessageWithConfirmationAsync(ArautoMessage message, CancellationToken ct = default)
    {
        var pendingMessage = new PendingMessage
        {
            Message = message,
            RetryCount = 0,
            TaskCompletionSource = new TaskCompletionSource<bool>()
        };

        await _queueLock.WaitAsync(ct);
        try
        {
            _messageQueue.Enqueue(pendingMessage);
        }
        finally
        {
            _queueLock.Release();
        }

        return await pendingMessage.TaskCompletionSource.Task;
    }

    /// <summary>
    /// Handles when the connection successfully reconnects. Cascades the event and flushes pending queued messages.
    /// </summary>
    private async Task OnConnectionReconnectedAsync(string connectionId)
    {
        if (ConnectionReconnected is not null)
        {
            try
            {
                await ConnectionReconnected.Invoke(connectionId);
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error in ConnectionReconnected event handler: {ex}");
            }
        }

        await ProcessQueuedMessagesAsync();
    }

    /// <summary>
    /// Each pass's errors are logged and the loop goes on. Cancellation during the delay ends the
    /// loop normally, which lets DisposeAsync await the task without an exception.
    /// </summary>
    private async Task ProcessMessageQueueAsync(CancellationToken ct)
    {
        while (!ct.IsCancellationRequested)
        {
            try
            {
                await Task.Delay(100, ct);
                await ProcessQueuedMessagesAsync();
            }
            catch (OperationCanceledException)
            {
                break;
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error in message queue processing: " + ex.Message);
            }
        }
    }

    /// <summary>
    /// Takes the whole queue under the lock and sends outside it, so callers can keep enqueueing
    /// during slow sends. The loop, the reconnect handler and renewal can run passes at once, but
    /// each message is dequeued by one pass only. Messages in a batch go out one after another in
    /// queue order.
    /// </summary>
    private async Task ProcessQueuedMessagesAsync()
    {
        // When not connected nothing is dequeued, so messages keep waiting instead of using up
        // retries.
        if (_connection?.State != HubConnectionState.Connected)
            return;

        var messagesToProcess = new List<PendingMessage>();

        await _queueLock.WaitAsync();
        try
        {
            while (_messageQueue.Count > 0)
            {
                messagesToProcess.Add(_messageQueue.Dequeue());
            }
        }
        finally
        {
            _queueLock.Release();
        }

        foreach (var pendingMessage in messagesToProcess)
        {
            await ProcessSingleMessageAsync(pendingMessage);
        }
    }

    /// <summary>
    /// The hub method name is the message's EventName, and the message is its single argument.
    /// </summary>
    private async Task ProcessSingleMessageAsync(PendingMessage pendingMessage)
    {
        try
        {
            // Each attempt is bounded by 30 s, and the timeout surfaces as
            // OperationCanceledException.
            using var cts = new CancellationTokenSource(TimeSpan.FromSeconds(30));
            await _connection.InvokeAsync(pendingMessage.Message.EventName, pendingMessage.Message, cts.Token);

            pendingMessage.TaskCompletionSource.TrySetResult(true);
            Console.WriteLine("Message sent successfully: " + pendingMessage.Message.EventName);
        }
        catch (OperationCanceledException)
        {
            Console.WriteLine("Message send timeout (30s) for: " + pendingMessage.Message.EventName);
            pendingMessage.RetryCount++;

            if (pendingMessage.RetryCount >= _maxRetries)
            {
                Console.WriteLine($"Message failed after {_maxRetries} retries: {pendingMessage.Message.EventName}. Reason: Timeout");
                pendingMessage.TaskCompletionSource.TrySetException(
                    new TimeoutException($"Message failed to send after {_maxRetries} retries due to timeout"));
            }
            else
            {
                // A first failed attempt waits 1000 ms, the second 2000, the third 4000 and the
                // fourth 8000; the fifth failure is final.
                var delayMs = _baseRetryDelayMs * (int)Math.Pow(2, pendingMessage.RetryCount - 1);
                Console.WriteLine($"Message send timeout (attempt {pendingMessage.RetryCount}/{_maxRetries}): {pendingMessage.Message.EventName}. Retrying in {delayMs}ms");
                // The wait runs outside the processing pass so the rest of the batch is not held
                // up. Afterwards the message is requeued behind newer ones and sent by a later
                // pass once connected.
                _ = Task.Run(async () =>
                {
                    await Task.Delay(delayMs);
                    await RequeueMessageAsync(pendingMessage);
                });
            }
        }
        catch (Exception ex)
        {
            pendingMessage.RetryCount++;

            // Any other exception follows the same count and backoff, and the sender's task faults
            // with the last error seen.
            if (pendingMessage.RetryCount >= _maxRetries)
            {
                Console.WriteLine($"Message failed after {_maxRetries} retries: {pendingMessage.Message.EventName}. Error: {ex.Message}");
                pendingMessage.TaskCompletionSource.TrySetException(ex);
            }
            else
            {
                var delayMs = _baseRetryDelayMs * (int)Math.Pow(2, pendingMessage.RetryCount - 1);
                Console.WriteLine($"Message send failed (attempt {pendingMessage.RetryCount}/{_maxRetries}): {pendingMessage.Message.EventName}. Retrying in {delayMs}ms. Error: {ex.Message}");
                _ = Task.Run(async () =>
                {
                    await Task.Delay(delayMs);
                    await RequeueMessageAsync(pendingMessage);
                });
            }
        }
    }

    /// <summary>
    /// Appends at the tail, behind any messages queued in the meantime.
    /// </summary>
    private async Task RequeueMessageAsync(PendingMessage message)
    {
        await _queueLock.WaitAsync();
        try
        {
            _messageQueue.Enqueue(message);
        }
        finally
        {
            _queueLock.Release();
        }
    }

    /// <summary>
    /// Counts only queued messages, not ones being sent or waiting out a retry delay.
    /// </summary>
    public int PendingMessageCount => _messageQueue.Count;

    /// <summary>
    /// Links a message to its retry count and to the task its sender awaits; the same instance
    /// travels through every retry.
    /// </summary>
    private class PendingMessage
    {
        public ArautoMessage Message { get; set; }
        public int RetryCount { get; set; }
        public TaskCompletionSource<bool> TaskCompletionSource { get; set; }
    }

    #endregion [END] MESSAGE QUEUE SYSTEM ------

    /// <summary>
    /// Stops the drain loop first and waits for it. Then it unhooks the hub handlers, so disposing
    /// the connection does not run OnConnectionClosedAsync and its renewal. Last it disposes the
    /// pipe server, connection, lock and token source.
    /// </summary>
    public async ValueTask DisposeAsync()
    {
        _processingCts?.Cancel();
        if (_queueProcessingTask != null)
        {
            try { await _queueProcessingTask; } catch (OperationCanceledException) { }
        }

        if (_connection is not null)
        {
            _connection.Closed -= OnConnectionClosedAsync;
            _connection.Reconnecting -= OnConnectionReconnectingAsync;
            _connection.Reconnected -= OnConnectionReconnectedAsync;
        }

        _passavanteTransmitter.MessageReceived -= OnMessageReceivedFromPassavante;
        _passavanteTransmitter.OnNewClientConnected -= OnNewClientConnected;

        await _passavanteTransmitter.DisposeAsync();
        await _connection.DisposeAsync();

        _queueLock?.Dispose();
        _processingCts?.Dispose();
    }

    #region HUB METHODS AND EVENTS ------

    #region SERVER -> CLIENT Events

    /// <summary>
    /// Receives each routed hub message, with the message's ContextReference as first argument.
    /// </summary>
    public event Func<string, ArautoMessage, Task> InstanceTargetMessageReceived;
    /// <summary>
    /// Receives each routed hub message after InstanceTargetMessageReceived has finished with it.
    /// </summary>
    public event Func<ArautoMessage, Task> DefaultMethod; // default events case
    public event Func<Guid, ArautoMessage, Task> PassavanteMessageReceived;

    /// <summary>
    /// Declared async void because SignalR's On takes an Action here, so every exception is caught
    /// inside, where it could not reach a caller. If InstanceTargetMessageReceived throws,
    /// DefaultMethod is skipped for that message.
    /// </summary>
    private async void DefaultEventsResponseEvent(ArautoMessage message)
    {
        try
        {
            if (InstanceTargetMessageReceived is not null)
            {
                await InstanceTargetMessageReceived.Invoke(message.ContextReference, message);
            }

            if (DefaultMethod is not null)
            {
                await DefaultMethod.Invoke(message);
            }
        }
        catch (Exception ex)
        {
            Console.WriteLine($"Error in server message handler: {ex}");
        }
    }

    public event Func<Exception?, Task> ConnectionClosed;
    public event Func<string?, Task> ConnectionReconnected;

    /// <summary>
    /// Raises ConnectionClosed with the reconnect cause, so its subscribers hear of each start of
    /// automatic reconnection as well as of final closes.
    /// </summary>
    private async Task OnConnectionReconnectingAsync(Exception? exception)
    {
        if (ConnectionClosed is not null)
        {
            try
            {
                await ConnectionClosed.Invoke(exception);
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error in ConnectionClosed event handler: {ex}");
            }
        }
    }

    /// <summary>
    /// Registry of all routes x services.. This is the function calling all events from server side
    /// </summary>
    private void RegisterEventRoutes()
    {
        // Every listed server event goes to DefaultEventsResponseEvent, and a server event not
        // listed here has no handler on this client. BuildConnection calls this for each new
        // connection instance.
        List<string> eventNames = new()
        {
            "generic:heartbeat",
            "generic",
            "notification:new",
            "blog:getAll:response",
            "blog:updated",
            "tool:getOwn:response",
            "tool:updated",
            "device:sessionRenew",
            "device:statusUpdate",
            "section:appLoad:response",
            "service:connectionStatusChanged",
            "post:getAll:response",
            "post:updated",
            "training:getAll:response",
            "training:updated",
            "webinar:getAll:response",
            "webinar:updated",
            "solution:getAll:response",
            "license:getOwn:response",
            "license:updated",
            "issue:own:response",
            "issue:updated",
            "issue:notListedProducts:response",
            "issue:createRequest:response",
            "version:getAll:response",
            "version:checkForUpdates:response"
        };

        foreach (var eventName in eventNames)
        {
            _connection.On<ArautoMessage>(eventName, DefaultEventsResponseEvent);
        }
    }

    #endregion [END] SERVER -> CLIENT Events


    #region CLIENT -> SERVER Events

    private Uri GetNotificationMarkAsReadApiUri()
    {
        var baseUrlPath = _hubUri.AbsolutePath;

        // Remove the SignalR hub path segment if present.
        if (baseUrlPath.EndsWith("/arautoHub", StringComparison.OrdinalIgnoreCase))
        {
            baseUrlPath = baseUrlPath[..^"/arautoHub".Length];
        }

        // Normalize and enforce single separator.
        baseUrlPath = baseUrlPath.TrimEnd('/');

        // Build the fully qualified path of the mark-as-read endpoint.
        var targetPath = baseUrlPath + "/api/Notification/MarkNotificationAsRead";

        if (!targetPath.StartsWith('/'))
        {
            targetPath = "/" + targetPath;
        }

        var builder = new UriBuilder(_hubUri)
        {
            Path = targetPath,
            Query = string.Empty
        };

        return builder.Uri;
    }

    private async Task<bool> MarkNotificationAsReadViaApiAsync(ArautoMessage message, CancellationToken ct = default)
    {
        if (string.IsNullOrWhiteSpace(message.JSONPayload))
        {
            return false;
        }

        try
        {
            using var httpClient = new HttpClient();

            if (_options.Headers is not null)
            {
                foreach (var header in _options.Headers)
                {
                    httpClient.DefaultRequestHeaders.TryAddWithoutValidation(header.Key, header.Value);
                }
            }

            var token = CCLib.Helpers.RegManager.GetPropValue(CCLib.Const.MCRegKey_e.Session);
            if (!string.IsNullOrWhiteSpace(token))
            {
                httpClient.DefaultRequestHeaders.Authorization = new System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", token);
            }

            using var content = new StringContent(message.JSONPayload, Encoding.UTF8, "application/json");
            using var response = await httpClient.PostAsync(GetNotificationMarkAsReadApiUri(), content, ct);

            if (!response.IsSuccessStatusCode)
            {
                return false;
            }

            var payload = await response.Content.ReadAsStringAsync(ct);
            if (string.IsNullOrWhiteSpace(payload))
            {
                return true;
            }

            if (bool.TryParse(payload, out var booleanResult))
            {
                return booleanResult;
            }

            return JsonSerializer.Deserialize<bool>(payload);
        }
        catch (Exception ex)
        {
            Console.WriteLine("Error sending notification mark-as-read through API: " + ex.Message);
            return false;
        }
    }

    #endregion [END] CLIENT -> SERVER Events
    #endregion [END] HUB METHODS AND EVENTS ------

    /// <summary>
    /// Reconnects without limit, waiting 1, 2, 4, 8 and 16 s for PreviousRetryCount 0 to 4, then 30
    /// s for every later attempt, since 2^5 = 32 is capped at 30.
    /// </summary>
    private class InfiniteRetryPolicy : IRetryPolicy
    {
        public TimeSpan? NextRetryDelay(RetryContext retryContext)
        {
            // A refused token is refused on every retry: giving up closes the connection, and
            // OnConnectionClosedAsync renews the session.
            if (retryContext.RetryReason is HttpRequestException httpEx && httpEx.Message.Contains("401")) return null;
            return TimeSpan.FromSeconds(Math.Min(Math.Pow(2, retryContext.PreviousRetryCount), 30));
        }
    }
}
