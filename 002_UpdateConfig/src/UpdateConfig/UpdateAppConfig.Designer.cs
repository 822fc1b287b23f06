namespace UpdateConfig
{
    using DevComponents.DotNetBar;
    using DevComponents.DotNetBar.Controls;
    using DevComponents.Editors;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using Xceed.Grid;
    using Xceed.Grid.Editors;

    public partial class UpdateAppConfig : Office2007Form
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UpdateAppConfig));
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.grpSetProcesses = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.chkUsageTimeOnly = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.chkCPU = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.gridSetProcesses = new Xceed.Grid.GridControl();
            this.colProcessName = new Xceed.Grid.Column();
            this.colWindowsTitle = new Xceed.Grid.Column();
            this.colproject = new Xceed.Grid.Column();
            this.colProcessDescription = new Xceed.Grid.Column();
            this.colIdletimeTimeout = new Xceed.Grid.Column();
            this.colUseTitle = new Xceed.Grid.Column();
            this.checkBoxEditor1 = new Xceed.Grid.Editors.CheckBoxEditor();
            this.colCPU = new Xceed.Grid.Column();
            this.numericEditor1 = new Xceed.Grid.Editors.NumericEditor();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.insertionRow1 = new Xceed.Grid.InsertionRow();
            this.btnDeleteSelectedRecord = new DevComponents.DotNetBar.ButtonX();
            this.btnClearGrid = new DevComponents.DotNetBar.ButtonX();
            this.celldataRowTemplate1column1 = new Xceed.Grid.DataCell();
            this.celldataRowTemplate1column2 = new Xceed.Grid.DataCell();
            this.celldataRowTemplate1column11 = new Xceed.Grid.DataCell();
            this.celldataRowTemplate1column12 = new Xceed.Grid.DataCell();
            this.celldataRowTemplate1column21 = new Xceed.Grid.DataCell();
            this.celldataRowTemplate1column3 = new Xceed.Grid.DataCell();
            this.celldataRowTemplate1column4 = new Xceed.Grid.DataCell();
            this.cellcolumnManagerRow1column1 = new Xceed.Grid.ColumnManagerCell();
            this.cellcolumnManagerRow1column2 = new Xceed.Grid.ColumnManagerCell();
            this.cellcolumnManagerRow1column11 = new Xceed.Grid.ColumnManagerCell();
            this.cellcolumnManagerRow1column12 = new Xceed.Grid.ColumnManagerCell();
            this.cellcolumnManagerRow1column21 = new Xceed.Grid.ColumnManagerCell();
            this.cellcolumnManagerRow1column3 = new Xceed.Grid.ColumnManagerCell();
            this.cellcolumnManagerRow1column4 = new Xceed.Grid.ColumnManagerCell();
            this.cellinsertionRow1column1 = new Xceed.Grid.InsertionCell();
            this.cellinsertionRow1column2 = new Xceed.Grid.InsertionCell();
            this.cellinsertionRow1column11 = new Xceed.Grid.InsertionCell();
            this.cellinsertionRow1column12 = new Xceed.Grid.InsertionCell();
            this.cellinsertionRow1column21 = new Xceed.Grid.InsertionCell();
            this.cellinsertionRow1column3 = new Xceed.Grid.InsertionCell();
            this.cellinsertionRow1column4 = new Xceed.Grid.InsertionCell();
            this.btnConfigure = new DevComponents.DotNetBar.ButtonX();
            this.btnStartService = new DevComponents.DotNetBar.ButtonX();
            this.btnTestConnection = new DevComponents.DotNetBar.ButtonX();
            this.btnStopService = new DevComponents.DotNetBar.ButtonX();
            this.btntestService = new DevComponents.DotNetBar.ButtonX();
            this.btn_Cancel = new DevComponents.DotNetBar.ButtonX();
            this.chkEnableDisabled = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.grpSqlServer = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.btnConnectServer = new DevComponents.DotNetBar.ButtonX();
            this.btnRefreshServer = new DevComponents.DotNetBar.ButtonX();
            this.txtUserID = new DevComponents.DotNetBar.Controls.TextBoxX();
            this.txtPassword = new DevComponents.DotNetBar.Controls.TextBoxX();
            this.lblPassword = new DevComponents.DotNetBar.LabelX();
            this.lblUserId = new DevComponents.DotNetBar.LabelX();
            this.cmbDBName = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.cmbDataServer = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.lblDatabaseName = new DevComponents.DotNetBar.LabelX();
            this.lblFlexDBServer = new DevComponents.DotNetBar.LabelX();
            this.lblAuthentication = new DevComponents.DotNetBar.LabelX();
            this.optSQL = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.OptWindows = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.rdoSqlServer = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.rdoAccess = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.Btn_BrowseFile = new DevComponents.DotNetBar.ButtonX();
            this.txtmdbPath = new DevComponents.DotNetBar.Controls.TextBoxX();
            this.lblMsAccess = new DevComponents.DotNetBar.LabelX();
            this.grpServicePriority = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.cmbProcessPriority = new DevComponents.DotNetBar.Controls.ComboBoxEx();
            this.comboItem1 = new DevComponents.Editors.ComboItem();
            this.comboItem2 = new DevComponents.Editors.ComboItem();
            this.comboItem3 = new DevComponents.Editors.ComboItem();
            this.comboItem4 = new DevComponents.Editors.ComboItem();
            this.lblProcessPriority = new DevComponents.DotNetBar.LabelX();
            this.grpServer = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.grpAccess = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.grpServerandPort = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.txtPort = new DevComponents.DotNetBar.Controls.TextBoxX();
            this.txtIPAddress = new DevComponents.DotNetBar.Controls.TextBoxX();
            this.lblRunningOnPort = new DevComponents.DotNetBar.LabelX();
            this.lblServerMachine = new DevComponents.DotNetBar.LabelX();
            this.lblLicenseText = new DevComponents.DotNetBar.LabelX();
            this.grPAdvanceOption = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.ckBSuspendUntilProjectDialogBoxIsClosed = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.ckBSetFocusToClientDialogBox = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.ckBMandatoryProjectSelection = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.ckBMinimalProcessMonitorUI = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.ckBClientIconVisible = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.ckBClientUpdationOption = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.ckBProjectListOption = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.grPProjectList = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.gridProjectList = new Xceed.Grid.GridControl();
            this.ProjectList = new Xceed.Grid.Column();
            this.dataRowTemplate2 = new Xceed.Grid.DataRow();
            this.celldataRowTemplate2column1 = new Xceed.Grid.DataCell();
            this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
            this.cellcolumnManagerRow2column1 = new Xceed.Grid.ColumnManagerCell();
            this.insertionRow2 = new Xceed.Grid.InsertionRow();
            this.cellinsertionRow2column1 = new Xceed.Grid.InsertionCell();
            this.grPTimeList = new DevComponents.DotNetBar.Controls.GroupPanel();
            this.gridUpdationTime = new Xceed.Grid.GridControl();
            this.UpdationTime = new Xceed.Grid.Column();
            this.dataRow1 = new Xceed.Grid.DataRow();
            this.celldataRow1column1 = new Xceed.Grid.DataCell();
            this.columnManagerRow3 = new Xceed.Grid.ColumnManagerRow();
            this.cellcolumnManagerRow3column1 = new Xceed.Grid.ColumnManagerCell();
            this.insertionRow3 = new Xceed.Grid.InsertionRow();
            this.cellinsertionRow3column1 = new Xceed.Grid.InsertionCell();
            this.label1 = new System.Windows.Forms.Label();
            this.column1 = new Xceed.Grid.Column();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.grpSetProcesses.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridSetProcesses)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1.TemplateControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.insertionRow1)).BeginInit();
            this.grpSqlServer.SuspendLayout();
            this.grpServicePriority.SuspendLayout();
            this.grpServer.SuspendLayout();
            this.grpAccess.SuspendLayout();
            this.grpServerandPort.SuspendLayout();
            this.grPAdvanceOption.SuspendLayout();
            this.grPProjectList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridProjectList)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.insertionRow2)).BeginInit();
            this.grPTimeList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridUpdationTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.insertionRow3)).BeginInit();
            this.SuspendLayout();
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            this.openFileDialog1.FileOk += new System.ComponentModel.CancelEventHandler(this.openFileDialog1_FileOk);
            // 
            // grpSetProcesses
            // 
            this.grpSetProcesses.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grpSetProcesses.CanvasColor = SystemColors.Control;
            this.grpSetProcesses.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grpSetProcesses.Controls.Add(this.chkUsageTimeOnly);
            this.grpSetProcesses.Controls.Add(this.chkCPU);
            this.grpSetProcesses.Controls.Add(this.gridSetProcesses);
            this.grpSetProcesses.Controls.Add(this.btnDeleteSelectedRecord);
            this.grpSetProcesses.Controls.Add(this.btnClearGrid);
            this.grpSetProcesses.DisabledBackColor = Color.Empty;
            this.grpSetProcesses.DrawTitleBox = false;
            this.grpSetProcesses.Location = new System.Drawing.Point(-1, 259);
            this.grpSetProcesses.Name = "grpSetProcesses";
            this.grpSetProcesses.Size = new System.Drawing.Size(734, 164);
            this.grpSetProcesses.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grpSetProcesses.Style.BackColorGradientAngle = 90;
            this.grpSetProcesses.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grpSetProcesses.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSetProcesses.Style.BorderBottomWidth = 1;
            this.grpSetProcesses.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grpSetProcesses.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSetProcesses.Style.BorderLeftWidth = 1;
            this.grpSetProcesses.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSetProcesses.Style.BorderRightWidth = 1;
            this.grpSetProcesses.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSetProcesses.Style.BorderTopWidth = 1;
            this.grpSetProcesses.Style.CornerDiameter = 4;
            this.grpSetProcesses.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpSetProcesses.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grpSetProcesses.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grpSetProcesses.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpSetProcesses.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpSetProcesses.TabIndex = 6;
            this.grpSetProcesses.Text = "Set Processes";
            // 
            // chkUsageTimeOnly
            // 
            this.chkUsageTimeOnly.BackColor = Color.Transparent;
            this.chkUsageTimeOnly.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.chkUsageTimeOnly.Location = new System.Drawing.Point(8, 117);
            this.chkUsageTimeOnly.Name = "chkUsageTimeOnly";
            this.chkUsageTimeOnly.Size = new System.Drawing.Size(113, 23);
            this.chkUsageTimeOnly.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkUsageTimeOnly.TabIndex = 5;
            this.chkUsageTimeOnly.Text = "Usage Time Only";
            this.chkUsageTimeOnly.CheckedChanged += new System.EventHandler(this.chkUsageTimeOnly_CheckedChanged);
            // 
            // chkCPU
            // 
            this.chkCPU.BackColor = Color.Transparent;
            this.chkCPU.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.chkCPU.Location = new System.Drawing.Point(125, 117);
            this.chkCPU.Name = "chkCPU";
            this.chkCPU.Size = new System.Drawing.Size(100, 23);
            this.chkCPU.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkCPU.TabIndex = 6;
            this.chkCPU.Text = "CPU";
            this.chkCPU.CheckedChanged += new System.EventHandler(this.chkCPU_CheckedChanged);
            // 
            // gridSetProcesses
            // 
            this.gridSetProcesses.AllowCellNavigation = true;
            this.gridSetProcesses.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.gridSetProcesses.BackColor = Color.White;
            this.gridSetProcesses.Columns.Add(this.colProcessName);
            this.gridSetProcesses.Columns.Add(this.colWindowsTitle);
            this.gridSetProcesses.Columns.Add(this.colproject);
            this.gridSetProcesses.Columns.Add(this.colProcessDescription);
            this.gridSetProcesses.Columns.Add(this.colIdletimeTimeout);
            this.gridSetProcesses.Columns.Add(this.colUseTitle);
            this.gridSetProcesses.Columns.Add(this.colCPU);
            this.gridSetProcesses.DataRowTemplate = this.dataRowTemplate1;
            ((GridElement)(this.gridSetProcesses.FixedColumnSplitter)).Visible = false;
            this.gridSetProcesses.FixedHeaderRows.Add(this.columnManagerRow1);
            this.gridSetProcesses.FooterRows.Add(this.insertionRow1);
            this.gridSetProcesses.Location = new System.Drawing.Point(3, 3);
            this.gridSetProcesses.MinimumSize = new System.Drawing.Size(725, 85);
            this.gridSetProcesses.Name = "gridSetProcesses";
            this.gridSetProcesses.OverrideUIStyle = true;
            ((GridElementStyle)(((VisualGridElement)(this.gridSetProcesses.RowSelectorPane)).HotVisualStyle)).BackColor = Color.White;
            ((GridElementStyle)(((VisualGridElement)(this.gridSetProcesses.RowSelectorPane)).HotVisualStyle)).ForeColor = Color.White;
            ((GridElement)(this.gridSetProcesses.RowSelectorPane)).Visible = true;
            this.gridSetProcesses.ScrollBars = Xceed.Grid.GridScrollBars.Both;
            this.gridSetProcesses.SelectionBackColor = SystemColors.Highlight;
            this.gridSetProcesses.SelectionForeColor = SystemColors.HighlightText;
            ((GridElementStyle)(this.gridSetProcesses.SelectionVisualStyle)).BackColor = Color.White;
            ((GridElementStyle)(this.gridSetProcesses.SelectionVisualStyle)).ForeColor = Color.White;
            ((GridElementStyle)(this.gridSetProcesses.SelectionVisualStyle)).OverrideUIStyle = false;
            ((GridElementStyle)(this.gridSetProcesses.SelectionVisualStyle)).VerticalAlignment = Xceed.Grid.VerticalAlignment.Center;
            this.gridSetProcesses.SingleClickEdit = true;
            this.gridSetProcesses.Size = new System.Drawing.Size(725, 109);
            this.gridSetProcesses.SortedColumns.AddRange(new Xceed.Grid.Column[] {
                ((Xceed.Grid.Column)(this.colProcessName))});
            this.gridSetProcesses.TabIndex = 2;
            this.gridSetProcesses.AddingDataRow += new AddingDataRowEventHandler(this.gridSetProcesses_AddingDataRow);
            this.gridSetProcesses.DataRowsChanged += new System.EventHandler(this.gridSetProcesses_DataRowsChanged);
            this.gridSetProcesses.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gridSetProcesses_KeyDown);
            // 
            // colProcessName
            // 
            this.colProcessName.Fixed = false;
            this.colProcessName.MaxWidth = 1000;
            this.colProcessName.MinWidth = 110;
            this.colProcessName.ReportStyle.ClipPartialLine = false;
            this.colProcessName.SortDirection = Xceed.Grid.SortDirection.Ascending;
            this.colProcessName.Title = "Process Name";
            this.colProcessName.VisibleIndex = 0;
            this.colProcessName.Width = 110;
            this.colProcessName.Initialize("Process Name", typeof(string));
            // 
            // colWindowsTitle
            // 
            this.colWindowsTitle.MaxWidth = 1000;
            this.colWindowsTitle.MinWidth = 10;
            this.colWindowsTitle.SortDirection = Xceed.Grid.SortDirection.None;
            this.colWindowsTitle.Title = "Windows Title Filter";
            this.colWindowsTitle.VisibleIndex = 3;
            this.colWindowsTitle.Width = 137;
            this.colWindowsTitle.Initialize("Windows Title", typeof(string));
            // 
            // colproject
            // 
            this.colproject.MaxWidth = 60;
            this.colproject.MinWidth = 50;
            this.colproject.SortDirection = Xceed.Grid.SortDirection.None;
            this.colproject.VisibleIndex = 6;
            this.colproject.Width = 60;
            this.colproject.Initialize("Project", typeof(bool));
            // 
            // colProcessDescription
            // 
            this.colProcessDescription.MaxWidth = 1000;
            this.colProcessDescription.MinWidth = 10;
            this.colProcessDescription.SortDirection = Xceed.Grid.SortDirection.None;
            this.colProcessDescription.Title = "Process Description";
            this.colProcessDescription.VisibleIndex = 1;
            this.colProcessDescription.Width = 134;
            this.colProcessDescription.Initialize("Process Description", typeof(string));
            // 
            // colIdletimeTimeout
            // 
            this.colIdletimeTimeout.CanBeSorted = false;
            this.colIdletimeTimeout.FormatSpecifier = "";
            this.colIdletimeTimeout.MaxWidth = 300;
            this.colIdletimeTimeout.MinWidth = 10;
            this.colIdletimeTimeout.NullText = "0";
            this.colIdletimeTimeout.SortDirection = Xceed.Grid.SortDirection.None;
            this.colIdletimeTimeout.Title = "Idle Time Timeout";
            ((GridElement)(this.colIdletimeTimeout)).Visible = false;
            this.colIdletimeTimeout.VisibleIndex = 4;
            this.colIdletimeTimeout.Width = 125;
            this.colIdletimeTimeout.Initialize("Idle Time Timeout", typeof(string));
            // 
            // colUseTitle
            // 
            this.colUseTitle.CanBeSorted = true;
            this.colUseTitle.CellEditorManager = this.checkBoxEditor1;
            ((GridElement)(this.colUseTitle)).ClipPartialLine = true;
            this.colUseTitle.MaxWidth = 300;
            this.colUseTitle.MinWidth = 50;
            this.colUseTitle.NullText = "";
            this.colUseTitle.SortDirection = Xceed.Grid.SortDirection.None;
            this.colUseTitle.Title = "Use Title";
            this.colUseTitle.VisibleIndex = 2;
            this.colUseTitle.Width = 75;
            this.colUseTitle.Initialize("Use Title", typeof(bool));
            // 
            // checkBoxEditor1
            // 
            // 
            // checkBoxEditor1.TemplateControl
            // 
            this.checkBoxEditor1.TemplateControl.Checked = false;
            this.checkBoxEditor1.TemplateControl.CheckState = CheckState.Unchecked;
            this.checkBoxEditor1.TemplateControl.Location = new System.Drawing.Point(0, 0);
            this.checkBoxEditor1.TemplateControl.Name = "";
            this.checkBoxEditor1.TemplateControl.TabIndex = 0;
            // 
            // colCPU
            // 
            this.colCPU.CanBeSorted = false;
            this.colCPU.CellEditorManager = this.numericEditor1;
            this.colCPU.MaxWidth = 300;
            this.colCPU.MinWidth = 50;
            this.colCPU.SortDirection = Xceed.Grid.SortDirection.None;
            this.colCPU.Title = "CPU %";
            ((GridElement)(this.colCPU)).Visible = false;
            this.colCPU.VisibleIndex = 5;
            this.colCPU.Width = 50;
            this.colCPU.Initialize("CPU", typeof(int));
            // 
            // numericEditor1
            // 
            // 
            // numericEditor1.TemplateControl
            // 
            this.numericEditor1.TemplateControl.AllowDropDown = false;
            this.numericEditor1.TemplateControl.BorderStyle = Xceed.Editors.EnhancedBorderStyle.None;
            this.numericEditor1.TemplateControl.Controls.Add(this.numericEditor1.TemplateControl.TextBoxArea);
            this.numericEditor1.TemplateControl.DropDownButton = null;
            this.numericEditor1.TemplateControl.DropDownControl.CausesValidation = false;
            this.numericEditor1.TemplateControl.DropDownControl.Size = new System.Drawing.Size(135, 110);
            this.numericEditor1.TemplateControl.DropDownControl.TabIndex = 0;
            this.numericEditor1.TemplateControl.Location = new System.Drawing.Point(0, 0);
            this.numericEditor1.TemplateControl.Name = "";
            this.numericEditor1.TemplateControl.TabIndex = 0;
            this.numericEditor1.TemplateControl.TextPadding = new Xceed.Editors.Margins(2, 2, 0, 0);
            this.dataRowTemplate1.Height = 17;
            this.dataRowTemplate1.CellValueChanged += new System.EventHandler(this.dataRowTemplate1_CellValueChanged);
            this.columnManagerRow1.AllowColumnResize = true;
            this.insertionRow1.Cells.Add(this.cellinsertionRow1column1);
            this.insertionRow1.Cells.Add(this.cellinsertionRow1column2);
            this.insertionRow1.Height = 17;
            this.insertionRow1.EditBegun += new System.EventHandler(this.insertionRow1_EditBegun);
            // 
            // btnDeleteSelectedRecord
            // 
            this.btnDeleteSelectedRecord.AccessibleRole = AccessibleRole.PushButton;
            this.btnDeleteSelectedRecord.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btnDeleteSelectedRecord.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnDeleteSelectedRecord.Location = new System.Drawing.Point(514, 118);
            this.btnDeleteSelectedRecord.Name = "btnDeleteSelectedRecord";
            this.btnDeleteSelectedRecord.Size = new System.Drawing.Size(123, 23);
            this.btnDeleteSelectedRecord.TabIndex = 3;
            this.btnDeleteSelectedRecord.Text = "Delete Selected Record";
            this.btnDeleteSelectedRecord.Click += new System.EventHandler(this.btnDeleteSelectedRecord_Click);
            // 
            // btnClearGrid
            // 
            this.btnClearGrid.AccessibleRole = AccessibleRole.PushButton;
            this.btnClearGrid.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btnClearGrid.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnClearGrid.Location = new System.Drawing.Point(655, 118);
            this.btnClearGrid.Name = "btnClearGrid";
            this.btnClearGrid.Size = new System.Drawing.Size(63, 23);
            this.btnClearGrid.TabIndex = 4;
            this.btnClearGrid.Text = "Clear All";
            this.btnClearGrid.Click += new System.EventHandler(this.btnClearGrid_Click);
            // 
            // cellcolumnManagerRow1column2
            // 
            this.cellcolumnManagerRow1column2.BackgroundImageAlignment = ContentAlignment.MiddleCenter;
            this.cellinsertionRow1column1.ValueChanging += new ValueChangingEventHandler(this.cellinsertionRow1column1_ValueChanging);
            this.cellinsertionRow1column1.Initialize("Process Name");
            this.cellinsertionRow1column2.Initialize("Windows Title");
            this.cellinsertionRow1column2.ValueChanging += new ValueChangingEventHandler(this.cellinsertionRow1column2_ValueChanging);
            this.cellinsertionRow1column11.IdleValue = false;
            this.cellinsertionRow1column3.IdleValue = false;
            // 
            // btnConfigure
            // 
            this.btnConfigure.AccessibleRole = AccessibleRole.PushButton;
            this.btnConfigure.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btnConfigure.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnConfigure.Location = new System.Drawing.Point(231, 612);
            this.btnConfigure.Name = "btnConfigure";
            this.btnConfigure.Size = new System.Drawing.Size(58, 23);
            this.btnConfigure.TabIndex = 8;
            this.btnConfigure.Text = "Configure";
            this.btnConfigure.Click += new System.EventHandler(this.btnConfigure_Click);
            // 
            // btnStartService
            // 
            this.btnStartService.AccessibleRole = AccessibleRole.PushButton;
            this.btnStartService.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btnStartService.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnStartService.Location = new System.Drawing.Point(292, 612);
            this.btnStartService.Name = "btnStartService";
            this.btnStartService.Size = new System.Drawing.Size(74, 23);
            this.btnStartService.TabIndex = 9;
            this.btnStartService.Text = "Start Service";
            this.btnStartService.Click += new System.EventHandler(this.btnStartService_Click);
            // 
            // btnTestConnection
            // 
            this.btnTestConnection.AccessibleRole = AccessibleRole.PushButton;
            this.btnTestConnection.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btnTestConnection.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnTestConnection.Location = new System.Drawing.Point(446, 612);
            this.btnTestConnection.Name = "btnTestConnection";
            this.btnTestConnection.Size = new System.Drawing.Size(108, 23);
            this.btnTestConnection.TabIndex = 11;
            this.btnTestConnection.Text = "Test DB Connection";
            this.btnTestConnection.Click += new System.EventHandler(this.btnTestConnection_Click);
            // 
            // btnStopService
            // 
            this.btnStopService.AccessibleRole = AccessibleRole.PushButton;
            this.btnStopService.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btnStopService.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnStopService.Location = new System.Drawing.Point(369, 612);
            this.btnStopService.Name = "btnStopService";
            this.btnStopService.Size = new System.Drawing.Size(74, 23);
            this.btnStopService.TabIndex = 10;
            this.btnStopService.Text = "Stop Service";
            this.btnStopService.Click += new System.EventHandler(this.btnStopService_Click);
            // 
            // btntestService
            // 
            this.btntestService.AccessibleRole = AccessibleRole.PushButton;
            this.btntestService.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btntestService.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btntestService.Location = new System.Drawing.Point(557, 612);
            this.btntestService.Name = "btntestService";
            this.btntestService.Size = new System.Drawing.Size(108, 23);
            this.btntestService.TabIndex = 12;
            this.btntestService.Text = "Test Service Engine";
            this.btntestService.Click += new System.EventHandler(this.btntestService_Click);
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.AccessibleRole = AccessibleRole.PushButton;
            this.btn_Cancel.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btn_Cancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btn_Cancel.Location = new System.Drawing.Point(668, 612);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new System.Drawing.Size(54, 23);
            this.btn_Cancel.TabIndex = 13;
            this.btn_Cancel.Text = "Exit";
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // chkEnableDisabled
            // 
            this.chkEnableDisabled.BackColor = Color.Transparent;
            this.chkEnableDisabled.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.chkEnableDisabled.Location = new System.Drawing.Point(8, 612);
            this.chkEnableDisabled.Name = "chkEnableDisabled";
            this.chkEnableDisabled.Size = new System.Drawing.Size(84, 23);
            this.chkEnableDisabled.TabIndex = 7;
            this.chkEnableDisabled.Text = "Use Service";
            this.chkEnableDisabled.CheckedChanged += new System.EventHandler(this.chkEnableDisabled_CheckedChanged);
            // 
            // grpSqlServer
            // 
            this.grpSqlServer.CanvasColor = SystemColors.Control;
            this.grpSqlServer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grpSqlServer.Controls.Add(this.btnConnectServer);
            this.grpSqlServer.Controls.Add(this.btnRefreshServer);
            this.grpSqlServer.Controls.Add(this.txtUserID);
            this.grpSqlServer.Controls.Add(this.txtPassword);
            this.grpSqlServer.Controls.Add(this.lblPassword);
            this.grpSqlServer.Controls.Add(this.lblUserId);
            this.grpSqlServer.Controls.Add(this.cmbDBName);
            this.grpSqlServer.Controls.Add(this.cmbDataServer);
            this.grpSqlServer.Controls.Add(this.lblDatabaseName);
            this.grpSqlServer.Controls.Add(this.lblFlexDBServer);
            this.grpSqlServer.Controls.Add(this.lblAuthentication);
            this.grpSqlServer.Controls.Add(this.optSQL);
            this.grpSqlServer.Controls.Add(this.OptWindows);
            this.grpSqlServer.DisabledBackColor = Color.Empty;
            this.grpSqlServer.DrawTitleBox = false;
            this.grpSqlServer.Location = new System.Drawing.Point(5, 68);
            this.grpSqlServer.Name = "grpSqlServer";
            this.grpSqlServer.Size = new System.Drawing.Size(356, 192);
            this.grpSqlServer.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grpSqlServer.Style.BackColorGradientAngle = 90;
            this.grpSqlServer.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grpSqlServer.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSqlServer.Style.BorderBottomWidth = 1;
            this.grpSqlServer.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grpSqlServer.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSqlServer.Style.BorderLeftWidth = 1;
            this.grpSqlServer.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSqlServer.Style.BorderRightWidth = 1;
            this.grpSqlServer.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpSqlServer.Style.BorderTopWidth = 1;
            this.grpSqlServer.Style.CornerDiameter = 4;
            this.grpSqlServer.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpSqlServer.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grpSqlServer.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grpSqlServer.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpSqlServer.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpSqlServer.TabIndex = 3;
            this.grpSqlServer.Text = "SQL Server";
            // 
            // btnConnectServer
            // 
            this.btnConnectServer.AccessibleRole = AccessibleRole.PushButton;
            this.btnConnectServer.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnConnectServer.Enabled = false;
            this.btnConnectServer.Location = new System.Drawing.Point(258, 148);
            this.btnConnectServer.Name = "btnConnectServer";
            this.btnConnectServer.Size = new System.Drawing.Size(87, 23);
            this.btnConnectServer.TabIndex = 12;
            this.btnConnectServer.Text = "Load DB Names";
            this.btnConnectServer.Click += new System.EventHandler(this.btnConnectServer_Click);
            // 
            // btnRefreshServer
            // 
            this.btnRefreshServer.AccessibleRole = AccessibleRole.PushButton;
            this.btnRefreshServer.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.btnRefreshServer.Location = new System.Drawing.Point(159, 148);
            this.btnRefreshServer.Name = "btnRefreshServer";
            this.btnRefreshServer.Size = new System.Drawing.Size(97, 23);
            this.btnRefreshServer.TabIndex = 11;
            this.btnRefreshServer.Text = "Load SQL Servers";
            this.btnRefreshServer.Click += new System.EventHandler(this.btnRefreshServer_Click);
            // 
            // txtUserID
            // 
            this.txtUserID.Border.Class = "TextBoxBorder";
            this.txtUserID.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.txtUserID.Location = new System.Drawing.Point(135, 97);
            this.txtUserID.Name = "txtUserID";
            this.txtUserID.Size = new System.Drawing.Size(210, 20);
            this.txtUserID.TabIndex = 8;
            // 
            // txtPassword
            // 
            this.txtPassword.Border.Class = "TextBoxBorder";
            this.txtPassword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.txtPassword.Location = new System.Drawing.Point(134, 124);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(211, 20);
            this.txtPassword.TabIndex = 10;
            // 
            // lblPassword
            // 
            this.lblPassword.BackColor = Color.Transparent;
            this.lblPassword.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblPassword.Location = new System.Drawing.Point(7, 122);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(90, 19);
            this.lblPassword.TabIndex = 9;
            this.lblPassword.Text = "Password";
            // 
            // lblUserId
            // 
            this.lblUserId.BackColor = Color.Transparent;
            this.lblUserId.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblUserId.Location = new System.Drawing.Point(7, 95);
            this.lblUserId.Name = "lblUserId";
            this.lblUserId.Size = new System.Drawing.Size(45, 22);
            this.lblUserId.TabIndex = 7;
            this.lblUserId.Text = "User ID";
            // 
            // cmbDBName
            // 
            this.cmbDBName.DisplayMember = "Text";
            this.cmbDBName.DrawMode = DrawMode.OwnerDrawFixed;
            this.cmbDBName.FormattingEnabled = true;
            this.cmbDBName.ItemHeight = 14;
            this.cmbDBName.Location = new System.Drawing.Point(134, 25);
            this.cmbDBName.Name = "cmbDBName";
            this.cmbDBName.Size = new System.Drawing.Size(210, 20);
            this.cmbDBName.Sorted = true;
            this.cmbDBName.TabIndex = 3;
            // 
            // cmbDataServer
            // 
            this.cmbDataServer.DisplayMember = "Text";
            this.cmbDataServer.DrawMode = DrawMode.OwnerDrawFixed;
            this.cmbDataServer.FormattingEnabled = true;
            this.cmbDataServer.ItemHeight = 14;
            this.cmbDataServer.Location = new System.Drawing.Point(134, 0);
            this.cmbDataServer.Name = "cmbDataServer";
            this.cmbDataServer.Size = new System.Drawing.Size(210, 20);
            this.cmbDataServer.Sorted = true;
            this.cmbDataServer.TabIndex = 1;
            this.cmbDataServer.SelectedIndexChanged += new System.EventHandler(this.cmbDataServer_SelectedIndexChanged);
            // 
            // lblDatabaseName
            // 
            this.lblDatabaseName.BackColor = Color.Transparent;
            this.lblDatabaseName.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblDatabaseName.Location = new System.Drawing.Point(7, 25);
            this.lblDatabaseName.Name = "lblDatabaseName";
            this.lblDatabaseName.Size = new System.Drawing.Size(91, 20);
            this.lblDatabaseName.TabIndex = 2;
            this.lblDatabaseName.Text = "Database Name";
            // 
            // lblFlexDBServer
            // 
            this.lblFlexDBServer.BackColor = Color.Transparent;
            this.lblFlexDBServer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblFlexDBServer.Location = new System.Drawing.Point(7, 0);
            this.lblFlexDBServer.Name = "lblFlexDBServer";
            this.lblFlexDBServer.Size = new System.Drawing.Size(115, 21);
            this.lblFlexDBServer.TabIndex = 0;
            this.lblFlexDBServer.Text = "Server Name";
            // 
            // lblAuthentication
            // 
            this.lblAuthentication.BackColor = Color.Transparent;
            this.lblAuthentication.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblAuthentication.Location = new System.Drawing.Point(7, 48);
            this.lblAuthentication.Name = "lblAuthentication";
            this.lblAuthentication.Size = new System.Drawing.Size(75, 23);
            this.lblAuthentication.TabIndex = 4;
            this.lblAuthentication.Text = "Authentication";
            // 
            // optSQL
            // 
            this.optSQL.BackColor = Color.Transparent;
            this.optSQL.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.optSQL.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.optSQL.Location = new System.Drawing.Point(135, 51);
            this.optSQL.Name = "optSQL";
            this.optSQL.Size = new System.Drawing.Size(124, 20);
            this.optSQL.TabIndex = 5;
            this.optSQL.Text = "SQL Authentication";
            this.optSQL.CheckedChanged += new System.EventHandler(this.optSQL_CheckedChanged);
            // 
            // OptWindows
            // 
            this.OptWindows.BackColor = Color.Transparent;
            this.OptWindows.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.OptWindows.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.OptWindows.Checked = true;
            this.OptWindows.CheckState = CheckState.Checked;
            this.OptWindows.CheckValue = "Y";
            this.OptWindows.Location = new System.Drawing.Point(135, 71);
            this.OptWindows.Name = "OptWindows";
            this.OptWindows.Size = new System.Drawing.Size(138, 21);
            this.OptWindows.TabIndex = 6;
            this.OptWindows.Text = "Windows Authentication";
            this.OptWindows.CheckedChanged += new System.EventHandler(this.OptWindows_CheckedChanged);
            // 
            // rdoSqlServer
            // 
            this.rdoSqlServer.BackColor = Color.Transparent;
            this.rdoSqlServer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.rdoSqlServer.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.rdoSqlServer.Checked = true;
            this.rdoSqlServer.CheckState = CheckState.Checked;
            this.rdoSqlServer.CheckValue = "Y";
            this.rdoSqlServer.Location = new System.Drawing.Point(11, 6);
            this.rdoSqlServer.Name = "rdoSqlServer";
            this.rdoSqlServer.Size = new System.Drawing.Size(82, 20);
            this.rdoSqlServer.TabIndex = 0;
            this.rdoSqlServer.Text = "SQL Server";
            this.rdoSqlServer.CheckedChanged += new System.EventHandler(this.rdoSqlServer_CheckedChanged);
            // 
            // rdoAccess
            // 
            this.rdoAccess.BackColor = Color.Transparent;
            this.rdoAccess.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.rdoAccess.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.rdoAccess.Location = new System.Drawing.Point(104, 5);
            this.rdoAccess.Name = "rdoAccess";
            this.rdoAccess.Size = new System.Drawing.Size(80, 21);
            this.rdoAccess.TabIndex = 1;
            this.rdoAccess.Text = "MS Access";
            this.rdoAccess.CheckedChanged += new System.EventHandler(this.rdoAccess_CheckedChanged);
            // 
            // Btn_BrowseFile
            // 
            this.Btn_BrowseFile.AccessibleRole = AccessibleRole.PushButton;
            this.Btn_BrowseFile.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.Btn_BrowseFile.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.Btn_BrowseFile.Location = new System.Drawing.Point(321, 12);
            this.Btn_BrowseFile.Name = "Btn_BrowseFile";
            this.Btn_BrowseFile.Size = new System.Drawing.Size(30, 20);
            this.Btn_BrowseFile.TabIndex = 2;
            this.Btn_BrowseFile.Text = "...";
            this.Btn_BrowseFile.Click += new System.EventHandler(this.Btn_BrowseFile_Click);
            // 
            // txtmdbPath
            // 
            this.txtmdbPath.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.txtmdbPath.Border.Class = "TextBoxBorder";
            this.txtmdbPath.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.txtmdbPath.Location = new System.Drawing.Point(90, 12);
            this.txtmdbPath.Name = "txtmdbPath";
            this.txtmdbPath.Size = new System.Drawing.Size(223, 20);
            this.txtmdbPath.TabIndex = 1;
            // 
            // lblMsAccess
            // 
            this.lblMsAccess.BackColor = Color.Transparent;
            this.lblMsAccess.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblMsAccess.Location = new System.Drawing.Point(5, 11);
            this.lblMsAccess.Name = "lblMsAccess";
            this.lblMsAccess.Size = new System.Drawing.Size(82, 20);
            this.lblMsAccess.TabIndex = 0;
            this.lblMsAccess.Text = "Database Name";
            // 
            // grpServicePriority
            // 
            this.grpServicePriority.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grpServicePriority.CanvasColor = SystemColors.Control;
            this.grpServicePriority.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grpServicePriority.Controls.Add(this.cmbProcessPriority);
            this.grpServicePriority.Controls.Add(this.lblProcessPriority);
            this.grpServicePriority.DisabledBackColor = Color.Empty;
            this.grpServicePriority.DrawTitleBox = false;
            this.grpServicePriority.Location = new System.Drawing.Point(366, 194);
            this.grpServicePriority.Name = "grpServicePriority";
            this.grpServicePriority.Size = new System.Drawing.Size(367, 66);
            this.grpServicePriority.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grpServicePriority.Style.BackColorGradientAngle = 90;
            this.grpServicePriority.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grpServicePriority.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServicePriority.Style.BorderBottomWidth = 1;
            this.grpServicePriority.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grpServicePriority.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServicePriority.Style.BorderLeftWidth = 1;
            this.grpServicePriority.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServicePriority.Style.BorderRightWidth = 1;
            this.grpServicePriority.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServicePriority.Style.BorderTopWidth = 1;
            this.grpServicePriority.Style.CornerDiameter = 4;
            this.grpServicePriority.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServicePriority.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grpServicePriority.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grpServicePriority.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServicePriority.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServicePriority.TabIndex = 5;
            this.grpServicePriority.Text = "Service Process Priority";
            // 
            // cmbProcessPriority
            // 
            this.cmbProcessPriority.DisplayMember = "Text";
            this.cmbProcessPriority.DrawMode = DrawMode.OwnerDrawFixed;
            this.cmbProcessPriority.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbProcessPriority.FormattingEnabled = true;
            this.cmbProcessPriority.ItemHeight = 14;
            this.cmbProcessPriority.Items.AddRange(new object[] {
            this.comboItem1,
            this.comboItem2,
            this.comboItem3,
            this.comboItem4});
            this.cmbProcessPriority.Location = new System.Drawing.Point(90, 12);
            this.cmbProcessPriority.Name = "cmbProcessPriority";
            this.cmbProcessPriority.Size = new System.Drawing.Size(223, 20);
            this.cmbProcessPriority.TabIndex = 1;
            this.cmbProcessPriority.SelectedIndexChanged += new System.EventHandler(this.cmbProcessPriority_SelectedIndexChanged);
            // 
            // comboItem1
            // 
            this.comboItem1.Text = "Low";
            // 
            // comboItem2
            // 
            this.comboItem2.Text = "BelowNormal";
            // 
            // comboItem3
            // 
            this.comboItem3.Text = "Normal";
            // 
            // comboItem4
            // 
            this.comboItem4.Text = "AboveNormal";
            // 
            // lblProcessPriority
            // 
            this.lblProcessPriority.BackColor = Color.Transparent;
            this.lblProcessPriority.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblProcessPriority.Location = new System.Drawing.Point(5, 12);
            this.lblProcessPriority.Name = "lblProcessPriority";
            this.lblProcessPriority.Size = new System.Drawing.Size(85, 20);
            this.lblProcessPriority.TabIndex = 0;
            this.lblProcessPriority.Text = "Process Priority";
            // 
            // grpServer
            // 
            this.grpServer.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grpServer.CanvasColor = SystemColors.Control;
            this.grpServer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grpServer.Controls.Add(this.rdoSqlServer);
            this.grpServer.Controls.Add(this.rdoAccess);
            this.grpServer.DisabledBackColor = Color.Empty;
            this.grpServer.DrawTitleBox = false;
            this.grpServer.Location = new System.Drawing.Point(368, 68);
            this.grpServer.Name = "grpServer";
            this.grpServer.Size = new System.Drawing.Size(365, 58);
            this.grpServer.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grpServer.Style.BackColorGradientAngle = 90;
            this.grpServer.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grpServer.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServer.Style.BorderBottomWidth = 1;
            this.grpServer.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grpServer.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServer.Style.BorderLeftWidth = 1;
            this.grpServer.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServer.Style.BorderRightWidth = 1;
            this.grpServer.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServer.Style.BorderTopWidth = 1;
            this.grpServer.Style.CornerDiameter = 4;
            this.grpServer.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServer.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grpServer.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grpServer.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServer.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServer.TabIndex = 2;
            this.grpServer.Text = "Database";
            // 
            // grpAccess
            // 
            this.grpAccess.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grpAccess.CanvasColor = SystemColors.Control;
            this.grpAccess.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grpAccess.Controls.Add(this.Btn_BrowseFile);
            this.grpAccess.Controls.Add(this.txtmdbPath);
            this.grpAccess.Controls.Add(this.lblMsAccess);
            this.grpAccess.DisabledBackColor = Color.Empty;
            this.grpAccess.DrawTitleBox = false;
            this.grpAccess.Location = new System.Drawing.Point(367, 127);
            this.grpAccess.Name = "grpAccess";
            this.grpAccess.Size = new System.Drawing.Size(366, 67);
            this.grpAccess.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grpAccess.Style.BackColorGradientAngle = 90;
            this.grpAccess.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grpAccess.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpAccess.Style.BorderBottomWidth = 1;
            this.grpAccess.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grpAccess.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpAccess.Style.BorderLeftWidth = 1;
            this.grpAccess.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpAccess.Style.BorderRightWidth = 1;
            this.grpAccess.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpAccess.Style.BorderTopWidth = 1;
            this.grpAccess.Style.CornerDiameter = 4;
            this.grpAccess.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpAccess.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grpAccess.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grpAccess.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpAccess.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpAccess.TabIndex = 4;
            this.grpAccess.Text = "MS Access";
            // 
            // grpServerandPort
            // 
            this.grpServerandPort.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grpServerandPort.CanvasColor = SystemColors.Control;
            this.grpServerandPort.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grpServerandPort.Controls.Add(this.txtPort);
            this.grpServerandPort.Controls.Add(this.txtIPAddress);
            this.grpServerandPort.Controls.Add(this.lblRunningOnPort);
            this.grpServerandPort.Controls.Add(this.lblServerMachine);
            this.grpServerandPort.DisabledBackColor = Color.Empty;
            this.grpServerandPort.DrawTitleBox = false;
            this.grpServerandPort.Location = new System.Drawing.Point(3, 21);
            this.grpServerandPort.Name = "grpServerandPort";
            this.grpServerandPort.Size = new System.Drawing.Size(730, 48);
            this.grpServerandPort.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grpServerandPort.Style.BackColorGradientAngle = 90;
            this.grpServerandPort.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grpServerandPort.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServerandPort.Style.BorderBottomWidth = 1;
            this.grpServerandPort.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grpServerandPort.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServerandPort.Style.BorderLeftWidth = 1;
            this.grpServerandPort.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServerandPort.Style.BorderRightWidth = 1;
            this.grpServerandPort.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grpServerandPort.Style.BorderTopWidth = 1;
            this.grpServerandPort.Style.CornerDiameter = 4;
            this.grpServerandPort.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServerandPort.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grpServerandPort.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grpServerandPort.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServerandPort.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grpServerandPort.TabIndex = 1;
            this.grpServerandPort.Text = "Server Machine";
            // 
            // txtPort
            // 
            this.txtPort.Border.Class = "TextBoxBorder";
            this.txtPort.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.txtPort.Location = new System.Drawing.Point(518, 4);
            this.txtPort.Name = "txtPort";
            this.txtPort.Size = new System.Drawing.Size(114, 20);
            this.txtPort.TabIndex = 3;
            // 
            // txtIPAddress
            // 
            this.txtIPAddress.Border.Class = "TextBoxBorder";
            this.txtIPAddress.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.txtIPAddress.Location = new System.Drawing.Point(177, 4);
            this.txtIPAddress.Name = "txtIPAddress";
            this.txtIPAddress.Size = new System.Drawing.Size(187, 20);
            this.txtIPAddress.TabIndex = 1;
            // 
            // lblRunningOnPort
            // 
            this.lblRunningOnPort.BackColor = Color.Transparent;
            this.lblRunningOnPort.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblRunningOnPort.Location = new System.Drawing.Point(427, 6);
            this.lblRunningOnPort.Name = "lblRunningOnPort";
            this.lblRunningOnPort.Size = new System.Drawing.Size(85, 17);
            this.lblRunningOnPort.TabIndex = 2;
            this.lblRunningOnPort.Text = "Running On Port";
            // 
            // lblServerMachine
            // 
            this.lblServerMachine.BackColor = Color.Transparent;
            this.lblServerMachine.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblServerMachine.Location = new System.Drawing.Point(8, 5);
            this.lblServerMachine.Name = "lblServerMachine";
            this.lblServerMachine.Size = new System.Drawing.Size(172, 19);
            this.lblServerMachine.TabIndex = 0;
            this.lblServerMachine.Text = "Computer Name or IP Address";
            // 
            // lblLicenseText
            // 
            this.lblLicenseText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.lblLicenseText.Location = new System.Drawing.Point(11, 5);
            this.lblLicenseText.Name = "lblLicenseText";
            this.lblLicenseText.Size = new System.Drawing.Size(450, 15);
            this.lblLicenseText.TabIndex = 0;
            // 
            // grPAdvanceOption
            // 
            this.grPAdvanceOption.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grPAdvanceOption.CanvasColor = SystemColors.Control;
            this.grPAdvanceOption.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grPAdvanceOption.Controls.Add(this.ckBSuspendUntilProjectDialogBoxIsClosed);
            this.grPAdvanceOption.Controls.Add(this.ckBSetFocusToClientDialogBox);
            this.grPAdvanceOption.Controls.Add(this.ckBMandatoryProjectSelection);
            this.grPAdvanceOption.Controls.Add(this.ckBMinimalProcessMonitorUI);
            this.grPAdvanceOption.Controls.Add(this.ckBClientIconVisible);
            this.grPAdvanceOption.Controls.Add(this.ckBClientUpdationOption);
            this.grPAdvanceOption.Controls.Add(this.ckBProjectListOption);
            this.grPAdvanceOption.DisabledBackColor = Color.Empty;
            this.grPAdvanceOption.DrawTitleBox = false;
            this.grPAdvanceOption.Location = new System.Drawing.Point(2, 422);
            this.grPAdvanceOption.Name = "grPAdvanceOption";
            this.grPAdvanceOption.Size = new System.Drawing.Size(731, 69);
            this.grPAdvanceOption.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grPAdvanceOption.Style.BackColorGradientAngle = 90;
            this.grPAdvanceOption.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grPAdvanceOption.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPAdvanceOption.Style.BorderBottomWidth = 1;
            this.grPAdvanceOption.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grPAdvanceOption.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPAdvanceOption.Style.BorderLeftWidth = 1;
            this.grPAdvanceOption.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPAdvanceOption.Style.BorderRightWidth = 1;
            this.grPAdvanceOption.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPAdvanceOption.Style.BorderTopWidth = 1;
            this.grPAdvanceOption.Style.CornerDiameter = 4;
            this.grPAdvanceOption.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPAdvanceOption.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grPAdvanceOption.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grPAdvanceOption.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPAdvanceOption.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPAdvanceOption.TabIndex = 14;
            this.grPAdvanceOption.Text = "Advance Options";
            // 
            // ckBSuspendUntilProjectDialogBoxIsClosed
            // 
            this.ckBSuspendUntilProjectDialogBoxIsClosed.BackColor = Color.Transparent;
            this.ckBSuspendUntilProjectDialogBoxIsClosed.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBSuspendUntilProjectDialogBoxIsClosed.Location = new System.Drawing.Point(494, 0);
            this.ckBSuspendUntilProjectDialogBoxIsClosed.Name = "ckBSuspendUntilProjectDialogBoxIsClosed";
            this.ckBSuspendUntilProjectDialogBoxIsClosed.Size = new System.Drawing.Size(229, 23);
            this.ckBSuspendUntilProjectDialogBoxIsClosed.TabIndex = 6;
            this.ckBSuspendUntilProjectDialogBoxIsClosed.Text = "Suspend until Project Dialog Box is closed";
            // 
            // ckBSetFocusToClientDialogBox
            // 
            this.ckBSetFocusToClientDialogBox.BackColor = Color.Transparent;
            this.ckBSetFocusToClientDialogBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBSetFocusToClientDialogBox.Location = new System.Drawing.Point(170, 29);
            this.ckBSetFocusToClientDialogBox.Name = "ckBSetFocusToClientDialogBox";
            this.ckBSetFocusToClientDialogBox.Size = new System.Drawing.Size(194, 23);
            this.ckBSetFocusToClientDialogBox.TabIndex = 5;
            this.ckBSetFocusToClientDialogBox.Text = "Set Focus to Project Dialog Box";
            // 
            // ckBMandatoryProjectSelection
            // 
            this.ckBMandatoryProjectSelection.BackColor = Color.Transparent;
            this.ckBMandatoryProjectSelection.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBMandatoryProjectSelection.Location = new System.Drawing.Point(5, 29);
            this.ckBMandatoryProjectSelection.Name = "ckBMandatoryProjectSelection";
            this.ckBMandatoryProjectSelection.Size = new System.Drawing.Size(159, 23);
            this.ckBMandatoryProjectSelection.TabIndex = 4;
            this.ckBMandatoryProjectSelection.Text = "Mandatory Project Selection";
            // 
            // ckBMinimalProcessMonitorUI
            // 
            this.ckBMinimalProcessMonitorUI.BackColor = Color.Transparent;
            this.ckBMinimalProcessMonitorUI.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBMinimalProcessMonitorUI.Location = new System.Drawing.Point(364, 29);
            this.ckBMinimalProcessMonitorUI.Name = "ckBMinimalProcessMonitorUI";
            this.ckBMinimalProcessMonitorUI.Size = new System.Drawing.Size(157, 23);
            this.ckBMinimalProcessMonitorUI.TabIndex = 3;
            this.ckBMinimalProcessMonitorUI.Text = "Minimal Project Dialog Box UI";
            // 
            // ckBClientIconVisible
            // 
            this.ckBClientIconVisible.BackColor = Color.Transparent;
            this.ckBClientIconVisible.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBClientIconVisible.Location = new System.Drawing.Point(364, 0);
            this.ckBClientIconVisible.Name = "ckBClientIconVisible";
            this.ckBClientIconVisible.Size = new System.Drawing.Size(105, 23);
            this.ckBClientIconVisible.TabIndex = 2;
            this.ckBClientIconVisible.Text = "Hide Client Icon";
            // 
            // ckBClientUpdationOption
            // 
            this.ckBClientUpdationOption.BackColor = Color.Transparent;
            this.ckBClientUpdationOption.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBClientUpdationOption.Location = new System.Drawing.Point(170, 0);
            this.ckBClientUpdationOption.Name = "ckBClientUpdationOption";
            this.ckBClientUpdationOption.Size = new System.Drawing.Size(176, 23);
            this.ckBClientUpdationOption.TabIndex = 1;
            this.ckBClientUpdationOption.Text = "Enable Client Update Schedule";
            this.ckBClientUpdationOption.CheckedChanged += new System.EventHandler(this.ckBClientUpdationOption_CheckedChanged);
            // 
            // ckBProjectListOption
            // 
            this.ckBProjectListOption.BackColor = Color.Transparent;
            this.ckBProjectListOption.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.ckBProjectListOption.Location = new System.Drawing.Point(5, 0);
            this.ckBProjectListOption.Name = "ckBProjectListOption";
            this.ckBProjectListOption.Size = new System.Drawing.Size(116, 23);
            this.ckBProjectListOption.TabIndex = 0;
            this.ckBProjectListOption.Text = "Enable Project List";
            this.ckBProjectListOption.CheckedChanged += new System.EventHandler(this.ckBProjectListOption_CheckedChanged);
            // 
            // grPProjectList
            // 
            this.grPProjectList.CanvasColor = SystemColors.Control;
            this.grPProjectList.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grPProjectList.Controls.Add(this.gridProjectList);
            this.grPProjectList.DisabledBackColor = Color.Empty;
            this.grPProjectList.DrawTitleBox = false;
            this.grPProjectList.Location = new System.Drawing.Point(1, 496);
            this.grPProjectList.Name = "grPProjectList";
            this.grPProjectList.Size = new System.Drawing.Size(360, 110);
            this.grPProjectList.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grPProjectList.Style.BackColorGradientAngle = 90;
            this.grPProjectList.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grPProjectList.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPProjectList.Style.BorderBottomWidth = 1;
            this.grPProjectList.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grPProjectList.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPProjectList.Style.BorderLeftWidth = 1;
            this.grPProjectList.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPProjectList.Style.BorderRightWidth = 1;
            this.grPProjectList.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPProjectList.Style.BorderTopWidth = 1;
            this.grPProjectList.Style.CornerDiameter = 4;
            this.grPProjectList.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPProjectList.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grPProjectList.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grPProjectList.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPProjectList.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPProjectList.TabIndex = 15;
            this.grPProjectList.Text = "Project List";
            // 
            // gridProjectList
            // 
            this.gridProjectList.Columns.Add(this.ProjectList);
            this.gridProjectList.DataRowTemplate = this.dataRowTemplate2;
            ((GridElement)(this.gridProjectList.FixedColumnSplitter)).Visible = false;
            this.gridProjectList.FixedHeaderRows.Add(this.columnManagerRow2);
            this.gridProjectList.FooterRows.Add(this.insertionRow2);
            this.gridProjectList.Location = new System.Drawing.Point(5, 0);
            this.gridProjectList.Name = "gridProjectList";
            this.gridProjectList.ScrollBars = Xceed.Grid.GridScrollBars.ForcedVertical;
            this.gridProjectList.SingleClickEdit = true;
            this.gridProjectList.Size = new System.Drawing.Size(345, 90);
            this.gridProjectList.SortedColumns.AddRange(new Xceed.Grid.Column[] {
                ((Xceed.Grid.Column)(this.ProjectList))});
            this.gridProjectList.TabIndex = 0;
            this.gridProjectList.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gridProjectList_KeyDown);
            // 
            // ProjectList
            // 
            this.ProjectList.SortDirection = Xceed.Grid.SortDirection.Descending;
            this.ProjectList.Title = "Project List";
            this.ProjectList.VisibleIndex = 0;
            this.ProjectList.Width = 300;
            this.ProjectList.Initialize("column1", typeof(string));
            // 
            // dataRowTemplate2
            // 
            this.dataRowTemplate2.Cells.Add(this.celldataRowTemplate2column1);
            // 
            // celldataRowTemplate2column1
            // 
            this.celldataRowTemplate2column1.Initialize("column1");
            this.columnManagerRow2.AllowColumnResize = false;
            this.columnManagerRow2.Cells.Add(this.cellcolumnManagerRow2column1);
            // 
            // cellcolumnManagerRow2column1
            // 
            this.cellcolumnManagerRow2column1.Initialize("column1");
            this.insertionRow2.Cells.Add(this.cellinsertionRow2column1);
            // 
            // cellinsertionRow2column1
            // 
            this.cellinsertionRow2column1.Initialize("column1");
            // 
            // grPTimeList
            // 
            this.grPTimeList.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.grPTimeList.CanvasColor = SystemColors.Control;
            this.grPTimeList.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.grPTimeList.Controls.Add(this.gridUpdationTime);
            this.grPTimeList.DisabledBackColor = Color.Empty;
            this.grPTimeList.DrawTitleBox = false;
            this.grPTimeList.Location = new System.Drawing.Point(373, 495);
            this.grPTimeList.Name = "grPTimeList";
            this.grPTimeList.Size = new System.Drawing.Size(359, 110);
            this.grPTimeList.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.grPTimeList.Style.BackColorGradientAngle = 90;
            this.grPTimeList.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.grPTimeList.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPTimeList.Style.BorderBottomWidth = 1;
            this.grPTimeList.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.grPTimeList.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPTimeList.Style.BorderLeftWidth = 1;
            this.grPTimeList.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPTimeList.Style.BorderRightWidth = 1;
            this.grPTimeList.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.grPTimeList.Style.BorderTopWidth = 1;
            this.grPTimeList.Style.CornerDiameter = 4;
            this.grPTimeList.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPTimeList.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.grPTimeList.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near;
            this.grPTimeList.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPTimeList.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Rounded;
            this.grPTimeList.TabIndex = 16;
            this.grPTimeList.Text = "Client Update Schedule";
            // 
            // gridUpdationTime
            // 
            this.gridUpdationTime.Columns.Add(this.UpdationTime);
            this.gridUpdationTime.DataRowTemplate = this.dataRow1;
            ((GridElement)(this.gridUpdationTime.FixedColumnSplitter)).Visible = false;
            this.gridUpdationTime.FixedHeaderRows.Add(this.columnManagerRow3);
            this.gridUpdationTime.FooterRows.Add(this.insertionRow3);
            this.gridUpdationTime.Location = new System.Drawing.Point(4, 0);
            this.gridUpdationTime.Name = "gridUpdationTime";
            this.gridUpdationTime.ScrollBars = Xceed.Grid.GridScrollBars.ForcedVertical;
            this.gridUpdationTime.SingleClickEdit = true;
            this.gridUpdationTime.Size = new System.Drawing.Size(345, 90);
            this.gridUpdationTime.TabIndex = 1;
            this.gridUpdationTime.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gridUpdationTime_KeyDown);
            // 
            // UpdationTime
            // 
            this.UpdationTime.SortDirection = Xceed.Grid.SortDirection.None;
            this.UpdationTime.Title = "Updating Time";
            this.UpdationTime.VisibleIndex = 0;
            this.UpdationTime.Width = 300;
            this.UpdationTime.Initialize("column1", typeof(string));
            // 
            // dataRow1
            // 
            this.dataRow1.Cells.Add(this.celldataRow1column1);
            // 
            // celldataRow1column1
            // 
            this.celldataRow1column1.Initialize("column1");
            this.columnManagerRow3.AllowColumnResize = false;
            this.columnManagerRow3.Cells.Add(this.cellcolumnManagerRow3column1);
            // 
            // cellcolumnManagerRow3column1
            // 
            this.cellcolumnManagerRow3column1.Initialize("column1");
            this.insertionRow3.Cells.Add(this.cellinsertionRow3column1);
            // 
            // cellinsertionRow3column1
            // 
            this.cellinsertionRow3column1.Initialize("column1");
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.ForeColor = Color.Red;
            this.label1.Location = new System.Drawing.Point(2, 7);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(645, 13);
            this.label1.TabIndex = 17;
            this.label1.Text = "Check for bug in form that  this does not exist: this.UpdationTime.Initialize(\"co" +
                "lumn1\", typeof(System.DateTime)); should be typeof(string)";
            this.label1.Visible = false;
            // 
            // column1
            // 
            this.column1.MinWidth = 70;
            this.column1.SortDirection = Xceed.Grid.SortDirection.Ascending;
            this.column1.VisibleIndex = 6;
            this.column1.Width = 70;
            this.column1.Initialize("Project", typeof(bool));
            // 
            // UpdateAppConfig
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(733, 646);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.grPTimeList);
            this.Controls.Add(this.grPProjectList);
            this.Controls.Add(this.grPAdvanceOption);
            this.Controls.Add(this.lblLicenseText);
            this.Controls.Add(this.grpServerandPort);
            this.Controls.Add(this.grpAccess);
            this.Controls.Add(this.grpServer);
            this.Controls.Add(this.grpServicePriority);
            this.Controls.Add(this.grpSqlServer);
            this.Controls.Add(this.chkEnableDisabled);
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.btntestService);
            this.Controls.Add(this.btnStopService);
            this.Controls.Add(this.btnTestConnection);
            this.Controls.Add(this.btnStartService);
            this.Controls.Add(this.btnConfigure);
            this.Controls.Add(this.grpSetProcesses);
            this.DoubleBuffered = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(1600, 677);
            this.MinimumSize = new System.Drawing.Size(741, 677);
            this.Name = "UpdateAppConfig";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Tag = "";
            this.Text = "FENROTOR Process Monitor  Service Configurator";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.UpdateAppConfig_FormClosing);
            this.Load += new System.EventHandler(this.UpdateAppConfig_Load);
            this.grpSetProcesses.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridSetProcesses)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1.TemplateControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.insertionRow1)).EndInit();
            this.grpSqlServer.ResumeLayout(false);
            this.grpServicePriority.ResumeLayout(false);
            this.grpServer.ResumeLayout(false);
            this.grpAccess.ResumeLayout(false);
            this.grpServerandPort.ResumeLayout(false);
            this.grPAdvanceOption.ResumeLayout(false);
            this.grPProjectList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridProjectList)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.insertionRow2)).EndInit();
            this.grPTimeList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridUpdationTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.insertionRow3)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
