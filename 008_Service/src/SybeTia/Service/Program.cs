using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib;
using System;
using System.Threading;
using System.Threading.Tasks;

namespace SybeTia.Service
{
    public class Program
    {
        public static void Main(string[] args)
        {
            // Named mutex so only one copy of the service runs. A second process finds it already
            // taken and exits at once.
            MCContext.InstanceMutex = new Mutex(true, Arauto.Client.SharedLib.Passavante.Consts.SingletonClient_Name, out bool instantiate);
            if (!instantiate)
                return;

            try
            {
                // Add a delay to allow the application to be able to start in case of being launched automatically at system startup
                Thread.Sleep(TimeSpan.FromSeconds(30));
                var builder = Host.CreateApplicationBuilder(args);
                builder.Services.AddSingleton<IArautoMediator, ArautoMediator>();
                builder.Services.AddSingleton<MCService>();
                // One shared MCService instance serves as both the IMCService registration and the
                // hosted service, so it is only constructed once.
                builder.Services.AddSingleton<CCLib.Interface.IMCService>(sp => sp.GetRequiredService<MCService>());
                builder.Services.AddHostedService(sp => sp.GetRequiredService<MCService>());
                builder.Services.AddHostedService<MCArautoConnection>();
                var host = builder.Build();
                // Run blocks on this thread, which owns the mutex released below.
                host.Run();
            }
            finally
            {
                // Releases the mutex after the host stops.
                MCContext.InstanceMutex?.ReleaseMutex();
            }
        }
    }
}
