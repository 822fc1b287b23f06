/*
 * Loads the current settings of the process-monitoring service into a settings dialog. The
 * constructor sets up the editor for the update-time grid and fills the host and port boxes. It
 * reads them from this tool's own config file when the registry marks the service as configured
 * and Program.strInstall is empty; otherwise it uses the machine name and the first port from 2005
 * to 2050 that refuses a TCP connection. The Load handler checks which process started this one:
 * under msiexec it records the product version, otherwise it asks the web service for the licence
 * state and may close the form. It then reads the start type, database choice, priority and flags
 * from the registry, and rebuilds the process grid and client options from Processes.xml, whose
 * values win over the registry ones. The constructor sets strConfiguredOrNot and the host and port
 * fields before Load reads them.
 */
using System;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;

using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using DevComponents.Editors;

using Microsoft.Win32;

using Xceed.Editors;
using Xceed.Grid;
using Xceed.Grid.Editors;
using Xceed.Grid.Viewers;
using System.ServiceProcess;
using System.Management;
using RenvaZo.localhostProc;

namespace UpdateConfig
{
    public partial class UpdateAppConfig : DevComponents.DotNetBar.Office2007Form
    {
        /// <summary>
        /// Load calls ReadDefaultConnectionString first and ReadConfigValue second. Only after that
        /// does it read the strSql... fields, so their values are those present after
        /// ReadConfigValue.
        /// </summary>
        private clsUpdateConfigClass UClass = new clsUpdateConfigClass();
        private string _connectionString;

        /// <summary>
        /// The constructor fills this field and the port field and copies both into txtIPAddress
        /// and txtPort. Both stay empty when the config node is missing or when every port in the
        /// searched range accepts a connection.
        /// </summary>
        private string _ipAddress = string.Empty;
        private string _portNumber = string.Empty;
        /// <summary>
        /// Holds the "Configure" registry value, or empty when the key is absent. Non-empty means
        /// configured. It decides whether the constructor reads the config file, whether Load looks
        /// up the MDB path in the registry, and whether Load calls GetProjectList.
        /// </summary>
        private string strConfiguredOrNot = string.Empty;
         
             private bool blnConfigure;
        private bool blnStartService;
        private bool blnTestDBCon;
        private bool blnTestServiceConnection;
        /// <summary>
        /// Set in Load from the service's bRegistered, and only when the process wasn't started by
        /// msiexec.
        /// </summary>
        private bool regOK = false;
        private int iProcPriority;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private DevComponents.DotNetBar.Controls.GroupPanel grpSetProcesses;
        private DevComponents.DotNetBar.ButtonX btnConfigure;
        private DevComponents.DotNetBar.ButtonX btnStartService;
        private DevComponents.DotNetBar.ButtonX btnTestConnection;
        private DevComponents.DotNetBar.ButtonX btnStopService;
        private DevComponents.DotNetBar.ButtonX btntestService;
        private DevComponents.DotNetBar.ButtonX btn_Cancel;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkEnableDisabled;
        private DevComponents.DotNetBar.Controls.CheckBoxX optSQL;
        private DevComponents.DotNetBar.Controls.GroupPanel grpSqlServer;
        private DevComponents.DotNetBar.LabelX lblDatabaseName;
        private DevComponents.DotNetBar.LabelX lblFlexDBServer;
        private DevComponents.DotNetBar.LabelX lblAuthentication;
        private DevComponents.DotNetBar.Controls.CheckBoxX OptWindows;
        private DevComponents.DotNetBar.Controls.ComboBoxEx cmbDBName;
        private DevComponents.DotNetBar.Controls.ComboBoxEx cmbDataServer;
        private DevComponents.DotNetBar.Controls.TextBoxX txtPassword;
        private DevComponents.DotNetBar.LabelX lblPassword;
        private DevComponents.DotNetBar.LabelX lblUserId;
        private DevComponents.DotNetBar.Controls.TextBoxX txtUserID;
        private DevComponents.DotNetBar.Controls.CheckBoxX rdoSqlServer;
        private DevComponents.DotNetBar.Controls.CheckBoxX rdoAccess;
        private DevComponents.DotNetBar.ButtonX Btn_BrowseFile;
        private DevComponents.DotNetBar.Controls.TextBoxX txtmdbPath;
        private DevComponents.DotNetBar.LabelX lblMsAccess;
        private DevComponents.DotNetBar.Controls.GroupPanel grpServicePriority;
        private DevComponents.DotNetBar.Controls.ComboBoxEx cmbProcessPriority;
        private DevComponents.Editors.ComboItem comboItem4;
        private DevComponents.Editors.ComboItem comboItem2;
        private DevComponents.Editors.ComboItem comboItem1;
        private DevComponents.Editors.ComboItem comboItem3;
        private DevComponents.DotNetBar.LabelX lblProcessPriority;
        private DevComponents.DotNetBar.Controls.GroupPanel grpServer;
        private DevComponents.DotNetBar.Controls.GroupPanel grpAccess;
        private DevComponents.DotNetBar.Controls.GroupPanel grpServerandPort;
        private DevComponents.DotNetBar.Controls.TextBoxX txtPort;
        private DevComponents.DotNetBar.Controls.TextBoxX txtIPAddress;
        private DevComponents.DotNetBar.LabelX lblRunningOnPort;
        private DevComponents.DotNetBar.LabelX lblServerMachine;
        private DevComponents.DotNetBar.ButtonX btnClearGrid;
        /// <summary>
        /// Holds one row per watched program. Its cells are addressed by field name ("Process
        /// Name", "Windows Title", "Project", "Process Description", "Use Title", "Idle Time
        /// Timeout", "CPU"), both when Load fills it from Processes.xml and when ShowTip picks a
        /// tip.
        /// </summary>
        private Xceed.Grid.GridControl gridSetProcesses;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private Xceed.Grid.Column colProcessName;
        private Xceed.Grid.DataCell celldataRowTemplate1column1;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column1;
        private Xceed.Grid.Column colWindowsTitle;
        private Xceed.Grid.DataCell celldataRowTemplate1column2;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column2;
        private Xceed.Grid.InsertionRow insertionRow1;
        private Xceed.Grid.InsertionCell cellinsertionRow1column1;
        private Xceed.Grid.InsertionCell cellinsertionRow1column2;
        private DevComponents.DotNetBar.LabelX lblLicenseText;
        private DevComponents.DotNetBar.ButtonX btnConnectServer;
        private DevComponents.DotNetBar.ButtonX btnRefreshServer;
        private DevComponents.DotNetBar.ButtonX btnDeleteSelectedRecord;
        private DevComponents.DotNetBar.Controls.GroupPanel grPAdvanceOption;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBClientIconVisible;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBClientUpdationOption;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBProjectListOption;
        private DevComponents.DotNetBar.Controls.GroupPanel grPProjectList;
        private DevComponents.DotNetBar.Controls.GroupPanel grPTimeList;
        private Xceed.Grid.GridControl gridProjectList;
        private Xceed.Grid.DataRow dataRowTemplate2;
        private Xceed.Grid.ColumnManagerRow columnManagerRow2;
        /// <summary>
        /// A single-column grid. The constructor replaces the column's editor and viewer with combo
        /// boxes fed by GetUpdationTimes.
        /// </summary>
        private Xceed.Grid.GridControl gridUpdationTime;
        private Xceed.Grid.DataRow dataRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow3;
        private Xceed.Grid.Column ProjectList;
        private Xceed.Grid.DataCell celldataRowTemplate2column1;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow2column1;
        private Xceed.Grid.InsertionRow insertionRow2;
        private Xceed.Grid.InsertionCell cellinsertionRow2column1;
        private Xceed.Grid.Column UpdationTime;
        private Xceed.Grid.DataCell celldataRow1column1;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow3column1;
        private Xceed.Grid.InsertionRow insertionRow3;
        private Xceed.Grid.InsertionCell cellinsertionRow3column1;
        private Xceed.Grid.Column colproject;
        private Xceed.Grid.DataCell celldataRowTemplate1column11;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column11;
        private Xceed.Grid.InsertionCell cellinsertionRow1column11;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBSuspendUntilProjectDialogBoxIsClosed;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBSetFocusToClientDialogBox;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBMandatoryProjectSelection;
        private DevComponents.DotNetBar.Controls.CheckBoxX ckBMinimalProcessMonitorUI;
        private System.Windows.Forms.Label label1;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkCPU;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkUsageTimeOnly;
        private Xceed.Grid.Column colProcessDescription;
        private Xceed.Grid.Column colIdletimeTimeout;
        private Xceed.Grid.Column colUseTitle;
        private Xceed.Grid.Column colCPU;
        private Xceed.Grid.DataCell celldataRowTemplate1column12;
        private Xceed.Grid.DataCell celldataRowTemplate1column21;
        private Xceed.Grid.DataCell celldataRowTemplate1column3;
        private Xceed.Grid.DataCell celldataRowTemplate1column4;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column12;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column21;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column3;
        private Xceed.Grid.ColumnManagerCell cellcolumnManagerRow1column4;
        private Xceed.Grid.InsertionCell cellinsertionRow1column12;
        private Xceed.Grid.InsertionCell cellinsertionRow1column21;
        private Xceed.Grid.InsertionCell cellinsertionRow1column3;
        private Xceed.Grid.InsertionCell cellinsertionRow1column4;
        private Xceed.Grid.Editors.NumericEditor numericEditor1;
        private Xceed.Grid.Editors.CheckBoxEditor checkBoxEditor1;
        private Xceed.Grid.Column column1;
        /// <summary>
        /// One tooltip serves the whole gridSetProcesses control. ShowTip replaces its text each
        /// time a data cell is entered.
        /// </summary>
        private System.Windows.Forms.ToolTip toolTip1;

        /// <summary>
        /// Every exception in here is swallowed by the empty catch. If a step fails, the form still
        /// opens, but the host and port boxes may be left blank.
        /// </summary>
        public UpdateAppConfig()
        {
            try
            {
                // Assigned before InitializeComponent creates the grid controls.
                Xceed.Grid.Licenser.LicenseKey = "XCEED-GRID-LICENSE-KEY"; 
               
                InitializeComponent();

                // The editor lists the "Times" column of GetUpdationTimes and stores that same
                // column as the value. The viewer set below uses the same source, so a stored time
                // shows as the text that was picked.
                ComboBoxEditor cboUpdationTimes = new ComboBoxEditor(GetUpdationTimes(), "", "Times");
                cboUpdationTimes.ValueMember = "Times";
                XceedGridContainer.SetWinComboBoxStyle(cboUpdationTimes.TemplateControl);

                ((WinComboBox)cboUpdationTimes.TemplateControl).DropDownSize = new Size(gridUpdationTime.Columns[0].Width, (15 * 10));

                // Styling and sizing are applied to the template control before it is attached to
                // the column. The drop-down is as wide as the column and 15 * 10 = 150 pixels
                // high.
                gridUpdationTime.Columns[0].CellEditorManager = cboUpdationTimes;
                gridUpdationTime.Columns[0].CellViewerManager = new ComboBoxViewer(GetUpdationTimes(), "", "Times");

                strConfiguredOrNot = string.Empty;

                string KeyPath = @"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\Configured";

                // Opened read-only under HKLM. A missing key means "not configured" and sends the
                // constructor down the free-port search below.
                RegistryKey ConfiguredKey = Registry.LocalMachine.OpenSubKey(KeyPath);
                if (ConfiguredKey != null)
                {
                    // If the key exists but holds no "Configure" value, ToString throws. The outer
                    // catch then skips the rest of the constructor, so both boxes stay blank.
                    strConfiguredOrNot = ConfiguredKey.GetValue("Configure").ToString();
                    ConfiguredKey.Close();
                }
                else
                {
                    strConfiguredOrNot = String.Empty;
                }
                
                    // Both conditions must hold to reuse the stored address. On a fresh setup, or
                    // while Program.strInstall is set, a new host and port are picked instead.
                    if (Program.strInstall == string.Empty && strConfiguredOrNot != string.Empty)
                    {
                        XmlDocument xmldoc = new XmlDocument();
                        // The config file is looked up by a fixed name in the application's base
                        // directory. A missing file throws and ends the constructor through the
                        // outer catch.
                        xmldoc.Load(System.AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service Configurator.exe.Config");
                        // Takes only the first setting value in the application settings section,
                        // so the address must be the first setting there.
                        XmlNode node = xmldoc.SelectSingleNode("//applicationSettings/RenvaZo.Properties.Settings/setting/value");
                        if (node != null)
                        {
                            // Both branches start reading at index 7, and the host text runs to the
                            // first ':' at or after index 7.
                            if (node.InnerXml.Contains("FENROTORProcessService/"))
                            {
                                _ipAddress = node.InnerXml.Substring(7, node.InnerXml.IndexOf(":", 7) - 7);
                                // Always takes exactly four characters after the first ':' at or
                                // after index 7. For example, ":2005/..." gives "2005".
                                _portNumber = node.InnerXml.Substring(node.InnerXml.IndexOf(":", 7) + 1, 4);
                            }
                            else
                            {
                                _ipAddress = node.InnerXml.Substring(7, node.InnerXml.IndexOf(":", 7) - 7);
                                _portNumber = node.InnerXml.Substring(node.InnerXml.IndexOf(":", 7) + 1, 4);
                            }
                        }
                        // When the node is missing, the fields are still empty here and the boxes
                        // are cleared. Load later replaces any host that isn't a dotted IPv4
                        // address with the machine name.
                        txtIPAddress.Text = _ipAddress;
                        txtPort.Text = _portNumber;
                    }
                    else
                    {
                        _ipAddress = Environment.MachineName;
                        // Ports 2005 to 2050 are tried in order on this machine's own name.
                        int min = 2005;
                        //find the first free port
                        for (int i = min; i <= 2050; i++)
                        {
                            System.Net.Sockets.TcpClient tcpclient = new System.Net.Sockets.TcpClient();
                            // A successful Connect means something is listening, so the loop moves
                            // to the next port. The first port whose Connect throws is taken, and
                            // the loop stops there.
                            try
                            {
                                //check is port is available
                                tcpclient.Connect(_ipAddress, i);
                                tcpclient.Close();
                            }
                            catch
                            {
                                // Any exception from Connect counts as "free", not just a refused
                                // connection.
                                _portNumber = i.ToString();
                                break;
                            }
                        }
                        txtIPAddress.Text = _ipAddress;
                        txtPort.Text = _portNumber;
                    }
                
            }
            catch
            {
            }
        }

        /// <summary>
        /// Attached in Load to the MouseEnter of each cell of the row template. The sender's parent
        /// row name is turned into a number: "Data Row 3" becomes "DATA ROW 3", then " 3", then 3.
        /// Rows numbering below 1 get no tip.
        /// </summary>
        private void ShowTip(object sender, System.EventArgs e)
        {
            DataCell aCell = (DataCell)sender;

            //'--get only data rows and not template row
            if (System.Convert.ToInt32(System.Convert.ToString(aCell.ParentRow.AccessibleName).ToUpper().Replace("DATA ROW", String.Empty)) < 1)
            {
                return;
            }

            string strTip = string.Empty;

            // Field names must match the column field names exactly. A cell in any other column
            // leaves strTip empty, which clears the tooltip.
            if (aCell.FieldName == "Idle Time Timeout")
            {
                strTip = "Timeout is in minutes. Process is idle after specified timeout if user is not using it.";
            }
            else if (aCell.FieldName == "Windows Title")
            {
                strTip = "Add part of the title that needs to be in the Windows Title";
            }
            else if (aCell.FieldName == "Process Description")
            {
                strTip = "If used this will be saved as feature name in the database";
            }
            else if (aCell.FieldName == "Use Title")
            {
                strTip = "When checked Windows Title Filter is used";
            }
            else if (aCell.FieldName == "Process Name")
            {
                strTip = "Process Name as it appears in Windows Task Manager’s Detailed view excluding .exe or with full path";
            }
            else if (aCell.FieldName == "CPU")
            {
                strTip = "Only record usage of process when above specified percentage level";
            }

            // The tip is set on the whole grid control, not on the cell, so it stays until another
            // data cell is entered.
            toolTip1.SetToolTip(this.gridSetProcesses, strTip);
        }

        private void UpdateAppConfig_Load(object sender, System.EventArgs e)
        {
            try
            {
                // Setting TopMost and then clearing it brings the window to the front without
                // keeping it above other windows afterwards.
                this.TopMost = true;
                this.Activate();
                this.TopMost = false;
                string parentName = string.Empty;
                try
                {
                    // The "Creating Process ID" counter of this executable's process instance
                    // gives the parent's process id; the float it returns is cast to int. Any
                    // failure leaves parentName empty, which is handled as "not msiexec".
                    PerformanceCounter performanceCounter = new PerformanceCounter("Process", "Creating Process ID", Process.GetCurrentProcess().ProcessName);// procName
                    parentName = Process.GetProcessById((int)performanceCounter.NextValue()).ProcessName.ToLower();
                }
                catch { }

                // When the installer started this tool, only the product version is recorded and
                // no licence check is made. CreateSubKey opens the key if it already exists.
                if (parentName == "msiexec")
                {
                    //by default this is current version
                    Microsoft.Win32.RegistryKey localSoftwareKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\ServiceVersion");
                    localSoftwareKey.SetValue("Version", Application.ProductVersion);
                    localSoftwareKey.Close();
                }
                else
                {
                    // If the web service can't be reached, the empty catch leaves the licence
                    // label unchanged and the form open.
                    try
                    {
                        // Each GetClassCrypt call below is a separate call to the service, so the
                        // values it returns are fetched again each time.
                        MyService Service = new RenvaZo.localhostProc.MyService();
                        regOK = Service.GetClassCrypt().bRegistered;
                        // A registered licence with no company name is shown as temporary with its
                        // demo expiry date; otherwise the company name is shown.
                        if (regOK)
                        {
                            if (String.IsNullOrEmpty(Service.GetClassCrypt().sLicensedCompany))
                            {
                                lblLicenseText.Text = "Temporary license expires " + Service.GetClassCrypt().dDemoDate2.ToShortDateString();
                            }
                            else
                            {
                                lblLicenseText.Text = "Licensed to " + Service.GetClassCrypt().sLicensedCompany;
                            }
                        }
                        else
                        {
                            //'No file or not valid license file shows here
                            if (Service.GetClassCrypt().dDemoDate2.ToShortDateString() != "1/1/0001")
                            {
                                // Reached only when the demo date's short-date text isn't
                                // "1/1/0001", that is, when a date came back. A date now or later
                                // keeps the form open and shows the expiry; an earlier date shows
                                // the message and closes the form.
                                if (Service.GetClassCrypt().dDemoDate2 >= DateTime.Now)
                                {
                                    lblLicenseText.Text = "Temporary license expires " + Service.GetClassCrypt().dDemoDate2.ToShortDateString();
                                }
                                else
                                {
                                    lblLicenseText.Text = String.Empty;
                                    MessageBoxEx.Show("No license file is found or it is invalid. Contact FENROTOR World.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                    // Close doesn't end this method, so the rest of Load still
                                    // runs after it.
                                    this.Close();
                                }
                            }
                            else
                            {
                                lblLicenseText.Text = String.Empty;
                                MessageBoxEx.Show("No license file is found or it is invalid. Contact FENROTOR World.", "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                this.Close();
                            }
                        }
                    }
                    catch
                    { }
                }

                // The parent process is looked up again the same way. If it isn't msiexec, any
                // ErrorMsg from the service is shown as a warning.
                parentName = string.Empty;
                try
                {
                    PerformanceCounter performanceCounter = new PerformanceCounter("Process", "Creating Process ID", Process.GetCurrentProcess().ProcessName);// procName
                    parentName = Process.GetProcessById((int)performanceCounter.NextValue()).ProcessName.ToLower();
                }
                catch { }

                if (parentName != "msiexec")
                {
                    try
                    {
                        MyService Service = new RenvaZo.localhostProc.MyService();
                        if (!string.IsNullOrEmpty(Service.GetClassCrypt().ErrorMsg))
                        {
                            MessageBoxEx.Show(this, Service.GetClassCrypt().ErrorMsg, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                    catch
                    { }
                }

                XceedGridContainer.SetGridStyle(this.gridSetProcesses);
                XceedGridContainer.SetGridStyle(this.gridProjectList);
                XceedGridContainer.SetGridStyle(this.gridUpdationTime);

                // Applies only on NT systems whose major version isn't 3, 4 or 5. Selected rows
                // there get a Snow background with blue text from the visual style.
                if (Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version.Major != 3 && Environment.OSVersion.Version.Major != 4 && Environment.OSVersion.Version.Major != 5)
                {
                    gridSetProcesses.SelectionBackColor = Color.Snow;
                    gridSetProcesses.SelectionForeColor = Color.Black;

                    gridSetProcesses.SelectionVisualStyle.BackColor = Color.Snow;
                    gridSetProcesses.SelectionVisualStyle.ForeColor = Color.Blue;

                    gridProjectList.SelectionBackColor = Color.Snow;
                    gridProjectList.SelectionForeColor = Color.Black;

                    gridProjectList.SelectionVisualStyle.BackColor = Color.Snow;
                    gridProjectList.SelectionVisualStyle.ForeColor = Color.Blue;

                    gridUpdationTime.SelectionBackColor = Color.Snow;
                    gridUpdationTime.SelectionForeColor = Color.Black;

                    gridUpdationTime.SelectionVisualStyle.BackColor = Color.Snow;
                    gridUpdationTime.SelectionVisualStyle.ForeColor = Color.Blue;
                }

                // resizing columns
                foreach (Column dataColumn in this.gridSetProcesses.Columns)
                {
                    // A width change in any column of the process grid is routed to
                    // column_WidthChanged.
                    dataColumn.WidthChanged += new EventHandler(column_WidthChanged);
                }

                
                //used for info to user in tooltip
                foreach (DataCell dc in ((CellRow)gridSetProcesses.DataRowTemplate).Cells)
                {
                    // Hooked on the row template's cells before any rows are loaded below. ShowTip
                    // skips rows numbered below 1.
                    dc.MouseEnter += new System.EventHandler(this.ShowTip);
                }


                

                // Sets index 2 first so a valid default is selected even if the registry read
                // below fails.
                cmbProcessPriority.SelectedIndex = 2;

                // Detached so that setting Checked from the registry doesn't run
                // chkEnableDisabled_CheckedChanged. It is reattached once the state is set.
                chkEnableDisabled.CheckedChanged -= new System.EventHandler(this.chkEnableDisabled_CheckedChanged);

                // Reads the Windows service entry. When the entry is missing, the start value
                // stays 0 and the service is shown as enabled.
                RegistryKey ServiceKey = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Services\FENROTOR Process Monitor Service", true);
                int intStartupValue = 0;

                if (ServiceKey != null)
                {
                    intStartupValue = System.Convert.ToInt32(ServiceKey.GetValue("Start"));
                    ServiceKey.Close();
                }


                // A Start value of 4 is the Windows "Disabled" start type, so both service buttons
                // are greyed out.
                if (intStartupValue == 4)
                {
                    chkEnableDisabled.Checked = false;
                    btnStartService.Enabled = false;
                    btnStopService.Enabled = false;
                }
                else
                {
                    chkEnableDisabled.Checked = true;
                    btnStartService.Enabled = true;
                    btnStopService.Enabled = true;
                }

                chkEnableDisabled.CheckedChanged += new System.EventHandler(this.chkEnableDisabled_CheckedChanged);

                //---read flexDefaultConnectionString from registry---
                string DefaultConnectionType = UClass.ReadDefaultConnectionString();

                const string m_exp = @"^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$";

                Regex reg = new Regex(m_exp);

                if (!reg.IsMatch(txtIPAddress.Text, 0))
                {
                    txtIPAddress.Text = Environment.MachineName;
                }

                // The three connection-type strings are compared case-sensitively. Any other value
                // leaves no database option checked.
                if (DefaultConnectionType == "ConnectionstringAccess")
                {
                    string strDefaultPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"\FENROTOR World\FENROTOR FlexReport\FENROTORFlexReport.NET.mdb";
                    rdoAccess.Checked = true;
                    // DbAccessPath starts from the box's text after ReadConfigValue is called with
                    // it.
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    string DbAccessPath = txtmdbPath.Text;
                    // Only before the service is first configured does a non-empty "MDB" registry
                    // value override the box's path. Every other case keeps the box's text.
                    if (strConfiguredOrNot == string.Empty)
                    {
                        string KeyPath = @"SOFTWARE\\FENROTOR World\\FENROTOR FlexReport";
                        RegistryKey FlexReportKey = Registry.LocalMachine.OpenSubKey(KeyPath);
                        if (FlexReportKey != null)
                        {
                            string[] valueNames = FlexReportKey.GetValueNames();
                            if (valueNames.Length != 0)
                            {
                                if (valueNames.Contains("MDB"))
                                {
                                    if (FlexReportKey.GetValue("MDB").ToString() != string.Empty)
                                    {
                                        DbAccessPath = FlexReportKey.GetValue("MDB").ToString();
                                    }
                                    else
                                    {
                                        DbAccessPath = txtmdbPath.Text;
                                    }
                                }
                                else
                                {
                                    DbAccessPath = txtmdbPath.Text;
                                }
                            }
                            else
                            {
                                DbAccessPath = txtmdbPath.Text;
                            }
                            FlexReportKey.Close();
                        }
                        else
                        {
                            DbAccessPath = txtmdbPath.Text;
                        }
                    }

                    // Resolution order: an existing file is kept. A missing file whose path
                    // contains "Program Files" has its first two segments rebased onto this
                    // machine's Program Files folder, so "D:\Program Files (x86)\A\B.mdb" becomes
                    // "<ProgramFiles>\A\B.mdb", and the default path is taken when that file is
                    // missing too. Any other path is kept as is, and an empty one becomes the
                    // default path.
                    if (!string.IsNullOrEmpty(DbAccessPath))
                    {
                        if (File.Exists(DbAccessPath))
                        {
                            txtmdbPath.Text = DbAccessPath;
                        }
                        else if (DbAccessPath.Contains("Program Files"))
                        {
                            string[] arr = DbAccessPath.Split('\\');
                            if (arr.Length >= 2)
                            {
                                string strsameFileFound = arr[0] + "\\" + arr[1];
                                if (DbAccessPath.Contains(strsameFileFound))
                                {
                                    DbAccessPath = DbAccessPath.Replace(strsameFileFound, Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles));
                                }
                            }
                            if (File.Exists(DbAccessPath))
                            {
                                txtmdbPath.Text = DbAccessPath;
                            }
                            else
                            {
                                DbAccessPath = strDefaultPath;
                            }
                        }
                        else
                        {
                            txtmdbPath.Text = DbAccessPath;
                        }
                    }
                    else
                    {
                        DbAccessPath = strDefaultPath;
                    }
                    // The box always ends with DbAccessPath, which each branch above has set.
                    txtmdbPath.Text = DbAccessPath;
                }
                //---SQL Default Read---
                else if (DefaultConnectionType == "ConnectionStringServer")
                {
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    rdoSqlServer.Checked = true;
                    optSQL.Checked = true;
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlServerName;
                    cmbDBName.Text = UClass.strSqlDatabase;
                    txtUserID.Text = UClass.strSqlUserId;
                    txtPassword.Text = UClass.strSqlPassword;
                }
                else if (DefaultConnectionType == "Connectionstring")
                {
                    UClass.ReadConfigValue(txtmdbPath.Text);
                    rdoSqlServer.Checked = true;
                    OptWindows.Checked = true;
                    txtmdbPath.Text = "";
                    cmbDataServer.Text = UClass.strSqlWindowServerName;
                    cmbDBName.Text = UClass.strSqlWindowDatabase;
                }


                int iProcPriority;
                // read the saved registry key value for process priority
                RegistryKey FENROTORProcPriorityKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\ServicePriority");
                // A missing "iProcPriority" value converts to 0 and selects index 0. Values
                // outside 0–3 fall back to index 2.
                if (FENROTORProcPriorityKey != null)
                {
                    // convert to integer
                    iProcPriority = System.Convert.ToInt32(FENROTORProcPriorityKey.GetValue("iProcPriority"));
                    FENROTORProcPriorityKey.Close();
                    if (iProcPriority >= 0 && iProcPriority < 4)
                    {
                        cmbProcessPriority.SelectedIndex = iProcPriority;
                    }
                    else
                    {
                        cmbProcessPriority.SelectedIndex = 2;
                    }
                }
                else
                {
                    //Default [3] is 'Normal'
                    cmbProcessPriority.SelectedIndex = 2;
                }

                RegistryKey UsageTimeOnlyKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\UsageTimeOnly");
                RegistryKey FENROTOR_CPUKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FENROTOR World\FENROTOR Process Monitor Service\CPU");

                // A missing "chkUsageTimeOnly" value makes ToString throw. The catch then leaves
                // the checkbox as it was.
                if (UsageTimeOnlyKey != null)
                {
                    try
                    {
                        chkUsageTimeOnly.Checked = System.Convert.ToBoolean(UsageTimeOnlyKey.GetValue("chkUsageTimeOnly").ToString());
                    }
                    catch
                    {
                    }
                    UsageTimeOnlyKey.Close();
                }

                // The handler is called directly, so whatever it sets up follows the current state
                // even when Checked didn't change and so raised no event.
                chkUsageTimeOnly_CheckedChanged(sender, e);

                // Read the same way as the usage-time flag. A missing or unparsable value leaves
                // chkCPU unchanged.
                if (FENROTOR_CPUKey != null)
                {
                    try
                    {
                        chkCPU.Checked = System.Convert.ToBoolean(FENROTOR_CPUKey.GetValue("chkCPU").ToString());
                    }
                    catch
                    {
                    }
                    FENROTOR_CPUKey.Close();
                }

                chkCPU_CheckedChanged(sender, e);

                try
                {
                    // Cleared before loading so that rows are never added twice.
                    gridSetProcesses.DataRows.Clear();
                }
                catch
                {
                }

                // Processes.xml lives in the common application data folder. If it doesn't exist,
                // the grid stays empty and the registry flags stand.
                string strProcessesFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\FENROTOR World\\FENROTOR Process Monitor Service" + "\\Processes.xml";

                if (File.Exists(strProcessesFile))
                {
                    try
                    {
                        XmlDocument xmldoc = new XmlDocument();
                        xmldoc.Load(strProcessesFile);
                        // Walks the children of the ProcessList root. If there is no root,
                        // SelectSingleNode returns null and the foreach throws; the catch below
                        // then ends loading with whatever rows were already added.
                        foreach (XmlNode xnode in xmldoc.SelectSingleNode("ProcessList"))
                        {
                            if (xnode.Name == "Process")
                            {
                                // One row is added per Process element. A child with empty text
                                // leaves its cell at the default.
                                DataRow row = gridSetProcesses.DataRows.AddNew();

                                foreach (XmlNode node in xnode)
                                {
                                    if (node.Name == "ProcessName" && node.InnerText != string.Empty)
                                    {
                                        row.Cells["Process Name"].Value = node.InnerText;
                                       
                                    }
                                    if (node.Name == "ProcessTitleName" && node.InnerText != string.Empty)
                                    {
                                        row.Cells["Windows Title"].Value = node.InnerText;
                                    }
                                    if (node.Name == "ProjectOption" && node.InnerText != string.Empty)
                                    {
                                        row.Cells["Project"].Value = System.Convert.ToBoolean(node.InnerText);
                                    }
                                    if (node.Name == "ProcessDescription" && node.InnerText != string.Empty)
                                    {
                                        row.Cells["Process Description"].Value = node.InnerText;
                                    }
                                    if (node.Name == "UseWindowTitle" && node.InnerText != string.Empty)
                                    {
                                        row.Cells["Use Title"].Value = System.Convert.ToBoolean(node.InnerText);
                                    }
                                    if (node.Name == "IdleTimeTimeout" && node.InnerText != string.Empty)
                                    {
                                        // The stored "H:MM" is converted to minutes: "1:30" gives
                                        // 60 + 30 = 90, shown as "90". A value without ':' throws
                                        // at Data[1] and stops the rest of the file from loading.
                                        string[] Data = node.InnerText.Split(':');
                                        int iHour = (System.Convert.ToInt32(Data[0]) * 60);
                                        int iMinute = System.Convert.ToInt32(Data[1]);
                                        row.Cells["Idle Time Timeout"].Value = (iHour + iMinute).ToString();
                                    }
                                    if (node.Name == "CPUPercentage" && node.InnerText != string.Empty)
                                    {
                                        row.Cells["CPU"].Value = System.Convert.ToInt32(node.InnerText);
                                    }
                                }
                                // Commits the new row.
                                row.EndEdit();
                            }
                            // These settings elements are siblings of the Process elements.
                            // Because they are applied after the registry reads, their values
                            // override chkUsageTimeOnly and chkCPU as set above.
                            if (xnode.Name == "UsageTimeOnly")
                            {
                                this.chkUsageTimeOnly.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "CPU")
                            {
                                this.chkCPU.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "SuspendUntilProjectDialogBoxIsClosed")
                            {
                                ckBSuspendUntilProjectDialogBoxIsClosed.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "MandatoryProjectSelection")
                            {
                                ckBMandatoryProjectSelection.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "SetFocusToClientDialogBox")
                            {
                                ckBSetFocusToClientDialogBox.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "MinimalProcessMonitorUI")
                            {
                                ckBMinimalProcessMonitorUI.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "ProjectList")
                            {
                                ckBProjectListOption.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "HideIcon")
                            {
                                ckBClientIconVisible.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "UpdationTimeCheck")
                            {
                                ckBClientUpdationOption.Checked = System.Convert.ToBoolean(xnode.InnerText);
                            }
                            else if (xnode.Name == "UpdationTimes")
                            {
                                // Each non-empty Time child becomes one row of the update-time
                                // grid, in file order.
                                foreach (XmlNode UpdateNode in xnode.ChildNodes)
                                {
                                    if (UpdateNode.Name.Equals("Time") && UpdateNode.InnerText != string.Empty)
                                    {
                                        DataRow row = gridUpdationTime.DataRows.AddNew();
                                        row.Cells[0].Value = UpdateNode.InnerText;
                                        row.EndEdit();
                                    }
                                }

                                gridUpdationTime.Refresh();
                            }
                        }
                    }
                    catch 
                    { 
                    }
                }

                // These handlers are then run once so the dependent controls match the loaded
                // checkboxes. The project-list handler is passed null event args.
                gridSetProcesses.Refresh();
                ckBProjectListOption_CheckedChanged(sender, null);
                ckBClientUpdationOption_CheckedChanged(sender, e);
                // Uses the same condition as the constructor's config-file read: not installing,
                // and already configured.
                if (Program.strInstall.Equals(string.Empty) && (!strConfiguredOrNot.Equals(string.Empty)))
                {
                    GetProjectList();
                }
            }
            catch(Exception ex)
            {
                // Any other error in Load is shown with a "Load error:" prefix, and the form stays
                // open.
                MessageBoxEx.Show(this, "Load error: " + ex.Message, "FENROTOR Process Monitor", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }




       

    }
}
