/*
 * Supplies the configurator form's service and grid helpers: reading the service address back from
 * the configurator's own config file, deciding on exit what to ask the user and then applying and
 * storing the chosen priority of the running service process, stopping or waiting on a service,
 * changing a service's start mode through WMI, and validating cells of the processes grid as they
 * change. The exit path reads a Configured flag from HKLM and combines it with the form's four
 * progress flags to pick one confirmation question. Only after that question does it touch the
 * service process and the ServicePriority registry key. The grid handlers clear bad cell values in
 * place and show a short-lived balloon over the grid rather than throwing.
 */
using System;
using System.Linq;
using System.ServiceProcess;
using System.Diagnostics;
using System.Management;
using System.Windows.Forms;
using System.Xml;
using System.Threading;

using System.Data.SqlClient;
using DevComponents.DotNetBar;

using Microsoft.Win32;
using Xceed.Grid;
using Xceed.Grid.Collections;
using Xceed.Editors;

namespace UpdateConfig
{
    public partial class UpdateAppConfig : DevComponents.DotNetBar.Office2007Form
    {
        #region GetServiceURL function
        /// <summary>
        /// This function gets the service URL from configurator app.config file 
        /// </summary>
        /// <returns></returns>
        private string GetServiceURL()
        {
            // Stays empty when the file has no matching setting or no value child, so callers must
            // treat an empty result as no URL.
            string strURL = string.Empty;

            try
            {
                XmlDocument xmlDoc = new XmlDocument();
                // The config file is looked up beside the running executable, so the result
                // depends on where the configurator runs from; a missing or malformed file lands
                // in the catch below.
                xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service Configurator.exe.config");
                // The double slashes match at any depth, and SelectSingleNode returns only the
                // first setting element, so with several settings under the section only the first
                // one's value is read.
                XmlNode nodeName = xmlDoc.SelectSingleNode("//applicationSettings//RenvaZo.Properties.Settings//setting");
                if (nodeName != null)
                {
                    foreach (XmlNode xmlNode in nodeName)
                    {
                        if (xmlNode.Name.Equals("value"))
                        {
                            strURL = xmlNode.InnerText;
                            break;
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // Failures are reported to the user here and not thrown, so the method returns
                // normally with an empty string.
                MessageBoxEx.Show(this, "Get service URL error: " + exp.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                strURL = string.Empty;
            }

            return strURL;
        }
        #endregion

        #region Set Process Priority

        /// <summary>
        /// Set the Service process proirity as User Selected
        /// </summary>
        private void SetProcessPriority()
        {
            try
            {

                // Reset before each read so a missing Configured key leaves the flag empty rather
                // than holding the value from an earlier exit.
                strConfiguredOrNot = string.Empty;
                // The Configured key under HKLM records that configuration was completed in an
                // earlier run, which lets an already configured install skip the configure warning
                // below.
                RegistryKey setting = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\Configured");
                if (setting != null)
                {
                    strConfiguredOrNot = setting.GetValue("Configure").ToString();
                    setting.Close();
                }



                // The branches below choose one question from the four progress flags; the stored
                // Configured flag counts as done only in the second and fifth branches, where it
                // is tested. For example, configure done and service started but neither
                // connection test run selects the third branch.
                if (blnConfigure == false && blnStartService == false && blnTestDBCon == false && blnTestServiceConnection == false)
                {
                    if (MessageBoxEx.Show(this, "Do you want to Exit without Configure, Start Service, Test DB Connection and Test Service Connection?", "FENROTOR FlexReport",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        // Disposing does not leave the method: after a Yes, execution continues
                        // into the priority block below, so the priority is still applied and
                        // stored.
                        this.Dispose();
                    }
                    else
                    {
                        // Answering No returns before the service priority is touched or stored,
                        // keeping the form open.
                        return;
                    }
                }
                else if ((blnConfigure == true || strConfiguredOrNot == "true") && blnStartService == false && blnTestDBCon == false && blnTestServiceConnection == false)
                {
                    if (MessageBoxEx.Show(this, "Do you want to Exit without Start Service, Test DB Connection and Test Service Connection?", "FENROTOR FlexReport",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        this.Dispose();
                    }
                    else
                    {
                        return;
                    }
                }
                else if (blnConfigure == true && blnStartService == true && blnTestDBCon == false && blnTestServiceConnection == false)
                {
                    if (MessageBoxEx.Show(this, "Do you want to Exit without Test DB Connection and Test Service Connection?", "FENROTOR FlexReport",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        this.Dispose();
                    }
                    else
                    {
                        return;
                    }
                }
                else if (blnConfigure == true && blnStartService == true && blnTestDBCon == true && blnTestServiceConnection == false)
                {
                    if (MessageBoxEx.Show(this, "Do you want to Exit without Test Service Connection?", "FENROTOR FlexReport",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        this.Dispose();
                    }
                    else
                    {
                        return;
                    }
                }
                else if ((blnConfigure == true || strConfiguredOrNot == "true") && blnStartService == true && blnTestDBCon == true && blnTestServiceConnection == true)
                {
                    // When every step was done, the form closes with no question and the priority
                    // is still applied.
                    this.Dispose();
                }
                else
                {
                    // Any other mix of flags, for example connection tests run without
                    // configuring, gets the generic question.
                    if (MessageBoxEx.Show(this, "Do you want to Exit?", "FENROTOR FlexReport",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        this.Dispose();
                    }
                    else
                    {
                        return;
                    }
                }




                try
                {
                    // Each process with the service's name gets the same priority class; when none
                    // is running nothing is changed, but the choice is still stored below.
                    foreach (System.Diagnostics.Process process in Process.GetProcessesByName("FENROTOR Process Monitor Service"))
                    {

                        if (process.ProcessName == "FENROTOR Process Monitor Service")
                        {
                            // Combo index maps 0 to Idle, 1 to BelowNormal, 2 to Normal and 3 to
                            // AboveNormal; any other index, including -1 for no selection, falls
                            // back to Normal.
                            if (cmbProcessPriority.SelectedIndex == 0)
                            {
                                process.PriorityClass = ProcessPriorityClass.Idle;
                            }
                            else if (cmbProcessPriority.SelectedIndex == 1)
                            {
                                process.PriorityClass = ProcessPriorityClass.BelowNormal;
                            }
                            else if (cmbProcessPriority.SelectedIndex == 2)
                            {
                                process.PriorityClass = ProcessPriorityClass.Normal;
                            }
                            else if (cmbProcessPriority.SelectedIndex == 3)
                            {
                                process.PriorityClass = ProcessPriorityClass.AboveNormal;

                            }
                            else
                            {
                                process.PriorityClass = ProcessPriorityClass.Normal;
                            }

                        }
                    }
                }
                catch
                {
                    // Any failure while changing a process priority is reported as access denied
                    // and swallowed, so the selected index is still saved below.
                    MessageBoxEx.Show(this, "Service process priority access is denied", "Service Process Priority", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }

                // The raw index, not the priority class, is kept and written, so index 1 stores
                // the value 1.
                iProcPriority = cmbProcessPriority.SelectedIndex;

                // CreateSubKey opens the key or creates it under HKLM, which needs rights to write
                // there; a failure goes to the outer catch.
                RegistryKey storeValue = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\ServicePriority");
                storeValue.SetValue("iProcPriority", iProcPriority);
                storeValue.Close();
            }
            catch (Exception e)
            {

                // Errors in reading the Configured flag or writing the registry end here as a
                // message box with no owner window.
                MessageBoxEx.Show("Set Process Priority: " + e.Message);
            }

        }
        #endregion

        #region Service Handling events

        /// <summary>
        /// Stop the service if it is in running state or else it will wait for the service to get stopped
        /// </summary>
        /// <param name="controller"></param>
        /// <param name="TS"></param>
        private void ServiceStatus(ServiceController controller, TimeSpan TS)
        {
            try
            {
                // Each state is checked once and at most one action taken: a running service only
                // receives a stop request with no wait for it to finish, while a pending state is
                // waited on for up to TS until it reaches the state it is heading to; Stopped,
                // Paused or other states do nothing.
                if (controller.Status.Equals(ServiceControllerStatus.Running))
                {
                    controller.Stop();
                }
                else if (controller.Status.Equals(ServiceControllerStatus.StopPending))
                {
                    // WaitForStatus throws a timeout exception if the state is not reached within
                    // TS, and that exception leaves this method through the rethrow below.
                    controller.WaitForStatus(ServiceControllerStatus.Stopped, TS);
                }
                else if (controller.Status.Equals(ServiceControllerStatus.StartPending))
                {
                    controller.WaitForStatus(ServiceControllerStatus.Running, TS);
                }
                else if (controller.Status.Equals(ServiceControllerStatus.PausePending))
                {
                    controller.WaitForStatus(ServiceControllerStatus.Paused, TS);
                }
            }
            catch (Exception DSException)
            {
                // Exceptions are passed on, so callers must handle controller and timeout failures
                // themselves.
                throw DSException;
            }
        }

        /// <summary>
        /// Change the service startup mode
        /// </summary>
        /// <param name="serviceName"></param>
        /// <param name="startMode"></param>
        /// <returns></returns>
        public bool ServiceStartModeUpdate(string serviceName, string startMode)
        {
            bool blnService = false;
            // Doubles backslashes and escapes single quotes so the name stays one WQL string
            // literal; for example Svc'A becomes Svc\'A, and a null name is searched as an empty
            // string.
            string safeServiceName = (serviceName ?? string.Empty).Replace("\\", "\\\\").Replace("'", "\\'");
            string query = string.Format("SELECT * FROM Win32_Service WHERE Name = '{0}'", safeServiceName);
            ManagementObjectSearcher wmiService = new ManagementObjectSearcher(query);
            if (wmiService != null)
            {
                try
                {
                    // Each matching service gets the new start mode; the result becomes true once
                    // one has been processed and stays false when the query returns none.
                    foreach (ManagementObject win32ServiceMo in wmiService.Get())
                    {

                        ManagementBaseObject startModeAbo = win32ServiceMo.GetMethodParameters("ChangeStartMode");
                        // startMode is passed unchanged as the StartMode argument of WMI's
                        // ChangeStartMode, so it must be a value that method accepts, such as
                        // Automatic, Manual or Disabled.
                        startModeAbo["StartMode"] = startMode;
                        // Pauses of 1.5 seconds before and after the call make each matched
                        // service cost at least three seconds on the calling thread, blocking the
                        // form when called from it.
                        System.Threading.Thread.Sleep(1500);
                        win32ServiceMo.InvokeMethod("ChangeStartMode", startModeAbo, null);
                        System.Threading.Thread.Sleep(1500);
                        blnService = true;
                    }
                }
                catch (Exception managementException)
                {
                    // WMI errors propagate to the caller instead of producing a false result.
                    throw managementException;
                }
            }

            return blnService;
        }
        #endregion

        #region chkUsageTimeOnly Checked Changed event
        /// <summary>
        /// Show / Hide "Idle Timeout Column"
        /// <param name="sender"></param>
        ///<param name="e"></param>
        /// </summary>
        private void chkUsageTimeOnly_CheckedChanged(object sender, EventArgs e)
        {
            // Shows the idle timeout column only while the box is checked, then calls
            // column_WidthChanged with the same sender and arguments so the width handler runs
            // after the set of visible columns changes.
            if (chkUsageTimeOnly.Checked == true)
            {
                colIdletimeTimeout.Visible = true;
            }
            else
            {
                colIdletimeTimeout.Visible = false;
            }
            column_WidthChanged(sender, e);
        }
        #endregion

        #region chkCPU Checked Change event
        /// <summary>
        /// Show / Hide "CPU Column"
        /// <param name="sender"></param>
        ///<param name="e"></param>
        /// </summary>
        private void chkCPU_CheckedChanged(object sender, EventArgs e)
        {
            // Shows the CPU column only while the box is checked, then calls column_WidthChanged
            // with the same sender and arguments so the width handler runs after the set of
            // visible columns changes.
            if (chkCPU.Checked == true)
            {
                colCPU.Visible = true;
            }
            else
            {
                colCPU.Visible = false;
            }
            column_WidthChanged(sender, e);
        }
        #endregion


        #region dataRowTemplate1_CellValueChanged event
        /// <summary>
        /// Runs after a cell of the processes grid changes and checks the row's four editable
        /// fields in turn, treating sender as the changed DataRow; each invalid value is cleared in
        /// place and an auto-closing balloon is shown over the grid. Fields are checked
        /// independently, so one change can raise several balloons.
        /// </summary>
        private void dataRowTemplate1_CellValueChanged(object sender, EventArgs e)
        {

            DataRow row = sender as DataRow;
            if (row.Cells["Process Name"].Value != null)
            {
                if (!(string.IsNullOrEmpty(row.Cells["Process Name"].Value.ToString().Trim())))
                {
                    string strText = row.Cells["Process Name"].Value.ToString().Trim();
                    // Process names reject * ? > < |; the offending value is cleared, so for
                    // example note*pad becomes empty.
                    if (strText.Contains("*") || strText.Contains("?") || strText.Contains(">") || strText.Contains("<") || strText.Contains("|"))
                    {
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "name cannot contain any of the follwing charaectors  ? , > , < , | , ' , * ");
                        balloon.ShowBalloon(gridSetProcesses);
                        row.Cells["Process Name"].Value = null;
                        balloon.Dispose();
                    }
                }
                else
                {
                    // A blank or whitespace-only name only triggers the warning; the value is left
                    // as it is.
                    BalloonTip balloon = new BalloonTip();
                    balloon.AutoCloseTimeOut = 5;
                    balloon.SetBalloonText(gridSetProcesses, "The cell should not be empty. Please enter a value");
                    balloon.ShowBalloon(gridSetProcesses);
                    balloon.Dispose();

                }

            }
            if (row.Cells["Windows Title"].Value != null)
            {
                if (!(string.IsNullOrEmpty(row.Cells["Windows Title"].Value.ToString().Trim())))
                {
                    string strText = row.Cells["Windows Title"].Value.ToString().Trim();
                    // Window titles reject ? > < | but allow *, and a rejected title is cleared.
                    if (strText.Contains("?") || strText.Contains(">") || strText.Contains("<") || strText.Contains("|"))
                    {
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "name cannot contain any of the follwing charaectors  ? , > , < , | , ' , * ");
                        balloon.ShowBalloon(gridSetProcesses);
                        row.Cells["Windows Title"].Value = null;
                        balloon.Dispose();
                    }
                }
            }

            if (row.Cells["Idle Time Timeout"].Value != null)
            {
                if (!(string.IsNullOrEmpty(row.Cells["Idle Time Timeout"].Value.ToString().Trim())))
                {
                    string strTimeoutValue = row.Cells["Idle Time Timeout"].Value.ToString().Trim();
                    // Only the text before the first colon is kept, so 01:30 is read as 01 and 90
                    // stays 90.
                    if (strTimeoutValue.Contains(':'))
                    {
                        strTimeoutValue = strTimeoutValue.Split(':')[0];
                    }
                    int idletimeout;
                    if (!Int32.TryParse(strTimeoutValue, out idletimeout))
                    {
                        row.Cells["Idle Time Timeout"].Value = null;
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "The cell should be in minutes integer. Please enter a valid number");
                        balloon.ShowBalloon(gridSetProcesses);
                        balloon.Dispose();
                    }
                    else
                    {
                        // Writes the parsed number back in plain form, so 007 becomes 7 and the 01
                        // left from 01:30 becomes 1.
                        row.Cells["Idle Time Timeout"].Value = Convert.ToInt32(strTimeoutValue).ToString();
                    }

                }
            }
            if (row.Cells["CPU"].Value != null)
            {
                if (!(string.IsNullOrEmpty(row.Cells["CPU"].Value.ToString().Trim())))
                {
                    int cpuvalue;
                    // Only whole numbers parse, so 12.5 or 50% are cleared as non-numeric.
                    bool blnCPUVal = Int32.TryParse(row.Cells["CPU"].Value.ToString().Trim(), out cpuvalue);
                    if (!blnCPUVal)
                    {
                        row.Cells["CPU"].Value = null;
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "The cell should be numeric. Please enter a numeric value.");
                        balloon.ShowBalloon(gridSetProcesses);
                        balloon.Dispose();
                    }
                    // Only parsed values above 100 are cleared, so 100 is kept and 101 is removed.
                    if (blnCPUVal && cpuvalue > 100)
                    {
                        row.Cells["CPU"].Value = null;
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "The CPU percentage value should be less than 100.Please enter a valid CPU percentage.");
                        balloon.ShowBalloon(gridSetProcesses);
                        balloon.Dispose();
                    }
                }
            }
        }
        #endregion

        #region gridSetProcesses_AddingDataRow event
        /// <summary>
        /// Defaults Use Title to false on a new row only when no value was given, so an explicit
        /// true or false from the caller is kept.
        /// </summary>
        private void gridSetProcesses_AddingDataRow(object sender, AddingDataRowEventArgs e)
        {
            DataRow row = e.DataRow;
            if (row.Cells["Use Title"].Value == null)
            {
                row.Cells["Use Title"].Value = false;
            }
        }
        #endregion
        #region DataRowsChanged events

        /// <summary>
        /// Left empty, so a change in the grid's rows triggers no action here.
        /// </summary>
        private void gridSetProcesses_DataRowsChanged(object sender, EventArgs e)
        {
        }
        #endregion

        /// <summary>
        /// Disposes the designer's component container only on explicit disposal, then lets the
        /// base form release its own resources; SetProcessPriority reaches this through Dispose().
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

    }
}
