/*
 * Handles the database and grid events of the configuration form. Switching between an Access file
 * and SQL Server, or between SQL and Windows authentication, refills the server, database,
 * credential and path fields from values UClass holds after ReadConfigValue. SQL Server names come
 * from the local registry and a network browse, and a chosen server's user databases are listed
 * through a connection to master. A checkbox turns the monitor service on or off by stopping it
 * and writing its Start type in the registry. Project names are read from and added to a
 * tblProjects table, using connection strings from the service's .exe.config that are kept in the
 * shared _connectionString field. Grid handlers check process names, delete rows and build the
 * list of half-hour update times.
 */
using System;
using System.Collections.Generic;

using System.Diagnostics;
using System.Linq;
using System.ServiceProcess;

using System.Xml;
using DevComponents.DotNetBar;
using System.Data.Sql;
using System.Data;
using System.ComponentModel.Design;
using System.Security;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Windows.Forms;
using DevComponents.DotNetBar.Controls;
using Xceed.Grid;
using Xceed.Editors;
using DevComponents;
using DevComponents.Editors;
using Xceed.Utils.Collections;
using Xceed.Utils;
using System.Data.OleDb;
using Microsoft.Win32;
using DataRow = System.Data.DataRow;

namespace UpdateConfig
{
    public partial class UpdateAppConfig : Office2007Form
    {
        /// <summary>
        /// Runs on every CheckedChanged of the SQL Server radio button, whether it became checked
        /// or unchecked, and never reads its own Checked state. It always disables the Access group
        /// and enables the SQL group, then refills the fields according to the authentication
        /// option.
        /// </summary>
        private void rdoSqlServer_CheckedChanged(object sender, EventArgs e)
            {
            try
                {
                grpAccess.Enabled = false;
                grpSqlServer.Enabled = true;
                // The path box is cleared before ReadConfigValue, so in this handler the call
                // always receives an empty string.
                txtmdbPath.Text = "";
                // SQL authentication branch: the credential boxes become editable and are filled
                // with the stored server, database, user ID and password from UClass.
                if (optSQL.Checked == true)
                    {
                    txtUserID.Enabled = true;
                    txtPassword.Enabled = true;
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlServerName;
                    cmbDBName.Text = UClass.strSqlDatabase;
                    txtUserID.Text = UClass.strSqlUserId;
                    txtPassword.Text = UClass.strSqlPassword;
                    }
                // Windows authentication branch: the credential boxes are emptied and disabled,
                // and the Windows-specific server and database values are shown instead.
                if (OptWindows.Checked == true)
                    {
                    txtUserID.Enabled = false;
                    txtPassword.Enabled = false;
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    txtUserID.Text = "";
                    txtPassword.Text = "";
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlWindowServerName;
                    cmbDBName.Text = UClass.strSqlWindowDatabase;
                    }
                }
            catch (Exception ex)
                {
                // Any exception, including one from ReadConfigValue, is shown in a message box and
                // leaves the controls in whatever state they had reached.
                MessageBoxEx.Show(this, ("SQL Server checked changed error: " + ex.Message), "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        /// <summary>
        /// Like the SQL handler, this runs without checking rdoAccess.Checked. It enables the
        /// Access group, passes the current path text to ReadConfigValue, then replaces that text
        /// with UClass.strAccessPath and blanks every SQL Server field.
        /// </summary>
        private void rdoAccess_CheckedChanged(object sender, EventArgs e)
            {
            try
                {
                grpAccess.Enabled = true;
                grpSqlServer.Enabled = false;
                UClass.ReadConfigValue(txtmdbPath.Text);
                txtmdbPath.Text = UClass.strAccessPath;
                cmbDataServer.Text = "";
                cmbDBName.Text = "";
                txtUserID.Text = "";
                txtPassword.Text = "";
                }
            catch (Exception ex)
                {
                MessageBoxEx.Show(this, ("Access checked changed error: " + ex.Message), "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        /// <summary>
        /// Performs the same field refill as the SQL Server handler, chosen by OptWindows.Checked
        /// alone, so the result is the same whichever authentication option raised the event.
        /// </summary>
        private void optSQL_CheckedChanged(object sender, EventArgs e)
            {
            try
                {
                if (OptWindows.Checked == true)
                    {
                    txtUserID.Enabled = false;
                    txtPassword.Enabled = false;
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    txtUserID.Text = "";
                    txtPassword.Text = "";
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlWindowServerName;
                    cmbDBName.Text = UClass.strSqlWindowDatabase;
                    }
                else
                    {
                    txtUserID.Enabled = true;
                    txtPassword.Enabled = true;
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlServerName;
                    cmbDBName.Text = UClass.strSqlDatabase;
                    txtUserID.Text = UClass.strSqlUserId;
                    txtPassword.Text = UClass.strSqlPassword;
                    }
                }
            catch (Exception ex)
                {
                MessageBoxEx.Show(this, ("OptSQL error: " + ex.Message), "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        /// <summary>
        /// Has the same logic as optSQL_CheckedChanged. Both handlers decide only by
        /// OptWindows.Checked, so they leave the same form state.
        /// </summary>
        private void OptWindows_CheckedChanged(object sender, EventArgs e)
            {
            try
                {
                if (OptWindows.Checked == true)
                    {
                    txtUserID.Enabled = false;
                    txtPassword.Enabled = false;
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    txtUserID.Text = "";
                    txtPassword.Text = "";
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlWindowServerName;
                    cmbDBName.Text = UClass.strSqlWindowDatabase;
                    }
                else
                   {
                    txtUserID.Enabled = true;
                    txtPassword.Enabled = true;
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlServerName;
                    cmbDBName.Text = UClass.strSqlDatabase;
                    txtUserID.Text = UClass.strSqlUserId;
                    txtPassword.Text = UClass.strSqlPassword;
                    }
                }
            catch (Exception ex)
                {
                MessageBoxEx.Show(this, ("Opt Windows error: " + ex.Message), "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        /// <summary>
        /// Turns the monitor service on or off at the Windows service level by writing its Start
        /// value under HKLM. In the Windows service configuration, 2 means automatic start and 4
        /// means disabled.
        /// </summary>
        private void chkEnableDisabled_CheckedChanged(object sender, EventArgs e)
            {
            try
                {
                // Returns early with a warning when DoesServiceExist reports false, so the
                // registry writes below are not attempted.
                if (!DoesServiceExist("FENROTOR Process Monitor Service"))
                    {
                    MessageBoxEx.Show(this, "The 'FENROTOR Process Monitor Service' service does not exist.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation); 
                    return;
                    }
                if (chkEnableDisabled.Checked == true)
                    {
                    // The key is opened for writing. If it cannot be opened, OpenSubKey returns
                    // null or throws, and the failure reaches the catch below, so the service
                    // buttons keep their previous state.
                    RegistryKey keyServices = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Services\FENROTOR Process Monitor Service", true);
                    keyServices.SetValue("Start", 2);
                    keyServices.Close();
                    // Start and Stop become usable only once the service is set to start
                    // automatically.
                    btnStartService.Enabled = true;
                    btnStopService.Enabled = true;
                    }
                else
                    {
                    // Before the service is disabled it is brought to Stopped. The controller
                    // targets the local machine ("."), and the status is refreshed and given half
                    // a second before deciding whether Stop is needed.
                    ServiceController srvController = new ServiceController();
                    srvController.MachineName = ".";
                    srvController.ServiceName = "FENROTOR Process Monitor Service";
                    // 30000 ms gives a 30-second limit. WaitForStatus throws a timeout exception
                    // if Stopped is not reached, which skips the registry change and the button
                    // updates.
                    TimeSpan timeout = TimeSpan.FromMilliseconds(30000);
                    ServiceStatus(srvController, timeout);
                    srvController.Refresh();
                    System.Threading.Thread.Sleep(500);
                    if (!srvController.Status.Equals(ServiceControllerStatus.Stopped))
                        {
                        srvController.Stop();
                        }
                    srvController.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
                    
                    // The stop sequence is repeated with a fresh controller, so a second, newly
                    // read status must also show Stopped before the service is marked disabled.
                    srvController = new ServiceController();
                    srvController.MachineName = ".";
                    srvController.ServiceName = "FENROTOR Process Monitor Service";
                    ServiceStatus(srvController, timeout);
                    srvController.Refresh();
                    System.Threading.Thread.Sleep(500);
                    if (!srvController.Status.Equals(ServiceControllerStatus.Stopped))
                        {
                        srvController.Stop();
                        }
                    srvController.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
                    // Start is set to 4 only after both waits have returned without an exception.
                    RegistryKey keyServices = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Services\FENROTOR Process Monitor Service", true);
                    keyServices.SetValue("Start", 4);
                    keyServices.Close();
                    btnStartService.Enabled = false;
                    btnStopService.Enabled = false;
                    }
                }
            catch (Exception ex)
                {
                MessageBoxEx.Show(this, ("Enable Disable Checked error: " + ex.Message), "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        private void cmbProcessPriority_SelectedIndexChanged(object sender, EventArgs e)
            {
            // Stores the raw selected index in the iProcPriority field. SelectedIndex is -1 when
            // nothing is selected, and no conversion happens here.
            iProcPriority = cmbProcessPriority.SelectedIndex;
            }
        private void cmbDataServer_SelectedIndexChanged(object sender, EventArgs e)
            {
            // Drops the database names listed for the previous server; btnConnectServer_Click
            // fills the list again for the new one.
            cmbDBName.Items.Clear();
            }
        private void openFileDialog1_FileOk(object sender, CancelEventArgs e)
            {
            // Copies the path chosen in the file dialog into the Access path box once the user
            // confirms the dialog.
            txtmdbPath.Text = openFileDialog1.FileName;
            }
        private void btnClearGrid_Click(object sender, EventArgs e)
            {
            try
                {
                // Removes every data row from the process grid; any failure is reported with a
                // fixed message and no exception detail.
                gridSetProcesses.DataRows.Clear();
                }
            catch
                {
                MessageBoxEx.Show(this, "Could not clear all the process names", "FENROTOR Process", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    
                }
            }
        /// <summary>
        /// Checks a process name typed into the first insertion-row cell before the grid takes the
        /// value.
        /// </summary>
        private void cellinsertionRow1column1_ValueChanging(object sender, Xceed.Grid.ValueChangingEventArgs e)
            {
            // A null or blank value only raises a five-second balloon warning; e.NewValue is not
            // changed in these cases, so the value still goes through.
            if (e.NewValue != null)
                {
                if (e.NewValue.ToString().Trim() == string.Empty)
                    {
                    BalloonTip balloon = new BalloonTip();
                    balloon.AutoCloseTimeOut = 5;
                    balloon.SetBalloonText(gridSetProcesses, "The cell should not be empty. Please enter a value");
                    balloon.ShowBalloon(gridSetProcesses);
                    balloon.Dispose();
                    }
                else
                    {
                    // A value holding any of *, ?, >, < or | is rejected by setting e.NewValue to
                    // null after the balloon is shown. For example, "app*.exe" becomes null, while
                    // "app.exe" passes unchanged.
                    if ((e.NewValue.ToString().Contains("*"))||
                            (e.NewValue.ToString().Contains("?"))||
                            (e.NewValue.ToString().Contains(">"))||
                            (e.NewValue.ToString().Contains("<"))||
                            (e.NewValue.ToString().Contains("|")))
                        {
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "name cannot contain any of the follwing charaectors  ? , > , < , | , ' , * ");
                        balloon.ShowBalloon(gridSetProcesses);
                        e.NewValue = null;
                        balloon.Dispose();
                        }
                    }
                }
            else
                {
                BalloonTip balloon = new BalloonTip();
                balloon.AutoCloseTimeOut = 5;
                balloon.SetBalloonText(gridSetProcesses, "The cell should not be empty. Please enter a value");
                balloon.ShowBalloon(gridSetProcesses);
                balloon.Dispose();
                }
            }
        /// <summary>
        /// Applies the same checks as the first column's handler to the second insertion-row cell.
        /// </summary>
        private void cellinsertionRow1column2_ValueChanging(object sender, Xceed.Grid.ValueChangingEventArgs e)
            {
            if (e.NewValue != null)
                {
                if (e.NewValue.ToString().Trim() == string.Empty)
                    {
                    BalloonTip balloon = new BalloonTip();
                    balloon.AutoCloseTimeOut = 5;
                    balloon.SetBalloonText(gridSetProcesses, "The cell should not be empty. Please enter a value");
                    balloon.ShowBalloon(gridSetProcesses);
                    balloon.Dispose();
                    }
                else
                    {
                    if ((e.NewValue.ToString().Contains("*")) ||
                            (e.NewValue.ToString().Contains("?")) ||
                            (e.NewValue.ToString().Contains(">")) ||
                            (e.NewValue.ToString().Contains("<")) ||
                            (e.NewValue.ToString().Contains("|")))
                        {
                        BalloonTip balloon = new BalloonTip();
                        balloon.AutoCloseTimeOut = 5;
                        balloon.SetBalloonText(gridSetProcesses, "name cannot contain any of the follwing charaectors  ? , > , < , | , ' , *");
                        balloon.ShowBalloon(gridSetProcesses);
                        e.NewValue = null;
                        balloon.Dispose();
                        }
                    }
                }
            else
                {
                BalloonTip balloon = new BalloonTip();
                balloon.AutoCloseTimeOut = 5;
                balloon.SetBalloonText(gridSetProcesses, "The cell should not be empty. Please enter a value");
                balloon.ShowBalloon(gridSetProcesses);
                balloon.Dispose();
                }
            }
        /// <summary>
        /// Builds the server list for cmbDataServer from two sources. The local registry shows
        /// whether a default instance is installed on this machine, and SqlDataSourceEnumerator
        /// browses the network for servers and named instances.
        /// </summary>
        private void btnRefreshServer_Click(object sender, EventArgs e)
            {
            try
                {
                this.Cursor = Cursors.WaitCursor;
                // GetDataSources blocks until the network browse ends, which is why the wait
                // cursor is set first.
                DataTable dtble = SqlDataSourceEnumerator.Instance.GetDataSources();
                // The array has one slot more than the number of rows, so index 0 can hold the
                // local default server before the loop overwrites slots. Its length is at least 1
                // even when no server answers, so the block below always runs.
                string[] ObjServer = new string[dtble.Rows.Count + 1];
                if (ObjServer.Length >= 1)
                    {
                    string strMachineName = System.Environment.MachineName;
                    string strServerDefault = string.Empty;

                    // A value named MSSQLSERVER under Instance Names\SQL marks a default, unnamed
                    // instance, which is reached by the machine name alone. If that value is
                    // absent, strServerDefault stays empty and is not added.
                    RegistryKey keyServices = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL");
                    if (keyServices != null)
                        {
                        foreach (string itm in keyServices.GetValueNames())
                            {
                            if (itm == "MSSQLSERVER")
                                {
                                strServerDefault = strMachineName;
                                }
                            }
                        }

                    int iCountNo = 0;
                    ObjServer[iCountNo] = strServerDefault;
                    // Dictionary keys keep the list free of duplicates, so a server reported by
                    // both the registry and the network appears once.
                    Dictionary<string, string> ObjDict = new Dictionary<string, string>();
                    if (strServerDefault != string.Empty)
                        { ObjDict.Add(strServerDefault, string.Empty); }
                    foreach (DataRow row in dtble.Rows)
                        {
                        foreach (DataColumn column in dtble.Columns)
                            {
                            // In the enumerator's table ServerName comes before InstanceName, so
                            // ObjServer[iCountNo] is first set to the server and then joined with
                            // the instance. For example, a row with ServerName PC1 and
                            // InstanceName SQLEXPRESS adds PC1, unless already present, and then
                            // PC1\SQLEXPRESS.
                            if (column.ColumnName == "InstanceName" || column.ColumnName == "ServerName")
                                {
                                if (column.ColumnName == "InstanceName")
                                    {
                                    if (row[column].ToString() != "")
                                        {
                                        if (!ObjDict.ContainsKey(ObjServer[iCountNo] + "\\" + row[column].ToString()))
                                            {
                                            ObjDict.Add(ObjServer[iCountNo] + "\\" + row[column].ToString(), string.Empty);
                                            }
                                        }
                                    // iCountNo advances once per row, after InstanceName, so each
                                    // row writes its own slot. With n rows the last slot written
                                    // is n-1, which is inside the array of n+1.
                                    iCountNo++;
                                    }
                                else
                                    {
                                    // The assignment inside the condition stores the server name
                                    // in the current slot as a side effect, and the InstanceName
                                    // branch reads it next.
                                    if (!ObjDict.ContainsKey(ObjServer[iCountNo] = row[column].ToString()))
                                        {
                                        ObjDict.Add(ObjServer[iCountNo] = row[column].ToString(), string.Empty);
                                        }
                                    }
                                }
                            }
                        }
                    // The collected names become the combo's data source, replacing any earlier
                    // list.
                    cmbDataServer.DataSource = ObjDict.Keys.ToArray();                    
                    }
                // These controls are enabled even when no server was found. On an exception the
                // catch only restores the cursor, so the controls stay as they were and no message
                // is shown.
                cmbDataServer.Enabled = true; cmbDBName.Enabled = true;
                btnConnectServer.Enabled = true;
                this.Cursor = Cursors.Default;
                }
            catch
                {
                this.Cursor = Cursors.Default;
                }
            }
        /// <summary>
        /// Lists the user databases of the selected server into cmbDBName, connecting to master
        /// with Windows or SQL authentication according to OptWindows.
        /// </summary>
        private void btnConnectServer_Click(object sender, EventArgs e)
            {
            this.Cursor = Cursors.WaitCursor;
            try
                {
                // An empty server name stops here with a prompt. The cursor is reset inside this
                // branch because the return skips the final reset.
                if (cmbDataServer.Text == string.Empty)
                    {
                    MessageBoxEx.Show("Please select Server Name");
                    this.Cursor = Cursors.Default;
                    return;
                    }
                string strSqlStr = string.Empty;
                SqlConnectionStringBuilder objConBuilder = new SqlConnectionStringBuilder();
                objConBuilder.DataSource = cmbDataServer.Text.Trim();
                objConBuilder.InitialCatalog = "master";
                // Windows authentication uses the current Windows account; otherwise the trimmed
                // user ID and password from the text boxes go into the connection string.
                if (OptWindows.Checked)
                    {
                    objConBuilder.IntegratedSecurity = true;
                    }
                else
                    {
                    objConBuilder.UserID = txtUserID.Text.Trim();
                    objConBuilder.Password = txtPassword.Text.Trim();
                    objConBuilder.IntegratedSecurity = false;
                    }
                strSqlStr = objConBuilder.ConnectionString;
                cmbDBName.Items.Clear();
                SqlConnection dbconnection = new SqlConnection(strSqlStr);
                dbconnection.Open();
                // The four system databases (master, tempdb, model and msdb) have dbid 1 to 4, so
                // dbid > 4 keeps only user databases.
                SqlCommand dbcommand = new SqlCommand("SELECT [name] FROM sysdatabases WHERE dbid > 4", dbconnection);
                SqlDataReader dreader = dbcommand.ExecuteReader();
                while (dreader.Read())
                    { cmbDBName.Items.Add(dreader["name"].ToString()); }
                dreader.Close();
                dbconnection.Close();
                
                // The first database is preselected when any was found; an empty result leaves the
                // list empty with nothing selected.
                if (cmbDBName.Items.Count > 0)
                    { cmbDBName.SelectedIndex = 0; }
                
                }
            catch (Exception ex)
                {
                this.Cursor = Cursors.Default;
                // Connection and login errors are shown with their message; by this point the
                // database list has already been cleared.
                MessageBoxEx.Show(this, ex.Message, "SQL Authetication", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            this.Cursor = Cursors.Default;
            }

        /// <summary>
        /// Deletes every selected row from the process grid, one per call. The first selected row
        /// is removed, the loop is left at once, and the method calls itself until no data rows or
        /// no selection remain.
        /// </summary>
        private void btnDeleteSelectedRecord_Click(object sender, EventArgs e)
            {
            try
                {
                if (gridSetProcesses.DataRows.Count > 0 && gridSetProcesses.SelectedRows.Count > 0)
                    {
                    foreach (Xceed.Grid.Row itm in gridSetProcesses.SelectedRows)
                        {
                        itm.Remove();
                        // Enumeration of SelectedRows stops right after the removal, since the
                        // collection changes with it, and the recursive call starts a fresh
                        // enumeration. For example, three selected rows lead to three removals
                        // over four calls.
                        break;
                        }
                    btnDeleteSelectedRecord_Click(sender, e);                    
                    }
                }
            catch (Exception ex)
                {
                MessageBoxEx.Show(this,ex.Message, "Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        private void ckBProjectListOption_CheckedChanged(object sender, EventArgs e)
            {
            // Keeps the project list group enabled exactly when the box is checked, before
            // deciding whether to block the change or load the list.
            grPProjectList.Enabled = ckBProjectListOption.Checked;
            // e != null separates events from direct calls made with null arguments, which only
            // sync the group's Enabled state. The block applies only when Program.strInstall is
            // non-empty, strConfiguredOrNot is empty, blnConfigure is false and the box was just
            // checked through an event.
            if (!Program.strInstall.Equals(string.Empty) && strConfiguredOrNot.Equals(string.Empty) && ckBProjectListOption.Checked && e != null && !blnConfigure)
                {
                MessageBoxEx.Show(this, "Please configure first.", "FENROTOR FlexReport", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                grPProjectList.Enabled = false;
                // Unchecking raises this handler again with Checked false, which only disables the
                // group, so the re-entry goes one level deep and loads nothing.
                ckBProjectListOption.Checked = false;
                return;
                }
            // The list is loaded only when the box is checked through an event; GetProjectList may
            // uncheck it again if the table query fails.
            if (ckBProjectListOption.Checked && e != null)
                {GetProjectList();}
            }

        private void ckBClientUpdationOption_CheckedChanged(object sender, EventArgs e)
            {
            // Only toggles the update-times group; no data is loaded here.
            grPTimeList.Enabled = ckBClientUpdationOption.Checked;
            }
        private void gridSetProcesses_KeyDown(object sender, KeyEventArgs e)
            {
            if (e.KeyData == Keys.Delete)
                {
                try
                    {
                    // The current row is removed only when its ToString text is exactly
                    // "Xceed.Grid.DataRow"; any other current row is left in place. A null current
                    // row throws, and that error, like any other, is ignored.
                    if ((sender is Xceed.Grid.GridControl) && (((Xceed.Grid.GridControl)sender).CurrentRow).ToString().Equals("Xceed.Grid.DataRow"))
                        {
                        ((Xceed.Grid.GridControl)sender).CurrentRow.Remove();
                        }
                    }
                catch
                    {
                    }
                }
            }

        private void gridUpdationTime_KeyDown(object sender, KeyEventArgs e)
            {
            if (e.KeyData == Keys.Delete)
                {
                try
                    {
                    // Applies the same Delete-key rule as the process grid, here for the
                    // update-times grid.
                    if ((sender is Xceed.Grid.GridControl) && (((Xceed.Grid.GridControl)sender).CurrentRow).ToString().Equals("Xceed.Grid.DataRow"))
                        {
                        ((Xceed.Grid.GridControl)sender).CurrentRow.Remove();
                        }
                    }
                catch
                    {
                    }
                }
            }

        private void gridProjectList_KeyDown(object sender, KeyEventArgs e)
            {
            if (e.KeyData == Keys.Delete)
                {
                try
                    {
                    // Applies the same Delete-key rule to the project list grid. The removal
                    // changes only the grid, because SaveProjectList never deletes from
                    // tblProjects.
                    if ((sender is Xceed.Grid.GridControl) && (((Xceed.Grid.GridControl)sender).CurrentRow).ToString().Equals("Xceed.Grid.DataRow"))
                        {
                        ((Xceed.Grid.GridControl)sender).CurrentRow.Remove();
                        }
                    }
                catch
                    {
                    }
                }
            }
        private void column_WidthChanged(object sender, EventArgs e)
            {
            } 
        #region For update Application
        /// <summary>
        /// Builds a one-column table of the 48 half-hour times in a day, as zero-padded text from
        /// "00:00" to "23:30".
        /// </summary>
        private DataTable GetUpdationTimes()
            {
            //Getting the updation times
            DataTable dtUpdationTimes = new DataTable();
            dtUpdationTimes.TableName = "UpdationTimes";
            dtUpdationTimes.Columns.Add("Times", typeof(string));            
            string strHr="0";
            string strMint=":00";
            int iTimeHrs=0;
            for (int j = 0; j < 48; j++)
                {
                // The hour text is rebuilt only on ":00" steps and reused for the following ":30"
                // row; hours below 10 get a leading zero.
                if (iTimeHrs < 10 && strMint.Equals(":00"))
                    {
                    strHr = "0" + iTimeHrs.ToString();
                    }
                else if (strMint.Equals(":00"))
                    {
                    strHr = iTimeHrs.ToString();
                    }
                dtUpdationTimes.Rows.Add(strHr + strMint);
                // Alternates the minute part and advances the hour after each ":30" row. Trace:
                // j=0 gives "00:00", j=1 "00:30", j=2 "01:00", j=20 "10:00" and j=47 "23:30".
                if (strMint.Equals(":00"))
                    { strMint = ":30"; }
                else if (strMint.Equals(":30"))
                    {
                    strMint = ":00";
                    iTimeHrs++;
                    }
                }
            return dtUpdationTimes;
            }

        #region Database
        /// <summary>
        /// Loads project names from tblProjects into gridProjectList. The connection string is read
        /// from the service's config file in the application folder and stored in
        /// _connectionString, which SaveProjectList also sets.
        /// </summary>
        private void GetProjectList()
            {
            try
                {
                #region
                DataTable dtbltemp = new DataTable();
                XmlDocument xmldoc = new XmlDocument();
                xmldoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                // Access uses the ConnectionstringAccess entry through OleDb. Otherwise SQL Server
                // uses Connectionstring for Windows authentication, or ConnectionStringServer in
                // every other case.
                if (rdoAccess.Checked == true)
                    {
                    XmlNode objXNode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='ConnectionstringAccess']");
                    // A missing entry leaves the node null, and the resulting exception reaches
                    // the outer catch; the same holds for the SQL entries below.
                    _connectionString = (objXNode.Attributes["connectionString"].Value);
                    OleDbConnection objACCSqlCon = new OleDbConnection(_connectionString);
                    objACCSqlCon.Open();
                    OleDbDataAdapter objAccAdap = new OleDbDataAdapter();
                    // Only the query is guarded here. A missing tblProjects table, or any other
                    // query error, closes the connection, unchecks the project list option and
                    // continues with an empty table, so the grid ends up empty.
                    try
                        {
                        objAccAdap = new OleDbDataAdapter("SELECT Project,ProjectID FROM tblProjects", objACCSqlCon);
                        objAccAdap.Fill(dtbltemp);
                        objACCSqlCon.Close();
                        }
                    catch
                        {
                        objACCSqlCon.Close();
                        MessageBoxEx.Show(this, "Connected data base not contain the project list('tblProjects') table. This time configurator will disable the project list option.", "FENROTOR FlexReport", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        // Unchecking raises ckBProjectListOption_CheckedChanged, which disables
                        // the project list group.
                        ckBProjectListOption.Checked = false;
                        dtbltemp = new DataTable();
                        }
                    }
                else
                    {
                    if (rdoSqlServer.Checked == true && OptWindows.Checked == true)
                        {
                        XmlNode objWinXNode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='Connectionstring']");
                        _connectionString = (objWinXNode.Attributes["connectionString"].Value);
                        }
                    else
                        {
                        XmlNode objSqlXNode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='ConnectionStringServer']");
                        _connectionString = (objSqlXNode.Attributes["connectionString"].Value);
                        }
                    SqlConnection objdbSqlCon = new SqlConnection(_connectionString);
                    objdbSqlCon.Open();
                    SqlDataAdapter dbSelAdapter = new SqlDataAdapter();
                    try
                        {
                        dbSelAdapter = new SqlDataAdapter("SELECT Project,ProjectID FROM tblProjects", objdbSqlCon);
                        dbSelAdapter.Fill(dtbltemp);
                        objdbSqlCon.Close();
                        }
                    catch
                        {
                        objdbSqlCon.Close();
                        MessageBoxEx.Show(this, "Connected data base not contain the project list('tblProjects') table. This time configurator will disable the project list option.", "FENROTOR FlexReport", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        ckBProjectListOption.Checked = false;
                        dtbltemp = new DataTable();
                        }
                    }
                // The grid is cleared before loading in every path that reaches this line, so
                // repeated calls do not duplicate rows.
                gridProjectList.DataRows.Clear();
                //make datasource and load it into grid
                if (dtbltemp.Rows.Count > 0)
                    {
                    foreach (DataRow itm in dtbltemp.Rows)
                        {
                        // Rows whose first column, Project, is blank after trimming are skipped;
                        // the rest are copied untrimmed into the grid's first cell.
                        if (!itm.ItemArray[0].ToString().Trim().Equals(string.Empty))
                            {
                            Xceed.Grid.DataRow objdr = gridProjectList.DataRows.AddNew();
                            objdr.Cells[0].Value = itm.ItemArray[0].ToString();
                            // EndEdit commits each new row to the grid.
                            objdr.EndEdit();
                            }
                        }
                    }
                gridProjectList.Refresh();
                #endregion
                }
            catch (Exception ex)
                {
                // Any other error, such as an unreadable config file or a failed connection, is
                // shown in a message box.
                MessageBoxEx.Show(this, "Get project list error: " + ex.Message, "FENROTOR FlexReport", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                }
            }

        /// <summary>
        /// Adds to tblProjects each project name in gridProjectList that is not already stored,
        /// using the same config entries as GetProjectList. Existing rows are never updated or
        /// deleted.
        /// </summary>
        private void SaveProjectList()
            {
            try
                {
                // With no grid rows, nothing is opened or written.
                if (gridProjectList.DataRows.Count > 0)
                    {
                    XmlDocument xmldoc = new XmlDocument();
                    xmldoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                    if (rdoAccess.Checked == true)
                        {
                        XmlNode objXNode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='ConnectionstringAccess']");
                        _connectionString = (objXNode.Attributes["connectionString"].Value);
                        OleDbConnection objACCSqlCon = new OleDbConnection(_connectionString);
                        objACCSqlCon.Open();
                        foreach (Xceed.Grid.DataRow itm in gridProjectList.DataRows)
                            {
                            // Null or blank cells are skipped. Names are trimmed before both the
                            // lookup and the insert, so " Alpha " and "Alpha" count as the same
                            // project.
                            if (itm.Cells[0].Value != null && (!itm.Cells[0].Value.ToString().Trim().Equals(string.Empty)))
                                {
                                DataTable objdtbltemp = new DataTable();
                                string objAccselstring = "SELECT ProjectID FROM tblProjects WHERE Project=?";
                                OleDbDataAdapter AccSelAdapter = new OleDbDataAdapter(objAccselstring, objACCSqlCon);
                                // OleDb binds ? placeholders by position, so the parameter name
                                // here plays no part in matching.
                                AccSelAdapter.SelectCommand.Parameters.AddWithValue("@Project", itm.Cells[0].Value.ToString().Trim());
                                AccSelAdapter.Fill(objdtbltemp);
                                // The insert runs only when the lookup found no row, which keeps
                                // one entry per name. For example, grid rows Alpha and Beta, with
                                // Alpha already stored, insert only Beta.
                                if (objdtbltemp.Rows.Count <= 0)
                                    {
                                    string objAccstring = "INSERT INTO tblProjects(Project) VALUES(?)";
                                    OleDbCommand objAccCmd = new OleDbCommand(objAccstring, objACCSqlCon);
                                    objAccCmd.Parameters.AddWithValue("@Project", itm.Cells[0].Value.ToString().Trim());
                                    objAccCmd.ExecuteNonQuery();
                                    }
                                }
                            }
                        objACCSqlCon.Close();                        
                        }
                    else
                        {
                        if (rdoSqlServer.Checked == true && OptWindows.Checked == true)
                            {
                            XmlNode objWinXNode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='Connectionstring']");
                            _connectionString = (objWinXNode.Attributes["connectionString"].Value);
                            }
                        else
                            {
                            XmlNode objSqlXNode = xmldoc.SelectSingleNode("configuration//connectionStrings//add[@name='ConnectionStringServer']");
                            _connectionString = (objSqlXNode.Attributes["connectionString"].Value);
                            }
                        SqlConnection objDBSqlCon = new SqlConnection(_connectionString);
                        objDBSqlCon.Open();

                        // Runs the same lookup-then-insert per row for SQL Server, with named
                        // @Project parameters.
                        foreach (Xceed.Grid.DataRow itm in gridProjectList.DataRows)
                            {
                            if (itm.Cells[0].Value!=null && (!itm.Cells[0].Value.ToString().Trim().Equals(string.Empty)))
                                {
                                DataTable objdtbltemp = new DataTable();
                                string objDBselstring = "SELECT ProjectID FROM tblProjects WHERE Project=@Project";
                                SqlDataAdapter dbSelAdapter = new SqlDataAdapter(objDBselstring, objDBSqlCon);
                                dbSelAdapter.SelectCommand.Parameters.AddWithValue("@Project", itm.Cells[0].Value.ToString().Trim());
                                dbSelAdapter.Fill(objdtbltemp);
                                if (objdtbltemp.Rows.Count <= 0)
                                    {
                                    string objDBstring = "INSERT INTO tblProjects(Project) VALUES(@Project)";
                                    SqlCommand objDBCmd = new SqlCommand(objDBstring, objDBSqlCon);
                                    objDBCmd.Parameters.AddWithValue("@Project", itm.Cells[0].Value.ToString().Trim());
                                    objDBCmd.ExecuteNonQuery();
                                    }
                                }
                            }
                        objDBSqlCon.Close();
                        }
                    }
                }
            catch (Exception ex)
                {
                // Every failure is passed on to the caller, which must handle it.
                throw ex;
                }
            }

        #endregion
        #endregion
        /// <summary>
        /// When editing starts in an insertion row, its Project cell is set to false. If the sender
        /// is not an InsertionRow, or has no such cell, the exception is ignored.
        /// </summary>
        private void insertionRow1_EditBegun(object sender, EventArgs e)
            {
            try
                {
                var insert = sender as Xceed.Grid.InsertionRow;
                insert.Cells["Project"].Value = false;
                }
            catch
                {
                }
            }

        
    }
}
