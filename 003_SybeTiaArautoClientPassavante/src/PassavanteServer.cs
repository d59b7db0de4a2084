/*
 * Accepts named-pipe clients in a loop, wraps each connection under a fresh Guid in a concurrent
 * dictionary, and runs one read loop per client that parses newline-delimited JSON into
 * ArautoMessage and raises MessageReceived. Sends serialize the message once and write it through
 * each target connection's lock. A connection that ends, disconnects or fails a write is removed
 * from the dictionary. Whichever path removes it disposes it and raises OnClientDisconnected.
 * Nothing is accepted until Start is called. DisposeAsync cancels the shared token, waits for the
 * listener and disposes the connections still registered.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text;
using System.Text.Json;
using System.Threading;
using System.Threading.Tasks;
using SybeTia.Arauto.SharedLib;

namespace SybeTia.Arauto.Client.Passavante
{
    public sealed class PassavanteServer : IAsyncDisposable, IPassavanteServer
    {
        /// <summary>
        /// Shared by reads and writes; case-insensitive matching lets incoming property names
        /// differ in casing, and only properties, not fields, are serialized.
        /// </summary>
        private static readonly JsonSerializerOptions _jsonOptions = new()
        {
            PropertyNameCaseInsensitive = true,
            DefaultIgnoreCondition = System.Text.Json.Serialization.JsonIgnoreCondition.Never,
            IncludeFields = false
        };

        // Connection wrapper to keep writer and reader
        private sealed class PipeConnection : IAsyncDisposable
        {
            /// <summary>
            /// Assigned when the wrapper is built; it is the key in _clients and the id handed to
            /// every event and targeted send.
            /// </summary>
            public Guid Id { get; } = Guid.NewGuid();
            private readonly NamedPipeServerStream _pipe;
            public StreamWriter Writer { get; }
            public StreamReader Reader { get; }
            public bool IsConnected => _pipe.IsConnected;

            /// <summary>
            /// One permit, so a broadcast and a targeted send to the same client cannot interleave
            /// their lines on the pipe.
            /// </summary>
            private readonly SemaphoreSlim _writeLock = new(1, 1);

            public PipeConnection(NamedPipeServerStream pipe)
            {
                _pipe = pipe;
                // leaveOpen keeps the pipe alive when the writer or reader is disposed, since
                // DisposeAsync disposes the pipe itself; AutoFlush is off because
                // WriteMessageAsync flushes once per complete line.
                Writer = new StreamWriter(_pipe, Encoding.UTF8, 8192, leaveOpen: true)
                {
                    AutoFlush = false
                };
                // Detects the encoding from a byte order mark if the client sends one, otherwise
                // reads UTF-8.
                Reader = new StreamReader(_pipe, Encoding.UTF8, true, 8192, leaveOpen: true);
            }

            /// <summary>
            /// Frames each message as one line: the JSON text plus the writer's newline, which is
            /// what ReadLineAsync on the other end splits on.
            /// </summary>
            public async Task WriteMessageAsync(string jsonMessage)
            {
                await _writeLock.WaitAsync();
                try
                {
                    await Writer.WriteLineAsync(jsonMessage);
                    await Writer.FlushAsync();
                }
                finally
                {
                    _writeLock.Release();
                }
            }

            /// <summary>
            /// Writer and reader go before the pipe they wrap, and the lock goes last. The writer's
            /// final flush fails on a pipe the client has closed; the pipe is disposed all the same.
            /// </summary>
            public async ValueTask DisposeAsync()
            {
                try { Writer.Dispose(); } catch (IOException) { }
                Reader.Dispose();
                await _pipe.DisposeAsync();
                _writeLock.Dispose();
            }
        }

        /// <summary>
        /// One token for the listener and every read loop; it is cancelled only by DisposeAsync.
        /// </summary>
        private readonly CancellationTokenSource _cts = new();
        private Task? _serverTask;
        private readonly PassavanteServerOptions _options;
        private readonly ConcurrentDictionary<Guid, PipeConnection> _clients = new();

        /// <summary>
        /// Shorthand for CurrentUser scope with the given pipe name.
        /// </summary>
        public PassavanteServer(string PipeName)
            : this(new PassavanteServerOptions
            {
                PipeName = PipeName,
                Scope = PassavantePipeScope.CurrentUser
            })
        {
        }

        public PassavanteServer(PassavanteServerOptions options)
        {
            _options = options ?? throw new ArgumentNullException(nameof(options));

            // Empty or whitespace-only names are rejected here, including the options' default
            // empty name.
            if (string.IsNullOrWhiteSpace(_options.PipeName))
                throw new ArgumentException("PipeName must be provided.", nameof(options));
        }

        public event Func<Guid, ArautoMessage, Task>? MessageReceived;
        public event Func<Guid, Task>? OnNewClientConnected;
        public event Func<Guid, Task>? OnClientDisconnected;

        public int ConnectedClientsCount => _clients.Count;

        /// <summary>
        /// Returns at once; the accept loop runs on the thread pool and its task is awaited by
        /// DisposeAsync.
        /// </summary>
        public void Start()
        {
            _serverTask = Task.Run(() => ListenForConnectionsAsync(_cts.Token));
        }

        private async Task ListenForConnectionsAsync(CancellationToken token)
        {
            // Each pass creates a new server instance and waits for one client, so after a client
            // is handed off a fresh instance listens; MaxAllowedServerInstances lets them all
            // share one name.
            while (!token.IsCancellationRequested)
            {
                try
                {
                    var pipeServer = CreateServerStream();

                    // Wait for a client to connect
                    // Disposing the waiting stream on cancellation ends the wait where the token
                    // alone does not (Mono's pipes ignore it once the wait has begun).
                    using (token.Register(pipeServer.Dispose))
                        await pipeServer.WaitForConnectionAsync(token);

                    // OnNewClientConnected is awaited below before the read loop starts, so a slow
                    // handler delays accepting the next client.
                    var connection = new PipeConnection(pipeServer);

                    // Add client to our pool
                    _clients.TryAdd(connection.Id, connection);

                    // Notify new client connected
                    if (OnNewClientConnected != null)
                        await OnNewClientConnected(connection.Id);

                    // Handle client reads in a detached task
                    _ = Task.Run(
                        () => ProcessClientMessagesAsync(connection, token),
                        token);
                }
                catch (OperationCanceledException)
                {
                    // If disposing the waiting stream surfaces as some other exception instead,
                    // the general catch's delay throws on the cancelled token and breaks the loop
                    // as well.
                    break;
                }
                catch (Exception)
                {
                    // Pause before the next attempt so a persistent failure does not spin the loop.
                    try
                    {
                        // One second between attempts; cancelling the token ends the pause and the
                        // loop.
                        await Task.Delay(TimeSpan.FromSeconds(1), token);
                    }
                    catch (OperationCanceledException)
                    {
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// LocalMachine builds an explicit ACL; any other scope uses the runtime's default pipe
        /// security.
        /// </summary>
        private NamedPipeServerStream CreateServerStream()
        {
            if (_options.Scope == PassavantePipeScope.LocalMachine)
            {
                // Grants full control to LocalSystem and Administrators, and read/write to
                // Authenticated Users only when AllowAuthenticatedUsers is set, which it is by
                // default.
                var security = new PipeSecurity();

                // Almighty: LocalSystem (Services run as this account)
                security.AddAccessRule(new PipeAccessRule(
                    new SecurityIdentifier(WellKnownSidType.LocalSystemSid, null),
                    PipeAccessRights.FullControl,
                    AccessControlType.Allow));
                // Almighty: Local Administrators
                security.AddAccessRule(new PipeAccessRule(
                    new SecurityIdentifier(WellKnownSidType.BuiltinAdministratorsSid, null),
                    PipeAccessRights.FullControl,
                    AccessControlType.Allow));
                // Super: Authenticated Users (All local users who log in)
                if (_options.AllowAuthenticatedUsers)
                {
                    security.AddAccessRule(new PipeAccessRule(
                        new SecurityIdentifier(WellKnownSidType.AuthenticatedUserSid, null),
                        PipeAccessRights.ReadWrite,
                        AccessControlType.Allow));
                }

                // 8192-byte in and out buffers, no inheritable handle, and no extra access rights
                // beyond the ACL.
                return new NamedPipeServerStream(
                    _options.PipeName,
                    PipeDirection.InOut,
                    NamedPipeServerStream.MaxAllowedServerInstances,
                    PipeTransmissionMode.Byte,
                    PipeOptions.Asynchronous,
                    8192,
                    8192,
                    // Mono has no pipe ACLs and refuses any; the pipe is then its own file's.
                    OperatingSystem.IsWindows() ? security : null,
                    HandleInheritability.None,
                    (PipeAccessRights)0);
            }

            // Default fallback to CurrentUser
            return new NamedPipeServerStream(
                _options.PipeName,
                PipeDirection.InOut,
                NamedPipeServerStream.MaxAllowedServerInstances,
                PipeTransmissionMode.Byte,
                PipeOptions.Asynchronous);
        }

        /// <summary>
        /// Runs until end of stream, an empty line, cancellation or any error, then unregisters the
        /// connection in finally.
        /// </summary>
        private async Task ProcessClientMessagesAsync(PipeConnection connection, CancellationToken token)
        {
            try
            {
                while (connection.IsConnected && !token.IsCancellationRequested)
                {
                    // Read one JSON message per line
                    string? line = await connection.Reader.ReadLineAsync(token);

                    // A blank line is treated the same as end of stream, so a client that sends
                    // one is disconnected.
                    if (line is null || string.IsNullOrEmpty(line))
                        break; // Client disconnected

                    // Fire and forget handlers to not block listening
                    if (MessageReceived != null)
                    {
                        try
                        {
                            // Lines are only parsed while a handler is subscribed; otherwise they
                            // are read and dropped. Malformed JSON is swallowed and the loop reads
                            // the next line.
                            var messageObject = JsonSerializer.Deserialize<ArautoMessage>(line, _jsonOptions);
                            if (messageObject is not null)
                            {
                                // The handler runs on the thread pool so a slow one does not stall
                                // reading; messages from one client may therefore be handled
                                // concurrently and finish out of order.
                                _ = Task.Run(async () =>
                                {
                                    try
                                    {
                                        await MessageReceived(connection.Id, messageObject);
                                    }
                                    catch (Exception)
                                    {
                                    }
                                });
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (OperationCanceledException)
            {
                // Expected on shutdown
            }
            catch (Exception)
            {
            }
            finally
            {
                // TryRemove makes this and RemoveClientAsync exclusive: if a failed send already
                // removed the connection, it is not disposed twice and the event is not raised
                // twice.
                if (_clients.TryRemove(connection.Id, out _))
                {
                    await connection.DisposeAsync();

                    if (OnClientDisconnected != null)
                        await OnClientDisconnected(connection.Id);
                }
            }
        }

        /// <summary>
        /// Serializes once and writes to all registered clients concurrently; with no clients it
        /// completes at once.
        /// </summary>
        public async Task BroadcastMessageAsync(ArautoMessage message)
        {
            string jsonMessage = JsonSerializer.Serialize(message, _jsonOptions);

            // Iterates a snapshot of the values, so connections removed mid-broadcast do not
            // disturb the enumeration. Every failure removes that client, and no exception reaches
            // the caller.
            var writeTasks = _clients.Values.Select(async conn =>
            {
                try
                {
                    if (!conn.IsConnected)
                    {
                        // If disconnected, remove now
                        await RemoveClientAsync(conn.Id);
                        return;
                    }

                    await conn.WriteMessageAsync(jsonMessage);
                }
                catch (IOException)
                {
                    await RemoveClientAsync(conn.Id);
                }
                catch (Exception)
                {
                    await RemoveClientAsync(conn.Id);
                }
            });

            // Run all message writes simultaneously and wait for them
            await Task.WhenAll(writeTasks);
        }

        /// <summary>
        /// Ids not in _clients are skipped silently. A duplicated id writes the message twice to
        /// that client, one line after the other under its lock.
        /// </summary>
        public async Task SendMessageToInstancesAsync(Guid[] InstanceIds, ArautoMessage message)
        {
            string jsonMessage = JsonSerializer.Serialize(message, _jsonOptions);

            var writeTasks = InstanceIds.Select(async instanceId =>
            {
                if (_clients.TryGetValue(instanceId, out var conn))
                {
                    try
                    {
                        if (!conn.IsConnected)
                        {
                            await RemoveClientAsync(instanceId);
                            return;
                        }

                        await conn.WriteMessageAsync(jsonMessage);
                    }
                    catch (IOException)
                    {
                        await RemoveClientAsync(instanceId);
                    }
                    catch (Exception)
                    {
                        await RemoveClientAsync(instanceId);
                    }
                }
            });

            await Task.WhenAll(writeTasks);
        }

        /// <summary>
        /// Unknown ids are a no-op, and serialization happens only once a connection is found.
        /// </summary>
        public async Task SendMessageToInstanceAsync(Guid instanceId, ArautoMessage message)
        {
            if (_clients.TryGetValue(instanceId, out var conn))
            {
                string jsonMessage = JsonSerializer.Serialize(message, _jsonOptions);

                try
                {
                    if (!conn.IsConnected)
                    {
                        await RemoveClientAsync(instanceId);
                        return;
                    }

                    await conn.WriteMessageAsync(jsonMessage);
                }
                catch (IOException)
                {
                    await RemoveClientAsync(instanceId);
                }
                catch (Exception)
                {
                    await RemoveClientAsync(instanceId);
                }
            }
        }

        /// <summary>
        /// Dispose and handler exceptions are swallowed here, so a failing OnClientDisconnected
        /// cannot fail the send that triggered the removal.
        /// </summary>
        private async Task RemoveClientAsync(Guid clientId)
        {
            if (_clients.TryRemove(clientId, out var connection))
            {
                try
                {
                    await connection.DisposeAsync();
                }
                catch { /* ignore dispose errors */ }

                if (OnClientDisconnected != null)
                {
                    try
                    {
                        await OnClientDisconnected(clientId);
                    }
                    catch { }
                }
            }
        }

        /// <summary>
        /// Cancels first so read loops and the accept wait stop, awaits the listener with its
        /// errors ignored, then disposes connections still in _clients before releasing the token
        /// source.
        /// </summary>
        public async ValueTask DisposeAsync()
        {
            _cts.Cancel();
            if (_serverTask != null)
            {
                try { await _serverTask; } catch { }
            }

            foreach (var client in _clients.Values)
            {
                await client.DisposeAsync();
            }
            _cts.Dispose();
        }
    }
}
