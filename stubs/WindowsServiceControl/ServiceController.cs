// Stand-in for the Windows service control manager (System.ServiceProcess), written from the callers in
// this project. It works on what Windows keeps in the registry for each service,
// HKLM\SYSTEM\CurrentControlSet\Services\NAME with ImagePath and Start: GetServices lists those keys,
// Start runs the ImagePath program, Stop ends it, and Status is Running while a process of that program
// runs. Mono's registry gives key names back in lower case, so a service's name is taken from the
// DisplayName value that its installer writes, where there is one.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.Win32;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        StartPending = 2,
        StopPending = 3,
        Running = 4,
        ContinuePending = 5,
        PausePending = 6,
        Paused = 7,
    }

    public class ServiceController
    {
        internal const string ServicesKey = @"SYSTEM\CurrentControlSet\Services";

        public ServiceController()
        {
            MachineName = ".";
        }

        public string MachineName { get; set; }
        public string ServiceName { get; set; }

        public static ServiceController[] GetServices()
        {
            using (RegistryKey services = Registry.LocalMachine.OpenSubKey(ServicesKey))
            {
                if (services == null)
                    return new ServiceController[0];
                return services.GetSubKeyNames().Select(name =>
                {
                    using (RegistryKey service = services.OpenSubKey(name))
                        return new ServiceController { ServiceName = (service.GetValue("DisplayName") as string) ?? name };
                }).ToArray();
            }
        }

        public ServiceControllerStatus Status
        {
            get { return FindProcess() != null ? ServiceControllerStatus.Running : ServiceControllerStatus.Stopped; }
        }

        public void Refresh()
        {
        }

        public void Start()
        {
            string arguments;
            string program = ImagePath(out arguments);
            Process.Start(new ProcessStartInfo(program, arguments)
            {
                UseShellExecute = false,
                WorkingDirectory = Path.GetDirectoryName(program),
            });
        }

        public void Stop()
        {
            Process process = FindProcess();
            if (process == null)
                throw new InvalidOperationException("The service " + ServiceName + " is not running.");
            process.Kill();
            process.WaitForExit();
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            DateTime end = DateTime.UtcNow + timeout;
            while (Status != desiredStatus)
            {
                if (DateTime.UtcNow > end)
                    throw new TimeoutException("The service " + ServiceName + " did not reach the status " + desiredStatus + ".");
                Thread.Sleep(100);
            }
        }

        /// <summary>The program and its arguments from the service's ImagePath ("program" args).</summary>
        private string ImagePath(out string arguments)
        {
            using (RegistryKey service = Registry.LocalMachine.OpenSubKey(ServicesKey + "\\" + ServiceName))
            {
                string imagePath = service == null ? null : service.GetValue("ImagePath") as string;
                if (string.IsNullOrEmpty(imagePath))
                    throw new InvalidOperationException("The service " + ServiceName + " is not installed.");
                imagePath = imagePath.Trim();
                int end = imagePath.StartsWith("\"") ? imagePath.IndexOf('"', 1) : imagePath.IndexOf(' ');
                if (end < 0)
                    end = imagePath.Length;
                arguments = end < imagePath.Length ? imagePath.Substring(end + 1).Trim() : string.Empty;
                return imagePath.Substring(0, end).Trim('"');
            }
        }

        private Process FindProcess()
        {
            string arguments;
            string name = Path.GetFileNameWithoutExtension(ImagePath(out arguments));
            return Process.GetProcessesByName(name).FirstOrDefault(p => !p.HasExited);
        }
    }
}
