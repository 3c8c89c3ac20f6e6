using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Windows.Application.Logging;

namespace ExternalConnector
{
    public partial class SPToDataSource : Form
    {
        #region "  List of local/global varaibles "
        private System.ComponentModel.IContainer components = null;

        public string fldTypeAsString { get { return _fldTypeAsString; } set { _fldTypeAsString = value; } }//Get type of sharepoint field to handle choice,multichoice & lookup field only while mapping
        //Variables for authentication settings
        public PublishAuthTypes authSettings { get { return _authSettings; } set { _authSettings = value; } }
        public string CommonDocumentsFolder { get { return _commonDocumentsFolder; } set { _commonDocumentsFolder = value; } }
        public string logFolder { get { return _logFolder; } set { _logFolder = value; } }
        public string logPath { get { return _logPath; } set { _logPath = value; } }//Path where logs are to be stored
        public string historyPath { get { return _historyPath; } set { _historyPath = value; } }//Path wherehistory of the tasks allocated to this group of pc will be stored
        public bool isEditMode { get { return _isEditMode; } set { _isEditMode = value; } }//To identify if the tasks is new or it is being edited.
        public string treeSelectedNode { get { return _treeSelectedNode; } set { _treeSelectedNode = value; } }//Selected Tree node in the main form.(represents taskname)
        public int nodeIndex { get { return _nodeIndex; } set { _nodeIndex = value; } }//Node associated with the search result
        public string QueryStatement { get { return _queryStatement; } set { _queryStatement = value; } }//Query statement created using queryBuilder
        public string ConnectionString { get { return _connectionString; } set { _connectionString = value; } }//Contains the connection string needed for DB connection-User Created
        public GetXmlDetails taskDetails { get { return _taskDetails; } set { _taskDetails = value; } }//For holding the all the details of the task which is being edited.
        public string evalUrl { get { return _evalUrl; } set { _evalUrl = value; } }//trial license url
        public bool isSiteValid { get { return _isSiteValid; } set { _isSiteValid = value; } }// check for site certificate validity while export
        public string DataBaseName { get { return _dataBaseName; } set { _dataBaseName = value; } }
        #endregion
        public SPToDataSource(string taskText, bool EditMode, int treeIndex)
        {
            InitializeComponent();

            nodeIndex = treeIndex;
            cmbSharePointAuthentication.SelectedIndex = 0;
            treeSelectedNode = taskText;
            isEditMode = EditMode;
            pnlWizard.Enabled = true;
            bannerText(tabControlWizard.SelectedIndex);
            //Load App.data folder location, if config exists.
            string DestPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
            if (!Directory.Exists(DestPath))
            {
                Directory.CreateDirectory(DestPath);
            }
            string settingsPath = string.Format(@"{0}\settings.xml", DestPath);
            if (!File.Exists(settingsPath))
            {
                logFolder = string.Format(@"{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
            }
            else
            {
                XDocument xDocument = XDocument.Load(settingsPath);
                var foldermapping = xDocument.Descendants("AppdataFolder");
                foreach (XElement compDetail in foldermapping)
                {
                    try
                    {
                        logFolder = string.Format(@"{0}", compDetail.Element("Location").Value);
                    }
                    catch (Exception ex)
                    {
                        Utilities.LogService().WriteToLog("SPToDataSource", "AppDataFolderRead", ex.Message);
                    }
                }
            }
            if (string.IsNullOrEmpty(logFolder))
            {
                logFolder = ConnectorParent.AppDataPath();
            }
            if (isEditMode)
                historyPath = FrmSelectTaskLocation();
            if (!Directory.Exists(logFolder))
            {
                Directory.CreateDirectory(logFolder);
            }
            Utilities.SetLogFileType(LogFileType.Text);
            Utilities.LogService().ProductLongName = "External Data Connector for SharePoint";
            Utilities.LogService().ProductName = "ExternalDataConnector";
            Utilities.LogService().GatewaySignalName = "External Data Connector Gateway";
            Utilities.LogService().ProductVersion = Product.Version;
            Utilities.LogService().ErrorLogPath = logFolder + @"\ErrorLog";
            Utilities.LogService().WriteToLog("App Start", "", "");

            cmbDatabaseType.SelectedIndex = 0;

            //To get the version , path and current machine's GUID/ID
            string WritePath = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
            Licensing.LicenseManager L = new Licensing.LicenseManager();
            L.SetLicensePath(WritePath);
            L.ProductTitle = Product.FullName;
            L.ProductVersionKey = Product.Version;
            int EvalType = (int)L.Evaluate("EDC", Product.Version, 1);
            Product.EvalType = (Product.EvalTypeEnum)EvalType;
            if (Product.EvalType != Product.EvalTypeEnum.Expired)
            {
                if (isEditMode)
                {
                    //If user is editing a task can add\update|remove data to data source.
                    //So these two controls will be initialised to not be considered as deletion
                    cmbScheduleType.SelectedIndex = 0;
                    dtpStartDate.Value = DateTime.Now;
                    dtpStartTime.Value = DateTime.Now.AddMinutes(5);

                    Utilities.LogService().WriteToLog("NewTaskInitialize", "frmSPDetails()", "Edit task Initialized");
                    //Loads task info selected node
                    taskDetails = GetTaskDetails(treeSelectedNode);
                    //Restricting user to change name of the existing task. So name is disabled.
                    txt_ConnName_Task.Enabled = false;
                    //Cant go beyond last tab
                    if (tabControlWizard.SelectedIndex == (tabControlWizard.TabCount - 1))
                    {
                        btnNext.Enabled = false;
                        btnFinish.Enabled = true;
                        btnBack.Enabled = true;
                    }
                    else if (tabControlWizard.SelectedIndex == 0)
                    {
                        btnFinish.Enabled = false;
                        btnBack.Enabled = false;
                    }
                    else
                    {
                        btnFinish.Enabled = false;
                        btnBack.Enabled = true;
                    }
                }
                else
                {
                    ///To ensure if there is any item selected in the combo box from the previous operation
                    cmbDatabaseType.SelectedIndex = 0;
                    cmbScheduleType.SelectedIndex = 0;
                    pnldaily.Dock = DockStyle.Fill;
                    //to get all the authentication profile names
                    ProfileManager profileMGR = new ProfileManager();
                    string[] profileNames = profileMGR.GetProfiles();
                    cmbSharePointUserName.Items.AddRange(profileNames);
                    cmbDatabaseUserName.Items.AddRange(profileNames);
                    dtpStartDate.Value = DateTime.Now;
                    dtpStartTime.Value = DateTime.Now.AddMinutes(5);
                    UnAuthenticated();
                    bannerText(tabControlWizard.SelectedIndex);
                    cmbSharePointUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;

                    if (tabControlWizard.SelectedIndex == (tabControlWizard.TabCount - 1))
                    {
                        btnNext.Enabled = false;
                        btnFinish.Enabled = true;
                        btnBack.Enabled = true;
                    }
                    else if (tabControlWizard.SelectedIndex == 0)
                    {
                        btnFinish.Enabled = false;
                        btnBack.Enabled = false;
                    }
                    else
                    {
                        btnFinish.Enabled = false;
                        btnBack.Enabled = true;
                    }
                    cmbDatabaseType.SelectedIndex = 0;
                    Utilities.LogService().WriteToLog("NewTaskInitialize", "frmSPDetails()", "Initialized");
                }
            }
            else
            {
                MessageBox.Show("You have reached Day 30 in this 30-day evaluation version. Please purchase and register the product for further use", "External Data Connector license expired", MessageBoxButtons.OK, MessageBoxIcon.Error);
                Close();
            }
        }
        private string allMonths = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER";
        public System.Net.CookieCollection coll = null;
        public List<ColumnMapping> mappingcolumnsDetails = new List<ColumnMapping>();//Binds Sharepoint and external Data source columns 
        /// <summary>
        /// Populate the controls once the tasktype is selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbConfigType_SelectedIndexChanged(object sender, EventArgs e)
        {
            txtDataSource.Text = string.Empty;
            grpDatabaseAuthentication.Visible = false;
            grpDatabase.Visible = false;
            cmbOdbcDriver.Visible = false;
            lblNoDatabase.Visible = false;
            lblDatabaseName.Enabled = true;
            grpDatabaseAuthentication.Enabled = true;
            cmbDatabaseName.Enabled = true;
            lblOdbcDriver.Visible = false;
            cmbOdbcDriver.Items.Clear();
            if (cmbDatabaseType.SelectedIndex == 4)
            {
                btnBrowseFile.Visible = false;
                lblOdbcDriver.Visible = true;
                lblServerName.Text = "Server name:";
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                txtDataSource.Visible = true;
                cmbOdbcDriver.Visible = true;
                String[] allDrivers = GetOdbcDriverNames();
                if (allDrivers != null && allDrivers.Length > 0)
                {
                    foreach (string name in allDrivers)
                    {
                        cmbOdbcDriver.Items.Add(name);
                    }
                    cmbOdbcDriver.SelectedIndex = 0;
                }
            }
            if (cmbDatabaseType.SelectedIndex == 0 || cmbDatabaseType.SelectedIndex == 1)
            {
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                txtDataSource.Visible = true;
            }
            else if (cmbDatabaseType.SelectedIndex == 2 || cmbDatabaseType.SelectedIndex == 3)
            {
                btnBrowseFile.Visible = true;
                lblServerName.Text = @"Export Path:";
                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                txtDataSource.Visible = true;
            }
        }
        /// <summary>
        /// Get the odbc driver
        /// </summary>
        /// <returns></returns>
        private static String[] GetOdbcDriverNames()
        {
            String[] values = null;
            try
            {
                using (Microsoft.Win32.RegistryKey localMachine = Microsoft.Win32.Registry.LocalMachine)
                {
                    using (Microsoft.Win32.RegistryKey odbcDriverNames = localMachine.OpenSubKey(@"SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"))
                    {
                        if (odbcDriverNames != null)
                        {
                            values = odbcDriverNames.GetValueNames();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Utilities.LogService().WriteToLog("SPToDataSource", "GetOdbcDriverNames()", ex.Message);
            }
            return values;
        }
        /// <summary>
        /// To handle the Next button click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BtnNext_Click(object sender, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;
            bool nxt = PreviousTabExit(tabControlWizard.SelectedIndex);
            if (nxt)
                chkAutoSrcMappings.Visible = false;
            if (nxt)
            {
                if (tabControlWizard.SelectedIndex == 1 && cmbDatabaseType.SelectedIndex >= 2 && cmbDatabaseType.SelectedIndex <= 3)
                {
                    tabControlWizard.SelectedIndex = 3; // the step below goes on to 4
                }
                if (tabControlWizard.SelectedIndex == 1 && cmbDatabaseType.SelectedIndex != 2 && cmbDatabaseType.SelectedIndex != 3)
                {
                    loadMappings();
                    chkAutoSrcMappings.Visible = true;
                }
                if (tabControlWizard.SelectedIndex == 1 && (cmbOdbcDriver.Text.ToLower().Contains("*.xlsx") || cmbOdbcDriver.Text.ToLower().Contains("*.xls") || cmbOdbcDriver.Text.ToLower().Contains("*.csv")))
                {
                    tabControlWizard.SelectedIndex = 4;
                    chkAutoSrcMappings.Visible = false;
                }
                else
                {
                    tabControlWizard.SelectedIndex = tabControlWizard.SelectedIndex + 1;
                }
                bannerText(tabControlWizard.SelectedIndex);
            }
            //Not to allow the tab to go beyond exisiting tabs
            if (tabControlWizard.SelectedIndex == (tabControlWizard.TabCount - 1))
            {
                btnNext.Enabled = false;
                btnFinish.Enabled = true;
                btnBack.Enabled = true;
            }
            else if (tabControlWizard.SelectedIndex == 0)
            {
                btnFinish.Enabled = false;
                btnBack.Enabled = false;
            }
            else
            {
                btnFinish.Enabled = false;
                btnBack.Enabled = true;
            }
            Cursor = Cursors.Default;
        }
        /// <summary>
        /// To handle the Back button click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_Back_Click(object sender, EventArgs e)
        {
            chkAutoSrcMappings.Visible = false;
            if (tabControlWizard.SelectedIndex == 4 && cmbDatabaseType.SelectedIndex >= 2 && cmbDatabaseType.SelectedIndex <= 3)
            {
                tabControlWizard.SelectedIndex = 1;
            }
            else if (tabControlWizard.SelectedIndex == 4 && (cmbOdbcDriver.Text.ToLower().Contains("*.xls") || cmbOdbcDriver.Text.ToLower().Contains("*.xlsx") || cmbOdbcDriver.Text.ToLower().Contains("*.xls") || cmbOdbcDriver.Text.ToLower().Contains("*.csv")))
            {
                tabControlWizard.SelectedIndex = 1;
                chkAutoSrcMappings.Visible = false;
            }
            else
            {
                tabControlWizard.SelectedIndex = tabControlWizard.SelectedIndex - 1;
            }
            bannerText(tabControlWizard.SelectedIndex);
            if (tabControlWizard.SelectedIndex == 2)
            {
                chkAutoSrcMappings.Visible = true;
            }
            //Not to allow the tab to exceed the existing tab numbers
            if (tabControlWizard.SelectedIndex == (tabControlWizard.TabCount - 1))
            {
                btnNext.Enabled = false;
                btnFinish.Enabled = true;
                btnBack.Enabled = true;
            }
            else if (tabControlWizard.SelectedIndex == 0)
            {
                btnFinish.Enabled = false;
                btnBack.Enabled = false;
            }
            else
            {
                btnFinish.Enabled = false;
                btnBack.Enabled = true;
                btnNext.Enabled = true;
            }
        }
        /// <summary>
        /// Method to Assign Banner Information
        /// </summary>
        public void bannerText(int tabindex)
        {
            try
            {
                if (tabindex == 0)
                {
                    lblBannerTitle.Text = "Select source SharePoint location";
                    lblBannerDescription.Text = "Specify the URL of a SharePoint site to create/update records in external data source";
                }
                else if (tabindex == 1)
                {
                    lblBannerTitle.Text = "Select the external data source";
                    lblBannerDescription.Text = "Specify the data source in which the records has to be added";
                }
                else if (tabindex == 2)
                {
                    lblBannerTitle.Text = "Column mapping";
                    lblBannerDescription.Text = "Select column from SharePoint list to match with a column in external data source";
                }
                else if (tabindex == 3)
                {
                    lblBannerTitle.Text = "Operations to perform";
                    lblBannerDescription.Text = "Select the options to perform during synchronization";
                }
                else if (tabindex == 4)
                {
                    lblBannerTitle.Text = "Configure Connection startup";
                    lblBannerDescription.Text = "Enter an unique name for the connection and specify trigger settings.";
                }
            }
            catch (Exception ex)
            {
                Utilities.LogService().WriteToLog("BannerText", "AssignBannerText", ex.Message);
            }
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Are you sure you want to close this wizard?", "Connection Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                Close();
            }
        }

        #region Authentication
        /// <summary>
        /// To initial set while Configurig authentication
        /// </summary>
        private void UnAuthenticated()
        {
            grpDatabaseAuthentication.Visible = false;
            grpDatabase.Visible = false;
            lblNoDatabase.Visible = false;
            lblDatabaseName.Enabled = true;
            grpDatabaseAuthentication.Enabled = true;
            cmbDatabaseName.Enabled = true;
            btnBrowseFile.Text = "Save As";
            if (cmbOdbcDriver.Text.ToLower().Contains("*.xlsx") || cmbOdbcDriver.Text.ToLower().Contains("*.xls"))//Excel Without mDAC
            {
                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Export Path:";
                lblServerName.Visible = true;
                txtDataSource.Visible = true;
            }
            else if (cmbOdbcDriver.Text.ToLower().Contains("*.csv"))
            {
                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Export Path:";
                lblServerName.Visible = true;
                txtDataSource.Visible = true;
            }
            else if (cmbOdbcDriver.Text.ToLower().Contains("*.mdb") || cmbOdbcDriver.Text.ToLower().Contains("*.accdb") || cmbOdbcDriver.Text.ToLower().Contains("*.dbf") || cmbOdbcDriver.Text.ToLower().Contains("*.db"))
            {
                btnBrowseFile.Text = "Save As";
                grpDatabaseAuthentication.Visible = true;
                grpDatabaseAuthentication.Enabled = false;
                grpDatabase.Visible = true;
                grpDatabase.Enabled = true;
                lblNoDatabase.Visible = true;
                cmbDatabaseName.Enabled = false;
                lblDatabaseName.Enabled = false;
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Select a Database:";
                lblServerName.Visible = true;
                txtDataSource.Visible = true;
            }
            else if (cmbOdbcDriver.Text.ToLower().Contains("oracle"))//Oracle
            {
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
                cmbDatabaseName.Enabled = false;
                lblNoDatabase.Visible = true;
                lblDatabaseName.Enabled = false;
            }
            else
            {
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
            }
        }
        #endregion
    }
}
