/*
 * Controls one Windows service by name through ServiceController. Every method opens a fresh
 * controller, catches all exceptions, and reports the outcome through a bool or a status rather
 * than throwing, with progress written to the console. A status read that fails counts as Stopped,
 * so IsServiceRunning gives false for a missing service. RestartService chains StopService and
 * StartService with a one-second pause. RestartServiceAsync does the same steps inline on one
 * controller with a two-second pause, and it blocks its caller and returns a bool like the others.
 */
using System;
using System.Windows.Threading;

namespace SybeTia.CCLib.Helpers
{
    public class WINServiceManager
    {
        /// <summary>
        /// This value is set once in the constructor and is used by every method to open its
        /// controller.
        /// </summary>
        private string ServiceName { get; init; }
        public WINServiceManager(string serviceName) 
        {
            this.ServiceName = serviceName;
        }

        public bool IsServiceInstalled()
        {
            try
            {
                var serviceController = new System.ServiceProcess.ServiceController(this.ServiceName);
                // Reading DisplayName makes the controller look the service up. A lookup failure
                // throws and lands in the catch, which reports false.
                var service = serviceController.DisplayName;
                return true;
            }
            catch
            {
                return false;
            }
        }

        public System.ServiceProcess.ServiceControllerStatus GetServiceStatus()
        {
            try
            {
                var serviceController = new System.ServiceProcess.ServiceController(this.ServiceName);
                return serviceController.Status;
            }
            catch
            {
                // Any failure, including a service that isn't there, maps to Stopped, so callers
                // can't tell a missing service from a stopped one.
                return System.ServiceProcess.ServiceControllerStatus.Stopped;
            }
        }

        public bool StartService()
        {
            try
            {
                var serviceController = new System.ServiceProcess.ServiceController(this.ServiceName);

                // A running service counts as success without calling Start again.
                if (serviceController.Status == System.ServiceProcess.ServiceControllerStatus.Running)
                {
                    Console.WriteLine("Service is already running.");
                    return true;
                }

                Console.WriteLine("Starting SybeTia service...");
                serviceController.Start();
                // WaitForStatus throws once the 10 seconds pass. The catch then returns false even
                // though the service may still be on its way to Running.
                serviceController.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(10));
                Console.WriteLine("Service started successfully.");
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error starting service: {ex.Message}");
                return false;
            }
        }

        public bool StopService()
        {
            try
            {
                var serviceController = new System.ServiceProcess.ServiceController(this.ServiceName);

                // A stopped service counts as success without calling Stop.
                if (serviceController.Status == System.ServiceProcess.ServiceControllerStatus.Stopped)
                {
                    Console.WriteLine("Service is already stopped.");
                    return true;
                }

                Console.WriteLine("Stopping SybeTia service...");
                serviceController.Stop();
                // This wait has the same 10-second limit; a timeout is caught and returns false.
                serviceController.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(10));
                Console.WriteLine("Service stopped successfully.");
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error stopping service: {ex.Message}");
                return false;
            }
        }

        /// <summary>
        /// A failed stop returns false without going on to the start attempt.
        /// </summary>
        public bool RestartService()
        {
            try
            {
                var serviceController = new System.ServiceProcess.ServiceController(this.ServiceName);

                // A service in any state other than Stopped, including a pending one, goes through
                // StopService. A false result there ends the restart before any start is tried.
                if (serviceController.Status != System.ServiceProcess.ServiceControllerStatus.Stopped)
                {
                    if (!StopService())
                    {
                        return false;
                    }
                }

                // StartService opens its own controller, so it reads the status fresh after this
                // pause.
                System.Threading.Thread.Sleep(1000);
                return StartService();
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error restarting service: {ex.Message}");
                return false;
            }
        }

        public bool IsServiceRunning()
        {
            return GetServiceStatus() == System.ServiceProcess.ServiceControllerStatus.Running;
        }

        public bool RestartServiceAsync()
        {
            try
            {
                var serviceController = new System.ServiceProcess.ServiceController(this.ServiceName);

                // Here Stop and its wait are called directly, so a timeout goes straight to the
                // catch below.
                if (serviceController.Status != System.ServiceProcess.ServiceControllerStatus.Stopped)
                {
                    Console.WriteLine("Stopping SybeTia service for restart...");
                    serviceController.Stop();
                    serviceController.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(10));
                }

                System.Threading.Thread.Sleep(2000);

                Console.WriteLine("Starting SybeTia service...");
                serviceController.Start();
                // The restart only reports success once Running is reached within 10 seconds.
                serviceController.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(10));
                Console.WriteLine("Service restarted successfully.");
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error restarting service: {ex.Message}");
                return false;
            }
        }
    }
}
