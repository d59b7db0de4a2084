/*
 * Runs as a hosted worker that listens on a local-machine pipe for "version:updatenow" requests
 * and installs the given file without user interaction. A request runs at once, or after a delay
 * if its ScheduleTime is in the future. It then passes a zero-wait semaphore, so one install runs
 * at a time and any other request gets a busy reply. An accepted install copies the file into a
 * staging folder under common application data, checks its signature there and runs it with fixed
 * silent switches and a private temp folder. Progress and a final response go back to the sender
 * over the same pipe.
 */
using SybeTia.Arauto.Client.Passavante;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Helpers;

using Microsoft.Extensions.Hosting;

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Threading.Tasks;

using static SybeTia.Arauto.Client.SharedLib.Passavante.Consts;

namespace SybeTia.Updater;

/// <summary>
/// Serviço em background responsável pela execução silenciosa de atualizações do SybeTia.
/// </summary>
public sealed class UpdaterBackgroundService : BackgroundService
{
    private readonly PassavanteServer _server;
    /// <summary>
    /// Copied from the host's stopping token when ExecuteAsync starts and used to cancel scheduled
    /// delays, the staging copy and the lock wait on shutdown.
    /// </summary>
    private CancellationToken _serviceToken;
    /// <summary>
    /// One permit is shared by immediate and scheduled requests. It is tried with zero wait, so a
    /// second request is refused rather than queued.
    /// </summary>
    private readonly SemaphoreSlim _updateExecutionLock = new(1, 1);

    /// <summary>
    /// Inicializa uma nova instância do <see cref="UpdaterBackgroundService"/>.
    /// </summary>
    public UpdaterBackgroundService()
    {
        // Any authenticated local user may connect and request an update. The signature check
        // later decides whether the file is ever run.
        var options = new PassavanteServerOptions
        {
            AllowAuthenticatedUsers = true,
            PipeName = Updater_PipeName,
            Scope = PassavantePipeScope.LocalMachine
        };

        _server = new PassavanteServer(options);
        // Subscribed here and removed in StopAsync before the server is disposed.
        _server.MessageReceived += OnPassavanteMessageReceivedAsync;
    }

    /// <summary>
    /// Executa o servidor Passavante e mantém o serviço em execução até cancelamento.
    /// </summary>
    /// <param name="stoppingToken">Token de cancelamento do host.</param>
    protected override async Task ExecuteAsync(CancellationToken stoppingToken)
    {
        _serviceToken = stoppingToken;

        _server.Start();

        try
        {
            // The infinite delay keeps ExecuteAsync alive while the server handles messages.
            // Cancellation ends it as a normal stop.
            await Task.Delay(Timeout.Infinite, stoppingToken).ConfigureAwait(false);
        }
        catch (OperationCanceledException)
        {
            // Encerramento normal do serviço (StopAsync).
        }
    }

    /// <summary>
    /// Trata mensagens recebidas do pipe e valida se a mensagem é compatível com o Updater.
    /// </summary>
    private async Task OnPassavanteMessageReceivedAsync(Guid senderId, ArautoMessage message)
    {
        // Other event names, a missing payload or an empty installer path are ignored without any
        // reply.
        if (!string.Equals(message.EventName, "version:updatenow", StringComparison.OrdinalIgnoreCase))
            return;

        UpdateNowRequestPayload? request = message.GetContent<UpdateNowRequestPayload>();
        if (request == null || string.IsNullOrWhiteSpace(request.InstallerFilePath))
            return;

        // A missing ScheduleTime means now. Times are compared as local DateTime values, so a
        // ScheduleTime 30 minutes after DateTime.Now gives a 30-minute delay.
        DateTime scheduledAt = request.ScheduleTime ?? DateTime.Now;
        DateTime now = DateTime.Now;

        if (scheduledAt <= now)
        {
            await ProcessAcceptedUpdateRequestAsync(senderId, message, request).ConfigureAwait(false);
            return;
        }

        TimeSpan delay = scheduledAt - now;

        // This handler returns at once while the task waits. The lock is only tried when the delay
        // ends, so two scheduled requests are both accepted now and the later one may get a busy
        // reply when it fires. Shutdown cancels the delay and drops the update.
        _ = Task.Run(async () =>
        {
            try
            {
                await Task.Delay(delay, _serviceToken).ConfigureAwait(false);
                await ProcessAcceptedUpdateRequestAsync(senderId, message, request).ConfigureAwait(false);
            }
            catch (OperationCanceledException)
            {
                // Host encerrando: descarta update agendado.
            }
        }, _serviceToken);
    }

    private async Task ProcessAcceptedUpdateRequestAsync(Guid senderId, ArautoMessage sourceMessage, UpdateNowRequestPayload request)
    {
        // WaitAsync(0) returns false at once if an install holds the permit. For example, with two
        // requests arriving together, the first runs and the second gets the busy response with
        // Success false. A cancelled token throws OperationCanceledException instead.
        bool canRunUpdate = await _updateExecutionLock.WaitAsync(0, _serviceToken).ConfigureAwait(false);

        if (!canRunUpdate)
        {
            UpdateNowResponse busyResponse = new()
            {
                RequestId = sourceMessage.Id,
                Success = false,
                Message = "Another update is already in progress.",
                ErrorDetails = "Concurrent update requests are not allowed.",
                FilePath = request.InstallerFilePath,
                ScheduledTime = request.ScheduleTime
            };

            await SendUpdateNowResponseAsync(senderId, sourceMessage, busyResponse).ConfigureAwait(false);
            return;
        }

        UpdateNowResponse response;

        // The response is sent while the permit is still held. The finally releases it even if the
        // install or the send throws. The busy path returns before this try, so it never releases
        // a permit it did not take.
        try
        {
            response = await ExecuteInstallerUpdateAsync(senderId, sourceMessage, request).ConfigureAwait(false);
            await SendUpdateNowResponseAsync(senderId, sourceMessage, response).ConfigureAwait(false);
        }
        finally
        {
            _updateExecutionLock.Release();
        }
    }

    /// <summary>
    /// Executa o instalador com argumentos silenciosos e isolamento de diretórios.
    /// </summary>
    private async Task<UpdateNowResponse> ExecuteInstallerUpdateAsync(Guid senderId, ArautoMessage sourceMessage, UpdateNowRequestPayload request)
    {
        // One response starts as failed and is returned from every exit. Each failure sends a last
        // progress message with inProgress false at 100 percent. Success stops progress at 70 and
        // leaves the rest to the final response.
        var response = new UpdateNowResponse
        {
            RequestId = sourceMessage.Id,
            Success = false,
            FilePath = request.InstallerFilePath,
            ScheduledTime = request.ScheduleTime
        };

        await SendUpdateProgressAsync(senderId, sourceMessage, true, 5, "Update request accepted.", request.InstallerFilePath).ConfigureAwait(false);

        if (string.IsNullOrWhiteSpace(request.InstallerFilePath) || !File.Exists(request.InstallerFilePath))
        {
            response.Message = "Installer file was not found.";
            response.ErrorDetails = $"File not found: {request.InstallerFilePath}";
            await SendUpdateProgressAsync(senderId, sourceMessage, false, 100, response.Message, request.InstallerFilePath).ConfigureAwait(false);
            return response;
        }

        string secureFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SybeTia", "Updates");

        // Clears leftover .exe and .tmp files from earlier runs before the new copy is placed. It
        // swallows its own errors.
        CleanupUpdatesFolder(secureFolder);

        // Only the file name of the requested path is kept, so D:\dl\setup.exe is staged as
        // setup.exe directly inside the staging folder.
        string secureInstallerPath = Path.Combine(secureFolder, Path.GetFileName(request.InstallerFilePath));
        string secureTempFolder = Path.Combine(secureFolder, "Temp");
        string installerArgs = BuildInstallerArguments();
        
        try
        {
            await SendUpdateProgressAsync(senderId, sourceMessage, true, 15, "Staging installer to system folder.", secureInstallerPath).ConfigureAwait(false);
            Directory.CreateDirectory(secureFolder);

            // The Temp subfolder is recreated empty for each run because the installer receives it
            // as TMP and TEMP. If the delete fails, the old contents stay and staging continues.
            if (Directory.Exists(secureTempFolder))
            {
                try
                {
                    Directory.Delete(secureTempFolder, recursive: true);
                }
                catch
                {
                    // Ignore folder cleanup errors; best effort cleanup.
                }
            }

            Directory.CreateDirectory(secureTempFolder);
            // The signature is then checked on this staged copy, the same file that is executed,
            // rather than on the caller's original path.
            await FolderHelper.CopyFileAsync(request.InstallerFilePath, secureInstallerPath, _serviceToken).ConfigureAwait(false);
        }
        catch (Exception ex)
        {
            // Any staging failure, including cancellation of the copy, removes whatever copy was
            // written.
            TryDeleteFile(secureInstallerPath);

            response.Message = "Failed to stage installer file.";
            response.ErrorDetails = ex.Message;
            await SendUpdateProgressAsync(senderId, sourceMessage, false, 100, response.Message, request.InstallerFilePath).ConfigureAwait(false);
            return response;
        }

        await SendUpdateProgressAsync(senderId, sourceMessage, true, 35, "Validating installer signature.", secureInstallerPath).ConfigureAwait(false);

        TrustedInstallerSignatureValidator.SignatureValidationResult signatureValidation = TrustedInstallerSignatureValidator.Validate(secureInstallerPath);
        if (!signatureValidation.IsValid)
        {
            TryDeleteFile(secureInstallerPath);

            response.Message = "Installer signature validation failed.";
            response.ErrorDetails = signatureValidation.Error;
            await SendUpdateProgressAsync(senderId, sourceMessage, false, 100, response.Message, secureInstallerPath).ConfigureAwait(false);
            return response;
        }

        await SendUpdateProgressAsync(senderId, sourceMessage, true, 55, "Launching installer.", secureInstallerPath).ConfigureAwait(false);

        try
        {
            // RunProcess blocks this thread for up to ten minutes. A timeout surfaces as
            // TimeoutException and is reported by the catch below.
            int installerExitCode = RunProcess(secureInstallerPath, installerArgs, secureFolder, secureTempFolder);
            if (installerExitCode != 0)
            {
                response.Message = "Installer exited with a non-zero code.";
                response.ErrorDetails = $"Exit code: {installerExitCode}";
                await SendUpdateProgressAsync(senderId, sourceMessage, false, 100, response.Message, secureInstallerPath).ConfigureAwait(false);
                return response;
            }

            await SendUpdateProgressAsync(senderId, sourceMessage, true, 70, "Installer task launched successfully.", secureInstallerPath).ConfigureAwait(false);

            response.Success = true;
            response.Message = "Installer executed silently under SYSTEM context.";
            return response;
        }
        catch (Exception ex)
        {
            response.Message = "Update execution failed.";
            response.ErrorDetails = ex.Message;
            await SendUpdateProgressAsync(senderId, sourceMessage, false, 100, response.Message, secureInstallerPath).ConfigureAwait(false);
            return response;
        }
    }

    private static int RunProcess(string filename, string arguments, string secureFolder, string secureTempFolder)
    {
        // UseShellExecute must be false for the TMP and TEMP overrides in EnvironmentVariables to
        // apply to the started process.
        var startInfo = new ProcessStartInfo
        {
            FileName = filename,
            Arguments = arguments,
            WorkingDirectory = secureFolder,
            UseShellExecute = false,
            CreateNoWindow = true
        };

        startInfo.EnvironmentVariables["TMP"] = secureTempFolder;
        startInfo.EnvironmentVariables["TEMP"] = secureTempFolder;

        using Process process = Process.Start(startInfo) ?? throw new InvalidOperationException("Could not start installer process.");

        // Ten minutes is 600000 milliseconds. On timeout the whole process tree is killed, so
        // child processes the installer started stop too, and then a TimeoutException is thrown.
        if (!process.WaitForExit((int)TimeSpan.FromMinutes(10).TotalMilliseconds))
        {
            try
            {
                process.Kill(entireProcessTree: true);
            }
            catch
            {
                // Ignore kill failures; timeout was already reached.
            }

            throw new TimeoutException("Installer did not complete in time.");
        }

        return process.ExitCode;
    }

    /// <summary>
    /// Removes a staged installer that is not run; a file that can't be deleted is left.
    /// </summary>
    private static void TryDeleteFile(string path)
    {
        try
        {
            File.Delete(path);
        }
        catch
        {
            // Ignore file cleanup errors; best effort cleanup.
        }
    }

    /// <summary>
    /// Deletes only top-level *.exe and *.tmp files, leaving the Temp subfolder and any other
    /// files. A missing folder or any delete error is ignored.
    /// </summary>
    private static void CleanupUpdatesFolder(string targetFolder)
    {
        try
        {
            if (!Directory.Exists(targetFolder))
            {
                return;
            }

            var info = new DirectoryInfo(targetFolder);

            foreach (var file in info.GetFiles("*.exe"))
            {
                try
                {
                    file.Delete();
                }
                catch
                {
                    // Ignore file cleanup errors; best effort cleanup.
                }
            }

            foreach (var file in info.GetFiles("*.tmp"))
            {
                try
                {
                    file.Delete();
                }
                catch
                {
                    // Ignore file cleanup errors; best effort cleanup.
                }
            }
        }
        catch
        {
            // Ignore folder cleanup errors; best effort cleanup.
        }
    }

    /// <summary>
    /// The switches are fixed and none contains a space, so they need no quoting, and nothing from
    /// the request reaches the command line.
    /// </summary>
    private static string BuildInstallerArguments()
    {
        // Inno Setup modern silent update profile.
        // SUPPRESSMSGBOXES suppresses dialog boxes; /VERYSILENT provides clean UI-less deployment.
        // CLOSEAPPLICATIONS handles process shutdown; NORESTART prevents a system restart.
        var args = new List<string>
        {
            "/VERYSILENT",
            "/NOCANCEL",
            "/NORESTART",
            "/SUPPRESSMSGBOXES",
            "/CLOSEAPPLICATIONS",
            "/ALLUSERS",
            "/SP-"
        };

        return string.Join(" ", args);
    }

    private Task SendUpdateProgressAsync(Guid senderId, ArautoMessage sourceMessage, bool inProgress, int percentage, string message, string filePath)
    {
        // RequestId ties each progress message to the original request. The message goes only to
        // the instance that sent the request.
        var progress = new UpdateInProgressInfo
        {
            RequestId = sourceMessage.Id,
            InProgress = inProgress,
            Percentage = percentage,
            Message = message,
            FilePath = filePath
        };

        var response = sourceMessage.CreateVariation("UpdaterService", "version:updateInProgress", progress);
        return _server.SendMessageToInstanceAsync(senderId, response);
    }

    private Task SendUpdateNowResponseAsync(Guid senderId, ArautoMessage sourceMessage, UpdateNowResponse response)
    {
        // Sent once per accepted request, either after the install attempt ends or when the busy
        // check refuses it.
        var message = sourceMessage.CreateVariation("UpdaterService", "version:updatenow:response", response);
        return _server.SendMessageToInstanceAsync(senderId, message);
    }

    /// <summary>
    /// Finaliza o serviço de background e encerra o servidor Passavante.
    /// </summary>
    /// <param name="cancellationToken">Token de cancelamento fornecido pelo host.</param>
    public override async Task StopAsync(CancellationToken cancellationToken)
    {
        // Unsubscribing first stops new messages from reaching the handler while the server is
        // disposed. The base StopAsync then cancels the stopping token and waits for ExecuteAsync.
        _server.MessageReceived -= OnPassavanteMessageReceivedAsync;

        await _server.DisposeAsync().ConfigureAwait(false);
        await base.StopAsync(cancellationToken).ConfigureAwait(false);
    }

    internal static string QuoteArgument(string value)
    {
        // Wraps the value in double quotes and escapes inner quotes with a backslash, so a"b
        // becomes "a\"b".
        return "\"" + value.Replace("\"", "\\\"") + "\"";
    }
}
