using System;
using System.IO;
using System.IO.Pipes;
using System.Text;
using System.Text.Json;
using System.Threading;
using System.Threading.Tasks;
using SybeTia.Arauto.Client.SharedLib.Passavante;
using SybeTia.Arauto.SharedLib;

namespace SybeTia.Arauto.Passavante.Client
{
    /// <summary>
    /// The client end of PassavanteServer's pipe: one ArautoMessage per line, as JSON in UTF-8.
    /// </summary>
    public sealed class PassavanteClient : IAsyncDisposable
    {
        private const int ConnectTimeoutMs = 5000;
        private const int ProbeTimeoutMs = 1000;

        private static readonly JsonSerializerOptions _jsonOptions = new()
        {
            PropertyNameCaseInsensitive = true
        };

        private readonly string _pipeName;
        private readonly CancellationTokenSource _cts = new();
        private readonly SemaphoreSlim _writeLock = new(1, 1);
        private NamedPipeClientStream? _pipe;
        private StreamWriter? _writer;
        private Task? _readTask;

        /// <summary>
        /// A null name means the service's pipe.
        /// </summary>
        public PassavanteClient(string? pipeName)
        {
            _pipeName = pipeName ?? Consts.Service_PipeName;
        }

        /// <summary>
        /// Raised for each message read, in the order received.
        /// </summary>
        public event Func<ArautoMessage, Task>? MessageReceived;

        /// <summary>
        /// True while connected and reading.
        /// </summary>
        public bool IsStarted => _readTask is { IsCompleted: false } && _pipe is { IsConnected: true };

        /// <summary>
        /// Whether the server accepts a connection; the probe connection is closed at once.
        /// </summary>
        public async Task<bool> TryConnectToNamedPipeAsync()
        {
            if (IsStarted)
                return true;

            try
            {
                using var probe = new NamedPipeClientStream(".", _pipeName, PipeDirection.InOut, PipeOptions.Asynchronous);
                await probe.ConnectAsync(ProbeTimeoutMs);
                return probe.IsConnected;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Connects and starts reading in the background; throws when the server does not answer.
        /// </summary>
        public void Start()
        {
            var pipe = new NamedPipeClientStream(".", _pipeName, PipeDirection.InOut, PipeOptions.Asynchronous);
            try
            {
                pipe.Connect(ConnectTimeoutMs);
            }
            catch
            {
                pipe.Dispose();
                throw;
            }

            _pipe?.Dispose();
            _pipe = pipe;
            _writer = new StreamWriter(pipe, new UTF8Encoding(false), 8192, leaveOpen: true);
            _readTask = Task.Run(() => ReadMessagesAsync(pipe, _cts.Token));
        }

        private async Task ReadMessagesAsync(NamedPipeClientStream pipe, CancellationToken token)
        {
            try
            {
                // The server's writer starts with a byte order mark, which the reader drops.
                using var reader = new StreamReader(pipe, Encoding.UTF8, true, 8192, leaveOpen: true);
                while (!token.IsCancellationRequested)
                {
                    string? line = await reader.ReadLineAsync();
                    if (line is null)
                        break; // Server closed the pipe

                    ArautoMessage? message;
                    try
                    {
                        message = string.IsNullOrWhiteSpace(line) ? null : JsonSerializer.Deserialize<ArautoMessage>(line, _jsonOptions);
                    }
                    catch (JsonException)
                    {
                        continue;
                    }

                    var handler = MessageReceived;
                    if (message is not null && handler is not null)
                    {
                        try
                        {
                            await handler(message);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (Exception)
            {
                // The pipe broke or was disposed.
            }
        }

        /// <summary>
        /// Writes the message as one line; throws when not started or when the write fails.
        /// </summary>
        public async Task SendMessageAsync(ArautoMessage message)
        {
            var writer = _writer ?? throw new InvalidOperationException("PassavanteClient is not started.");
            string json = JsonSerializer.Serialize(message, _jsonOptions);

            await _writeLock.WaitAsync();
            try
            {
                await writer.WriteLineAsync(json);
                await writer.FlushAsync();
            }
            finally
            {
                _writeLock.Release();
            }
        }

        public async ValueTask DisposeAsync()
        {
            _cts.Cancel();
            try { _writer?.Dispose(); } catch { }
            _pipe?.Dispose();
            if (_readTask != null)
            {
                try { await _readTask; } catch { }
            }
            _writer = null;
            _cts.Dispose();
        }
    }
}
