/*
 * Layout of the "Data source to SharePoint list" wizard (the form had none): seven pages in a
 * WizardTabControl (0 data source, 1 destination site, 2 list and publish options, 3 query,
 * 4 file contents, 5 column mapping, 6 name and trigger) and the Back/Next/Finish/Cancel buttons.
 * Each control is created once; the names other pieces of the class give the same control are
 * properties that point at it.
 */
namespace ExternalConnector
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    public partial class frmSPDetails
    {
        #region Controls declared here
        private Label lblBannerTitle, lblBannerDescription, lblOdbcDriver, lblServerName, lblSAPHost, lblDatabaseName, lblOfTheMonth;
        private Panel pnlSourceTop, pnlSourceBody, pnlDatabaseSource, pnlSharePointSource, pnlODBC, grpDatabaseAuthentication, pnlScheduleSettings, pnlPublish;
        private GroupBox grpDatabase, pnlTaskWeekly, pnlTaskMonthly, pnlTaskOnce, idleSettings;
        private ComboBox cboODBCDriver, cmbDatabaseName, cmbSourceList, cmbExistingList, cmbPublishLibrary, cmbWeekDay, cboTaskFrequency, cboTaskJobDuration;
        private TextBox txtServerName, txtSAPHost, txtDatabasePassword, txtSourceSiteUrl, txtSourcePassword, txtSharePointSiteUrl, txtSharePointPassword, txtNewListName, txtPublishUrl, txtPublishFileName, txtExportPath, txtdbtype, txt_query, txt_stp, txtDescription, txtDestinationUser, txtSourceUser, txtCompleteAction, txtExportType, txtTaskJobDuration, txtTaskOnceYear;
        private Button btnBrowseFile, btnDbProfiles, btnSourceProfiles, btnSrcLists, btnSharePointProfiles, BtnPreview, btnQueryBuilder, btnSelMonths;
        private RadioButton rdbWindowsAuthentication, rdbSqlAuthentication, rdbExistingList, rdbNewList, rdbManualQuery, optstoreproc, rdbDayOfMonth, rdbDayOfWeek;
        private CheckBox chkIsSourceList, chkDestination, chkAutoSync, chkPublish, chkExport, chkMapSameNameColumns, chkSunday, chkMonday, chkTuesday, chkWednesday, chkThursday, chkFriday, chkSaturday, chkTaskAdvOptions;
        private Label lbl_Conn_string;
        private NumericUpDown numDaysInterval, numWeeksInterval, numDayOfMonth, numIdleMinutes;
        #endregion

        #region Other names of the same controls
        // Data source (page 0)
        private ComboBox cmb_databasename { get { return cboSourceType; } }
        private ComboBox drpDatabases { get { return cboSourceType; } }
        private ComboBox cbDataBase { get { return cboSourceType; } }
        private ComboBox cboSource { get { return cboSourceType; } }
        private ComboBox cboDataSource { get { return cboSourceType; } }
        private ComboBox txt_Dsource { get { return cboODBCDriver; } }
        private ComboBox txtOdbcName { get { return cboODBCDriver; } }
        private ComboBox txtODBCdsnname { get { return cboODBCDriver; } }
        private ComboBox cboProvider { get { return cboODBCDriver; } }
        private Panel pnlODBC2 { get { return grpDatabaseAuthentication; } }
        private TextBox txt_servername { get { return txtServerName; } }
        private TextBox txtDBServer { get { return txtServerName; } }
        private TextBox txtDataSource { get { return txtServerName; } }
        private TextBox txtDbServername { get { return txtServerName; } }
        private TextBox tbxHost { get { return txtSAPHost; } }
        private RadioButton rbWindowsAuthentication { get { return rdbWindowsAuthentication; } }
        private RadioButton rbIntegrated { get { return rdbWindowsAuthentication; } }
        private RadioButton rdbtnWindowsAuth { get { return rdbWindowsAuthentication; } }
        private RadioButton winAuthen { get { return rdbWindowsAuthentication; } }
        private RadioButton rbSQLAuthentication { get { return rdbSqlAuthentication; } }
        private RadioButton rdbSQLAuthentication { get { return rdbSqlAuthentication; } }
        private RadioButton rbCredentials { get { return rdbSqlAuthentication; } }
        private RadioButton rdbtnSQLAuth { get { return rdbSqlAuthentication; } }
        private RadioButton txtsqlauth { get { return rdbSqlAuthentication; } }
        private ComboBox txt_username { get { return cmbDatabaseUserName; } }
        private ComboBox txtDBUserName { get { return cmbDatabaseUserName; } }
        private ComboBox txtSqlUserName { get { return cmbDatabaseUserName; } }
        private ComboBox cboDBUserName { get { return cmbDatabaseUserName; } }
        private TextBox rtf_password { get { return txtDatabasePassword; } }
        private TextBox txtDBPassword { get { return txtDatabasePassword; } }
        private TextBox txtPassword { get { return txtDatabasePassword; } }
        private TextBox txtDbPassword { get { return txtDatabasePassword; } }
        private ComboBox txt_dbname { get { return cmbDatabaseName; } }
        private ComboBox txtDBCatalog { get { return cmbDatabaseName; } }
        private ComboBox txtDatabase { get { return cmbDatabaseName; } }
        private ComboBox txtDbName { get { return cmbDatabaseName; } }
        private ComboBox drpDataBaseName { get { return cmbDatabaseName; } }
        // Source SharePoint list (page 0, provider 4)
        private TextBox txtSrcSiteColl { get { return txtSourceSiteUrl; } }
        private TextBox txtSPURL { get { return txtSourceSiteUrl; } }
        private TextBox txtSiteUrlSource { get { return txtSourceSiteUrl; } }
        private TextBox txtsrc_Url { get { return txtSourceSiteUrl; } }
        private TextBox txtSrcSPUrl { get { return txtSourceSiteUrl; } }
        private TextBox txtSrcSiteURL { get { return txtSourceSiteUrl; } }
        private ComboBox drpSPAuthentication { get { return cmbSourceAuthentication; } }
        private ComboBox cbAuth { get { return cmbSourceAuthentication; } }
        private ComboBox cbosrc_AuthType { get { return cmbSourceAuthentication; } }
        private ComboBox cmbSrcAuthentication { get { return cmbSourceAuthentication; } }
        private ComboBox rdbSrcOffice { get { return cmbSourceAuthentication; } }
        private ComboBox txtSPUserName { get { return cmbSourceUserName; } }
        private ComboBox txtUserNameSrc { get { return cmbSourceUserName; } }
        private ComboBox txtDbUserName { get { return cmbSourceUserName; } }
        private ComboBox cboSrcUserName { get { return cmbSourceUserName; } }
        private ComboBox txtSrcUserName { get { return cmbSourceUserName; } }
        private TextBox txtSPPassword { get { return txtSourcePassword; } }
        private TextBox txtPasswordSrc { get { return txtSourcePassword; } }
        private TextBox txtSrcSPPassword { get { return txtSourcePassword; } }
        private TextBox txtSrcPassword { get { return txtSourcePassword; } }
        private ComboBox txtSrcSiteList { get { return cmbSourceList; } }
        private ComboBox drpList { get { return cmbSourceList; } }
        private ComboBox cbSource { get { return cmbSourceList; } }
        private ComboBox lstBxSpList { get { return cmbSourceList; } }
        private ComboBox drpSrcListCollection { get { return cmbSourceList; } }
        // Destination site (page 1)
        private TextBox txtSPSiteUrl { get { return txtSharePointSiteUrl; } }
        private TextBox txtSiteUrl { get { return txtSharePointSiteUrl; } }
        private TextBox txtUrl { get { return txtSharePointSiteUrl; } }
        private TextBox txtDestinationUrl { get { return txtSharePointSiteUrl; } }
        private ComboBox cmboAuthType { get { return cmbSharePointAuthentication; } }
        private ComboBox drpSPAuthenticationWeb { get { return cmbSharePointAuthentication; } }
        private ComboBox cboSpAuthenticationType { get { return cmbSharePointAuthentication; } }
        private ComboBox cmbDestSpAuthType { get { return cmbSharePointAuthentication; } }
        private ComboBox txtUser { get { return cmbSharePointUserName; } }
        private ComboBox txtSPUserNameWeb { get { return cmbSharePointUserName; } }
        private ComboBox txtUserName { get { return cmbSharePointUserName; } }
        private ComboBox txtuserName { get { return cmbSharePointUserName; } }
        private ComboBox cboUserName { get { return cmbSharePointUserName; } }
        private TextBox txtpwd { get { return txtSharePointPassword; } }
        private TextBox txtSPPasswordWeb { get { return txtSharePointPassword; } }
        private TextBox cbCredentials { get { return txtSharePointPassword; } }
        private TextBox cboCredentialType { get { return txtSharePointPassword; } }
        private TextBox txtDestWndPassword { get { return txtSharePointPassword; } }
        // List and publish options (page 2)
        private CheckBox radionextNlist { get { return chkDestination; } }
        private CheckBox rdbtnSPList { get { return chkDestination; } }
        private CheckBox rdbtnDestination { get { return chkDestination; } }
        private RadioButton dr_lstUpdate { get { return rdbExistingList; } }
        private RadioButton rbExisting { get { return rdbExistingList; } }
        private RadioButton rdbtnCreateNewList { get { return rdbExistingList; } }
        private RadioButton cbNew { get { return rdbExistingList; } }
        private ComboBox drpListNames { get { return cmbExistingList; } }
        private ComboBox cbDes { get { return cmbExistingList; } }
        private ComboBox drpSPList { get { return cmbExistingList; } }
        private ComboBox cbxExistingList { get { return cmbExistingList; } }
        private RadioButton chkDestNewList { get { return rdbNewList; } }
        private RadioButton cbRego { get { return rdbNewList; } }
        private RadioButton rdbtnAddList { get { return rdbNewList; } }
        private TextBox txtListName { get { return txtNewListName; } }
        private TextBox tbxCreateNewList { get { return txtNewListName; } }
        private ComboBox cmbListTemplates { get { return cmbListTemplate; } }
        private ComboBox cbListTemplates { get { return cmbListTemplate; } }
        private ComboBox cbOverwrite { get { return cmbOverwriteCondition; } }
        private ComboBox cbxWriteCondition { get { return cmbOverwriteCondition; } }
        private CheckBox cbAutoSync { get { return chkAutoSync; } }
        private CheckBox chkNextExstList { get { return chkPublish; } }
        private CheckBox rdbtnFileShare { get { return chkPublish; } }
        private CheckBox rdbtnPublish { get { return chkPublish; } }
        private Panel groupBox13 { get { return pnlPublish; } }
        private TextBox txtSite { get { return txtPublishUrl; } }
        private TextBox txtPublishUrll { get { return txtPublishUrl; } }
        private TextBox txtpubDesurl { get { return txtPublishUrl; } }
        private ComboBox txtNextExstList { get { return cmbPublishLibrary; } }
        private ComboBox cbPublishListName { get { return cmbPublishLibrary; } }
        private ComboBox cmbpubTaskname { get { return cmbPublishLibrary; } }
        private TextBox txtsiteFile { get { return txtPublishFileName; } }
        private TextBox txtPublishDocName { get { return txtPublishFileName; } }
        private ComboBox cbPublishFileFormat { get { return cmbPublishFileFormat; } }
        private ComboBox cbPublishingOverwriteCondition { get { return cmbPublishOverwriteCondition; } }
        private ComboBox cmbPublishOverWriteCond { get { return cmbPublishOverwriteCondition; } }
        private CheckBox chkPublishFile { get { return chkExport; } }
        private CheckBox cbExportOldData { get { return chkExport; } }
        private TextBox txtsitePath { get { return txtExportPath; } }
        private TextBox tbxExportPath { get { return txtExportPath; } }
        // Query (page 3)
        private TextBox txt_ConnectionString { get { return txtdbtype; } }
        private Label txtConString { get { return lbl_Conn_string; } }
        private RadioButton optquery { get { return rdbManualQuery; } }
        private RadioButton rdbTableOrView { get { return rdbManualQuery; } }
        private RadioButton rbQuery { get { return rdbManualQuery; } }
        private RadioButton rdbtnManual { get { return rdbManualQuery; } }
        private RadioButton raManual { get { return rdbManualQuery; } }
        private TextBox txtQuery { get { return txt_query; } }
        private TextBox tbxManual { get { return txt_query; } }
        private TextBox txtSelectQuery { get { return txt_query; } }
        private TextBox txtTableOrView { get { return txt_query; } }
        private RadioButton rdbtnQueryBuilder { get { return optstoreproc; } }
        private RadioButton CBuilder { get { return optstoreproc; } }
        private TextBox txtSource { get { return txt_stp; } }
        private TextBox txtQueryBuilder { get { return txt_stp; } }
        private TextBox txtSourceQueryStep3 { get { return txt_stp; } }
        private TextBox txtDBQuery { get { return txt_stp; } }
        // Column mapping (page 5)
        private DataGridView dataGridView_ColumnMappings { get { return gridColumnMapping; } }
        private DataGridView dgSPDetails { get { return gridColumnMapping; } }
        private DataGridView grdViewMappings { get { return gridColumnMapping; } }
        private DataGridView colMapGridVw { get { return gridColumnMapping; } }
        private CheckBox chkUseCredentials { get { return chkMapSameNameColumns; } }
        // Name and trigger (page 6)
        private TextBox tbxConnectionName { get { return txtTaskName; } }
        private TextBox tbxDescription { get { return txtDescription; } }
        private TextBox rtbDescription { get { return txtDescription; } }
        private TextBox txtdest_Username { get { return txtDestinationUser; } }
        private TextBox txtsrc_Username { get { return txtSourceUser; } }
        private TextBox tbxCompleteAction { get { return txtCompleteAction; } }
        private TextBox cmbCompleteAction { get { return txtCompleteAction; } }
        private RadioButton radNoneSchedule { get { return TempRadioButton; } }
        private GroupBox pnlTaskWhileIdle { get { return idleSettings; } }
        private CheckBox chkTaskWeeklySunday { get { return chkSunday; } }
        private CheckBox chkTaskWeeklyMonday { get { return chkMonday; } }
        private CheckBox chkTaskWeeklyTuesday { get { return chkTuesday; } }
        private CheckBox chkTaskWeeklyWednesday { get { return chkWednesday; } }
        private CheckBox chkTaskWeeklyThursday { get { return chkThursday; } }
        private CheckBox chkTaskWeeklyFriday { get { return chkFriday; } }
        private CheckBox chkTaskWeeklySaturday { get { return chkSaturday; } }
        // Frame
        private ErrorProvider ep { get { return errorProvider1; } }
        private TabControl cmbTaskType { get { return wizardTab; } }
        #endregion

        private void initializeDialog()
        {
            components = new System.ComponentModel.Container();
            errorProvider1 = new ErrorProvider(components);
            openFileDialog1 = new OpenFileDialog();
            SuspendLayout();
            Text = "Connection Wizard - Data source to SharePoint list";
            ClientSize = new Size(760, 560);
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;

            panel1 = new Panel { Dock = DockStyle.Top, Height = 56, BackColor = Color.White };
            lblBannerTitle = Lbl(panel1, "", 10, 8, 720);
            lblBannerTitle.Font = new Font(Font, FontStyle.Bold);
            lblBannerDescription = Lbl(panel1, "", 24, 30, 720);
            panel2 = new Panel { Dock = DockStyle.Bottom, Height = 44 };
            btnBack = Btn(panel2, "< Back", 400, 10, BackIconButton_Click);
            btnNext = Btn(panel2, "Next >", 490, 10, btnNext_Click);
            btnFinish = Btn(panel2, "Finish", 580, 10, btnFinish_Click);
            btnCancelWizard = Btn(panel2, "Cancel", 670, 10, btnCancelWizard_Click);
            wizardTab = new WizardTabControl { Dock = DockStyle.Fill };
            tabPage1 = new TabPage("Data source");
            tabPage2 = new TabPage("Destination site");
            tabPage3 = new TabPage("List and publish options");
            tabPage4 = new TabPage("Query");
            tabPage5 = new TabPage("File contents");
            tabPage6 = new TabPage("Column mapping");
            tabPage7 = new TabPage("Name and trigger");
            wizardTab.TabPages.AddRange(new[] { tabPage1, tabPage2, tabPage3, tabPage4, tabPage5, tabPage6, tabPage7 });
            Controls.Add(wizardTab);
            Controls.Add(panel2);
            Controls.Add(panel1);

            // Page 0: the data source. pnlDatabaseSource holds a database or file source, pnlSharePointSource a SharePoint list.
            pnlSourceTop = new Panel { Dock = DockStyle.Top, Height = 40 };
            Lbl(pnlSourceTop, "Data source:", 10, 12, 120);
            cboSourceType = Cbo(pnlSourceTop, 140, 8, 300, "SQL Server", "Oracle", "CSV file (*.csv)", "Excel workbook (*.xlsx)", "SharePoint list", "ODBC data source", "Outlook data file (*.pst)");
            pnlSourceBody = new Panel { Dock = DockStyle.Fill };
            tabPage1.Controls.Add(pnlSourceBody);
            tabPage1.Controls.Add(pnlSourceTop);
            pnlDatabaseSource = new Panel();
            pnlODBC = new Panel { Location = new Point(0, 0), Size = new Size(740, 30) };
            lblOdbcDriver = Lbl(pnlODBC, "ODBC driver:", 10, 6, 120);
            cboODBCDriver = Cbo(pnlODBC, 140, 2, 300);
            pnlDatabaseSource.Controls.Add(pnlODBC);
            lblServerName = Lbl(pnlDatabaseSource, "Server name:", 10, 38, 120);
            txtServerName = Txt(pnlDatabaseSource, 140, 34, 440);
            btnBrowseFile = Btn(pnlDatabaseSource, "Browse...", 590, 33, btnFileNamePath_Click);
            lblSAPHost = Lbl(pnlDatabaseSource, "Host:", 10, 68, 120);
            txtSAPHost = Txt(pnlDatabaseSource, 140, 64, 300);
            grpDatabaseAuthentication = new Panel { Location = new Point(0, 94), Size = new Size(740, 110) };
            rdbWindowsAuthentication = Rdo(grpDatabaseAuthentication, "Windows authentication", 140, 2, 200);
            rdbSqlAuthentication = Rdo(grpDatabaseAuthentication, "SQL authentication", 350, 2, 200);
            Lbl(grpDatabaseAuthentication, "User name:", 10, 34, 120);
            cmbDatabaseUserName = Cbo(grpDatabaseAuthentication, 140, 30, 300);
            cmbDatabaseUserName.DropDownStyle = ComboBoxStyle.DropDown;
            btnDbProfiles = Btn(grpDatabaseAuthentication, "Profiles...", 450, 29, btnProfmanager_Click);
            Lbl(grpDatabaseAuthentication, "Password:", 10, 66, 120);
            txtDatabasePassword = Txt(grpDatabaseAuthentication, 140, 62, 300);
            txtDatabasePassword.PasswordChar = '*';
            pnlDatabaseSource.Controls.Add(grpDatabaseAuthentication);
            grpDatabase = new GroupBox { Text = "Connect to a database", Location = new Point(10, 206), Size = new Size(720, 60) };
            lblDatabaseName = Lbl(grpDatabase, "Select or enter a database name", 10, 26, 200);
            cmbDatabaseName = Cbo(grpDatabase, 220, 22, 300);
            cmbDatabaseName.DropDownStyle = ComboBoxStyle.DropDown;
            pnlDatabaseSource.Controls.Add(grpDatabase);
            chkIsSourceList = Chk(pnlDatabaseSource, "PST: by export type:", 10, 278, 130);
            txtExportType = Txt(pnlDatabaseSource, 140, 276, 200);
            pnlSharePointSource = new Panel();
            Lbl(pnlSharePointSource, "Site URL:", 10, 8, 120);
            txtSourceSiteUrl = Txt(pnlSharePointSource, 140, 4, 440);
            Lbl(pnlSharePointSource, "Authentication:", 10, 40, 120);
            cmbSourceAuthentication = Cbo(pnlSharePointSource, 140, 36, 300, AuthTypes());
            Lbl(pnlSharePointSource, "User name:", 10, 72, 120);
            cmbSourceUserName = Cbo(pnlSharePointSource, 140, 68, 300);
            cmbSourceUserName.DropDownStyle = ComboBoxStyle.DropDown;
            btnSourceProfiles = Btn(pnlSharePointSource, "Profiles...", 450, 67, btnSourceBrowse_Click);
            Lbl(pnlSharePointSource, "Password:", 10, 104, 120);
            txtSourcePassword = Txt(pnlSharePointSource, 140, 100, 300);
            txtSourcePassword.PasswordChar = '*';
            btnSrcLists = Btn(pnlSharePointSource, "Lists", 450, 131, (s, e) => LoadSPLists(string.Empty));
            Lbl(pnlSharePointSource, "List:", 10, 136, 120);
            cmbSourceList = Cbo(pnlSharePointSource, 140, 132, 300);
            pnlSourceBody.Controls.Add(pnlDatabaseSource);
            pnlSourceBody.Controls.Add(pnlSharePointSource);

            // Page 1: the destination site.
            Lbl(tabPage2, "Site URL:", 10, 14, 120);
            txtSharePointSiteUrl = Txt(tabPage2, 140, 10, 440);
            Lbl(tabPage2, "Authentication:", 10, 46, 120);
            cmbSharePointAuthentication = Cbo(tabPage2, 140, 42, 300, AuthTypes());
            Lbl(tabPage2, "User name:", 10, 78, 120);
            cmbSharePointUserName = Cbo(tabPage2, 140, 74, 300);
            cmbSharePointUserName.DropDownStyle = ComboBoxStyle.DropDown;
            btnSharePointProfiles = Btn(tabPage2, "Profiles...", 450, 73, btnManageProfile_Click);
            Lbl(tabPage2, "Password:", 10, 110, 120);
            txtSharePointPassword = Txt(tabPage2, 140, 106, 300);
            txtSharePointPassword.PasswordChar = '*';

            // Page 2: the destination list, publishing and export.
            chkDestination = Chk(tabPage3, "Add the items to a SharePoint list", 10, 8, 400);
            grpDestinationList = new GroupBox { Text = "Destination list", Location = new Point(10, 32), Size = new Size(720, 150) };
            tabPage3.Controls.Add(grpDestinationList);
            rdbExistingList = Rdo(grpDestinationList, "Existing list:", 10, 22, 120);
            cmbExistingList = Cbo(grpDestinationList, 140, 20, 300);
            rdbNewList = Rdo(grpDestinationList, "New list:", 10, 52, 120);
            txtNewListName = Txt(grpDestinationList, 140, 50, 300);
            Lbl(grpDestinationList, "Template:", 450, 54, 70);
            cmbListTemplate = Cbo(grpDestinationList, 520, 50, 180, "GenericList", "Announcements", "Contacts", "Tasks");
            Lbl(grpDestinationList, "If the item exists:", 10, 86, 120);
            cmbOverwriteCondition = Cbo(grpDestinationList, 140, 82, 300, "Skip the list item if already exists", "Overwrite the existing list item", "Update the existing list item", "Add as new list item", "");
            chkAutoSync = Chk(grpDestinationList, "Keep the list in step with the source (AutoSync)", 140, 114, 400);
            chkPublish = Chk(tabPage3, "Publish the data as a file to a document library", 10, 190, 400);
            pnlPublish = new Panel { Location = new Point(10, 214), Size = new Size(720, 90), Enabled = false };
            tabPage3.Controls.Add(pnlPublish);
            Lbl(pnlPublish, "Site URL:", 10, 6, 120);
            txtPublishUrl = Txt(pnlPublish, 140, 2, 300);
            Lbl(pnlPublish, "Library:", 450, 6, 70);
            cmbPublishLibrary = Cbo(pnlPublish, 520, 2, 120);
            cmbPublishLibrary.DropDownStyle = ComboBoxStyle.DropDown;
            Btn(pnlPublish, "Libraries", 640, 31, (s, e) => PublishDestinationList());
            Lbl(pnlPublish, "File name:", 10, 36, 120);
            txtPublishFileName = Txt(pnlPublish, 140, 32, 300);
            Lbl(pnlPublish, "Format:", 450, 36, 70);
            cmbPublishFileFormat = Cbo(pnlPublish, 520, 32, 180, ".csv", ".xlsx", ".html");
            Lbl(pnlPublish, "If the file exists:", 10, 66, 120);
            cmbPublishOverwriteCondition = Cbo(pnlPublish, 140, 62, 300, "Skip the file if already exists", "Overwrite the existing file", "Add as new list item", "Add as a new version");
            chkExport = Chk(tabPage3, "Export the data to a file:", 10, 314, 200);
            txtExportPath = Txt(tabPage3, 220, 312, 360);

            // Page 3: the query over the source.
            Lbl(tabPage4, "Data source:", 10, 12, 120);
            txtdbtype = Txt(tabPage4, 140, 8, 300);
            txtdbtype.ReadOnly = true;
            Lbl(tabPage4, "Connection:", 10, 40, 120);
            lbl_Conn_string = Lbl(tabPage4, "", 140, 40, 590);
            lbl_Conn_string.Height = 30;
            rdbManualQuery = Rdo(tabPage4, "Query:", 10, 76, 120);
            txt_query = Txt(tabPage4, 140, 74, 590);
            txt_query.Multiline = true;
            txt_query.Height = 90;
            optstoreproc = Rdo(tabPage4, "Query builder:", 10, 176, 120);
            txt_stp = Txt(tabPage4, 140, 174, 590);
            txt_stp.Multiline = true;
            txt_stp.Height = 90;
            btnQueryBuilder = Btn(tabPage4, "Build...", 140, 272, btnQueryBuilder_Click);
            BtnPreview = Btn(tabPage4, "Preview", 230, 272, BtnPreview_Click);

            // Page 4: the rows of a CSV/XLSX source.
            dataGridView1 = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false };
            tabPage5.Controls.Add(dataGridView1);

            // Page 5: list column <-> source column (+ the key column flag).
            gridColumnMapping = new OneClickDataGrid { Dock = DockStyle.Fill, EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2 };
            tabPage6.Controls.Add(gridColumnMapping);
            chkMapSameNameColumns = new CheckBox { Text = "Map the columns of the same name", Dock = DockStyle.Top };
            tabPage6.Controls.Add(chkMapSameNameColumns);

            // Page 6: name, description and trigger.
            Lbl(tabPage7, "Connection name:", 10, 12, 120);
            txtTaskName = Txt(tabPage7, 140, 8, 300);
            Lbl(tabPage7, "Description:", 10, 40, 120);
            txtDescription = Txt(tabPage7, 140, 36, 300);
            Lbl(tabPage7, "Destination user:", 450, 12, 100);
            txtDestinationUser = Txt(tabPage7, 550, 8, 180);
            txtDestinationUser.ReadOnly = true;
            Lbl(tabPage7, "Source user:", 450, 40, 100);
            txtSourceUser = Txt(tabPage7, 550, 36, 180);
            txtSourceUser.ReadOnly = true;
            Lbl(tabPage7, "Run when done:", 10, 68, 120);
            txtCompleteAction = Txt(tabPage7, 140, 64, 300);
            grpTaskRunType = new GroupBox { Text = "Start", Location = new Point(10, 94), Size = new Size(720, 46) };
            tabPage7.Controls.Add(grpTaskRunType);
            TempRadioButton = Rdo(grpTaskRunType, "Run now", 130, 18, 120);
            ScheduleRadioButton = Rdo(grpTaskRunType, "Schedule", 260, 18, 120);
            pnlScheduleSettings = new Panel { Location = new Point(10, 146), Size = new Size(720, 190) };
            tabPage7.Controls.Add(pnlScheduleSettings);
            Lbl(pnlScheduleSettings, "Schedule:", 0, 6, 120);
            cboScheduleType = Cbo(pnlScheduleSettings, 130, 2, 180, "Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle");
            Lbl(pnlScheduleSettings, "Start time:", 330, 6, 70);
            TimeTextBox = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "HH:mm", ShowUpDown = true, Location = new Point(410, 2), Width = 90 };
            pnlScheduleSettings.Controls.Add(TimeTextBox);
            Panel recurrence = new Panel { Location = new Point(0, 32), Size = new Size(720, 150) };
            pnlScheduleSettings.Controls.Add(recurrence);
            pnlTaskDaily = Grp(recurrence, "Daily");
            Lbl(pnlTaskDaily, "Every", 10, 26, 50);
            numDaysInterval = Num(pnlTaskDaily, 60, 22, 1, 365);
            Lbl(pnlTaskDaily, "days", 130, 26, 50);
            pnlTaskWeekly = Grp(recurrence, "Weekly");
            Lbl(pnlTaskWeekly, "Every", 10, 26, 50);
            numWeeksInterval = Num(pnlTaskWeekly, 60, 22, 1, 52);
            Lbl(pnlTaskWeekly, "weeks on:", 130, 26, 70);
            chkSunday = Chk(pnlTaskWeekly, "Sunday", 10, 56, 95);
            chkMonday = Chk(pnlTaskWeekly, "Monday", 105, 56, 95);
            chkTuesday = Chk(pnlTaskWeekly, "Tuesday", 200, 56, 95);
            chkWednesday = Chk(pnlTaskWeekly, "Wednesday", 295, 56, 95);
            chkThursday = Chk(pnlTaskWeekly, "Thursday", 390, 56, 95);
            chkFriday = Chk(pnlTaskWeekly, "Friday", 485, 56, 95);
            chkSaturday = Chk(pnlTaskWeekly, "Saturday", 580, 56, 95);
            pnlTaskMonthly = Grp(recurrence, "Monthly");
            rdbDayOfMonth = Rdo(pnlTaskMonthly, "Day", 10, 24, 60);
            numDayOfMonth = Num(pnlTaskMonthly, 80, 22, 1, 31);
            rdbDayOfWeek = Rdo(pnlTaskMonthly, "The", 10, 56, 60);
            cmbWeekPart = Cbo(pnlTaskMonthly, 80, 54, 100, "First", "Second", "Third", "Fourth", "Last");
            cmbWeekDay = Cbo(pnlTaskMonthly, 190, 54, 110, "Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday");
            lblOfTheMonth = Lbl(pnlTaskMonthly, "of the months chosen:", 310, 58, 140);
            btnSelMonths = Btn(pnlTaskMonthly, "Months...", 460, 53, btnSelMonths_Click);
            pnlTaskOnce = Grp(recurrence, "Once");
            Lbl(pnlTaskOnce, "Date:", 10, 26, 50);
            DateTextBox = new DateTimePicker { Format = DateTimePickerFormat.Short, Location = new Point(60, 22), Width = 120 };
            pnlTaskOnce.Controls.Add(DateTextBox);
            idleSettings = Grp(recurrence, "When idle");
            Lbl(idleSettings, "After", 10, 26, 50);
            numIdleMinutes = Num(idleSettings, 60, 22, 1, 999);
            Lbl(idleSettings, "minutes idle", 130, 26, 100);

            // Controls of other versions of this wizard that its code still sets or reads, with no
            // place on these pages: the navigation's target switches stay off, and the other
            // schedule page's frequency, job duration and year fields are saved by nothing.
            chkTargetDatabase = new CheckBox();
            chkOnlyETL = new CheckBox();
            chkTargetFile = new CheckBox();
            cboTaskFrequency = new ComboBox();
            chkTaskAdvOptions = new CheckBox();
            txtTaskJobDuration = new TextBox();
            cboTaskJobDuration = new ComboBox();
            txtTaskOnceYear = new TextBox();

            // Defaults of a new connection.
            rdbWindowsAuthentication.Checked = true;
            chkDestination.Checked = true;
            rdbExistingList.Checked = true;
            rdbManualQuery.Checked = true;
            TempRadioButton.Checked = true;
            rdbDayOfMonth.Checked = true;
            cmbWeekPart.Enabled = cmbWeekDay.Enabled = lblOfTheMonth.Enabled = false;
            cmbWeekPart.SelectedIndex = 0;
            cmbWeekDay.SelectedIndex = 0;
            cmbSharePointAuthentication.SelectedIndex = 0;

            // The existing handlers.
            Load += SPDetails_Load;
            cboSourceType.SelectedIndexChanged += cbLocation_SelectedIndexChanged;
            cboODBCDriver.SelectedIndexChanged += cmbDriver_SelectedIndexChanged;
            rdbSqlAuthentication.CheckedChanged += radMyCredentials_CheckedChanged;
            cmbDatabaseUserName.SelectedIndexChanged += drpSqlUserName_SelectedIndexChanged_1;
            cmbSourceAuthentication.SelectedIndexChanged += rdWAuth_CheckedChanged;
            cmbSourceUserName.SelectedIndexChanged += drpOracleUserName_SelectedIndexChanged;
            cmbSharePointAuthentication.SelectedIndexChanged += rdSqlAuth_CheckedChanged;
            cmbSharePointUserName.SelectedIndexChanged += drpUserName_SelectedIndexChanged;
            chkDestination.CheckedChanged += chkssl_CheckedChanged;
            chkPublish.CheckedChanged += chkauth_CheckedChanged;
            chkPublish.CheckedChanged += PublishOption_CheckedChanged;
            rdbExistingList.CheckedChanged += radIntegratedAuthentication_CheckedChanged;
            chkMapSameNameColumns.CheckedChanged += chkautosrcmappings_CheckedChanged;
            ScheduleRadioButton.CheckedChanged += RadioButton2_CheckedChanged;
            cboScheduleType.SelectedIndexChanged += cboType_SelectedIndexChanged;
            numWeeksInterval.KeyPress += nodays_KeyPress;
            numIdleMinutes.KeyPress += idle_txt_KeyPress;
            rdbDayOfWeek.CheckedChanged += RadioOnDay_CheckedChanged;
            chkTaskAdvOptions.CheckedChanged += chkTaskAdvOptions_CheckedChanged;
            txtTaskOnceYear.KeyPress += txtTaskOnceYear_KeyPress;
            txtTaskJobDuration.KeyPress += txtTaskOnceMinutes_KeyPress;
            radIntegratedAuthentication_CheckedChanged(rdbExistingList, EventArgs.Empty);
            radMyCredentials_CheckedChanged(rdbSqlAuthentication, EventArgs.Empty);
            ResumeLayout(false);
        }

        private static string[] AuthTypes()
        {
            return new[] { "Windows Authentication", "Forms Authentication", "Office 365 Cloud based identity", "Federated Authentication" };
        }

        private static Label Lbl(Control parent, string text, int x, int y, int width)
        {
            Label label = new Label { Text = text, Location = new Point(x, y), Size = new Size(width, 18) };
            parent.Controls.Add(label);
            return label;
        }

        private static TextBox Txt(Control parent, int x, int y, int width)
        {
            TextBox box = new TextBox { Location = new Point(x, y), Width = width };
            parent.Controls.Add(box);
            return box;
        }

        private static ComboBox Cbo(Control parent, int x, int y, int width, params string[] items)
        {
            ComboBox box = new ComboBox { Location = new Point(x, y), Width = width, DropDownStyle = ComboBoxStyle.DropDownList };
            box.Items.AddRange(items);
            parent.Controls.Add(box);
            return box;
        }

        private static Button Btn(Control parent, string text, int x, int y, EventHandler click)
        {
            Button button = new Button { Text = text, Location = new Point(x, y), Width = 80 };
            button.Click += click;
            parent.Controls.Add(button);
            return button;
        }

        private static RadioButton Rdo(Control parent, string text, int x, int y, int width)
        {
            RadioButton radio = new RadioButton { Text = text, Location = new Point(x, y), Width = width };
            parent.Controls.Add(radio);
            return radio;
        }

        private static CheckBox Chk(Control parent, string text, int x, int y, int width)
        {
            CheckBox check = new CheckBox { Text = text, Location = new Point(x, y), Width = width };
            parent.Controls.Add(check);
            return check;
        }

        private static NumericUpDown Num(Control parent, int x, int y, int min, int max)
        {
            NumericUpDown number = new NumericUpDown { Location = new Point(x, y), Width = 60, Minimum = min, Maximum = max };
            parent.Controls.Add(number);
            return number;
        }

        private static GroupBox Grp(Control parent, string text)
        {
            GroupBox group = new GroupBox { Text = text, Dock = DockStyle.Fill, Visible = false };
            parent.Controls.Add(group);
            return group;
        }
    }
}
