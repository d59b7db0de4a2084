/*
 * Runs as a hosted background service that owns the singleton client and the inner-view manager
 * and drives authentication at startup. The constructor publishes the instance through
 * MCContext.SERVICE and passes the shared mediator to the client. ExecuteAsync retries Connect
 * every 30 seconds until it succeeds or the host stops. It then starts the startup update workflow
 * once and idles until shutdown.
 */
using System;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Extensions.Hosting;
using SybeTia.CCLib;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib.Interface;
using SybeTia.SingletonClient;
using SybeTia.AppInnerView.Lib;

namespace SybeTia.Service
{
    public class MCService : BackgroundService, IMCService
    {
        public IMCSingletonClient CLIENT => _Client;
        private MCSingletonClient _Client { get; set; }

        public IMCAppInnerView APPINNERVIEW => _AppInnerViewManager;
        private MCAppInnerViewManager _AppInnerViewManager { get; set; }

        private static readonly TimeSpan AuthRetryDelay = TimeSpan.FromSeconds(30);

        public MCService(IArautoMediator mediator)
        {
            MCContext.SERVICE = this;
            _Client = new MCSingletonClient(mediator);
            _AppInnerViewManager = new MCAppInnerViewManager();
        }

        public object? ExtraData { get; set; }

        protected override async Task ExecuteAsync(CancellationToken stoppingToken)
        {
            Console.WriteLine("MCService background service starting.");

            while (!stoppingToken.IsCancellationRequested)
            {
                try
                {
                    Console.WriteLine("MCService attempting authentication...");
                    var authenticated = await CLIENT.Connect(this);
                    if (authenticated)
                    {
                        Console.WriteLine("MCService authentication successful.");
                        // The workflow is started without being awaited, so ExecuteAsync moves on
                        // to idle while the workflow runs with the stopping token.
                        _Client.StartStartupUpdateWorkflowAsync(stoppingToken);
                        break;
                    }

                    Console.WriteLine($"MCService authentication failed. Retrying in {AuthRetryDelay.TotalSeconds} seconds...");
                }
                catch (Exception ex)
                {
                    Console.WriteLine($"MCService authentication error: {ex.Message}");
                    Console.WriteLine(ex);
                }

                try
                {
                    await Task.Delay(AuthRetryDelay, stoppingToken);
                }
                catch (OperationCanceledException)
                {
                    break;
                }
            }

            // The loop exits both on success and on cancellation, and this check tells the two
            // apart. Cancellation takes precedence even if authentication has just succeeded.
            if (stoppingToken.IsCancellationRequested)
            {
                Console.WriteLine("MCService stopping before authentication completed.");
                return;
            }

            Console.WriteLine("MCService is now running and authenticated.");
            // Keeps ExecuteAsync pending for the host's lifetime; it ends only when stoppingToken
            // cancels.
            await Task.Delay(Timeout.Infinite, stoppingToken);
        }
    }
}
