/*
 * Layout of the Exchange to SharePoint wizard (it had none): a banner, twelve tab pages without
 * headers and the Back/Next/Finish/Cancel buttons. Each control is declared once; the other
 * pieces' names for the same control are the alias properties at the end. Tabs: 0 credentials, 1 recipients, 2 folders, 3 item attributes, 4 item search, 5 mail
 * item settings, 6 SharePoint site, 7 list, 8 folder in the list, 9 folders to lists, 10 column
 * mapping, 11 connection name and start.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AdvancedDataGridView;

namespace ExternalConnector
{
    public partial class ExchangeConnector
    {
        #region Controls
        private Label lblBannerTitle, lblBannerDescription, lblExchangeServer, lblExchangeVersion, lblUserNameHint, lblStatus, lblOfTheMonth, lblDestUserSummary;
        private WizardTabControl tabControlWizard;
        private Button btnNext, btnBack, btnFinish, btnCancel, btnFilterTemplate, btnRefreshSpecificFolders;
        private RadioButton rdbExchangeServer, rdbExchangeOnline, rdbAllMailboxes, rdbSelectedRecipients, rdbFolderTypes, rdbAvailableFolders, rdbSpecifyCriteria, rdbSavedSearch, rdbGetAllWithoutFilter, rdItm_And, rdItm_Or;
        private RadioButton rdbData, rdbAttachments, rdbDataAndAttachments, rdSingleMappingForFolderOption, rdDifferentMappingForFolderOption;
        private RadioButton rdbListsAndLibraries, rdbLists, rdbLibraries, rdbExistingList, rdbNewList, rdoDefaultFolder, rdoSpecificFolder, rdbColumnsHavingDifferentNames, rdbRunNow, rdbSchedule, rdbMonthlyDay, rdbMonthlyWeekday;
        private TextBox txtExchangeServerName, txtExchangePassword, ChildDomainController, txtDomainPwd, txtTemplateName, txtSharePointSiteUrl, txtSharePointPassword, Txt_thDstName, txtConnectionName, txtDescription;
        private ComboBox cmbExchangeVersion, cmbExchangeUserName, drpDirUserName, cmbFolderSelection, cmbItemConditionTemplate, cmbAuthenticationType, cmbSharePointUserName, Cmb_LName, cmbListTemplate, drpMultiList, cmbFolders, cmbMultiListOverwriteConditions, cmbOverwriteCondition, drpScheduleType, cmbMonthlyWeek, cmbMonthlyWeekday;
        private GroupBox grpActiveDirectory, grpSchedule;
        private ListView lvRecipient;
        private Panel pnlPublicFolderTypes, pnlMessageFolderTypes, pnlFolderTree, pnlSaveTemplate, pnlDestinationOptions, pnlScheduleSettings, pnlDaily, pnlWeekly, pnlMonthly, pnlOnce, idleSettings;
        private CheckBox chkAllPublicFolders, chkPublicFoldersRecursive, chkAllItems, chkMessageFoldersRecursive, chkInbox, chkDrafts, chkSentItems, chkDeletedItems, chkContacts, chkTasks, chkCalendar, chkJournal, chkCustom, chkOthers, chkShowSpecificFolders, chkSaveTemplate, chkDestinationList;
        private CheckBox chkMonday, chkTuesday, chkWednesday, chkThursday, chkFriday, chkSaturday, chkSunday;
        private TreeView tvExchangeStructure, tvwFolderAttributes, tvTargetFolders;
        private ProgressBar progressBarFolders;
        private BackgroundWorker bwLoadData;
        private ListBox lstSpecificFolders;
        private DataGridView dgvDateConditions, dgvContentConditions, dgvRecipientConditions, dgvOtherConditions;
        private ImageList imageListConditions;
        private TreeGridView tgvMultiListMapping;
        private OneClickDataGrid gridColumnMapping;
        private NumericUpDown numDailyInterval, numWeeklyInterval, numMonthlyDay, numIdleMinutes;
        private DateTimePicker dtpStartTime, dtpStartDate;
        #endregion

        private void InitializeComponent()
        {
            components = new Container();
            errorProvider1 = new ErrorProvider(components) { ContainerControl = this };
            imageListConditions = new ImageList(components);
            imageListConditions.Images.Add(new Bitmap(16, 16));
            imageListConditions.Images.Add(new Bitmap(16, 16));
            SuspendLayout();

            Panel banner = new Panel { Dock = DockStyle.Top, Height = 56, BackColor = Color.White };
            lblBannerTitle = Put(banner, new Label { Font = new Font(Font, FontStyle.Bold), AutoSize = true }, 12, 8, 0, "");
            lblBannerDescription = Put(banner, new Label { AutoSize = false, Height = 28 }, 12, 26, 740, "");
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 44 };
            btnBack = Put(buttons, new Button(), 428, 10, 75, "< &Back");
            btnNext = Put(buttons, new Button(), 509, 10, 75, "&Next >");
            btnFinish = Put(buttons, new Button(), 590, 10, 75, "&Finish");
            btnCancel = Put(buttons, new Button(), 671, 10, 75, "&Cancel");
            tabControlWizard = new WizardTabControl { Dock = DockStyle.Fill };
            TabPage[] tabs = new TabPage[12];
            string[] tabNames = { "Credentials", "Recipients", "Folders", "Attributes", "Item search", "Mail items", "Site", "List", "Folder in list", "Folders to lists", "Column mapping", "Connection" };
            for (int i = 0; i < tabs.Length; i++)
            {
                tabs[i] = new TabPage(tabNames[i]) { Padding = new Padding(8) };
                tabControlWizard.TabPages.Add(tabs[i]);
            }

            // 0 credentials
            rdbExchangeServer = Put(tabs[0], new RadioButton { Checked = true }, 12, 10, 0, "Exchange Server (on-premises)");
            rdbExchangeOnline = Put(tabs[0], new RadioButton(), 260, 10, 0, "Exchange Online (Office 365)");
            lblExchangeServer = Put(tabs[0], new Label { AutoSize = true }, 12, 44, 0, "Exchange server:");
            txtExchangeServerName = Put(tabs[0], new TextBox(), 160, 41, 300, "");
            lblExchangeVersion = Put(tabs[0], new Label { AutoSize = true }, 12, 72, 0, "Exchange version:");
            cmbExchangeVersion = Put(tabs[0], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 160, 69, 200, null);
            cmbExchangeVersion.Items.AddRange(new object[] { "Exchange 2007", "Exchange 2010", "Exchange 2013" });
            Put(tabs[0], new Label { AutoSize = true }, 12, 100, 0, "User name:");
            cmbExchangeUserName = Put(tabs[0], new ComboBox(), 160, 97, 300, null);
            Button btnUserProfile = Put(tabs[0], new Button(), 470, 96, 90, "Profiles...");
            lblUserNameHint = Put(tabs[0], new Label { AutoSize = true, ForeColor = Color.Gray }, 160, 121, 0, "(contoso\\johndoe)");
            Put(tabs[0], new Label { AutoSize = true }, 12, 144, 0, "Password:");
            txtExchangePassword = Put(tabs[0], new TextBox { UseSystemPasswordChar = true }, 160, 141, 300, "");
            grpActiveDirectory = Put(tabs[0], new GroupBox { Height = 120 }, 12, 176, 700, "Active Directory (recipient mailboxes)");
            Put(grpActiveDirectory, new Label { AutoSize = true }, 12, 24, 0, "Domain controller:");
            ChildDomainController = Put(grpActiveDirectory, new TextBox(), 148, 21, 288, "");
            Put(grpActiveDirectory, new Label { AutoSize = true }, 12, 52, 0, "User name:");
            drpDirUserName = Put(grpActiveDirectory, new ComboBox(), 148, 49, 288, null);
            Button btnDirProfile = Put(grpActiveDirectory, new Button(), 446, 48, 90, "Profiles...");
            Put(grpActiveDirectory, new Label { AutoSize = true }, 12, 80, 0, "Password:");
            txtDomainPwd = Put(grpActiveDirectory, new TextBox { UseSystemPasswordChar = true }, 148, 77, 288, "");

            // 1 recipients
            rdbAllMailboxes = Put(tabs[1], new RadioButton(), 12, 10, 0, "All mailboxes");
            rdbSelectedRecipients = Put(tabs[1], new RadioButton { Checked = true }, 160, 10, 0, "Selected mailboxes");
            lvRecipient = Put(tabs[1], new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, Height = 300 }, 12, 40, 600, null);
            lvRecipient.Columns.Add("Name", 250);
            lvRecipient.Columns.Add("E-mail", 320);
            Button btnRecAdd = Put(tabs[1], new Button(), 622, 40, 90, "&Add...");
            Button btnRecRemove = Put(tabs[1], new Button(), 622, 70, 90, "&Remove");

            // 2 folders
            rdbFolderTypes = Put(tabs[2], new RadioButton { Checked = true }, 12, 10, 0, "Select folders by folder type");
            rdbAvailableFolders = Put(tabs[2], new RadioButton(), 300, 10, 0, "Select specific folders");
            cmbFolderSelection = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
            cmbFolderSelection.Items.AddRange(new object[] { "Folder types", "Available folders" });
            cmbFolderSelection.SelectedIndex = 0;
            chkShowSpecificFolders = new CheckBox { Checked = true };
            lstSpecificFolders = new ListBox();
            pnlPublicFolderTypes = Put(tabs[2], new Panel { Height = 60 }, 12, 36, 250, null);
            chkAllPublicFolders = Put(pnlPublicFolderTypes, new CheckBox { Tag = "publicfolders" }, 0, 4, 0, "Public folders");
            chkPublicFoldersRecursive = Put(pnlPublicFolderTypes, new CheckBox { Tag = "publicfoldersrecursive" }, 0, 28, 0, "Include subfolders");
            pnlMessageFolderTypes = Put(tabs[2], new Panel { Height = 290 }, 12, 36, 250, null);
            chkAllItems = Put(pnlMessageFolderTypes, new CheckBox { Tag = "messagefolders" }, 0, 4, 0, "All message folders");
            chkMessageFoldersRecursive = Put(pnlMessageFolderTypes, new CheckBox { Tag = "messagefoldersrecursive" }, 0, 28, 0, "Include subfolders");
            CheckBox[] types = {
                chkInbox = new CheckBox { Tag = "inbox", Text = "Inbox" }, chkDrafts = new CheckBox { Tag = "drafts", Text = "Drafts" },
                chkSentItems = new CheckBox { Tag = "sentitems", Text = "Sent Items" }, chkDeletedItems = new CheckBox { Tag = "deleteditems", Text = "Deleted Items" },
                chkContacts = new CheckBox { Tag = "contacts", Text = "Contacts" }, chkTasks = new CheckBox { Tag = "tasks", Text = "Tasks" },
                chkCalendar = new CheckBox { Tag = "calendar", Text = "Calendar" }, chkJournal = new CheckBox { Tag = "journal", Text = "Journal" },
                chkCustom = new CheckBox { Tag = "custom", Text = "Custom folders" }, chkOthers = new CheckBox { Tag = "others", Text = "Other folders" } };
            for (int i = 0; i < types.Length; i++)
            {
                Put(pnlMessageFolderTypes, types[i], 20, 56 + i * 23, 0, null);
            }
            pnlFolderTree = Put(tabs[2], new Panel { Height = 320 }, 280, 36, 440, null);
            tvExchangeStructure = Put(pnlFolderTree, new TreeView { CheckBoxes = true, Height = 270 }, 0, 0, 440, null);
            progressBarFolders = Put(pnlFolderTree, new ProgressBar { Style = ProgressBarStyle.Marquee, Height = 14, Visible = false }, 0, 276, 150, null);
            lblStatus = Put(pnlFolderTree, new Label { AutoSize = false }, 156, 274, 200, "");
            Button btnDirCncl = Put(pnlFolderTree, new Button(), 364, 270, 75, "Stop");
            bwLoadData = new BackgroundWorker { WorkerSupportsCancellation = true };

            // 3 item attributes
            Put(tabs[3], new Label { AutoSize = true }, 12, 10, 0, "Item properties to fetch, by folder:");
            tvwFolderAttributes = Put(tabs[3], new TreeView { CheckBoxes = true, Height = 320 }, 12, 32, 700, null);

            // 4 item search
            rdbGetAllWithoutFilter = Put(tabs[4], new RadioButton(), 12, 8, 0, "All items (no search)");
            rdbSpecifyCriteria = Put(tabs[4], new RadioButton { Checked = true }, 200, 8, 0, "Specify search criteria");
            rdbSavedSearch = Put(tabs[4], new RadioButton(), 400, 8, 0, "Load a saved search:");
            cmbItemConditionTemplate = Put(tabs[4], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Enabled = false }, 540, 6, 110, null);
            btnFilterTemplate = Put(tabs[4], new Button { Enabled = false }, 656, 5, 60, "Edit...");
            Button btndaterange = Put(tabs[4], new Button(), 12, 34, 110, "Date range...");
            Button btncontentfilter = Put(tabs[4], new Button(), 128, 34, 110, "Subject / body...");
            Button btnrecipientfilter = Put(tabs[4], new Button(), 244, 34, 110, "Recipients...");
            Button btnMessageheaderfilter = Put(tabs[4], new Button(), 360, 34, 110, "Other...");
            Panel logical = Put(tabs[4], new Panel { Height = 24 }, 480, 34, 236, null);
            rdItm_And = Put(logical, new RadioButton { Checked = true }, 0, 3, 0, "Match all (AND)");
            rdItm_Or = Put(logical, new RadioButton(), 120, 3, 0, "Any (OR)");
            dgvDateConditions = ConditionGrid(tabs[4], 12, 64);
            dgvContentConditions = ConditionGrid(tabs[4], 370, 64);
            dgvRecipientConditions = ConditionGrid(tabs[4], 12, 190);
            dgvOtherConditions = ConditionGrid(tabs[4], 370, 190);
            pnlSaveTemplate = Put(tabs[4], new Panel { Height = 28 }, 12, 318, 700, null);
            chkSaveTemplate = Put(pnlSaveTemplate, new CheckBox(), 0, 4, 0, "Save the criteria as:");
            txtTemplateName = Put(pnlSaveTemplate, new TextBox(), 150, 2, 200, "");
            Button btnSave = Put(pnlSaveTemplate, new Button(), 360, 1, 100, "Save as...");

            // 5 mail item settings
            rdbData = Put(tabs[5], new RadioButton { Checked = true }, 12, 10, 0, "Item data only");
            rdbAttachments = Put(tabs[5], new RadioButton(), 12, 34, 0, "Attachments only");
            rdbDataAndAttachments = Put(tabs[5], new RadioButton(), 12, 58, 0, "Item data and attachments");
            pnlDestinationOptions = Put(tabs[5], new Panel { Height = 60 }, 12, 96, 600, null);
            rdSingleMappingForFolderOption = Put(pnlDestinationOptions, new RadioButton { Checked = true }, 0, 4, 0, "Add the items of all folders to one list");
            rdDifferentMappingForFolderOption = Put(pnlDestinationOptions, new RadioButton(), 0, 28, 0, "Map folders to different lists");

            // 6 site
            Put(tabs[6], new Label { AutoSize = true }, 12, 12, 0, "Site URL:");
            txtSharePointSiteUrl = Put(tabs[6], new TextBox(), 160, 9, 500, "");
            Put(tabs[6], new Label { AutoSize = true }, 12, 40, 0, "Authentication:");
            cmbAuthenticationType = Put(tabs[6], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 160, 37, 300, null);
            cmbAuthenticationType.Items.AddRange(new object[] { "Windows authentication", "Forms authentication", "SharePoint Online", "Federated (claims) authentication" });
            Put(tabs[6], new Label { AutoSize = true }, 12, 68, 0, "User name:");
            cmbSharePointUserName = Put(tabs[6], new ComboBox(), 160, 65, 300, null);
            Put(tabs[6], new Label { AutoSize = true }, 12, 96, 0, "Password:");
            txtSharePointPassword = Put(tabs[6], new TextBox { UseSystemPasswordChar = true }, 160, 93, 300, "");
            Put(tabs[6], new Label { AutoSize = true }, 12, 128, 0, "Show:");
            rdbListsAndLibraries = Put(tabs[6], new RadioButton { Checked = true }, 160, 126, 0, "Lists and libraries");
            rdbLists = Put(tabs[6], new RadioButton(), 320, 126, 0, "Lists");
            rdbLibraries = Put(tabs[6], new RadioButton(), 420, 126, 0, "Document libraries");

            // 7 list
            rdbExistingList = Put(tabs[7], new RadioButton { Checked = true }, 12, 12, 0, "Existing list:");
            Cmb_LName = Put(tabs[7], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 160, 10, 300, null);
            rdbNewList = Put(tabs[7], new RadioButton(), 12, 42, 0, "New list:");
            Txt_thDstName = Put(tabs[7], new TextBox(), 160, 40, 300, "");
            Put(tabs[7], new Label { AutoSize = true }, 30, 70, 0, "Template:");
            cmbListTemplate = Put(tabs[7], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 160, 67, 200, null);
            cmbListTemplate.Items.AddRange(new object[] { "GenericList", "Announcements", "Contacts", "Tasks", "DocumentLibrary" });
            Panel target = Put(tabs[7], new Panel { Height = 52 }, 12, 106, 400, null);
            rdoDefaultFolder = Put(target, new RadioButton { Checked = true }, 0, 4, 0, "Add the items to the list's root folder");
            rdoSpecificFolder = Put(target, new RadioButton(), 0, 28, 0, "Add the items to a folder of the list");
            chkDestinationList = new CheckBox { Checked = true };

            // 8 folder in the list
            Put(tabs[8], new Label { AutoSize = true }, 12, 10, 0, "Folder to add the items to:");
            tvTargetFolders = Put(tabs[8], new TreeView { HideSelection = false, Height = 300 }, 12, 32, 600, null);
            btnRefreshSpecificFolders = Put(tabs[8], new Button(), 622, 32, 90, "&Refresh");

            // 9 folders to lists
            Put(tabs[9], new Label { AutoSize = true }, 12, 12, 0, "Folder:");
            cmbFolders = Put(tabs[9], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 70, 9, 230, null);
            Put(tabs[9], new Label { AutoSize = true }, 312, 12, 0, "List:");
            drpMultiList = Put(tabs[9], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 350, 9, 230, null);
            Button btnAddMultiMapping = Put(tabs[9], new Button(), 590, 8, 120, "Map columns...");
            tgvMultiListMapping = Put(tabs[9], new TreeGridView { Height = 250, AllowUserToResizeRows = false }, 12, 40, 600, null);
            tgvMultiListMapping.Columns.Add(new TreeGridColumn { HeaderText = "Folder / item property", Width = 250 });
            tgvMultiListMapping.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = "List / list column", Width = 220 });
            tgvMultiListMapping.Columns.Add(new DataGridViewCheckBoxColumn { HeaderText = "Reference", ReadOnly = true, AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
            Button btnRemoveMultiMapping = Put(tabs[9], new Button(), 622, 40, 90, "&Remove");
            Put(tabs[9], new Label { AutoSize = true }, 12, 304, 0, "If the item exists:");
            cmbMultiListOverwriteConditions = Put(tabs[9], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 160, 301, 300, null);

            // 10 column mapping
            gridColumnMapping = Put(tabs[10], new OneClickDataGrid { Height = 280, RowHeadersVisible = false, EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2 }, 12, 10, 700, null);
            Put(tabs[10], new Label { AutoSize = true }, 12, 304, 0, "If the item exists:");
            cmbOverwriteCondition = Put(tabs[10], new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 160, 301, 300, null);
            rdbColumnsHavingDifferentNames = new RadioButton();
            foreach (ComboBox overwrite in new[] { cmbMultiListOverwriteConditions, cmbOverwriteCondition })
            {
                overwrite.Items.AddRange(new object[] { "Skip the list item if already exists", "Overwrite the existing list item", "Update the existing list item", "Add as new list item" });
            }

            // 11 connection name and start
            Put(tabs[11], new Label { AutoSize = true }, 12, 12, 0, "Connection name:");
            txtConnectionName = Put(tabs[11], new TextBox(), 160, 9, 300, "");
            Put(tabs[11], new Label { AutoSize = true }, 12, 40, 0, "Description:");
            txtDescription = Put(tabs[11], new TextBox(), 160, 37, 500, "");
            rdbRunNow = Put(tabs[11], new RadioButton { Checked = true }, 12, 70, 0, "Run now");
            rdbSchedule = Put(tabs[11], new RadioButton(), 160, 70, 0, "Schedule");
            lblDestUserSummary = Put(tabs[11], new Label { AutoSize = true }, 300, 72, 0, "");
            grpSchedule = Put(tabs[11], new GroupBox { Height = 230, Enabled = false }, 12, 96, 700, "Schedule");
            Put(grpSchedule, new Label { AutoSize = true }, 12, 24, 0, "Run:");
            drpScheduleType = Put(grpSchedule, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, 80, 21, 160, null);
            drpScheduleType.Items.AddRange(new object[] { "Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle" });
            Put(grpSchedule, new Label { AutoSize = true }, 260, 24, 0, "Start time:");
            dtpStartTime = Put(grpSchedule, new DateTimePicker { Format = DateTimePickerFormat.Time, ShowUpDown = true }, 340, 21, 100, null);
            pnlScheduleSettings = Put(grpSchedule, new Panel { Height = 170 }, 12, 52, 676, null);
            pnlDaily = Put(pnlScheduleSettings, new Panel(), 0, 0, 0, null);
            Put(pnlDaily, new Label { AutoSize = true }, 0, 8, 0, "Every");
            Put(pnlDaily, new Label { AutoSize = true }, 96, 8, 0, "day(s)");
            numDailyInterval = Put(pnlDaily, new NumericUpDown { Minimum = 1, Maximum = 9999, Value = 1 }, 40, 5, 50, null);
            pnlWeekly = Put(pnlScheduleSettings, new Panel { Visible = false }, 0, 0, 0, null);
            Put(pnlWeekly, new Label { AutoSize = true }, 0, 8, 0, "Every");
            Put(pnlWeekly, new Label { AutoSize = true }, 96, 8, 0, "week(s) on:");
            numWeeklyInterval = Put(pnlWeekly, new NumericUpDown { Minimum = 1, Maximum = 9999, Value = 1 }, 40, 5, 50, null);
            CheckBox[] days = {
                chkMonday = new CheckBox { Text = "Monday" }, chkTuesday = new CheckBox { Text = "Tuesday" }, chkWednesday = new CheckBox { Text = "Wednesday" },
                chkThursday = new CheckBox { Text = "Thursday" }, chkFriday = new CheckBox { Text = "Friday" }, chkSaturday = new CheckBox { Text = "Saturday" }, chkSunday = new CheckBox { Text = "Sunday" } };
            for (int i = 0; i < days.Length; i++)
            {
                Put(pnlWeekly, days[i], (i % 4) * 120, 36 + (i / 4) * 24, 0, null);
            }
            pnlMonthly = Put(pnlScheduleSettings, new Panel { Visible = false }, 0, 0, 0, null);
            rdbMonthlyDay = Put(pnlMonthly, new RadioButton { Checked = true }, 0, 6, 0, "Day");
            numMonthlyDay = Put(pnlMonthly, new NumericUpDown { Minimum = 1, Maximum = 31, Value = 1 }, 110, 5, 50, null);
            rdbMonthlyWeekday = Put(pnlMonthly, new RadioButton(), 0, 34, 0, "The");
            cmbMonthlyWeek = Put(pnlMonthly, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Enabled = false }, 110, 33, 100, null);
            cmbMonthlyWeek.Items.AddRange(new object[] { "First", "Second", "Third", "Fourth", "Last" });
            cmbMonthlyWeek.SelectedIndex = 0;
            cmbMonthlyWeekday = Put(pnlMonthly, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Enabled = false }, 220, 33, 110, null);
            cmbMonthlyWeekday.Items.AddRange(new object[] { "Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday" });
            cmbMonthlyWeekday.SelectedIndex = 1;
            lblOfTheMonth = Put(pnlMonthly, new Label { AutoSize = true, Enabled = false }, 340, 36, 0, "of the month");
            Button cmdMonths = Put(pnlMonthly, new Button(), 0, 64, 130, "Select months...");
            pnlOnce = Put(pnlScheduleSettings, new Panel { Visible = false }, 0, 0, 0, null);
            Put(pnlOnce, new Label { AutoSize = true }, 0, 8, 0, "On:");
            dtpStartDate = Put(pnlOnce, new DateTimePicker { Format = DateTimePickerFormat.Short }, 40, 5, 110, null);
            idleSettings = Put(pnlScheduleSettings, new Panel { Visible = false }, 0, 0, 0, null);
            Put(idleSettings, new Label { AutoSize = true }, 0, 8, 0, "When the computer is idle for");
            Put(idleSettings, new Label { AutoSize = true }, 236, 8, 0, "minutes");
            numIdleMinutes = Put(idleSettings, new NumericUpDown { Minimum = 1, Maximum = 999, Value = 10 }, 180, 5, 50, null);

            Controls.Add(tabControlWizard);
            Controls.Add(buttons);
            Controls.Add(banner);
            ClientSize = new Size(760, 520);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Exchange to SharePoint";
            AcceptButton = null;

            // handlers
            btnNext.Click += btnNext_Click;
            btnBack.Click += btnBack_Click;
            btnFinish.Click += lnkFinish_Click;
            btnCancel.Click += btnCancel_Click;
            rdbExchangeServer.CheckedChanged += rdbServer_CheckedChanged;
            rdbExchangeOnline.CheckedChanged += rdbServer_CheckedChanged;
            cmbExchangeVersion.SelectedIndexChanged += drpExchangeVersion_SelectedIndexChanged;
            cmbExchangeUserName.SelectedIndexChanged += drpExUserName_SelectedIndexChanged;
            btnUserProfile.Click += btnUserProfile_Click;
            drpDirUserName.SelectedIndexChanged += drpDirUserName_SelectedIndexChanged;
            btnDirProfile.Click += btnDirProfile_Click;
            btnRecAdd.Click += btnRecAdd_Click;
            btnRecRemove.Click += btnRecRemove_Click;
            rdbFolderTypes.CheckedChanged += FolderTypesOption_CheckedChanged;
            rdbAvailableFolders.CheckedChanged += CheckedFoldersOption_CheckedChanged;
            rdbAvailableFolders.Click += rdbSepcificFolders_Click;
            chkAllItems.CheckedChanged += chkSelectAll_CheckedChanged;
            chkInbox.CheckedChanged += InboxChkbox_CheckdChanged;
            chkDrafts.CheckedChanged += DraftsChkbox_CheckdChanged;
            chkSentItems.CheckedChanged += SentItemsChkbox_CheckdChanged;
            chkDeletedItems.CheckedChanged += DeletedItemsChkbox_CheckdChanged;
            chkContacts.CheckedChanged += ContactsChkbox_CheckdChanged;
            chkTasks.CheckedChanged += TasksChkbox_CheckdChanged;
            chkCalendar.CheckedChanged += CalendarChkbox_CheckdChanged;
            chkJournal.CheckedChanged += JournalChkbox_CheckdChanged;
            chkCustom.CheckedChanged += CustomChkbox_CheckdChanged;
            chkOthers.CheckedChanged += chkAll_CheckedChanged;
            tvExchangeStructure.AfterCheck += tvexchangestructure_aftercheck;
            btnDirCncl.Click += btnDirCncl_Click;
            bwLoadData.DoWork += backgroundWorker1_DoWork;
            bwLoadData.RunWorkerCompleted += backgroundWorker1_Completed;
            tvwFolderAttributes.AfterCheck += treeListAllTypes_AfterCheck;
            rdbGetAllWithoutFilter.CheckedChanged += rdbGetAllWithoutFilter_CheckedChanged;
            rdbSpecifyCriteria.CheckedChanged += rdbGetAllWithoutFilter_CheckedChanged;
            rdbSavedSearch.CheckedChanged += rdbGetAllWithoutFilter_CheckedChanged;
            cmbItemConditionTemplate.SelectedIndexChanged += LoadItemConditions;
            btnFilterTemplate.Click += btnFilterTemplate_Click;
            btndaterange.Click += btndaterange_Click;
            btncontentfilter.Click += btncontentfilter_Click;
            btnrecipientfilter.Click += btnrecipientfilter_Click;
            btnMessageheaderfilter.Click += btnMessageheaderfilter_Click;
            dgvDateConditions.CellContentDoubleClick += dataGridView1_CellContentDoubleClick;
            dgvRecipientConditions.CellContentDoubleClick += dataGridView2_CellContentDoubleClick;
            dgvContentConditions.CellContentDoubleClick += dataGridView3_CellContentDoubleClick;
            dgvOtherConditions.CellContentDoubleClick += dataGridView4_CellContentDoubleClick;
            btnSave.Click += btnSave_Click;
            cmbAuthenticationType.SelectedIndexChanged += (sender, e) => LoadSPlistsAuthentication(cmbAuthenticationType.SelectedIndex);
            rdoDefaultFolder.CheckedChanged += rdbRootFolder_CheckedChanged;
            rdoSpecificFolder.CheckedChanged += rdbSpecificFolders_Checked;
            tvTargetFolders.BeforeExpand += treeSpecificFolders_BeforeExpand_1;
            btnRefreshSpecificFolders.Click += btnRefreshSpecificFolders_Click;
            btnAddMultiMapping.Click += drpMultiList_SelectedIndexChanged1;
            tgvMultiListMapping.CellContentClick += treeGridView1_CellContentClick;
            btnRemoveMultiMapping.Click += btnRemoveMultiMapping_Click;
            rdbRunNow.Click += DisableScheduleOptions;
            rdbSchedule.Click += EnableScheduleOptions;
            drpScheduleType.SelectedIndexChanged += drpScheduleType_SelectedIndexChanged;
            numDailyInterval.KeyPress += DailyInterval_KeyPress;
            numWeeklyInterval.KeyPress += WeeklyInterval_KeyPress;
            rdbMonthlyDay.CheckedChanged += MonthlyDayOption_CheckedChanged;
            rdbMonthlyWeekday.CheckedChanged += MonthlyWeekdayOption_CheckedChanged;
            numMonthlyDay.KeyPress += MonthlyDay_KeyPress;
            cmdMonths.Click += cmdMonths_Click;
            numIdleMinutes.KeyPress += IdleMinutes_KeyPress;
            ResumeLayout(false);
        }

        private static T Put<T>(Control parent, T control, int x, int y, int width, string text) where T : Control
        {
            control.Location = new Point(x, y);
            if (width > 0) control.Width = width;
            if (text != null) control.Text = text;
            if (control is CheckBox || control is RadioButton) control.AutoSize = true;
            parent.Controls.Add(control);
            return control;
        }

        /// <summary>One of the four item condition grids: property, condition, value, exclude and a remove image (double-click).</summary>
        private static DataGridView ConditionGrid(Control parent, int x, int y)
        {
            DataGridView grid = Put(parent, new DataGridView { Height = 120, AllowUserToAddRows = false, RowHeadersVisible = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect }, x, y, 350, null);
            grid.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = "Property", Width = 80, ReadOnly = true });
            grid.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = "Condition", Width = 80, ReadOnly = true });
            grid.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = "Value", Width = 100, ReadOnly = true });
            grid.Columns.Add(new DataGridViewCheckBoxColumn { HeaderText = "Exclude", Width = 50, ReadOnly = true });
            grid.Columns.Add(new DataGridViewImageColumn { HeaderText = "", ToolTipText = "Double-click to remove", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
            return grid;
        }

        #region The other pieces' names for the controls above
        private RadioButton rbltOnPremExchange { get { return rdbExchangeServer; } }
        private RadioButton rbltExchangeOnline { get { return rdbExchangeOnline; } }
        private TextBox ExchangeServername { get { return txtExchangeServerName; } }
        private TextBox txtExchangeLocation { get { return txtExchangeServerName; } }
        private ComboBox txtExUser { get { return cmbExchangeUserName; } }
        private TextBox txtExPwd { get { return txtExchangePassword; } }
        private TextBox txtDC { get { return ChildDomainController; } }
        private TextBox txtAdName { get { return ChildDomainController; } }
        private ComboBox txtDomainUser { get { return drpDirUserName; } }
        private ComboBox txtAdUserName { get { return drpDirUserName; } }
        private ComboBox txtWndUserName { get { return drpDirUserName; } }
        private TextBox txtDirPassword { get { return txtDomainPwd; } }
        private TextBox txtWndPassword { get { return txtDomainPwd; } }
        private RadioButton rdAllMailBox { get { return rdbAllMailboxes; } }
        private RadioButton rdoExRecipSelected { get { return rdbSelectedRecipients; } }
        private RadioButton rdspecficUser { get { return rdbSelectedRecipients; } }
        private ListView lstRecipientUsers { get { return lvRecipient; } }
        private ListView dgRecipients { get { return lvRecipient; } }
        private ListView lstViewRecipients { get { return lvRecipient; } }
        private RadioButton rdoSelectedIndexes { get { return rdbFolderTypes; } }
        private RadioButton rdFolderTypes { get { return rdbFolderTypes; } }
        private RadioButton rdoTreeDisp { get { return rdbAvailableFolders; } }
        private RadioButton rdAvailableFolders { get { return rdbAvailableFolders; } }
        private ComboBox drpDestination { get { return cmbFolderSelection; } }
        private ComboBox cmbContainerType { get { return cmbFolderSelection; } }
        private CheckBox chkNotes { get { return chkOthers; } }
        private CheckBox chkOutbox { get { return chkOthers; } }
        private CheckBox chkRSSFeed { get { return chkOthers; } }
        private CheckBox chkJunkEmail { get { return chkOthers; } }
        private CheckBox chkArchive { get { return chkOthers; } }
        private TreeView mailboxfoldersQtreeview { get { return tvExchangeStructure; } }
        private ComboBox cmbProfile { get { return cmbItemConditionTemplate; } }
        private DataGridView dgvBasicConditions { get { return dgvDateConditions; } }
        private DataGridView dgvAdvancedConditions { get { return dgvContentConditions; } }
        private DataGridView dgvCustomConditions { get { return dgvRecipientConditions; } }
        private DataGridView dgvAdditionalConditions { get { return dgvOtherConditions; } }
        private RadioButton rdDataOnly { get { return rdbData; } }
        private RadioButton rdAttachmentsOnly { get { return rdbAttachments; } }
        private RadioButton rdDataAndAttachments { get { return rdbDataAndAttachments; } }
        private RadioButton chkMultipleLists { get { return rdDifferentMappingForFolderOption; } }
        private TextBox Txt_thSiteUrl { get { return txtSharePointSiteUrl; } }
        private TextBox txtDestinationUrl { get { return txtSharePointSiteUrl; } }
        private TextBox txtServerUrl { get { return txtSharePointSiteUrl; } }
        private TextBox txtDestURL { get { return txtSharePointSiteUrl; } }
        private ComboBox cmb_thAuthScheme { get { return cmbAuthenticationType; } }
        private ComboBox cmdAuthType { get { return cmbAuthenticationType; } }
        private ComboBox cmbSPAuthType { get { return cmbAuthenticationType; } }
        private ComboBox Txt_thUsername { get { return cmbSharePointUserName; } }
        private ComboBox txtDestUserName { get { return cmbSharePointUserName; } }
        private ComboBox txtUserName { get { return cmbSharePointUserName; } }
        private ComboBox cbSPUsername { get { return cmbSharePointUserName; } }
        private TextBox txtPassword { get { return txtSharePointPassword; } }
        private TextBox txtSPPassword { get { return txtSharePointPassword; } }
        private RadioButton thRbSelList { get { return rdbExistingList; } }
        private RadioButton Chk_thDstCreate { get { return rdbNewList; } }
        private ComboBox cmbExistingList { get { return Cmb_LName; } }
        private ComboBox cmdExistingList { get { return Cmb_LName; } }
        private TextBox txtNewListName { get { return Txt_thDstName; } }
        private ComboBox Cmb_ListTemplates { get { return cmbListTemplate; } }
        private ComboBox cmdListType { get { return cmbListTemplate; } }
        private RadioButton chkTargetSpecificFolder { get { return rdoSpecificFolder; } }
        private TreeView tvwFolderHolder { get { return tvTargetFolders; } }
        private TreeGridView grdMultiListMapping { get { return tgvMultiListMapping; } }
        private TreeGridView tgvMultipleMapping { get { return tgvMultiListMapping; } }
        private TreeGridView tvgContainerListMapping { get { return tgvMultiListMapping; } }
        private TreeGridView treeGridView1 { get { return tgvMultiListMapping; } }
        private ComboBox cmbOverwriteMultiple { get { return cmbMultiListOverwriteConditions; } }
        private OneClickDataGrid dgvMapping { get { return gridColumnMapping; } }
        private OneClickDataGrid dgvColumnMapping { get { return gridColumnMapping; } }
        private OneClickDataGrid dgvUsrSpMapping { get { return gridColumnMapping; } }
        private ComboBox cmbOverwriteConditions { get { return cmbOverwriteCondition; } }
        private ComboBox cmbOverriteMul { get { return cmbOverwriteCondition; } }
        private TextBox txtTaskname { get { return txtConnectionName; } }
        private TextBox txt_ConnectorName { get { return txtConnectionName; } }
        private ErrorProvider errorProvider { get { return errorProvider1; } }
        #endregion
    }
}
