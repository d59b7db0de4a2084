/*
 * Reads installer progress from a named pipe as newline-delimited JSON and republishes each
 * message as an event. Start launches a background loop that connects as a read-only client to the
 * pipe named in the runtime options, retrying every half second until the server appears. Stop
 * cancels that loop through the shared token source. Each parsed message raises
 * OnProgressReceived, and a done or error message ends the loop for good.
 */
using System.IO.Pipes;
using System.Text;
using System.Text.Json;

namespace SybeTia.UpdateFollowUp;

class InstallerProgressReceiver
{
    private CancellationTokenSource _cts;
    private readonly UpdateFollowUpRuntimeOptions _runtimeOptions;

    public event EventHandler<ProgressPipeMessage> OnProgressReceived;
    public event EventHandler OnConnected;
    public event EventHandler OnDisconnected;

    public InstallerProgressReceiver(UpdateFollowUpRuntimeOptions runtimeOptions)
    {
        _runtimeOptions = runtimeOptions;
    }

    public void Start()
    {
        _cts = new CancellationTokenSource();
        _ = Task.Run(() => ConnectionLoopAsync(_cts.Token));
    }

    public void Stop()
    {
        _cts?.Cancel();
    }

    private async Task ConnectionLoopAsync(CancellationToken ct)
    {
        while (!ct.IsCancellationRequested)
        {
            try
            {
                using var client = new NamedPipeClientStream(".", _runtimeOptions.PipeName, PipeDirection.In);
                // Waits at most 500 ms; a missing server throws TimeoutException, which the catch
                // below treats as a reason to retry.
                await client.ConnectAsync(500, ct);

                OnConnected?.Invoke(this, EventArgs.Empty);

                using var reader = new StreamReader(client, Encoding.UTF8);
                while (client.IsConnected && !reader.EndOfStream && !ct.IsCancellationRequested)
                {
                    var line = await reader.ReadLineAsync(ct);
                    if (string.IsNullOrWhiteSpace(line)) continue;

                    var msg = JsonSerializer.Deserialize<ProgressPipeMessage>(line);
                    if (msg != null)
                    {
                        OnProgressReceived?.Invoke(this, msg);
                        // Returning here, unlike a broken connection, stops all further reconnect
                        // attempts.
                        if (msg.done || msg.error) return;
                    }
                }
            }
            catch (TimeoutException) { /* retry */ }
            catch (OperationCanceledException) { break; }
            catch (Exception)
            {
                OnDisconnected?.Invoke(this, EventArgs.Empty);
                // continue to retry
            }

            await Task.Delay(500, ct);
        }
    }
}
