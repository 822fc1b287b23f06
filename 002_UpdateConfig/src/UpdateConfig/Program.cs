using System;
using System.Windows.Forms;

namespace UpdateConfig
{
    /// <summary>
    /// Starts the configurator window. The installer starts the program with an argument, kept in
    /// strInstall; otherwise strInstall is empty.
    /// </summary>
    static class Program
    {
        public static string strInstall = string.Empty;

        [STAThread]
        static void Main(string[] args)
        {
            if (args.Length > 0)
            {
                strInstall = args[0];
            }
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new UpdateAppConfig());
        }
    }
}
