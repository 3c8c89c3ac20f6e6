/*
 * Layout of the "Data source to SharePoint library" wizard (the first commit has none): seven pages
 * in a header-less WizardTabControl, 0 data source and query, 1 SharePoint site and library,
 * 2 source summary, 3 file contents, 4 column mapping, 5 new library columns, 6 name and trigger.
 * The controls are the readable fields DBtoSPLibrary.cs declares where one fits the role, else
 * fields declared here.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {
        private Label labelOdbcDriver;
        private ComboBox comboBoxOdbcDriver;
        private ComboBox cmbDatabaseUserName;
        private RadioButton radioButtonManualQuery;
        private RadioButton radioButtonQueryBuilder;
        private TextBox txtBuiltQuery;
        private Button buttonQueryBuilder;
        private ComboBox cmbSharePointUserName;
        private TextBox textBoxSitePassword;
        private ComboBox comboBoxLibrary;
        private Label labelSummaryDataSource;
        private TextBox txtConnectionString;
        private CheckBox chkMapSameNameColumns;
        private TextBox textBoxDescription;
        private TextBox textBoxCompleteAction;
        private CheckBox checkBoxAutoSync;
        private TextBox textBoxSummarySiteUser;
        private TextBox textBoxSummarySourceUser;
        private GroupBox idleSettings;
        private NumericUpDown numIdleMinutes;

        private static T Place<T>(Control parent, T control, int x, int y, int width, int height) where T : Control
        {
            control.SetBounds(x, y, width, height);
            parent.Controls.Add(control);
            return control;
        }

        private static Label Caption(Control parent, Label label, string text, int x, int y)
        {
            label.Text = text;
            label.AutoSize = true;
            label.Location = new Point(x, y + 3);
            parent.Controls.Add(label);
            return label;
        }

        private static TabPage Page(WizardTabControl tabs, TabPage page, string text)
        {
            page.Text = text;
            tabs.TabPages.Add(page);
            return page;
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Text = "Data source to SharePoint library";
            ClientSize = new Size(720, 560);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            openFileDialog = new OpenFileDialog();

            panelHeader = new Panel { Dock = DockStyle.Top, Height = 60, BackColor = Color.White };
            labelHeaderTitle = Place(panelHeader, new Label { Font = new Font(Font, FontStyle.Bold) }, 15, 10, 690, 18);
            labelHeaderDescription = Place(panelHeader, new Label(), 30, 32, 675, 24);
            panelButtons = new Panel { Dock = DockStyle.Bottom, Height = 45 };
            buttonBack = Place(panelButtons, new Button { Text = "< Back" }, 360, 10, 80, 25);
            buttonNext = Place(panelButtons, new Button { Text = "Next >" }, 445, 10, 80, 25);
            buttonFinish = Place(panelButtons, new Button { Text = "Finish" }, 535, 10, 80, 25);
            buttonCancel = Place(panelButtons, new Button { Text = "Cancel" }, 625, 10, 80, 25);
            buttonBack.Click += BackButton_Click;
            buttonNext.Click += NextButton_Click;
            buttonFinish.Click += FinishButton_Click;
            buttonCancel.Click += CancelButton_Click;
            tabControlWizard = new WizardTabControl { Dock = DockStyle.Fill };

            // 0: data source and query
            TabPage page = Page(tabControlWizard, tabPageSource = new TabPage(), "Data source");
            Caption(page, labelDatabaseType = new Label(), "Data source:", 15, 12);
            comboBoxDatabaseType = Place(page, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 130, 12, 250, 21);
            comboBoxDatabaseType.Items.AddRange(new object[] { "SQL Server", "Oracle", "CSV file (.csv)", "Excel file (.xlsx)", "ODBC" });
            comboBoxDatabaseType.SelectedIndexChanged += DataSourceType_SelectedIndexChanged;
            panelSource = Place(page, new Panel(), 0, 40, 712, 395);
            Caption(panelSource, labelOdbcDriver = new Label(), "ODBC driver:", 15, 0);
            comboBoxOdbcDriver = Place(panelSource, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 130, 0, 420, 21);
            comboBoxOdbcDriver.SelectedIndexChanged += OdbcDriver_SelectedIndexChanged;
            Caption(panelSource, labelServer = new Label(), "Server name:", 15, 30);
            comboBoxServer = Place(panelSource, new ComboBox(), 130, 30, 420, 21);
            buttonBrowseFile = Place(panelSource, new Button { Text = "Browse..." }, 560, 29, 80, 23);
            buttonBrowseFile.Click += BrowseFile_Click;
            groupBoxServer = Place(panelSource, new GroupBox { Text = "Log on to the server" }, 15, 60, 380, 125);
            radioButtonWindowsAuthentication = Place(groupBoxServer, new RadioButton { Text = "Windows authentication", Checked = true }, 10, 18, 200, 20);
            radioButtonSqlAuthentication = Place(groupBoxServer, new RadioButton { Text = "Database authentication" }, 10, 40, 200, 20);
            radioButtonWindowsAuthentication.CheckedChanged += DatabaseAuthentication_CheckedChanged;
            radioButtonSqlAuthentication.CheckedChanged += DatabaseAuthentication_CheckedChanged;
            Caption(groupBoxServer, labelSourceUserName = new Label(), "User name:", 10, 64);
            cmbDatabaseUserName = Place(groupBoxServer, new ComboBox { Enabled = false }, 100, 64, 190, 21);
            cmbDatabaseUserName.SelectedIndexChanged += DatabaseUserName_SelectedIndexChanged;
            Place(groupBoxServer, new Button { Text = "Profiles..." }, 295, 63, 75, 23).Click += ManageProfiles_Click;
            Caption(groupBoxServer, labelSourcePassword = new Label(), "Password:", 10, 92);
            textBoxSourcePassword = Place(groupBoxServer, new TextBox { PasswordChar = '*', Enabled = false }, 100, 92, 190, 20);
            groupBoxDatabase = Place(panelSource, new GroupBox { Text = "Connect to a database" }, 405, 60, 290, 125);
            Caption(groupBoxDatabase, labelDatabase = new Label(), "Database:", 10, 25);
            comboBoxDatabase = Place(groupBoxDatabase, new ComboBox(), 80, 25, 200, 21);
            comboBoxDatabase.DropDown += DatabaseNames_DropDown;
            panelQuery = Place(panelSource, new Panel(), 0, 190, 712, 205);
            radioButtonManualQuery = Place(panelQuery, new RadioButton { Text = "Enter the query", Checked = true }, 15, 0, 250, 20);
            textBoxQuery = Place(panelQuery, new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical }, 35, 22, 660, 70);
            radioButtonQueryBuilder = Place(panelQuery, new RadioButton { Text = "Build the query with the query builder" }, 15, 100, 300, 20);
            buttonQueryBuilder = Place(panelQuery, new Button { Text = "Query builder...", Enabled = false }, 580, 98, 115, 23);
            txtBuiltQuery = Place(panelQuery, new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical }, 35, 125, 660, 70);
            radioButtonManualQuery.CheckedChanged += QueryType_CheckedChanged;
            radioButtonQueryBuilder.CheckedChanged += QueryType_CheckedChanged;
            buttonQueryBuilder.Click += QueryBuilder_Click;

            // 1: SharePoint site and document library
            page = Page(tabControlWizard, tabPageDestination = new TabPage(), "SharePoint");
            Caption(page, labelSiteUrl = new Label(), "Site URL:", 15, 15);
            textBoxSiteUrl = Place(page, new TextBox(), 130, 15, 560, 20);
            textBoxSiteUrl.TextChanged += SiteUrl_TextChanged;
            Caption(page, labelAuthentication = new Label(), "Authentication:", 15, 45);
            comboBoxAuthentication = Place(page, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 130, 45, 300, 21);
            comboBoxAuthentication.Items.AddRange(new object[] { "Windows Authentication", "Forms Authentication", "Office 365 Cloud based identity", "Federated Authentication" });
            comboBoxAuthentication.SelectedIndexChanged += SiteAuthentication_SelectedIndexChanged;
            Caption(page, new Label(), "User name:", 15, 75);
            cmbSharePointUserName = Place(page, new ComboBox(), 130, 75, 300, 21);
            cmbSharePointUserName.SelectedIndexChanged += SiteUserName_SelectedIndexChanged;
            Place(page, new Button { Text = "Profiles..." }, 440, 74, 75, 23).Click += ManageProfiles_Click;
            Caption(page, new Label(), "Password:", 15, 105);
            textBoxSitePassword = Place(page, new TextBox { PasswordChar = '*' }, 130, 105, 300, 20);
            buttonConnect = Place(page, new Button { Text = "Connect" }, 130, 135, 90, 25);
            buttonConnect.Click += LoadButton_Click;
            Caption(page, labelLibraryName = new Label(), "Document library:", 15, 175);
            comboBoxLibrary = Place(page, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 130, 175, 300, 21);

            // 2: source summary
            page = Page(tabControlWizard, tabPageQuery = new TabPage(), "Summary");
            Caption(page, new Label(), "Data source:", 15, 15);
            labelSummaryDataSource = Place(page, new Label(), 130, 18, 560, 20);
            Caption(page, new Label(), "Connection:", 15, 45);
            txtConnectionString = Place(page, new TextBox { Multiline = true, ReadOnly = true }, 130, 45, 560, 80);

            // 3: file contents
            page = Page(tabControlWizard, tabPagePreview = new TabPage(), "File contents");
            dataGridViewPreview = Place(page, new DataGridView { ReadOnly = true, AllowUserToAddRows = false, Dock = DockStyle.Fill }, 0, 0, 700, 400);

            // 4: column mapping
            page = Page(tabControlWizard, tabPageMapping = new TabPage(), "Column mapping");
            gridColumnMapping = Place(page, new OneClickDataGrid(), 10, 10, 690, 410);
            chkMapSameNameColumns = new CheckBox();

            // 5: new library columns
            page = Page(tabControlWizard, tabPageMetadata = new TabPage(), "New columns");
            gridMetadata = Place(page, new OneClickDataGrid(), 10, 10, 690, 410);
            checkBoxCreateColumns = new CheckBox();

            // 6: name and trigger
            page = Page(tabControlWizard, tabPageSchedule = new TabPage(), "Name and trigger");
            Caption(page, labelTaskName = new Label(), "Connection name:", 15, 10);
            textBoxTaskName = Place(page, new TextBox(), 160, 10, 300, 20);
            Caption(page, new Label(), "Description:", 15, 36);
            textBoxDescription = Place(page, new TextBox(), 160, 36, 530, 20);
            Caption(page, new Label(), "SharePoint user:", 15, 62);
            textBoxSummarySiteUser = Place(page, new TextBox { ReadOnly = true }, 160, 62, 200, 20);
            Caption(page, new Label(), "Data source user:", 375, 62);
            textBoxSummarySourceUser = Place(page, new TextBox { ReadOnly = true }, 490, 62, 200, 20);
            Caption(page, new Label(), "Program to run after:", 15, 88);
            textBoxCompleteAction = Place(page, new TextBox(), 160, 88, 530, 20);
            checkBoxAutoSync = Place(page, new CheckBox { Text = "Synchronize automatically (AutoSync)" }, 160, 112, 300, 20);
            groupBoxRunMode = Place(page, new GroupBox { Text = "Trigger" }, 15, 135, 675, 45);
            radioButtonRunNow = Place(groupBoxRunMode, new RadioButton { Text = "Run now", Checked = true }, 10, 17, 150, 20);
            radioButtonRunLater = Place(groupBoxRunMode, new RadioButton { Text = "Schedule" }, 170, 17, 150, 20);
            radioButtonRunNow.CheckedChanged += RunMode_CheckedChanged;
            radioButtonRunLater.CheckedChanged += RunMode_CheckedChanged;
            groupBoxScheduleSettings = Place(page, new GroupBox { Text = "Schedule", Enabled = false }, 15, 185, 675, 240);
            Caption(groupBoxScheduleSettings, labelScheduleType = new Label(), "Run:", 10, 20);
            comboBoxScheduleType = Place(groupBoxScheduleSettings, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 60, 20, 180, 21);
            comboBoxScheduleType.Items.AddRange(new object[] { "Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle" });
            comboBoxScheduleType.SelectedIndexChanged += ScheduleType_SelectedIndexChanged;
            Caption(groupBoxScheduleSettings, labelStartTime = new Label(), "Start time:", 270, 20);
            dateTimePickerStartTime = Place(groupBoxScheduleSettings, new DateTimePicker { Format = DateTimePickerFormat.Time, ShowUpDown = true }, 345, 20, 120, 20);
            panelScheduleSettings = Place(groupBoxScheduleSettings, new Panel(), 10, 50, 655, 180);

            groupBoxDaily = Place(panelScheduleSettings, new GroupBox { Text = "Daily", Dock = DockStyle.Fill }, 0, 0, 655, 180);
            Caption(groupBoxDaily, labelDailyEvery = new Label(), "Every", 10, 25);
            numericUpDownDailyInterval = Place(groupBoxDaily, new NumericUpDown { Minimum = 1, Maximum = 365 }, 60, 25, 60, 20);
            Caption(groupBoxDaily, labelDailyDays = new Label(), "day(s)", 125, 25);

            groupBoxWeekly = Place(panelScheduleSettings, new GroupBox { Text = "Weekly", Dock = DockStyle.Fill, Visible = false }, 0, 0, 655, 180);
            Caption(groupBoxWeekly, labelWeeklyEvery = new Label(), "Every", 10, 25);
            numericUpDownWeeklyInterval = Place(groupBoxWeekly, new NumericUpDown { Minimum = 1, Maximum = 52 }, 60, 25, 60, 20);
            Caption(groupBoxWeekly, labelWeeklyWeeks = new Label(), "week(s) on:", 125, 25);
            checkBoxSunday = Place(groupBoxWeekly, new CheckBox { Text = "Sunday" }, 10, 55, 90, 20);
            checkBoxMonday = Place(groupBoxWeekly, new CheckBox { Text = "Monday" }, 100, 55, 90, 20);
            checkBoxTuesday = Place(groupBoxWeekly, new CheckBox { Text = "Tuesday" }, 190, 55, 90, 20);
            checkBoxWednesday = Place(groupBoxWeekly, new CheckBox { Text = "Wednesday" }, 280, 55, 100, 20);
            checkBoxThursday = Place(groupBoxWeekly, new CheckBox { Text = "Thursday" }, 380, 55, 90, 20);
            checkBoxFriday = Place(groupBoxWeekly, new CheckBox { Text = "Friday" }, 470, 55, 80, 20);
            checkBoxSaturday = Place(groupBoxWeekly, new CheckBox { Text = "Saturday" }, 550, 55, 90, 20);

            groupBoxMonthly = Place(panelScheduleSettings, new GroupBox { Text = "Monthly", Dock = DockStyle.Fill, Visible = false }, 0, 0, 655, 180);
            radioButtonMonthlyDay = Place(groupBoxMonthly, new RadioButton { Text = "Day", Checked = true }, 10, 25, 80, 20);
            numericUpDownMonthlyDay = Place(groupBoxMonthly, new NumericUpDown { Minimum = 1, Maximum = 31 }, 100, 25, 60, 20);
            Caption(groupBoxMonthly, labelMonthlyDay = new Label(), "of the selected months", 170, 25);
            radioButtonMonthlyWeekday = Place(groupBoxMonthly, new RadioButton { Text = "The" }, 10, 55, 80, 20);
            comboBoxMonthlyWeek = Place(groupBoxMonthly, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 100, 55, 100, 21);
            comboBoxMonthlyWeek.Items.AddRange(new object[] { "First", "Second", "Third", "Fourth", "Last" });
            comboBoxMonthlyWeekday = Place(groupBoxMonthly, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 210, 55, 110, 21);
            comboBoxMonthlyWeekday.Items.AddRange(new object[] { "Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday" });
            Caption(groupBoxMonthly, labelMonthlyOf = new Label(), "of the selected months", 330, 55);
            buttonSelectMonths = Place(groupBoxMonthly, new Button { Text = "Select months..." }, 10, 90, 120, 25);
            buttonSelectMonths.Click += SelectMonths_Click;
            comboBoxMonthlyWeek.SelectedIndex = 0;
            comboBoxMonthlyWeekday.SelectedIndex = 0;

            groupBoxOnce = Place(panelScheduleSettings, new GroupBox { Text = "Once", Dock = DockStyle.Fill, Visible = false }, 0, 0, 655, 180);
            Caption(groupBoxOnce, labelOnceDate = new Label(), "On:", 10, 25);
            dateTimePickerOnce = Place(groupBoxOnce, new DateTimePicker { Format = DateTimePickerFormat.Short }, 60, 25, 120, 20);

            idleSettings = Place(panelScheduleSettings, new GroupBox { Text = "When idle", Dock = DockStyle.Fill, Visible = false }, 0, 0, 655, 180);
            Caption(idleSettings, new Label(), "When the computer has been idle for", 10, 25);
            numIdleMinutes = Place(idleSettings, new NumericUpDown { Minimum = 1, Maximum = 999, Value = 10 }, 230, 25, 60, 20);
            Caption(idleSettings, new Label(), "minute(s)", 295, 25);

            Controls.Add(tabControlWizard);
            Controls.Add(panelButtons);
            Controls.Add(panelHeader);
        }
    }
}
