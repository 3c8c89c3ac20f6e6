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
        public int nodeIndex { get; set; }
        public string selectStatement { get; set; }
        public GetXmlDetails taskDetails { get; set; }
        public string displayConnString { get; set; }
        public string connString { get; set; }
        public string FinalQuery { get; set; }
        #region "Global Declaration"
        private System.ComponentModel.IContainer components = null;
        private string newline = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER";
        public CookieCollection coll = null;
        public CookieCollection srcCollection = null;
        public List<string> tables = new List<string>();
        public List<string> selectedcolumns = new List<string>();
        public List<string> columnconditionlist = new List<string>();
        public string where = "";
        public List<JoinMapping> joinPreviewDetails = new List<JoinMapping>();
        private SqlConnection conn = new SqlConnection();
        private OracleConnection ora = new OracleConnection();
        private System.Data.Odbc.OdbcConnection con = new System.Data.Odbc.OdbcConnection();
        #endregion

        public DBtoSPLibrary(string taskText, bool EditMode, int treeIndex)
        {
            try
            {
                InitializeComponent();

                nodeIndex = treeIndex;
                ccv.SelectedIndex = 0;
                treeSelectedNode = taskText;
                isEditMode = EditMode;
                HUnUU.Enabled = true;
                string folderPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera",
                                                         "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(folderPath)) {
                    Directory.CreateDirectory(folderPath);
                }
                string fileName = string.Format("{0}\\settings.xml", folderPath);
                if (!System.IO.File.Exists(fileName))
                {
                    logFolder = string.Format("{0}\\{1}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
                }
                else
                {
                    XDocument doc = XDocument.Load(fileName);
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

                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }

                Gateway.prepareDayWiseLogFile(LogFileType.DAILY);
                Gateway.Instance.ProductLongName = "External Data Connector for SharePoint";
                Gateway.Instance.ProductName = "ExternalDataConnector";
                Gateway.Instance.GatewaySignalName = "External Data Connector Gateway";
                Gateway.Instance.ProductVersion = Product.Version;
                Gateway.Instance.ErrorLogPath = logFolder + "\\ErrorLog";
                Gateway.Instance.WriteToLog("App Start", "", "");

                string configfolderPath = string.Format("{0}\\{1}\\{2}\\{3}",
                                                       Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera",
                                                       "ExternalDataConnector", "2x");
                Licensing.LicenseManager eval = new Licensing.LicenseManager();
                eval.SetLicensePath(configfolderPath);
                eval.ProductTitle = Product.FullName;
                eval.ProductVersionKey = Product.Version;
                int evalReturn = (int)eval.Evaluate("EDC", Product.Version, 1);
                Product.EvalType = (Product.EvalTypeEnum)evalReturn;

                if (Product.EvalType != Product.EvalTypeEnum.Expired)
                {
                    if (isEditMode)
                    {
                        AbDta.Enabled = false;
                        kGm06.Enabled = false;
                        ces.SelectedIndex = 0;
                        flb9MZ.Value = DateTime.Now;
                        T0rKR.Value = DateTime.Now.AddMinutes(5);
                        Gateway.Instance.WriteToLog("NewTaskInitialize", "DbToSPLibrary()", "Edit task Initialized");
                        taskDetails = GetDetailsFromStorage(treeSelectedNode);
                    }
                    else
                    {
                        LdOQr.SelectedIndex = 0;
                        ces.SelectedIndex = 0;

                        ceo.Dock = DockStyle.Fill;
                        ProfileManager profile = new ProfileManager();
                        string[] proflist = profile.GetProfiles();

                        iQYILZ.Items.AddRange(proflist);
                        su3w1.Items.AddRange(proflist);
                        flb9MZ.Value = DateTime.Now;
                        T0rKR.Value = DateTime.Now.AddMinutes(5);


                        clickActions();
                        bannerText(JbBUqZ.SelectedIndex);
                        iQYILZ.Text = System.Environment.UserDomainName + "\\" + System.Environment.UserName;

                        if (JbBUqZ.SelectedIndex == (JbBUqZ.TabCount - 1))
                        {
                            cca.Enabled = false;
                            kGm06.Enabled = true;
                            AbDta.Enabled = true;
                        }
                        else if (JbBUqZ.SelectedIndex == 0)
                        {
                            kGm06.Enabled = false;
                            AbDta.Enabled = false;
                        }
                        else
                        {
                            kGm06.Enabled = false;
                            AbDta.Enabled = true;
                        }

                        LdOQr.SelectedIndex = 0;

                        Gateway.Instance.WriteToLog("NewTaskInitialize", "DbToSPLibrary()", "Initialized");
                    }
                }

                else
                {
                    MessageBox.Show("You have reached Day 30 in this 30-day evaluation version. Please purchase and register the product for further use", "External Data Connector license expired", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Load += (closeSender, closeArgs) => this.Close();
                    return;
                }

            }
            catch (Exception ex)
            {
                Gateway.Instance.WriteToLog("NewTaskInitialize", "DbToSPLibrary()", ex.Message);
                throw;
            }
        }
        private void clickActions()
        {
            HUnUx.Visible = false;
            HUnUX.Visible = false;

            if (cch.Text.ToLower().Contains("*.xls") || cch.Text.ToLower().Contains("*.xlsx"))
            {
                HUnUx.Visible = false;
                HUnUX.Visible = false;
                bV2XuZ.Visible = true;
                ccq.Text = "Browse:";
                ccq.Visible = true;
                ccp.Visible = true;
            }
            else if (cch.Text.ToLower().Contains("*.csv"))
            {
                HUnUx.Visible = false;
                HUnUX.Visible = false;
                bV2XuZ.Visible = true;
                ccq.Text = "Browse:";
                ccq.Visible = true;
                ccp.Visible = true;
            }
            else if (cch.Text.ToLower().Contains("*.mdb") || cch.Text.ToLower().Contains("*.accdb") || cch.Text.ToLower().Contains("*.dbf") || cch.Text.ToLower().Contains("*.db"))
            {
                HUnUx.Visible = false;
                HUnUX.Visible = false;
                bV2XuZ.Visible = true;
                ccq.Text = "Browse:";
                ccq.Visible = true;
                ccp.Visible = true;
            }
            else if (cch.Text.ToLower().Contains("oracle"))
            {
                HUnUx.Visible = true;
                HUnUX.Visible = true;
                bV2XuZ.Visible = false;
                ccq.Text = "Server name:";
                HUnUX.Visible = false;
            }
            else
            {
                HUnUx.Visible = true;
                HUnUX.Visible = true;

                bV2XuZ.Visible = false;
                ccq.Text = "Server name:";
            }
        }
        public void bannerText(int tabindex)
        {
            try
            {
                if (tabindex == 1)
                {
                    ccf.Text = "Select destination SharePoint location";
                    cce.Text = "Specify the URL of a SharePoint site to update the list item metadata";
                }
                else if (tabindex == 0)
                {
                    ccf.Text = "Select the external data source";
                    cce.Text = "Specify the data source details which contains the metadata to update list items";
                }
                else if (tabindex == 2)
                {
                    ccf.Text = "External Data Source summary";
                    cce.Text = "Shows the summary of external data source to be imported";
                }
                else if (tabindex == 3)
                {
                    ccf.Text = "File Contents";
                    cce.Text = "Shows the content of the file which is to be used to update list item metadata";
                }
                else if (tabindex == 4)
                {
                    ccf.Text = "Column mapping";
                    cce.Text = "Select column from SharePoint library to match with a column in external data source";
                }
                else if (tabindex == 5)
                {
                    ccf.Text = "Create new columns (Optional)";
                    cce.Text = "Specify column details if you want to map the data source columns with new columns in SharePoint library";
                }
                else if (tabindex == 6)
                {
                    ccf.Text = "Configure Connection startup";
                    cce.Text = "Enter an unique name for the connection and specify trigger settings.";
                }
            }
            catch (Exception evex)
            {
                Gateway.Instance.WriteToLog("BannerText", "AssignBannerText", evex.Message);
            }
        }
    }
}
