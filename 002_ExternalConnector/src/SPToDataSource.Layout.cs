/*
 * Layout of the wizard "SharePoint list to data source" (no designer file survived). Five pages:
 * 0 SharePoint site and list, 1 data source (database table, or CSV/XLSX file to export to),
 * 2 column mapping, 3 operations, 4 connection name and trigger. Each control is declared once,
 * under a name saying what it holds; the other names the code's pieces use for the same control
 * are the properties at the end.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public partial class SPToDataSource
    {
        private WizardTabControl tabControlWizard;
        private Panel pnlWizard;
        private Label lblBannerTitle, lblBannerDescription, lblOdbcDriver, lblServerName, lblDatabaseName, lblNoDatabase, lblStatus;
        private Button btnNext, btnBack, btnFinish, btnBrowseFile, btnSiteProfiles, btnDbProfiles;
        private TextBox txtSharePointSiteUrl, txtSharePointPassword, txtDataSource, txtDatabasePassword, txt_ConnName_Task, txtDescription, txt_UName2_Task, txtName_Task, txtspdomain;
        private ComboBox cmbSharePointAuthentication, cmbSharePointUserName, cmbSharePointList, cmbDatabaseType, cmbOdbcDriver, cmbDatabaseName, cmbTableName, cmbDatabaseUserName, cmbScheduleType, cmbedit3, cmbmonit32;
        private GroupBox grpDatabaseAuthentication, grpDatabase;
        private RadioButton rdbWindowsAuthentication, rdbSqlAuthentication, rdbRunNow, optEnableTask, optDay, rdbedit3;
        private OneClickDataGrid dgvDataMappings;
        private CheckBox chkAutoSrcMappings, chkPerformAdd, chkPerformUpdate, chkPerformDelete, chksun, chkmon, chktue, chkwed, chkthur, chkfri, chksat;
        private Panel pnldaily, pnlweekly, pnlmonthly, pnlonce, pnlwhenidle;
        private NumericUpDown txttaskrepeat, txtwkday, txtmonthrepeat, NUD_WhenIdle;
        private DateTimePicker dtpStartDate, dtpStartTime;
        private Button btmonrepeat, Button4;
        private BackgroundWorker bgWorker;
        // Named only by Hide/ShowCommonLink, which nothing calls; not placed.
        private Label lblcmnLink;

        private void InitializeComponent()
        {
            components = new Container();
            SuspendLayout();
            Text = "SharePoint list to data source";
            ClientSize = new Size(640, 500);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;

            headerPanel = new Panel { Dock = DockStyle.Top, Height = 60, BackColor = Color.White };
            lblBannerTitle = new Label { Location = new Point(15, 10), AutoSize = true, Font = new Font(Font, FontStyle.Bold) };
            lblBannerDescription = new Label { Location = new Point(15, 32), Size = new Size(610, 20) };
            headerPanel.Controls.AddRange(new Control[] { lblBannerTitle, lblBannerDescription });

            bottomPanel = new Panel { Dock = DockStyle.Bottom, Height = 45 };
            chkAutoSrcMappings = new CheckBox { Text = "Map same-name columns", Location = new Point(10, 12), Size = new Size(200, 22), Visible = false };
            chkAutoSrcMappings.CheckedChanged += chkAutoSrcMappings_CheckedChanged;
            lblStatus = new Label { Location = new Point(215, 15), Size = new Size(80, 18) };
            btnBack = new Button { Text = "< Back", Location = new Point(300, 10), Size = new Size(75, 25) };
            btnBack.Click += btn_Back_Click;
            btnNext = new Button { Text = "Next >", Location = new Point(380, 10), Size = new Size(75, 25) };
            btnNext.Click += BtnNext_Click;
            btnFinish = new Button { Text = "Finish", Location = new Point(465, 10), Size = new Size(75, 25) };
            btnFinish.Click += FinishButton_Click;
            cancelButton = new Button { Text = "Cancel", Location = new Point(550, 10), Size = new Size(75, 25) };
            cancelButton.Click += btnCancel_Click;
            bottomPanel.Controls.AddRange(new Control[] { chkAutoSrcMappings, lblStatus, btnBack, btnNext, btnFinish, cancelButton });

            pnlWizard = new Panel { Dock = DockStyle.Fill };
            tabControlWizard = new WizardTabControl { Dock = DockStyle.Fill };
            sourceTabPage = new TabPage("SharePoint");
            destinationTabPage = new TabPage("Data source");
            mappingTabPage = new TabPage("Mapping");
            optionsTabPage = new TabPage("Operations");
            scheduleTabPage = new TabPage("Connection");
            tabControlWizard.TabPages.AddRange(new TabPage[] { sourceTabPage, destinationTabPage, mappingTabPage, optionsTabPage, scheduleTabPage });
            progressPanel = new Panel { Dock = DockStyle.Fill, Visible = false };
            progressLabel = new Label { Text = "Please wait...", Location = new Point(250, 150), AutoSize = true };
            progressBar = new ProgressBar { Style = ProgressBarStyle.Marquee, Location = new Point(200, 175), Size = new Size(240, 20) };
            progressPanel.Controls.AddRange(new Control[] { progressLabel, progressBar });
            pnlWizard.Controls.AddRange(new Control[] { progressPanel, tabControlWizard });

            // 0: SharePoint site and list
            siteUrlLabel = Caption(sourceTabPage, "Site URL:", 20);
            txtSharePointSiteUrl = new TextBox { Location = new Point(150, 17), Width = 440 };
            authTypeLabel = Caption(sourceTabPage, "Authentication:", 55);
            cmbSharePointAuthentication = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(150, 52), Width = 250 };
            cmbSharePointAuthentication.Items.AddRange(new object[] { "Windows authentication", "Forms based authentication", "Office 365", "Federated authentication (ADFS)" });
            cmbSharePointAuthentication.SelectedIndexChanged += cmbdstype_SelectedIndexChanged;
            cmbSharePointAuthentication.KeyDown += cmbsptype_KeyDown;
            userNameLabel = Caption(sourceTabPage, "User name:", 90);
            cmbSharePointUserName = new ComboBox { Location = new Point(150, 87), Width = 250 };
            cmbSharePointUserName.SelectedIndexChanged += SiteUserName_SelectedIndexChanged;
            cmbSharePointUserName.KeyDown += ddlprofiles_KeyDown;
            btnSiteProfiles = new Button { Text = "Profiles...", Location = new Point(410, 86), Size = new Size(80, 23) };
            btnSiteProfiles.Click += ManageSiteProfiles_Click;
            passwordLabel = Caption(sourceTabPage, "Password:", 125);
            txtSharePointPassword = new TextBox { Location = new Point(150, 122), Width = 250, PasswordChar = '*' };
            txtspdomain = new TextBox();
            connectButton = new Button { Text = "Connect", Location = new Point(150, 157), Size = new Size(80, 25) };
            connectButton.Click += Connect_Click;
            Caption(sourceTabPage, "List:", 200);
            cmbSharePointList = new ComboBox { Location = new Point(150, 197), Width = 250 };
            sourceTabPage.Controls.AddRange(new Control[] { txtSharePointSiteUrl, cmbSharePointAuthentication, cmbSharePointUserName, btnSiteProfiles, txtSharePointPassword, connectButton, cmbSharePointList });

            // 1: data source
            dataSourceTypeLabel = Caption(destinationTabPage, "Data source:", 20);
            cmbDatabaseType = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(150, 17), Width = 250 };
            cmbDatabaseType.Items.AddRange(new object[] { "SQL Server", "Oracle", "CSV file (.csv)", "Excel workbook (.xlsx)", "ODBC" });
            cmbDatabaseType.SelectedIndexChanged += cmbConfigType_SelectedIndexChanged;
            cmbDatabaseType.KeyDown += selDS_KeyDown;
            lblOdbcDriver = Caption(destinationTabPage, "ODBC driver:", 55);
            cmbOdbcDriver = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(150, 52), Width = 250 };
            lblServerName = Caption(destinationTabPage, "Server name:", 90);
            txtDataSource = new TextBox { Location = new Point(150, 87), Width = 300 };
            btnBrowseFile = new Button { Text = "Save As", Location = new Point(460, 86), Size = new Size(80, 23) };
            btnBrowseFile.Click += BrowseFileLocation_Click;
            grpDatabaseAuthentication = new GroupBox { Text = "Authentication", Location = new Point(20, 120), Size = new Size(590, 110) };
            rdbWindowsAuthentication = new RadioButton { Text = "Windows authentication", Location = new Point(15, 20), Size = new Size(180, 22), Checked = true };
            rdbWindowsAuthentication.CheckedChanged += AuthenticationMode_CheckedChanged;
            rdbSqlAuthentication = new RadioButton { Text = "Database (SQL) authentication", Location = new Point(200, 20), Size = new Size(220, 22) };
            rdbSqlAuthentication.CheckedChanged += AuthenticationModeOther_CheckedChanged;
            Caption(grpDatabaseAuthentication, "User name:", 53);
            cmbDatabaseUserName = new ComboBox { Location = new Point(130, 50), Width = 220, Enabled = false };
            cmbDatabaseUserName.SelectedIndexChanged += DatabaseUserName_SelectedIndexChanged;
            cmbDatabaseUserName.KeyDown += Combobox2_KeyDown;
            btnDbProfiles = new Button { Text = "Profiles...", Location = new Point(360, 49), Size = new Size(80, 23) };
            btnDbProfiles.Click += ManageDatabaseProfiles_Click;
            Caption(grpDatabaseAuthentication, "Password:", 83);
            txtDatabasePassword = new TextBox { Location = new Point(130, 80), Width = 220, PasswordChar = '*', Enabled = false };
            grpDatabaseAuthentication.Controls.AddRange(new Control[] { rdbWindowsAuthentication, rdbSqlAuthentication, cmbDatabaseUserName, btnDbProfiles, txtDatabasePassword });
            grpDatabase = new GroupBox { Text = "Database", Location = new Point(20, 235), Size = new Size(590, 90) };
            lblDatabaseName = Caption(grpDatabase, "Database:", 25);
            cmbDatabaseName = new ComboBox { Location = new Point(130, 22), Width = 220 };
            cmbDatabaseName.DropDown += DatabaseNames_DropDown;
            lblNoDatabase = new Label { Text = "(none to choose for this source)", Location = new Point(360, 25), AutoSize = true, Visible = false };
            tableNameLabel = Caption(grpDatabase, "Table:", 58);
            cmbTableName = new ComboBox { Location = new Point(130, 55), Width = 220 };
            cmbTableName.DropDown += Tables_DropDown;
            grpDatabase.Controls.AddRange(new Control[] { cmbDatabaseName, lblNoDatabase, cmbTableName });
            destinationTabPage.Controls.AddRange(new Control[] { cmbDatabaseType, cmbOdbcDriver, txtDataSource, btnBrowseFile, grpDatabaseAuthentication, grpDatabase });

            // 2: column mapping
            mappingInfoLabel = new Label { Dock = DockStyle.Top, Height = 30, Text = "Pick the data source column for each SharePoint column; tick the reference column(s) that identify a record." };
            // Under Mono, edit-on-enter leaves the auto-mapped cells blank and adds an empty row: cells open on a keystroke here.
            dgvDataMappings = new OneClickDataGrid { Dock = DockStyle.Fill, EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2 };
            mappingTabPage.Controls.AddRange(new Control[] { dgvDataMappings, mappingInfoLabel });

            // 3: operations
            optionsLabel = new Label { Text = "Operations to perform on the data source:", Location = new Point(20, 20), AutoSize = true };
            chkPerformAdd = new CheckBox { Text = "Add records for new list items", Location = new Point(40, 50), Size = new Size(400, 22), Checked = true };
            chkPerformUpdate = new CheckBox { Text = "Update records that match a list item on the reference columns", Location = new Point(40, 80), Size = new Size(450, 22) };
            chkPerformDelete = new CheckBox { Text = "Delete records that match no list item", Location = new Point(40, 110), Size = new Size(400, 22) };
            optionsTabPage.Controls.AddRange(new Control[] { optionsLabel, chkPerformAdd, chkPerformUpdate, chkPerformDelete });

            // 4: connection name and trigger
            taskNameLabel = Caption(scheduleTabPage, "Connection name:", 15);
            txt_ConnName_Task = new TextBox { Location = new Point(150, 12), Width = 300 };
            Caption(scheduleTabPage, "Description:", 45);
            txtDescription = new TextBox { Location = new Point(150, 42), Width = 440 };
            Caption(scheduleTabPage, "SharePoint user:", 75);
            txt_UName2_Task = new TextBox { Location = new Point(150, 72), Width = 200, ReadOnly = true };
            Caption(scheduleTabPage, "Database user:", 105);
            txtName_Task = new TextBox { Location = new Point(150, 102), Width = 200, ReadOnly = true };
            rdbRunNow = new RadioButton { Text = "Run now", Location = new Point(20, 135), Size = new Size(100, 22), Checked = true };
            optEnableTask = new RadioButton { Text = "Schedule", Location = new Point(150, 135), Size = new Size(100, 22) };
            frequencyLabel = Caption(scheduleTabPage, "Schedule:", 170);
            cmbScheduleType = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(150, 167), Width = 160 };
            cmbScheduleType.Items.AddRange(new object[] { "Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle" });
            cmbScheduleType.SelectedIndexChanged += ScheduleType_SelectedIndexChanged;
            startTimeLabel = new Label { Text = "Start time:", Location = new Point(330, 170), AutoSize = true };
            dtpStartTime = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "HH:mm", ShowUpDown = true, Location = new Point(410, 167), Width = 80 };
            schedulePanel = new Panel { Location = new Point(20, 200), Size = new Size(590, 105), BorderStyle = BorderStyle.FixedSingle };

            pnldaily = new Panel();
            Caption(pnldaily, "Every", 15);
            txttaskrepeat = Number(pnldaily, 1, 365, 12);
            txttaskrepeat.KeyPress += TextBox1_KeyPress;
            Caption(pnldaily, "day(s)", 15).Left = 210;
            pnlweekly = new Panel();
            Caption(pnlweekly, "Every", 15);
            txtwkday = Number(pnlweekly, 1, 52, 12);
            txtwkday.KeyPress += TextBox3_KeyPress;
            Caption(pnlweekly, "week(s) on:", 15).Left = 210;
            chksun = Day(pnlweekly, "Sunday", 0);
            chkmon = Day(pnlweekly, "Monday", 1);
            chktue = Day(pnlweekly, "Tuesday", 2);
            chkwed = Day(pnlweekly, "Wednesday", 3);
            chkthur = Day(pnlweekly, "Thursday", 4);
            chkfri = Day(pnlweekly, "Friday", 5);
            chksat = Day(pnlweekly, "Saturday", 6);
            pnlmonthly = new Panel();
            optDay = new RadioButton { Text = "Day", Location = new Point(20, 12), Size = new Size(60, 22), Checked = true };
            optDay.CheckedChanged += rdbdaily_CheckedChanged;
            txtmonthrepeat = Number(pnlmonthly, 1, 31, 12);
            txtmonthrepeat.KeyPress += TextBox5_KeyPress;
            btmonrepeat = new Button { Text = "Months...", Location = new Point(210, 11), Size = new Size(80, 23) };
            btmonrepeat.Click += btmonth_Click;
            rdbedit3 = new RadioButton { Text = "The", Location = new Point(20, 50), Size = new Size(60, 22) };
            rdbedit3.CheckedChanged += chkBoldResults_CheckedChanged;
            cmbedit3 = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(90, 50), Width = 90, Enabled = false };
            cmbedit3.Items.AddRange(Enum.GetNames(typeof(Pelvera.Windows.Application.Schedule.ScheduleTaskWeekPart)));
            cmbmonit32 = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(190, 50), Width = 110, Enabled = false };
            cmbmonit32.Items.AddRange(Enum.GetNames(typeof(Pelvera.Windows.Application.Schedule.ScheduleTaskWeekDays)));
            Button4 = new Button { Text = "Months...", Location = new Point(310, 49), Size = new Size(80, 23), Enabled = false };
            Button4.Click += btmonth_Click;
            pnlmonthly.Controls.AddRange(new Control[] { optDay, btmonrepeat, rdbedit3, cmbedit3, cmbmonit32, Button4 });
            pnlonce = new Panel();
            Caption(pnlonce, "On", 15);
            dtpStartDate = new DateTimePicker { Format = DateTimePickerFormat.Short, Location = new Point(130, 12), Width = 120 };
            pnlonce.Controls.Add(dtpStartDate);
            pnlwhenidle = new Panel();
            Caption(pnlwhenidle, "Idle for", 15);
            NUD_WhenIdle = Number(pnlwhenidle, 1, 999, 12);
            Caption(pnlwhenidle, "minute(s)", 15).Left = 210;
            foreach (Panel panel in new Panel[] { pnldaily, pnlweekly, pnlmonthly, pnlonce, pnlwhenidle })
            {
                panel.Dock = DockStyle.Fill;
                panel.Visible = false;
                schedulePanel.Controls.Add(panel);
            }
            scheduleTabPage.Controls.AddRange(new Control[] { txt_ConnName_Task, txtDescription, txt_UName2_Task, txtName_Task, rdbRunNow, optEnableTask, cmbScheduleType, startTimeLabel, dtpStartTime, schedulePanel });

            saveFileDialog = new SaveFileDialog();
            openFileDialog = new OpenFileDialog();
            bgWorker = new BackgroundWorker();
            bgWorker.DoWork += bgWorker_DoWork;
            bgWorker.RunWorkerCompleted += bgWorker_RunWorkerCompleted;
            lblcmnLink = new Label();
            _selectedMonths = allMonths;

            Controls.AddRange(new Control[] { pnlWizard, bottomPanel, headerPanel });
            ResumeLayout(false);
        }

        private static Label Caption(Control parent, string text, int top)
        {
            Label label = new Label { Text = text, Location = new Point(parent is GroupBox ? 15 : 20, top), AutoSize = true };
            parent.Controls.Add(label);
            return label;
        }

        private static NumericUpDown Number(Control parent, int minimum, int maximum, int top)
        {
            NumericUpDown number = new NumericUpDown { Minimum = minimum, Maximum = maximum, Value = minimum, Location = new Point(130, top), Width = 70 };
            parent.Controls.Add(number);
            return number;
        }

        private static CheckBox Day(Control parent, string day, int index)
        {
            CheckBox box = new CheckBox { Text = day, Location = new Point(20 + index % 4 * 130, 45 + index / 4 * 25), Size = new Size(120, 22) };
            parent.Controls.Add(box);
            return box;
        }

        // The same controls under the names the other pieces of this class use.
        private TextBox txtSiteCollection { get { return txtSharePointSiteUrl; } }
        private TextBox txt_URL_Task { get { return txtSharePointSiteUrl; } }
        private ComboBox drpAuthentication { get { return cmbSharePointAuthentication; } }
        private ComboBox cmbSPAuthType { get { return cmbSharePointAuthentication; } }
        private ComboBox cmbdstype { get { return cmbSharePointAuthentication; } }
        private ComboBox drpLoginName { get { return cmbSharePointUserName; } }
        private ComboBox txt_UName_Task { get { return cmbSharePointUserName; } }
        private ComboBox txtspuser { get { return cmbSharePointUserName; } }
        private TextBox txtPass { get { return txtSharePointPassword; } }
        private TextBox txtCredentials { get { return txtSharePointPassword; } }
        private TextBox txtsppassword { get { return txtSharePointPassword; } }
        private ComboBox cmbSPLists { get { return cmbSharePointList; } }
        private ComboBox cmbLists_Task { get { return cmbSharePointList; } }
        private ComboBox cmbsplist { get { return cmbSharePointList; } }
        private ComboBox drpdbConnector { get { return cmbDatabaseType; } }
        private ComboBox cmbDBType { get { return cmbDatabaseType; } }
        private ComboBox cmbavailableType { get { return cmbDatabaseType; } }
        private ComboBox drpODBCConnections { get { return cmbOdbcDriver; } }
        private TextBox txtServerCon_Task { get { return txtDataSource; } }
        private TextBox TextBox2 { get { return txtDataSource; } }
        private ComboBox drpDatabases { get { return cmbDatabaseName; } }
        private ComboBox cmbMultipleDBNames { get { return cmbDatabaseName; } }
        private ComboBox drpTables { get { return cmbTableName; } }
        private ComboBox cmbTableName_Task { get { return cmbTableName; } }
        private ComboBox cmbdstable { get { return cmbTableName; } }
        private RadioButton rdbWindowsAuth { get { return rdbWindowsAuthentication; } }
        private RadioButton rdbDBWindowsAuth_Task { get { return rdbWindowsAuthentication; } }
        private RadioButton rdbwindowsql { get { return rdbWindowsAuthentication; } }
        private RadioButton rdbSqlAuth { get { return rdbSqlAuthentication; } }
        private RadioButton rdbDBSQLAuth_Task { get { return rdbSqlAuthentication; } }
        private ComboBox txtUsername { get { return cmbDatabaseUserName; } }
        private ComboBox cmbDBUserName_Task { get { return cmbDatabaseUserName; } }
        private ComboBox txtuserid { get { return cmbDatabaseUserName; } }
        private TextBox txtPassword { get { return txtDatabasePassword; } }
        private TextBox txtpassword { get { return txtDatabasePassword; } }
        private OneClickDataGrid dgView_Tab7_Task { get { return dgvDataMappings; } }
        private OneClickDataGrid DataGridView2 { get { return dgvDataMappings; } }
        private CheckBox chkAdd_RunNow { get { return chkPerformAdd; } }
        private CheckBox chkUpdate_Runnow { get { return chkPerformUpdate; } }
        private CheckBox chkDel_Runnow { get { return chkPerformDelete; } }
        private TextBox txtSchName { get { return txt_ConnName_Task; } }
        private TextBox TextBox8 { get { return txt_UName2_Task; } }
        private TextBox TextBox9 { get { return txtName_Task; } }
        private ComboBox cmbschtype { get { return cmbScheduleType; } }
        private NumericUpDown numDays { get { return txttaskrepeat; } }
        private NumericUpDown numWeeks { get { return txtwkday; } }
        private NumericUpDown numDay { get { return txtmonthrepeat; } }
        private CheckBox chkSun { get { return chksun; } }
        private CheckBox chkMon { get { return chkmon; } }
        private CheckBox chkTue { get { return chktue; } }
        private CheckBox chkWed { get { return chkwed; } }
        private CheckBox chkThu { get { return chkthur; } }
        private CheckBox chkFri { get { return chkfri; } }
        private CheckBox chkSat { get { return chksat; } }
        private RadioButton rdbdaily { get { return optDay; } }
        private ComboBox cboWeek { get { return cmbedit3; } }
        private ComboBox cboDays { get { return cmbmonit32; } }
        private DateTimePicker dtpStart { get { return dtpStartDate; } }
        private DateTimePicker txtoncetime { get { return dtpStartDate; } }
        private DateTimePicker dtpTime { get { return dtpStartTime; } }
        private DateTimePicker dtpDyStartTime { get { return dtpStartTime; } }
        private DateTimePicker dtpdstarttime { get { return dtpStartTime; } }
        private DateTimePicker dtpdystarttime { get { return dtpStartTime; } }
        private Panel pnlPleaseWait_Task { get { return progressPanel; } }
        private OpenFileDialog OpenFileDialog1 { get { return openFileDialog; } }
        private Button btnSave2_Task { get { return btnFinish; } }
        private TabPage tabdest { get { return destinationTabPage; } }
    }
}
