/*
 * Sets up one form of a wizard that defines a task taking data from an external database or file
 * source and using it to update item metadata in a SharePoint library. The constructor first works
 * out a log folder, using settings.xml under common application data if present. It then
 * configures the shared Gateway logger and checks the evaluation license. If the license is not
 * expired, it prepares the wizard for edit or new-task mode; otherwise the form closes as it
 * loads. clickActions shows or hides the source controls based on the ODBC driver text, and
 * bannerText sets the header labels for the current wizard tab.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using System.ServiceModel;
using System.Web;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using System.IO;
using Microsoft.Exchange.WebServices.Data;
using System.Web.Services.Protocols;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Common;
namespace ExternalConnector
{
    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {
        public string fldTypeAsString { get; set; }
        public bool isSiteValid { get; set; }
        public PublishAuthTypes authSettings { get; set; }
        public string CommonDocumentsFolder { get; set; }
        public string logFolder { get; set; }
        public string logPath { get; set; }
        public bool isEditMode { get; set; }
        public string treeSelectedNode { get; set; }
        /// <summary>
        /// Holds the treeIndex passed to the constructor.
        /// </summary>
        public int nodeIndex { get; set; }
        public string selectStatement { get; set; }
        public GetXmlDetails taskDetails { get; set; }
        public string displayConnString { get; set; }
        public string connString { get; set; }
        public string FinalQuery { get; set; }
        #region "Global Declaration"
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Starts with all twelve month names joined by " | ".
        /// </summary>
        private string selectedMonths = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER";
        public CookieCollection coll = null;
        public CookieCollection srcCollection = null;
        public List<string> tables = new List<string>();
        public List<string> selectedcolumns = new List<string>();
        public List<string> columnconditionlist = new List<string>();
        public string where = "";
        public List<JoinMapping> joinPreviewDetails = new List<JoinMapping>();
        /// <summary>
        /// These connection objects are created with no connection string, so they are not usable
        /// until one is assigned.
        /// </summary>
        private SqlConnection conn = new SqlConnection();
        private OracleConnection ora = new OracleConnection();
        private System.Data.Odbc.OdbcConnection con = new System.Data.Odbc.OdbcConnection();
        #endregion

        /// <summary>
        /// taskText is stored as treeSelectedNode and, in edit mode, used to load the stored task.
        /// Any exception is logged and then rethrown to the caller.
        /// </summary>
        public DBtoSPLibrary(string taskText, bool EditMode, int treeIndex)
        {
            try
            {
                InitializeComponent();

                nodeIndex = treeIndex;
                // Selects the first authentication option before the rest of setup runs.
                comboBoxAuthentication.SelectedIndex = 0;
                treeSelectedNode = taskText;
                isEditMode = EditMode;
                panelSource.Enabled = true;
                // Builds CommonApplicationData\Pelvera\ExternalDataConnector\2x\Config and creates
                // it if needed, so the settings.xml lookup below has a folder to look in.
                string folderPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera",
                                                         "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(folderPath)) {
                    Directory.CreateDirectory(folderPath);
                }
                string fileName = string.Format("{0}\\settings.xml", folderPath);
                // With no settings.xml, logs go to CommonDocuments\ExternalDataConnector2x.
                if (!System.IO.File.Exists(fileName))
                {
                    logFolder = string.Format("{0}\\{1}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
                }
                else
                {
                    XDocument doc = XDocument.Load(fileName);
                    // Every AppdataFolder element is read in turn, so with several the last
                    // readable Location wins. If an element has no Location child, Element returns
                    // null and reading Value throws; that error is logged and logFolder keeps its
                    // earlier value.
                    IEnumerable<XElement> settings = doc.Descendants("AppdataFolder");
                    foreach (var setting in settings)
                    {
                        try
                        {
                            logFolder = setting.Element("Location").Value;
                        }
                        catch (Exception evex)
                        {
                            Gateway.Instance.WriteToLog("DbToSPLibrary", "EvalSiteRead", evex.Message);
                        }
                    }
                }

                // This fallback covers a settings file that has no usable Location, or an empty
                // one.
                if (string.IsNullOrEmpty(logFolder))
                {
                    logFolder = ConnectorParent.AppDataPath();
                }
                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }

                // The Gateway is set up only after logFolder is final, because ErrorLogPath is
                // built from it, for example C:\Logs becomes C:\Logs\ErrorLog.
                Gateway.prepareDayWiseLogFile(LogFileType.DAILY);
                Gateway.Instance.ProductLongName = "External Data Connector for SharePoint";
                Gateway.Instance.ProductName = "ExternalDataConnector";
                Gateway.Instance.GatewaySignalName = "External Data Connector Gateway";
                Gateway.Instance.ProductVersion = Product.Version;
                Gateway.Instance.ErrorLogPath = logFolder + "\\ErrorLog";
                Gateway.Instance.WriteToLog("App Start", "", "");

                // The license files sit in the 2x folder, one level above the Config folder used
                // for settings.xml.
                string configfolderPath = string.Format("{0}\\{1}\\{2}\\{3}",
                                                       Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera",
                                                       "ExternalDataConnector", "2x");
                Licensing.LicenseManager eval = new Licensing.LicenseManager();
                eval.SetLicensePath(configfolderPath);
                eval.ProductTitle = Product.FullName;
                eval.ProductVersionKey = Product.Version;
                // The integer result of Evaluate is cast straight to Product.EvalTypeEnum, so the
                // two sets of values must line up.
                int evalReturn = (int)eval.Evaluate("EDC", Product.Version, 1);
                Product.EvalType = (Product.EvalTypeEnum)evalReturn;

                // Only the Expired state blocks the wizard; every other evaluation state carries
                // on.
                if (Product.EvalType != Product.EvalTypeEnum.Expired)
                {
                    // In edit mode Back and Finish are disabled, the schedule defaults to its
                    // first type, and the start time is set five minutes ahead. The stored task
                    // details are then loaded by node text.
                    if (isEditMode)
                    {
                        buttonBack.Enabled = false;
                        buttonFinish.Enabled = false;
                        comboBoxScheduleType.SelectedIndex = 0;
                        dateTimePickerOnce.Value = DateTime.Now;
                        dateTimePickerStartTime.Value = DateTime.Now.AddMinutes(5);
                        Gateway.Instance.WriteToLog("NewTaskInitialize", "DbToSPLibrary()", "Edit task Initialized");
                        taskDetails = GetDetailsFromStorage(treeSelectedNode);
                    }
                    else
                    {
                        comboBoxDatabaseType.SelectedIndex = 0;
                        comboBoxScheduleType.SelectedIndex = 0;

                        groupBoxDaily.Dock = DockStyle.Fill;
                        // The same saved profile names fill both the SharePoint and the database
                        // user name lists.
                        ProfileManager profile = new ProfileManager();
                        string[] proflist = profile.GetProfiles();

                        cmbSharePointUserName.Items.AddRange(proflist);
                        cmbDatabaseUserName.Items.AddRange(proflist);
                        dateTimePickerOnce.Value = DateTime.Now;
                        dateTimePickerStartTime.Value = DateTime.Now.AddMinutes(5);


                        // clickActions runs before the banner is set, so the source controls match
                        // the current driver text when the first tab appears.
                        clickActions();
                        bannerText(tabControlWizard.SelectedIndex);
                        cmbSharePointUserName.Text = System.Environment.UserDomainName + "\\" + System.Environment.UserName;

                        // Button state depends on the starting tab. The last tab enables Finish
                        // and Back and disables Next, the first tab disables Finish and Back, and
                        // a middle tab allows Back only. Next is changed only on the last tab.
                        if (tabControlWizard.SelectedIndex == (tabControlWizard.TabCount - 1))
                        {
                            buttonNext.Enabled = false;
                            buttonFinish.Enabled = true;
                            buttonBack.Enabled = true;
                        }
                        else if (tabControlWizard.SelectedIndex == 0)
                        {
                            buttonFinish.Enabled = false;
                            buttonBack.Enabled = false;
                        }
                        else
                        {
                            buttonFinish.Enabled = false;
                            buttonBack.Enabled = true;
                        }

                        // The database type is reset to its first entry after the rest of new-task
                        // setup has run.
                        comboBoxDatabaseType.SelectedIndex = 0;

                        Gateway.Instance.WriteToLog("NewTaskInitialize", "DbToSPLibrary()", "Initialized");
                    }
                }

                else
                {
                    MessageBox.Show("You have reached Day 30 in this 30-day evaluation version. Please purchase and register the product for further use", "External Data Connector license expired", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    // Closing is deferred to the Load event, so the form shuts as soon as it
                    // starts loading instead of from inside the constructor. The return skips all
                    // remaining setup.
                    this.Load += (closeSender, closeArgs) => this.Close();
                    return;
                }

            }
            catch (Exception ex)
            {
                // A bare throw rethrows the exception with its original stack trace after it is
                // logged.
                Gateway.Instance.WriteToLog("NewTaskInitialize", "DbToSPLibrary()", ex.Message);
                throw;
            }
        }
        private void clickActions()
        {
            // Both groups are hidden first, and each branch then turns back on only what it needs.
            groupBoxServer.Visible = false;
            groupBoxDatabase.Visible = false;

            if (comboBoxOdbcDriver.Text.ToLower().Contains("*.xls") || comboBoxOdbcDriver.Text.ToLower().Contains("*.xlsx"))
            {
                groupBoxServer.Visible = false;
                groupBoxDatabase.Visible = false;
                buttonBrowseFile.Visible = true;
                labelServer.Text = "Browse:";
                labelServer.Visible = true;
                comboBoxServer.Visible = true;
            }
            else if (comboBoxOdbcDriver.Text.ToLower().Contains("*.csv"))
            {
                groupBoxServer.Visible = false;
                groupBoxDatabase.Visible = false;
                buttonBrowseFile.Visible = true;
                labelServer.Text = "Browse:";
                labelServer.Visible = true;
                comboBoxServer.Visible = true;
            }
            else if (comboBoxOdbcDriver.Text.ToLower().Contains("*.mdb") || comboBoxOdbcDriver.Text.ToLower().Contains("*.accdb") || comboBoxOdbcDriver.Text.ToLower().Contains("*.dbf") || comboBoxOdbcDriver.Text.ToLower().Contains("*.db"))
            {
                groupBoxServer.Visible = false;
                groupBoxDatabase.Visible = false;
                buttonBrowseFile.Visible = true;
                labelServer.Text = "Browse:";
                labelServer.Visible = true;
                comboBoxServer.Visible = true;
            }
            else if (comboBoxOdbcDriver.Text.ToLower().Contains("oracle"))
            {
                groupBoxServer.Visible = true;
                groupBoxDatabase.Visible = true;
                buttonBrowseFile.Visible = false;
                labelServer.Text = "Server name:";
                // The database group is shown and then hidden again, so for Oracle it ends up
                // hidden.
                groupBoxDatabase.Visible = false;
            }
            else
            {
                // Server-based drivers other than Oracle need both the server and database groups,
                // and have no file to browse.
                groupBoxServer.Visible = true;
                groupBoxDatabase.Visible = true;

                buttonBrowseFile.Visible = false;
                labelServer.Text = "Server name:";
            }
        }
        /// <summary>
        /// Maps each tab index to header text: 0 source, 1 SharePoint destination, 2 source
        /// summary, 3 file contents, 4 column mapping, 5 optional new columns, 6 connection
        /// startup. Any other index leaves the labels as they were.
        /// </summary>
        public void bannerText(int tabindex)
        {
            try
            {
                if (tabindex == 1)
                {
                    labelHeaderTitle.Text = "Select destination SharePoint location";
                    labelHeaderDescription.Text = "Specify the URL of a SharePoint site to update the list item metadata";
                }
                else if (tabindex == 0)
                {
                    labelHeaderTitle.Text = "Select the external data source";
                    labelHeaderDescription.Text = "Specify the data source details which contains the metadata to update list items";
                }
                else if (tabindex == 2)
                {
                    labelHeaderTitle.Text = "External Data Source summary";
                    labelHeaderDescription.Text = "Shows the summary of external data source to be imported";
                }
                else if (tabindex == 3)
                {
                    labelHeaderTitle.Text = "File Contents";
                    labelHeaderDescription.Text = "Shows the content of the file which is to be used to update list item metadata";
                }
                else if (tabindex == 4)
                {
                    labelHeaderTitle.Text = "Column mapping";
                    labelHeaderDescription.Text = "Select column from SharePoint library to match with a column in external data source";
                }
                else if (tabindex == 5)
                {
                    labelHeaderTitle.Text = "Create new columns (Optional)";
                    labelHeaderDescription.Text = "Specify column details if you want to map the data source columns with new columns in SharePoint library";
                }
                else if (tabindex == 6)
                {
                    labelHeaderTitle.Text = "Configure Connection startup";
                    labelHeaderDescription.Text = "Enter an unique name for the connection and specify trigger settings.";
                }
            }
            catch (Exception evex)
            {
                // Errors here are only logged, not rethrown, so a failure to set the header never
                // stops tab navigation.
                Gateway.Instance.WriteToLog("BannerText", "AssignBannerText", evex.Message);
            }
        }
    }
}
