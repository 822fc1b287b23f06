// Stand-in for the FENROTOR Process Monitor Service, which is not part of this code: it reads
// "FENROTOR Process Monitor Service.exe.config" from its own folder, listens on this machine at the port
// and path of the endpoint address there (system.serviceModel/services/service/endpoint/@address), and
// answers the configurator's SOAP calls testConnection and GetClassCrypt. Its licence record always
// refuses: not registered, no company, no demo date, no error.
// "/install" registers it as Windows' installer does, under
// HKLM\SYSTEM\CurrentControlSet\Services\FENROTOR Process Monitor Service (ImagePath, Start, DisplayName).
// Its program is a link to the Mono runtime named after the service, which runs this stand-in: so the
// service's process has the service's name, as on Windows.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using Microsoft.Win32;

namespace ProcessMonitorService
{
    public static class Program
    {
        private const string ServiceName = "FENROTOR Process Monitor Service";

        public static int Main(string[] args)
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            if (args.Length > 0 && args[0] == "/install")
            {
                string host = Path.Combine(folder, ServiceName);
                string runtime = "/proc/" + Process.GetCurrentProcess().Id + "/exe";
                if (Run("ln", "-fL", runtime, host) != 0 && Run("cp", "-fL", runtime, host) != 0)
                    return 1;
                using (RegistryKey service = Registry.LocalMachine.CreateSubKey(@"SYSTEM\CurrentControlSet\Services\" + ServiceName))
                {
                    service.SetValue("ImagePath", "\"" + host + "\" \"" + Path.Combine(folder, ServiceName + ".exe") + "\"");
                    service.SetValue("Start", 3);
                    service.SetValue("DisplayName", ServiceName);
                }
                Console.WriteLine(ServiceName + " is registered.");
                return 0;
            }

            XmlDocument config = new XmlDocument();
            config.Load(Path.Combine(folder, ServiceName + ".exe.config"));
            Uri address = new Uri(config.SelectSingleNode("//system.serviceModel/services/service/endpoint/@address").Value);
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://+:" + address.Port + address.AbsolutePath.TrimEnd('/') + "/");
            listener.Start();
            Console.WriteLine(ServiceName + " listens at " + address);
            while (true)
                Answer(listener.GetContext());
        }

        private static int Run(string program, params string[] arguments)
        {
            using (Process process = Process.Start(new ProcessStartInfo(program, "\"" + string.Join("\" \"", arguments) + "\"") { UseShellExecute = false }))
            {
                process.WaitForExit();
                return process.ExitCode;
            }
        }

        private static void Answer(HttpListenerContext context)
        {
            string action = (context.Request.Headers["SOAPAction"] ?? string.Empty).Trim('"');
            action = action.Substring(action.LastIndexOf('/') + 1);
            string body;
            if (action == "testConnection")
            {
                body = "<testConnectionResponse xmlns=\"http://tempuri.org/\" />";
            }
            else if (action == "GetClassCrypt")
            {
                body = "<GetClassCryptResponse xmlns=\"http://tempuri.org/\"><GetClassCryptResult>"
                    + "<bRegistered>false</bRegistered><dDemoDate2>0001-01-01T00:00:00</dDemoDate2>"
                    + "</GetClassCryptResult></GetClassCryptResponse>";
            }
            else
            {
                context.Response.StatusCode = 500;
                body = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>Unknown action: "
                    + System.Security.SecurityElement.Escape(action) + "</faultstring></soap:Fault>";
            }
            byte[] envelope = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>"
                + "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                + body + "</soap:Body></soap:Envelope>");
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = envelope.Length;
            context.Response.OutputStream.Write(envelope, 0, envelope.Length);
            context.Response.Close();
        }
    }
}
