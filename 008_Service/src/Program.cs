/*
 * Runs a generic host with MCService as its hosted service, but only when this process is first to
 * create the named mutex, so a second launch exits at once.
 */
using System.Threading;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using SybeTia.Service;

internal class Program
{
    static void Main(string[] args)
    {
        Mutex? mutex = null;
        const string mutexName = "SybeTia.Service";
        // Requesting initial ownership means the creating process holds the mutex until release.
        mutex = new Mutex(true, mutexName, out var mutexCreated);

        if (!mutexCreated) // SybeTia.Service is already running.
            return;

        try
        {
            var builder = Host.CreateApplicationBuilder(args);
            builder.Services.AddHostedService<MCService>();

            var host = builder.Build();
            host.Run();
        }
        finally
        {
            // Runs after the host stops, even on an exception, so a later launch can acquire the
            // mutex.
            mutex?.ReleaseMutex();
        }
    }
}
