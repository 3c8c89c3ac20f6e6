using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using System.IO;
using System.Xml.Linq;
using ExchangeMailExtractor;
using Microsoft.Exchange.WebServices.Data;
using Pelvera.Windows.Application.Logging;
namespace ExternalConnector
{
    public partial class ExchangeConnector : Form
    {
        #region Global Variables
        /// <summary>
        /// Service Object that has information about credentials
        /// </summary>
        public ExchangeService Service = new ExchangeService();
        /// <summary>
        /// To store list of AD users
        /// </summary>
        public List<ADUserDetails> adusers = new List<ADUserDetails>();
        List<ColumnMappingDetails> nodeTranslationValuesColl = new List<ColumnMappingDetails>();
        /// <summary>
        /// Recurrance Data
        /// </summary>
        public string RecurrData = string.Empty;
        /// <summary>
        /// Calendar Event Type
        /// </summary>
        public int calEventType = 0;
        /// <summary>
        /// To store the cookies for SharePoint Site
        /// </summary>
        public System.Net.CookieCollection coll = null;
        /// <summary>
        /// To store the cookies only for SPO Site
        /// </summary>
        public System.Net.CookieCollection srcCollection = null;
        /// <summary>
        /// To store the month name
        /// </summary>
        String monthName = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER";
        /// <summary>
        /// To store mailboxex or public folder selected
        /// </summary>
        public List<string> selectedFoldersId = new List<string>();
        Dictionary<string, string> mailboxdict = new Dictionary<string, string>();
        /// <summary>
        /// To check if cancel button is clicked
        /// </summary>
        public bool isCancelled = false;
        private bool nodecheck = false;
        private string translationValues = string.Empty;
        private string siteColumns = string.Empty;
        private TreeNode previousCheckedNode = null;
        #region dict declaration
        private string exchangeConnector = "ExternalConnector_ExchangeConnector";
        #endregion
        List<FolderAttributeCollection> folderAttributeCollection = new List<FolderAttributeCollection>();
        private System.ComponentModel.IContainer components = null;
        #endregion

        public ExchangeConnector(string taskText, bool EditMode, int treeIndex, string connType)
        {
            try
            {
                InitializeComponent();
                isEditMode = EditMode;
                cmbExchangeVersion.SelectedIndex = 0;
                exchgConnType = connType;
                nodeIndex = treeIndex;
                treeSelectedNode = taskText;
                bannertext(0);
                cmbAuthenticationType.SelectedIndex = 0;
                cmbSharePointUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                ProfileManager profilemgr = new ProfileManager();
                string[] profiles = profilemgr.GetProfiles();
                cmbSharePointUserName.Items.AddRange(profiles);
                cmbExchangeUserName.Items.AddRange(profiles);
                drpDirUserName.Items.AddRange(profiles);
                drpScheduleType.SelectedIndex = 0;
                string connConfigFile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(connConfigFile))
                {
                    Directory.CreateDirectory(connConfigFile);
                }
                string settingsFile = string.Format("{0}\\settings.xml", connConfigFile);
                if (!File.Exists(settingsFile))
                {
                    logFolder = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");

                }
                else
                {
                    XDocument settingsDoc = XDocument.Load(settingsFile);
                    IEnumerable<XElement> appDataFolders = settingsDoc.Descendants("AppdataFolder");
                    foreach (XElement xElement in appDataFolders)
                    {
                        try
                        {
                            logFolder = xElement.Element("Location").Value;
                        }
                        catch (Exception readEx)
                        {
                            Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "EvalSiteRead", readEx.Message);
                        }
                    }
                }
                if (string.IsNullOrEmpty(logFolder))
                {
                    logFolder = ConnectorParent.AppDataPath();
                }
                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }

                Pelvera.Windows.Application.Logging.Log.ChangeFileType(LogFileType.log);
                Pelvera.Windows.Application.Logging.Log.GetInstance().ProductLongName = "External Data Connector for SharePoint";
                Pelvera.Windows.Application.Logging.Log.GetInstance().ProductName = "ExternalDataConnector";
                Pelvera.Windows.Application.Logging.Log.GetInstance().GatewaySignalName = "External Data Connector Gateway";
                Pelvera.Windows.Application.Logging.Log.GetInstance().ProductVersion = Product.Version;
                Pelvera.Windows.Application.Logging.Log.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("App Start", "", "");
                string appDataPath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
                Licensing.LicenseManager productBase = new Licensing.LicenseManager();
                productBase.SetLicensePath(appDataPath);
                productBase.ProductTitle = Product.FullName;
                productBase.ProductVersionKey = Product.Version;
                int evalResult = (int)productBase.Evaluate("EDC", Product.Version, 1);
                Product.EvalType = (Product.EvalTypeEnum)evalResult;
                treatExchangeServer(exchgConnType);
                if (Product.EvalType != Product.EvalTypeEnum.Expired)
                {
                    if (isEditMode)
                    {
                        cmbListTemplate.SelectedIndex = 0;
                        btnBack.Enabled = false;
                        btnFinish.Enabled = false;
                        drpScheduleType.SelectedIndex = 0;
                        dtpStartDate.Value = DateTime.Now;
                        dtpStartTime.Value = DateTime.Now.AddMinutes(5);
                        Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("NewTaskInitialize", "ExchangeConnector()", "Edit task Initialized");
                        taskDetails = GetXmlDetailsInfo(treeSelectedNode);
                    }
                    else
                    {
                        drpScheduleType.SelectedIndex = 0;
                        pnlDaily.Dock = DockStyle.Fill;
                        dtpStartDate.Value = DateTime.Now;
                        dtpStartTime.Value = DateTime.Now.AddMinutes(5);
                        bannertext(tabControlWizard.SelectedIndex);
                        cmbSharePointUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                        if (tabControlWizard.SelectedIndex == tabControlWizard.TabCount - 1)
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
                        cmbExchangeUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                        drpDirUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                        cmbListTemplate.SelectedIndex = 0;
                        Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("NewTaskInitialize", "ExchangeConnector()", "Initialized");
                    }

                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("You have reached Day 30 in this 30-day evaluation version. Please purchase and register the product for further use", "External Data Connector license expired", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Load += (closeSender, closeArgs) => this.Close();
                }
                if (tabControlWizard.SelectedIndex == tabControlWizard.TabCount - 1)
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
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "ExchangeConnector_load", ex.Message);
            }
        }
        private void treatExchangeServer(string connType)
        {
            pnlPublicFolderTypes.Visible = false;
            pnlMessageFolderTypes.Visible = false;
            tvExchangeStructure.Nodes.Clear();
            if (connType == "publicfolders")
            {
                this.Text = "Public Folders to SharePoint";
                pnlPublicFolderTypes.Visible = true;
                chkAllPublicFolders.Checked = true;
                tvExchangeStructure.Nodes.Add("Public Folders");
                rdbAvailableFolders.Text = "Select specific folders from public folders list";
            }
            else
            {
                this.Text = "Message Folders to SharePoint";
                pnlMessageFolderTypes.Visible = true;
                chkAllItems.Checked = true;
                tvExchangeStructure.Nodes.Add("Message Folders");
                rdbAvailableFolders.Text = "Select specific folders from recipient mailboxes";
            }
        }
        private void bannertext(int tabid)
        {
            try
            {
                if (tabid == 0)
                {
                    lblBannerTitle.Text = "Exchange / Office 365 credentials";
                    lblBannerDescription.Text = "Specify Exchange server and directory server details like server name, version and credentials to fetch user and mailbox details";
                }
                else if (tabid == 1)
                {
                    lblBannerTitle.Text = "Recipient Mailboxes";
                    lblBannerDescription.Text = "Select the recipient mail boxes to fetch mail items";
                }
                else if (tabid == 2)
                {
                    lblBannerTitle.Text = "Folder Search";
                    lblBannerDescription.Text = "Select folder based on folder types, folder properties or from list of available folders";
                }
                else if (tabid == 3)
                {
                    lblBannerTitle.Text = "Item Attributes";
                    lblBannerDescription.Text = "Select the attributes or properties of items which should be fetched from Exchange server";
                }
                else if (tabid == 4)
                {
                    lblBannerTitle.Text = "Item Search (Optional)";
                    lblBannerDescription.Text = "Specify optional criteria to search mail items. You may load a criteria from a saved search query or specify a new criteria";
                }
                else if (tabid == 5)
                {
                    lblBannerTitle.Text = "Mail Item settings";
                    lblBannerDescription.Text = "Specify mail item settings to move data and attachments to the list";
                }
                else if (tabid == 6)
                {
                    lblBannerTitle.Text = "Select destination SharePoint location";
                    lblBannerDescription.Text = "Specify the URL of a SharePoint site to create list items from Exchange server";
                }
                else if (tabid == 7)
                {
                    lblBannerTitle.Text = "Specify the list details to add items";
                    lblBannerDescription.Text = "Select a list to add list items or specify a list name to add items from Exchange server";
                }
                else if (tabid == 8)
                {
                    lblBannerTitle.Text = "Select a folder in the list to add items";
                    lblBannerDescription.Text = "Select a folder in the list to add items. You can select to add items in the root folder or a particular folder in the list";
                }
                else if (tabid == 9)
                {
                    lblBannerTitle.Text = "Specify the list details to add items";
                    lblBannerDescription.Text = "Select lists to add list items from the filtered folders in Exchange server";
                }
                else if (tabid == 10)
                {
                    lblBannerTitle.Text = "Column mapping";
                    lblBannerDescription.Text = "Select column from SharePoint list to match with a column in Exchange server";
                }
                else if (tabid == 11)
                {
                    lblBannerTitle.Text = "Configure Connection startup";
                    lblBannerDescription.Text = "Enter an unique name for the Connection and specify trigger settings.";
                }

            }

            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "bannertext", ex.Message);
            }
        }
        #region Custom Function
        private bool RemoteCertificateValidation(object sender, X509Certificate Certificate, X509Chain chain, SslPolicyErrors sslError)
        {
            return sslError == SslPolicyErrors.None;
        }
        private void GetFolderbyTypes()
        {
            try
            {

                isCancelled = false;
                ServicePointManager.ServerCertificateValidationCallback = RemoteCertificateValidation;
                string exchangeVersion = string.Empty;
                string[] uname;
                string userProfileName = string.Empty;
                string userProfilePass = string.Empty;
                string serverName = string.Empty;
                if (cmbExchangeVersion.InvokeRequired)
                {
                    cmbExchangeVersion.Invoke(new MethodInvoker(delegate
                    {
                        exchangeVersion = cmbExchangeVersion.Text.Trim();
                    }));
                }
                else
                {
                    exchangeVersion = cmbExchangeVersion.Text.Trim();
                }
                if (rdbExchangeServer.Checked)
                {
                    Service = new ExchangeService(GetExchangeVersion(exchangeVersion));
                }
                else { Service = new ExchangeService(); }

                if (cmbExchangeUserName.InvokeRequired)
                {
                    cmbExchangeUserName.Invoke(new MethodInvoker(delegate
                    {
                        userProfileName = cmbExchangeUserName.Text.Trim();
                    }));
                }
                else
                {
                    userProfileName = cmbExchangeUserName.Text.Trim();
                }
                if (txtExchangePassword.InvokeRequired)
                {
                    txtExchangePassword.Invoke(new MethodInvoker(delegate
                    {
                        userProfilePass = txtExchangePassword.Text.Trim();
                    }));
                }
                else
                {
                    userProfilePass = txtExchangePassword.Text.Trim();
                }
                if (txtExchangeServerName.InvokeRequired)
                {
                    txtExchangeServerName.Invoke(new MethodInvoker(delegate
                    {
                        serverName = txtExchangeServerName.Text.Trim();
                    }));
                }
                else
                {
                    serverName = txtExchangeServerName.Text.Trim();

                }
                ExchangeMail exmail = new ExchangeMail();
                if (rdbExchangeServer.Checked)
                {
                    if (userProfileName.Contains('\\'))
                    {
                        uname = userProfileName.Split('\\');
                        Service.Credentials = new WebCredentials(uname[1], userProfilePass, uname[0]);
                        Service.Url = new Uri("HTTPS://" + serverName + "/EWS/Exchange.asmx");
                        exmail.Username = uname[1];
                        exmail.Domainname = uname[0];
                        exmail.password = userProfilePass;
                        exmail.Servername = serverName;
                        exmail.Exchangeversion = exchangeVersion;
                    }
                    else
                    {
                        Service.Credentials = new WebCredentials(userProfileName, userProfilePass);
                        Service.Url = new Uri("HTTPS://" + serverName + "/EWS/Exchange.asmx");
                        exmail.Username = userProfileName;
                        exmail.Domainname = string.Empty;
                        exmail.password = userProfilePass;
                        exmail.Servername = serverName;
                        exmail.Exchangeversion = exchangeVersion;
                    }

                }
                else
                {

                    ServicePointManager.ServerCertificateValidationCallback = RemoteCertificateValidation;
                    Service.Credentials = new WebCredentials(userProfileName, userProfilePass);
                    Service.WebProxy = GetWebProxy();
                    Service.TraceEnabled = true;
                    Service.EnableScpLookup = false;

                    string hostname = "outlook.office365.com";
                    Service.Url = new Uri("https://" + hostname + "/EWS/Exchange.asmx");
                    exmail.Exchangeversion = exchangeVersion;
                    exmail.Username = userProfileName;
                    exmail.Domainname = string.Empty;
                    exmail.password = userProfilePass;
                    exmail.Servername = string.Empty;
                    exmail.Exchangeversion = exchangeVersion;
                }
                exmail.GetInput();

                exmail.Connect(Service);
                if (lblStatus.InvokeRequired)
                {
                    lblStatus.Invoke(new MethodInvoker(delegate
                    {
                        lblStatus.Text = "Loading folders...";
                    }));
                }
                else
                {
                    lblStatus.Text = "Loading folders...";
                }
                if (exchgConnType == "publicfolders")
                {
                    GetPublicFolders(exmail);
                }
                else
                {
                    GetMsgFolders(exmail);
                }
                if (tvExchangeStructure.InvokeRequired)
                {
                    tvExchangeStructure.Invoke(new MethodInvoker(delegate
                    {
                        tvExchangeStructure.Nodes[0].Expand();
                    }));
                }
                else
                {
                    tvExchangeStructure.Nodes[0].Expand();
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "getfolderbytypes()", ex.Message);
            }
        }
        private void GetMsgFolders(ExchangeMail exmail)
        {
            try
            {
                List<WellKnownFolderName> specialFolders = new List<WellKnownFolderName>();
                specialFolders.Add(WellKnownFolderName.MsgFolderRoot);
                if (tvExchangeStructure.InvokeRequired)
                {
                    tvExchangeStructure.Invoke(new MethodInvoker(delegate
                    {
                        tvExchangeStructure.Nodes[0].Nodes.Clear();
                    }));
                }
                else
                {
                    tvExchangeStructure.Nodes[0].Nodes.Clear();
                }
                if (lblStatus.InvokeRequired)
                {
                    lblStatus.Invoke(new MethodInvoker(delegate
                    {
                        lblStatus.Text = "Loading mailbox folders...";
                    }));
                }
                else
                {
                    lblStatus.Text = "Loading mailbox folders...";
                }
                foreach (KeyValuePair<string, string> recipient in mailboxdict)
                {
                    if (isCancelled == false)
                    {
                        string smtpAddress = recipient.Key;
                        string displayName = recipient.Value;
                        bool check = HasAccessToMailBox(Service, smtpAddress);
                        if (check)
                        {
                            Service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, smtpAddress);
                        }
                        else
                        {
                            Service.ImpersonatedUserId = null;
                            continue;
                        }
                        exmail.GetAllFolders(specialFolders, Service);
                        List<folderCollection> folderCOll = exmail.FolderCollection;
                        TreeNode mailboxNode = new TreeNode();
                        TreeNode topNode = new TreeNode();
                        if (tvExchangeStructure.InvokeRequired)
                        {
                            tvExchangeStructure.Invoke(new MethodInvoker(delegate
                            {
                                mailboxNode = tvExchangeStructure.Nodes[0];

                            }));
                        }
                        else
                        {
                            mailboxNode = tvExchangeStructure.Nodes[0];
                        }

                        if (tvExchangeStructure.InvokeRequired)
                        {
                            tvExchangeStructure.Invoke(new MethodInvoker(delegate
                            {
                                topNode = mailboxNode.Nodes.Add(displayName);
                            }));
                        }
                        else
                        {
                            topNode = mailboxNode.Nodes.Add(displayName);
                        }
                        int currentCount = 0;
                        foreach (folderCollection folderName in folderCOll)
                        {
                            try
                            {
                                if (isCancelled == false)
                                {


                                    currentCount++;
                                    string[] folderPath = folderName.FolderPath.Split('\\');
                                    TreeNode folderNode = new TreeNode();
                                    if (topNode.Nodes[folderPath[1]] == null)
                                    {
                                        if (tvExchangeStructure.InvokeRequired)
                                        {
                                            lblStatus.Invoke(new MethodInvoker(delegate
                                            {
                                                lblStatus.Text = "Loading " + recipient.Key + " " + currentCount + " of " + folderCOll.Count;

                                            }));
                                            tvExchangeStructure.Invoke(new MethodInvoker(delegate
                                            {
                                                folderNode = topNode.Nodes.Add(folderPath[1], folderPath[1]);

                                            }));
                                            tvExchangeStructure.Invoke(new MethodInvoker(delegate
                                            {
                                                folderNode.Tag = (folderName.Id + "|" + recipient.Key);
                                            }));

                                        }
                                        else
                                        {
                                            lblStatus.Text = "Loading " + recipient.Key + " " + currentCount + " of " + folderCOll.Count;
                                            folderNode = topNode.Nodes.Add(folderPath[1], folderPath[1]);
                                            folderNode.Tag = (folderName.Id + "|" + recipient.Key);
                                        }
                                    }
                                    else
                                    {
                                        if (lblStatus.InvokeRequired)
                                        {
                                            lblStatus.Invoke(new MethodInvoker(delegate
                                            {
                                                lblStatus.Text = "Loading " + recipient.Key + " " + currentCount + " of " + folderCOll.Count;

                                            }));
                                        }
                                        else
                                        {
                                            lblStatus.Text = "Loading " + recipient.Key + " " + currentCount + " of " + folderCOll.Count;
                                        }
                                        folderNode = topNode.Nodes[folderPath[1]]; // mid folder nodes
                                    }

                                    if (folderPath.Length > 2)
                                    {
                                        AddFolderToTree(folderNode, folderPath, folderName, recipient.Key);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "getmsgfolders_foldercoll", ex.Message);
                            }
                        }
                        if (exmail.strError != string.Empty && exmail.strError != null)
                        {
                            Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "getmsgfolders()", exmail.strError);
                        }
                    }
                }
                if (lblStatus.InvokeRequired)
                {
                    lblStatus.Invoke(new MethodInvoker(delegate
                    {
                        lblStatus.Text = "Loading folders...";
                    }));
                }
                else
                {
                    lblStatus.Text = "Loading folders...";
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.Log.GetInstance().WriteToLog("ExchangeConnector", "getmsgfolders()", ex.Message);
            }
        }
        #endregion
    }
}
