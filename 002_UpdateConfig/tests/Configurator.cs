using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Xceed.Grid;

namespace UpdateConfig.Tests
{
    /// <summary>Opens the configurator as its user does and works its controls; runs inside Ui.Run.</summary>
    public static class Configurator
    {
        public const string ServiceName = "FENROTOR Process Monitor Service";
        public const string SoftwareKey = @"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service";
        public const string ServiceKey = @"SYSTEM\CurrentControlSet\Services\" + ServiceName;
        public static readonly string ProcessesFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            + "/FENROTOR World/FENROTOR Process Monitor Service/Processes.xml";
        public static readonly string ServiceConfig = Ui.Folder + ServiceName + ".exe.config";
        public static readonly string OwnConfig = Ui.Folder + ServiceName + " Configurator.exe.config";
        private static readonly string Shipped = Ui.Folder + "shipped/";

        /// <summary>Not configured, no service, no Processes.xml, both config files as shipped.</summary>
        public static void Fresh()
        {
            Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\FENROTOR World", false);
            Registry.LocalMachine.DeleteSubKeyTree(ServiceKey, false);
            StopService();
            if (File.Exists(ProcessesFile))
                File.Delete(ProcessesFile);
            File.Copy(Shipped + "service.config", ServiceConfig, true);
            File.Copy(Shipped + "own.config", OwnConfig, true);
        }

        public static UpdateAppConfig Open()
        {
            UpdateAppConfig form = new UpdateAppConfig();
            form.Show();
            Ui.Pump(300);
            return form;
        }

        public static T Get<T>(Form form, string name) where T : Control
        {
            return Ui.Find<T>(form, name);
        }

        public static void Click(Form form, string button)
        {
            Get<Button>(form, button).PerformClick();
            Ui.Pump(300);
        }

        public static DataGridView View(GridControl grid)
        {
            return (DataGridView)grid.Controls[0];
        }

        /// <summary>Types a value into a cell of the grid's view, as the user does, and ends the edit.</summary>
        public static void Type(GridControl grid, int row, string field, object value)
        {
            DataGridView view = View(grid);
            view.Focus();
            view.CurrentCell = view[view.Columns[field].Index, row];
            view.BeginEdit(true);
            if (view.EditingControl is ComboBox)
                ((ComboBox)view.EditingControl).SelectedValue = value;
            else if (view.EditingControl != null)
                view.EditingControl.Text = Convert.ToString(value);
            else
                view.CurrentCell.Value = value;
            view.EndEdit();
            Ui.Pump(100);
        }

        /// <summary>Presses keys (X key names) in the active window, as its user does.</summary>
        public static void Press(string keys)
        {
            Xdotool("key " + keys);
        }

        /// <summary>Moves the mouse pointer over a cell of the grid's view; column -1 is the row's selector.</summary>
        public static void PointAt(GridControl grid, int row, int column)
        {
            Rectangle cell = View(grid).GetCellDisplayRectangle(column, row, true);
            Point centre = View(grid).PointToScreen(new Point(cell.X + cell.Width / 2, cell.Y + cell.Height / 2));
            Xdotool("mousemove " + centre.X + " " + centre.Y);
        }

        /// <summary>Clicks a cell of the grid's view with the mouse; column -1 is the row's selector.</summary>
        public static void ClickCell(GridControl grid, int row, int column)
        {
            PointAt(grid, row, column);
            Xdotool("click 1");
        }

        /// <summary>Sends pointer and key events through the X server with xdotool while the form handles its messages.</summary>
        private static void Xdotool(string arguments)
        {
            using (Process process = Process.Start(new ProcessStartInfo("xdotool", arguments) { UseShellExecute = false }))
            {
                while (!process.HasExited)
                    Ui.Pump(20);
            }
            Ui.Pump(300);
        }

        /// <summary>Adds a process as its user does, through the insertion row of the processes grid.</summary>
        public static void AddProcess(Form form, string name)
        {
            GridControl grid = Get<GridControl>(form, "gridSetProcesses");
            Type(grid, grid.DataRows.Count, "Process Name", name);
            Press("Return");
        }

        public static void RegisterService()
        {
            Run(Ui.Folder + ServiceName + ".exe", "/install");
        }

        /// <summary>The service stand-in's processes that this test run started, itself or through the configurator.</summary>
        public static Process[] ServiceProcesses()
        {
            int self = Process.GetCurrentProcess().Id;
            return Process.GetProcessesByName(ServiceName).Where(p => ParentId(p) == self).ToArray();
        }

        /// <summary>The parent's id from /proc/ID/stat ("id (name) state parent ..."); 0 once the process is gone.</summary>
        private static int ParentId(Process process)
        {
            try
            {
                string stat = File.ReadAllText("/proc/" + process.Id + "/stat");
                return int.Parse(stat.Substring(stat.LastIndexOf(')') + 2).Split(' ')[1]);
            }
            catch (IOException)
            {
                return 0;
            }
        }

        public static void StopService()
        {
            foreach (Process process in ServiceProcesses())
            {
                process.Kill();
                process.WaitForExit();
            }
        }

        public static void Run(string program, string arguments)
        {
            using (Process process = Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false }))
                process.WaitForExit();
        }

        public static object Value(string key, string name)
        {
            using (RegistryKey registry = Registry.LocalMachine.OpenSubKey(key))
                return registry == null ? null : registry.GetValue(name);
        }
    }
}
