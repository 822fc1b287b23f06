/*
 * Handles the configurator window's buttons: browsing for an Access database, writing the
 * monitored-process list and options to Processes.xml under the common application data folder,
 * passing server and database settings to clsUpdateConfigClass, and stopping, starting and testing
 * the Windows service. Configure is the step the others depend on. On success it sets blnConfigure
 * and writes Configure = "true" to the registry, and Start Service and both test buttons check for
 * this first. Test Connection reads a connection string back from the service's .exe.config and
 * opens it, setting blnStartService and blnTestDBCon. Test Service requires both flags before it
 * calls the web service. Configure, Start, Stop and both test buttons report failures in message
 * boxes instead of letting exceptions escape.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Xml;
using System.ServiceProcess;
using System.Threading;
using System.Security;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using Xceed.Grid;
using System.Data.Odbc;
using System.Data.OleDb;
using System.Xml.Serialization;
using Xceed.Grid.Editors;
using System.Diagnostics;
using XCEED_COLUMNS = Xceed.Grid.Column;

namespace UpdateConfig
{
    public partial class UpdateAppConfig : Office2007Form
    {
        /// <summary>
        /// Opens the file dialog, starting in the folder of the path already typed in txtmdbPath.
        /// The dialog's result is not read in this method, and nothing here copies the chosen file
        /// name into any field.
        /// </summary>
        private void Btn_BrowseFile_Click(object sender, EventArgs e)
        {
            // The wait cursor stays until the modal dialog returns, and then the arrow is
            // restored.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            // These are two separate filter entries, so the dialog shows only .mdb files until the
            // user picks the .accdb entry.
            openFileDialog1.Filter = "mdb Files(*.mdb)|*.mdb|accdb Files(*.accdb)|*.accdb";
            try
            {
                // When the text names a database file, its folder is used; for example,
                // C:\Data\track.mdb gives C:\Data. Otherwise the text itself is taken as a folder,
                // and an empty box gives an empty InitialDirectory. Path errors such as illegal
                // characters are swallowed by the empty catch, so the dialog still opens.
                if (txtmdbPath.Text.Contains(".mdb") || txtmdbPath.Text.Contains(".accdb"))
                {
                    string strDir = Path.GetDirectoryName(txtmdbPath.Text);
                    openFileDialog1.InitialDirectory = strDir;
                }
                else
                {
                    openFileDialog1.InitialDirectory = txtmdbPath.Text;
                }
            }
            catch
            {
            }
            // Cleared so the dialog does not prefill a file name from an earlier browse.
            openFileDialog1.FileName = "";
            openFileDialog1.ShowDialog();
            System.Windows.Forms.Cursor.Current = Cursors.Arrow;
        }

        /// <summary>
        /// Runs the configuration in a fixed order: write Processes.xml from the grids and check
        /// boxes, optionally save the project list, pass host, port and database settings to
        /// clsUpdateConfigClass, then record success in the registry. Each validation failure shows
        /// a message and stops at that point, and steps already done are not undone. For example, a
        /// missing Access path is reported after Processes.xml has already been rewritten.
        /// </summary>
        private void btnConfigure_Click(object sender, EventArgs e)
        {
            try
            {
                // A grid with no rows stops everything before any file or setting is touched. Rows
                // whose Process Name is blank pass this check but are skipped in the loop below.
                if (gridSetProcesses.DataRows.Count > 0)
                {
                    #region "Create XML file for Process Names"
                    try
                    {
                        // The file lives under CommonApplicationData and is rebuilt on every
                        // Configure. An existing copy is deleted. When no copy exists, the two
                        // parent folders are created, outer one first, if they are missing.
                        string xmlpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\FENROTOR World\\FENROTOR Process Monitor Service\\Processes.xml";

                        if (File.Exists(xmlpath))
                        {
                            File.Delete(xmlpath);
                        }
                        else
                        {
                            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\FENROTOR World"))
                            {
                                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\FENROTOR World");
                            }

                            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\FENROTOR World\\FENROTOR Process Monitor Service"))
                            {
                                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\FENROTOR World\\FENROTOR Process Monitor Service");
                            }
                        }

                        // FileMode.Create with UTF-8 encoding. ProcessList is the single root
                        // element, and it is closed only after the global option elements that
                        // follow the loop.
                        XmlTextWriter writer = new XmlTextWriter(new FileStream(xmlpath, FileMode.Create, FileAccess.Write), System.Text.Encoding.UTF8);
                        writer.WriteStartDocument();
                        writer.WriteStartElement("ProcessList");

                        // Becomes true as soon as any kept row has a window title, and is written
                        // as WriteDataOption after the loop.
                        bool blnTitleBar = false;

                        foreach (Xceed.Grid.DataRow row in gridSetProcesses.DataRows)
                        {
                            // Rows whose Process Name is null or whitespace produce no Process
                            // element at all.
                            if (row.Cells["Process Name"].Value != null && !string.IsNullOrEmpty(row.Cells["Process Name"].Value.ToString().Trim()))
                            {
                                writer.WriteStartElement("Process");

                                string strProcessName = row.Cells["Process Name"].Value.ToString().Trim();

                                // Only one casing is stripped, and Replace removes every
                                // occurrence. For example, "notepad.exe" becomes "notepad" and
                                // "App.EXE" becomes "App", but "App.Exe" is left as it is. A name
                                // that contains both casings loses only the lowercase form.
                                if (strProcessName.Contains(".exe"))
                                {
                                    strProcessName = strProcessName.Replace(".exe", string.Empty);
                                }
                                else if (strProcessName.Contains(".EXE"))
                                {
                                    strProcessName = strProcessName.Replace(".EXE", string.Empty);
                                }
                                // Environment variables are expanded only for path-like names that
                                // contain a backslash and no * wildcard. For example,
                                // %windir%\notepad.exe has already lost its extension and becomes
                                // the expanded folder plus \notepad. Plain names and wildcard
                                // patterns are written exactly as typed.
                                if (strProcessName.Contains("\\") && !strProcessName.Contains("*"))
                                {
                                    strProcessName = Environment.ExpandEnvironmentVariables(strProcessName);
                                }
                                
                                writer.WriteStartElement("ProcessName");
                                writer.WriteString(strProcessName);
                                writer.WriteEndElement();

                                // The window title goes through the same trimming, extension
                                // stripping and expansion rules as the process name.
                                if (row.Cells["Windows Title"].Value != null && !string.IsNullOrEmpty(row.Cells["Windows Title"].Value.ToString().Trim()))
                                {
                                    if (!blnTitleBar)
                                    {
                                        blnTitleBar = true;
                                    }

                                    string strProcessTitle = row.Cells["Windows Title"].Value.ToString().Trim();

                                    if (strProcessTitle.Contains(".exe"))
                                    {
                                        strProcessTitle = strProcessTitle.Replace(".exe", string.Empty);
                                    }
                                    else if (strProcessTitle.Contains(".EXE"))
                                    {
                                        strProcessTitle = strProcessTitle.Replace(".EXE", string.Empty);
                                    }
                                    if (strProcessTitle.Contains("\\") && !strProcessTitle.Contains("*"))
                                    {
                                        strProcessTitle = Environment.ExpandEnvironmentVariables(strProcessTitle);
                                    }

                                    writer.WriteStartElement("ProcessTitleName");
                                    writer.WriteString(strProcessTitle);
                                    writer.WriteEndElement();
                                }
                                else
                                {
                                    // An empty ProcessTitleName element is still written. As a
                                    // result, every Process element carries the same seven
                                    // children in the same order, some of them empty.
                                    writer.WriteStartElement("ProcessTitleName");
                                    writer.WriteEndElement();
                                }

                                writer.WriteStartElement("ProjectOption");
                                // Every kept row must have a Project value. A null cell throws
                                // here, and the exception goes to the catch below, which shows its
                                // message.
                                writer.WriteString(row.Cells["Project"].Value.ToString().Trim());
                                writer.WriteEndElement();

                                writer.WriteStartElement("ProcessDescription");
                                // Description and Use Title are copied as trimmed text. A blank
                                // cell leaves the element empty rather than omitting it.
                                if (row.Cells["Process Description"].Value != null && !string.IsNullOrEmpty(row.Cells["Process Description"].Value.ToString().Trim()))
                                {
                                    writer.WriteString(row.Cells["Process Description"].Value.ToString().Trim());
                                }

                                writer.WriteEndElement();

                                writer.WriteStartElement("UseWindowTitle");
                                if (row.Cells["Use Title"].Value != null && !string.IsNullOrEmpty(row.Cells["Use Title"].Value.ToString().Trim()))
                                {
                                    writer.WriteString(row.Cells["Use Title"].Value.ToString().Trim());
                                }

                                writer.WriteEndElement();

                                writer.WriteStartElement("IdleTimeTimeout");
                                // The cell is read as a whole number of seconds and split into
                                // minutes and leftover seconds, each padded to two digits, and
                                // then ":00" is appended. For example, 125 gives 125 / 60 = 2 and
                                // 125 % 60 = 5, written as "02:05:00"; 3600 gives "60:00:00". A
                                // value that is not an integer, such as "1.5", makes
                                // Convert.ToInt32 throw.
                                if (row.Cells["Idle Time Timeout"].Value != null && !string.IsNullOrEmpty(row.Cells["Idle Time Timeout"].Value.ToString().Trim()))
                                {
                                    string strIdleSeconds = row.Cells["Idle Time Timeout"].Value.ToString().Trim();
                                    string strIdleMinutes = (Convert.ToInt32(strIdleSeconds) / 60).ToString();
                                    string strSeconds = (Convert.ToInt32(strIdleSeconds) % 60).ToString();

                                    // Only single-digit values are padded. Minute counts of three
                                    // digits are written as they are; for example, 6000 seconds
                                    // gives "100:00:00".
                                    if (strIdleMinutes.Length == 1)
                                    {
                                        strIdleMinutes = "0" + strIdleMinutes;
                                    }

                                    if (strSeconds.Length == 1)
                                    {
                                        strSeconds = "0" + strSeconds;
                                    }

                                    writer.WriteString(strIdleMinutes + ":" + strSeconds + ":00");
                                }

                                writer.WriteEndElement();

                                writer.WriteStartElement("CPUPercentage");
                                // The CPU value is copied as trimmed text with no numeric check.
                                if (row.Cells["CPU"].Value != null && !string.IsNullOrEmpty(row.Cells["CPU"].Value.ToString().Trim()))
                                {
                                    writer.WriteString(row.Cells["CPU"].Value.ToString().Trim());
                                }
                                writer.WriteEndElement();

                                // Closes the Process element opened for this row.
                                writer.WriteEndElement(); 
							}
                        }

                        // The global options follow the Process elements inside the same root.
                        // Check-box states are written with bool.ToString, so each value is "True"
                        // or "False".
                        writer.WriteStartElement("UsageTimeOnly");
                        writer.WriteString(chkUsageTimeOnly.Checked.ToString());

                        writer.WriteEndElement();

                        writer.WriteStartElement("CPU");
                        writer.WriteString(chkCPU.Checked.ToString());

                        writer.WriteEndElement();
                        
                        writer.WriteStartElement("WriteDataOption");
                        writer.WriteString(blnTitleBar.ToString());
                        writer.WriteEndElement();

                        writer.WriteStartElement("ProjectList");
                        writer.WriteString(ckBProjectListOption.Checked.ToString());
                        writer.WriteEndElement();

                        writer.WriteStartElement("HideIcon");
                        writer.WriteString(ckBClientIconVisible.Checked.ToString());
                        writer.WriteEndElement();
                        

                        writer.WriteStartElement("SuspendUntilProjectDialogBoxIsClosed");
                        writer.WriteString(ckBSuspendUntilProjectDialogBoxIsClosed.Checked.ToString());
                        writer.WriteEndElement();

                        writer.WriteStartElement("MandatoryProjectSelection");
                        writer.WriteString(ckBMandatoryProjectSelection.Checked.ToString());
                        writer.WriteEndElement();

                        writer.WriteStartElement("SetFocusToClientDialogBox");
                        writer.WriteString(ckBSetFocusToClientDialogBox.Checked.ToString());
                        writer.WriteEndElement();

                        writer.WriteStartElement("MinimalProcessMonitorUI");
                        writer.WriteString(ckBMinimalProcessMonitorUI.Checked.ToString());
                        writer.WriteEndElement();

                        writer.WriteStartElement("UpdationTimeCheck");
                        writer.WriteString(ckBClientUpdationOption.Checked.ToString());
                        writer.WriteEndElement();

                        // UpdationTimes is left out when the grid has no rows. If the grid has
                        // rows but every first cell is blank, an empty UpdationTimes element is
                        // still written. Only the first column of each row is read.
                        if (gridUpdationTime.DataRows.Count > 0)
                        {
                            writer.WriteStartElement("UpdationTimes");

                            foreach (Xceed.Grid.DataRow dr in gridUpdationTime.DataRows)
                            {
                                if (dr.Cells[0].Value != null && (!dr.Cells[0].Value.ToString().Trim().Equals(string.Empty)))
                                {
                                    writer.WriteStartElement("Time");
                                    writer.WriteString(dr.Cells[0].Value.ToString().Trim());
                                    writer.WriteEndElement();
                                }
                            }

                            writer.WriteEndElement();
                        }

                        // Closes ProcessList. WriteEndDocument and Close then finish the document
                        // and release the file stream.
                        writer.WriteEndElement(); 
                        writer.WriteEndDocument();
                        writer.Close();

                        #region "Update project list to ProjectList.xml which using as ASP.NET dropdown list"
                                // Runs only after Processes.xml is closed and only when the
                                // project-list option is checked. An exception from
                                // SaveProjectList lands in the same catch as the XML errors.
                                if (ckBProjectListOption.Checked)
                                {
                                    SaveProjectList();
                                }
                        #endregion
                    }
                    catch (Exception ex)
                    {
                        // XML and project-list errors are shown but do not end the method.
                        // Execution continues to the service and database settings below.
                        MessageBox.Show(ex.Message);
                    }
                    #endregion
                }
                else
                {
                    MessageBoxEx.Show(this, "Please give the process names", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // One clsUpdateConfigClass instance is used for all the remaining steps, in this
                // order: SetServicePath, then SetClientValue and ReadConfigValue, then
                // UpdateInstance or UpdateInstancemdb, then SetClientTestValue.
                clsUpdateConfigClass ObjUpdateConfigClass = new clsUpdateConfigClass();
                ObjUpdateConfigClass.SetServicePath(null);

                // Host and port are joined as host:port; for example, "server01" and "2005" give
                // "server01:2005". The port is not checked until later, so an empty port still
                // gives a trailing colon here.
                if (txtIPAddress.Text != "")
                {
                    try
                    {
                        ObjUpdateConfigClass.SetClientValue(txtIPAddress.Text + ":" + txtPort.Text);
                        ObjUpdateConfigClass.ReadConfigValue(txtmdbPath.Text);
                    }
                    catch (Exception error)
                    {
                        // The error is shown, and the database step below still runs.
                        MessageBoxEx.Show(this,error.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }

                // An enabled grpSqlServer selects the SQL Server branch. The last argument is
                // "SQL" when optSQL is checked and "Windows" otherwise. The same user ID and
                // password text, and an empty fifth argument, are passed in both calls. These
                // calls have no local try, so a failure goes to the outer "Config error" catch and
                // skips the registry step.
                if (grpSqlServer.Enabled == true)
                {
                    if (optSQL.Checked == true)
                    {
                        ObjUpdateConfigClass.UpdateInstance(txtUserID.Text, txtPassword.Text, cmbDataServer.Text, cmbDBName.Text, "", "SQL");
                    }
                    else
                    {
                        ObjUpdateConfigClass.UpdateInstance(txtUserID.Text, txtPassword.Text, cmbDataServer.Text, cmbDBName.Text, "", "Windows");
                    }

                }
                else
                {
                    // The Access branch needs a path, and an empty box ends the method here. A
                    // failure in UpdateInstancemdb is shown, but execution continues.
                    if (txtmdbPath.Text != "")
                    {
                        try
                        {
                            ObjUpdateConfigClass.UpdateInstancemdb(txtmdbPath.Text, "");
                        }
                        catch (Exception error)
                        {
                            MessageBoxEx.Show(this,error.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else
                    {
                        MessageBoxEx.Show(this, "Select Access Database", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                }


                // Success requires both a host and a port. This is the only place the port is
                // checked.
                if (txtIPAddress.Text != "")
                {
                    if (txtPort.Text != "")
                    {
                        try
                        {


                            ObjUpdateConfigClass.SetClientTestValue(txtIPAddress.Text + ":" + txtPort.Text);

                            // Program.strInstall is non-empty only when the program was started
                            // with a command-line argument. The project list is fetched only in
                            // that case, and only when the option is checked.
                            if (!Program.strInstall.Equals(string.Empty) && ckBProjectListOption.Checked)
                            {
                                GetProjectList();
                            }

                            // Success is reported before the registry writes, so a failed write
                            // still leaves both this message and blnConfigure set.
                            MessageBoxEx.Show(this, "Configured Successfully. Currently Running On Port: " + txtPort.Text + " ", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);

                            // Lets Test Connection and Test Service proceed in this session even
                            // when the registry value cannot be written.
                            blnConfigure = true;

                            try
                            {
                                // CreateSubKey opens each key or creates it under
                                // HKEY_LOCAL_MACHINE, and any failure is swallowed by the empty
                                // catch. The "true" string is what the Start Service and test
                                // buttons read back. The two check-box states are passed as bool
                                // objects, which RegistryKey stores as the strings "True" or
                                // "False".
                                Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\Configured").SetValue("Configure", "true");
                                Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\UsageTimeOnly").SetValue("chkUsageTimeOnly", chkUsageTimeOnly.Checked);
                                Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\CPU").SetValue("chkCPU", chkCPU.Checked);
                            }
                            catch
                            {
                            }
                        }
                        catch (Exception error)
                        {
                            MessageBoxEx.Show(this,error.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else
                    {
                        MessageBoxEx.Show(this, "Please enter the port no.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    MessageBoxEx.Show(this, "Please mention the Server Machine Name.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBoxEx.Show(this, "Config error: " + ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void btnStartService_Click(object sender, EventArgs e)
        {
            try
            {
                // Stops early with a warning when no installed service has exactly this name.
                if (!DoesServiceExist("FENROTOR Process Monitor Service"))
                {
                    MessageBoxEx.Show(this, "The 'FENROTOR Process Monitor Service' service does not exist.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // Reset so that a value left from an earlier click cannot count. Only the exact
                // string "true" passes. If the key exists without a Configure value, GetValue
                // returns null, ToString throws, and the outer catch reports it.
                strConfiguredOrNot = string.Empty;

                var rkConfigure = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\Configured");

                if (rkConfigure != null)
                {
                    strConfiguredOrNot = rkConfigure.GetValue("Configure").ToString();
                }

                if (strConfiguredOrNot == "true")
                {
                    try
                    {
                        // MachineName "." means the local computer. The service is stopped, waited
                        // on for up to 30 seconds, given the "Automatic" start mode and then
                        // started, so clicking while it runs restarts it.
                        ServiceController inst = new ServiceController();
                        inst.MachineName = ".";
                        inst.ServiceName = "FENROTOR Process Monitor Service";

                        TimeSpan timeout = TimeSpan.FromMilliseconds(30000);
                        // ServiceStatus is given the same 30-second timeout before the status is
                        // read. Refresh is needed because a ServiceController caches Status from
                        // its last query, so without it the check below could see an old value.
                        ServiceStatus(inst, timeout);
                        inst.Refresh();
                        Thread.Sleep(500);

                        // Stop is sent only when the service is not already stopped, because Stop
                        // on a stopped service throws InvalidOperationException.
                        if (!inst.Status.Equals(ServiceControllerStatus.Stopped))
                        {
                            inst.Stop();
                        }

                        // Throws System.ServiceProcess.TimeoutException if the service has not
                        // stopped within 30 seconds, and the inner catch reports it with "Please
                        // try again".
                        inst.WaitForStatus(ServiceControllerStatus.Stopped, timeout);

                        ServiceStartModeUpdate(inst.ServiceName, "Automatic");

                        ServiceStatus(inst, timeout);

                        // Start returns once the request is sent and does not wait for the Running
                        // state, so the success message can appear before the service has finished
                        // starting.
                        inst.Start();

                        MessageBoxEx.Show(this, "Started Successfully", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);

                        // Both flags feed the checks in Test Service and Test Connection.
                        blnConfigure = true;
                        blnStartService = true;
                    }
                    catch (Exception ex)
                    {
                        MessageBoxEx.Show(this,ex.Message + " : Please try again", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    MessageBoxEx.Show(this, "Press Configure first", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            }
            catch (Exception ex)
            {
                MessageBoxEx.Show(this, "Start service error: " + ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Lists the local machine's services and compares ServiceName with ==, which is ordinal
        /// and case-sensitive, so a display name or a different casing does not match.
        /// </summary>
        private bool DoesServiceExist(string serviceName)
        {
            return ServiceController.GetServices().FirstOrDefault(s => s.ServiceName == serviceName) != null;
        }

        /// <summary>
        /// Unlike Start Service, stopping needs no prior Configure. ServiceStartModeUpdate is
        /// called with "Automatic", the same argument Start Service uses, before the stop.
        /// </summary>
        private void btnStopService_Click(object sender, EventArgs e)
        {
            try
            {
                if (!DoesServiceExist("FENROTOR Process Monitor Service"))
                {
                    MessageBoxEx.Show(this, "The 'FENROTOR Process Monitor Service' service does not exist.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                try
                {
                    ServiceController inst = new ServiceController();
                    inst.MachineName = ".";
                    inst.ServiceName = "FENROTOR Process Monitor Service";

                    ServiceStartModeUpdate(inst.ServiceName, "Automatic");

                    TimeSpan timeout = TimeSpan.FromMilliseconds(30000);
                    ServiceStatus(inst, timeout);
                    inst.Refresh();
                    Thread.Sleep(500);

                    // Same guard as in Start Service: Stop is sent only when needed, and then the
                    // wait is bounded by 30 seconds.
                    if (!inst.Status.Equals(ServiceControllerStatus.Stopped))
                    {
                        inst.Stop();
                    }

                    inst.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
                    MessageBoxEx.Show(this, "Service stopped", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);

                }
                catch (Exception ex)
                {
                    MessageBoxEx.Show(this, ex.Message + " : Please try again", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBoxEx.Show(this, "Stop service error: " + ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Tests the database by reading a connection string from "FENROTOR Process Monitor
        /// Service.exe.config" in this program's own base directory and opening a connection with
        /// it. It runs only after Configure in this session or when the registry Configure value is
        /// "true".
        /// </summary>
        private void btnTestConnection_Click(object sender, EventArgs e)
        {
            try
            {
                strConfiguredOrNot = string.Empty;

                var rkConfigure = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\Configured");

                if (rkConfigure != null)
                {
                    strConfiguredOrNot = rkConfigure.GetValue("Configure").ToString();
                }

                if (blnConfigure || strConfiguredOrNot == "true")
                {
                    // Branch order matters: SQL Server with optSQL first, then Access, then SQL
                    // Server with OptWindows. With rdoSqlServer checked and neither option
                    // checked, no branch runs and no message appears. Each branch looks up a
                    // differently spelled add name, and XPath matching is case-sensitive, so the
                    // config file must spell ConnectionStringServer, ConnectionstringAccess and
                    // Connectionstring exactly this way.
                    if (rdoSqlServer.Checked && optSQL.Checked)
                    {
                        // The Access path box is cleared whenever a SQL Server branch is tested.
                        txtmdbPath.Text = string.Empty;
                        try
                        {
                            XmlDocument xmldoc = new XmlDocument();
                            xmldoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                            // The // steps match connectionStrings and add elements at any depth
                            // below their parent. If no add element has this name,
                            // SelectSingleNode returns null, reading the attribute throws, and the
                            // catch shows that message.
                            XmlNode xmlnode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='ConnectionStringServer']");
                            _connectionString = xmlnode.Attributes["connectionString"].Value;
                            SqlConnection myConnection = new SqlConnection(_connectionString);
                            // Opening the connection is the whole test. It is closed right away
                            // and nothing is queried.
                            myConnection.Open();
                            myConnection.Close();

                            MessageBoxEx.Show(this, "Database Connection Succeeded", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            // A successful test sets all three flags, so Test Service can run even
                            // if Start Service was never clicked in this session.
                            blnConfigure = true;
                            blnStartService = true;
                            blnTestDBCon = true;
                        }
                        catch (Exception ex)
                        {
                            MessageBoxEx.Show(this,ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else if (rdoAccess.Checked)
                    {
                        try
                        {
                            XmlDocument xmldoc = new XmlDocument();
                            xmldoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                            XmlNode xmlnode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='ConnectionstringAccess']");
                            _connectionString = xmlnode.Attributes["connectionString"].Value;
                            // Uses OleDb for the Access database. The provider comes from the
                            // connection string in the config file.
                            OleDbConnection myConnectiondb = new OleDbConnection(_connectionString);
                            myConnectiondb.Open();
                            myConnectiondb.Close();

                            MessageBoxEx.Show(this,"Database Connection Succeeded.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            blnConfigure = true;
                            blnStartService = true;
                            blnTestDBCon = true;
                        }
                        catch (Exception ex)
                        {
                            MessageBoxEx.Show(this, ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else if (rdoSqlServer.Checked && OptWindows.Checked)
                    {
                        txtmdbPath.Text = "";

                        try
                        {
                            XmlDocument xmldoc = new XmlDocument();
                            xmldoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                            XmlNode xmlnode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='Connectionstring']");
                            _connectionString = xmlnode.Attributes["connectionString"].Value;
                            SqlConnection myConnection = new SqlConnection(_connectionString);
                            myConnection.Open();
                            myConnection.Close();

                            MessageBoxEx.Show(this, "Database Connection Succeeded", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            blnConfigure = true;
                            blnStartService = true;
                            blnTestDBCon = true;
                        }
                        catch (Exception ex)
                        {
                            MessageBoxEx.Show(this, ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                else
                {
                    MessageBoxEx.Show(this, "Press Configure first", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBoxEx.Show(this, "Test connection error: " + ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Checks three things in order: a configured state, blnStartService and blnTestDBCon. In
        /// this file, blnStartService is set by Start Service and Test Connection, and blnTestDBCon
        /// only by Test Connection.
        /// </summary>
        private void btntestService_Click(object sender, EventArgs e)
        {
            try
            {
                // Set before any check, so it is true after any click, even when the test is
                // refused or fails.
                blnTestServiceConnection = true;
                strConfiguredOrNot = string.Empty;

                var rkConfigure = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\Configured");

                if (rkConfigure != null)
                {
                    strConfiguredOrNot = rkConfigure.GetValue("Configure").ToString();
                }

                if (blnConfigure || strConfiguredOrNot == "true")
                {
                    if (blnStartService)
                    {
                        if (blnTestDBCon )
                        {
                            try
                            {
                                // The proxy's Url is replaced with the result of GetServiceURL
                                // before the call. The test counts as successful when
                                // testConnection returns without throwing.
                                RenvaZo.localhostProc.MyService ws = new RenvaZo.localhostProc.MyService();
                                ws.Url = GetServiceURL();
                                ws.testConnection();

                                MessageBoxEx.Show(this, "Service Connection Succeeded", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            catch (Exception ex)
                            {
                                MessageBoxEx.Show(this, ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                        else
                        {
                            MessageBoxEx.Show(this, "Please test the connection before start the service engine ", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else
                    {
                        MessageBoxEx.Show(this, "Please start the service before testing the connection", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    MessageBoxEx.Show(this, "Press Configure first", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBoxEx.Show(this, "Test service error: " + ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Only calls SetProcessPriority. This handler does not close the form itself.
        /// </summary>
        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            SetProcessPriority();
        }

        /// <summary>
        /// Runs on every close and never cancels it. The two registry values that Configure also
        /// writes are saved only when lblLicenseText shows non-blank text. All errors, including
        /// lack of write access to HKEY_LOCAL_MACHINE, are swallowed.
        /// </summary>
        private void UpdateAppConfig_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (!lblLicenseText.Text.Trim().Equals(string.Empty))
                {
                    SetProcessPriority();
                    Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\UsageTimeOnly").SetValue("chkUsageTimeOnly", chkUsageTimeOnly.Checked);
                    Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\CPU").SetValue("chkCPU", chkCPU.Checked);
                }
            }
            catch
            {
            }
        }
    }
}
