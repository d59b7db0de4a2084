/*
 * Runs the updater as a Windows service host with one background worker. It first takes a
 * machine-wide named mutex, and a second launched process exits before building a host.
 */
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Hosting.WindowsServices;

using System;
using System.Threading;
using System.Threading.Tasks;

namespace SybeTia.Updater;

public static class Program
{
    /// <summary>
    /// The Global\ prefix puts the mutex in the machine-wide namespace, so a copy started in
    /// another user session also finds it.
    /// </summary>
    private const string SingleInstanceMutexName = @"Global\SybeTia_Updater_SingleInstance";

    public static async Task Main(string[] args)
    {
        // Mutex para garantir única instância do serviço de atualização
        using var singleInstanceMutex = new Mutex(true, SingleInstanceMutexName, out bool createdNew);

        // Se já existe instância rodando, sai silenciosamente
        if (!createdNew)
            return;

        var builder = Host.CreateApplicationBuilder(args);

        builder.Services.AddWindowsService(options =>
        {
            options.ServiceName = "SybeTia_BackgroundUpdater";
        });

        builder.Services.AddHostedService<UpdaterBackgroundService>();

        var host = builder.Build();

        await host.RunAsync().ConfigureAwait(false);
    }
}
