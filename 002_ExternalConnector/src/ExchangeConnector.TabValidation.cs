using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.Windows.Forms;
using System.Data;
using System.DirectoryServices;
using System.Net;
using System.Net.Security;
using System.Security;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Web;
using Microsoft.SharePoint.Client;
using System.Management;
using System.Security.Principal;
using System.ServiceModel.Security;
using System.ServiceModel;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using AdvancedDataGridView;
using Pelvera.Windows.Management;
using ExchangeMailExtractor;
using Microsoft.Exchange.WebServices;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.Win32;
namespace ExternalConnector
{
    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        private bool fldsValidation(int tabindex)
        {
            bool isBufferOut = true;
            progressBarFolders.Visible = false;

            try
            {
                ExchangeMailExtractor.ExchangeMail exchangeMail = new ExchangeMailExtractor.ExchangeMail();
                if (tabindex == 0)
                {
                    if (ExchangeServername.Text.Trim() == string.Empty && rdbExchangeServer.Checked)
                    {
                        isBufferOut = false; this.errorProvider1.SetError(ExchangeServername, "Exchange Server name cannot be empty");
                    }
                    else if (cmbExchangeVersion.Text.Trim() == string.Empty)
                    {
                        isBufferOut = false; this.errorProvider1.SetError(cmbExchangeVersion, "Select Exchange server version");
                        MessageBox.Show("Select Exchange server version", "Exchange login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    else if (txtExUser.Text.Trim() == string.Empty)
                    {
                        isBufferOut = false; this.errorProvider1.SetError(txtExUser, "User name cannot be empty");
                    }
                    else if (txtExPwd.Text.Trim() == string.Empty)
                    {
                        isBufferOut = false; this.errorProvider1.SetError(txtExPwd, "Password field cannot be empty");
                    }
                    else
                    {
                        try
                        {
                            this.errorProvider1.Clear();
                            cmbProfile.Items.Clear();
                            string fpath = string.Format("{0}\\{1}", logFolder, "FilterTemplates");
                            if (Directory.Exists(fpath))
                            {
                                string[] dirs = Directory.GetDirectories(fpath);
                                foreach (string folder in dirs)
                                {
                                    string profilename = Path.GetFileName(folder);
                                    cmbProfile.Items.Add(profilename);
                                }
                            }
                        }
                        catch (Exception exp)
                        {
                            Utility.CLog.GetInstance().WriteToLog("ExchangeConnector", "foldvalidation_tabindex=1", exp.Message);
                        }
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(RemoteCertificateValidationCallback);
                        if (rdbExchangeServer.Checked)
                        {
                            Service = new ExchangeService(GetExhangeServerVersion(cmbExchangeVersion.Text.Trim()));
                        }
                        else
                        { Service = new ExchangeService(); }


                        try
                        {
                            string errorMessage = string.Empty;
                            if (rdbExchangeServer.Checked)
                            {
                                if (txtExUser.Text.Trim().Contains("\\"))
                                {
                                    exchangeMail = new ExchangeMailExtractor.ExchangeMail();
                                    string[] userArry = txtExUser.Text.Trim().Split('\\');

                                    //For default credentials
                                    if (txtExPwd.Text.Trim().ToLower() == "storedcredentials")
                                        Service.UseDefaultCredentials = true;
                                    else
                                    {
                                        Service.Credentials = new WebCredentials(userArry[1], txtExPwd.Text.Trim(), userArry[0]);
                                        exchangeMail.Username = userArry[1];
                                        exchangeMail.Domainname = userArry[0];
                                        exchangeMail.password = txtExPwd.Text.Trim();
                                    }
                                    Service.Url = new System.Uri(string.Format("HTTPS://{0}/EWS/Exchange.asmx", ExchangeServername.Text.Trim()));
                                    exchangeMail.Servername = ExchangeServername.Text.Trim();
                                    exchangeMail.Exchangeversion = cmbExchangeVersion.Text.Trim();
                                    exchangeMail.GetInput();
                                    exchangeMail.Connect(Service);
                                    errorMessage = exchangeMail.strError;
                                }
                                else
                                {
                                    exchangeMail = new ExchangeMailExtractor.ExchangeMail();
                                    //For default credentials
                                    if (txtExPwd.Text.Trim().ToLower() == "storedcredentials")
                                        Service.UseDefaultCredentials = true;
                                    else
                                    {
                                        Service.Credentials = new WebCredentials(txtExUser.Text.Trim(), txtExPwd.Text.Trim(), @"");
                                        exchangeMail.Username = txtExUser.Text.Trim();
                                        exchangeMail.Domainname = @"";
                                        exchangeMail.password = txtExPwd.Text.Trim();
                                    }
                                    Service.Url = new System.Uri(string.Format("HTTPS://{0}/EWS/Exchange.asmx", ExchangeServername.Text.Trim()));
                                    exchangeMail.Servername = ExchangeServername.Text.Trim();
                                    exchangeMail.Exchangeversion = cmbExchangeVersion.Text.Trim();
                                    exchangeMail.GetInput();
                                    exchangeMail.Connect(Service);
                                    errorMessage = exchangeMail.strError;
                                }
                            }
                            else
                            {
                                ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(RemoteCertificateValidationCallback);
                                //For default credentials
                                if (txtExPwd.Text.Trim().ToLower() == "storedcredentials")
                                    Service.UseDefaultCredentials = true;
                                else
                                    Service.Credentials = new WebCredentials(txtExUser.Text.Trim(), txtExPwd.Text.Trim(), @"");
                                Service.WebProxy = GetProxy();
                                Service.TraceEnabled = true;
                                Service.EnableScpLookup = false;
                                try
                                { Service.Url = new Uri("https://outlook.office365.com/EWS/Exchange.asmx"); }
                                catch (Exception exp) { isBufferOut = false; errorMessage = exp.Message; }
                            }
                            if (errorMessage != string.Empty)
                            {
                                isBufferOut = false;
                                MessageBox.Show(errorMessage, "Exchange login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                            if (isBufferOut == true)
                            {
                                ProfileManager pm = new ProfileManager();

                                if (!pm.IsProfileExists(txtExUser.Text.Trim()))
                                    pm.AddProfile(txtExUser.Text.Trim(), txtExPwd.Text.Trim());
                            }
                            if (rdbExchangeServer.Checked == false && isBufferOut == true)
                            {
                                adusers = new List<ADUserDetails>();

                                SecureString passWord = new SecureString();
                                char[] password = txtExPwd.Text.Trim().ToCharArray();
                                foreach (char c in password)
                                { passWord.AppendChar(c); }
                                ADUserDetails aduserdetails = new ADUserDetails();
                                adusers = aduserdetails.EnumerateOnlineRecipients(passWord, txtExUser.Text.Trim());
                            }
                        }
                        catch (Exception exp)
                        {
                            MessageBox.Show(exp.Message, "Exchange login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                    if (isBufferOut == true && rdbExchangeServer.Checked)
                    {
                        if (ChildDomainController.Text.Trim() == string.Empty)
                        {
                            isBufferOut = false; this.errorProvider1.SetError(ChildDomainController, "Domain Controller name cannot be empty");
                        }
                        else if (txtDomainUser.Text.Trim() == string.Empty)
                        {
                            isBufferOut = false; this.errorProvider1.SetError(txtDomainUser, "User name cannot be empty");
                        }
                        else if (txtDomainPwd.Text.Trim() == string.Empty)
                        {
                            isBufferOut = false; this.errorProvider1.SetError(txtDomainPwd, "Password field cannot be empty");
                        }
                        else
                        {
                            this.errorProvider1.Clear();
                            //get AD users
                            if (rdbExchangeServer.Checked)
                            {
                                adusers = new List<ADUserDetails>();
                                isBufferOut = LoadOnlineAdUsersNew();
                                if (adusers.Count > 0)
                                {
                                    ProfileManager pm = new ProfileManager();

                                    if (!pm.IsProfileExists(txtDomainUser.Text.Trim()))
                                        pm.AddProfile(txtDomainUser.Text.Trim(), txtDomainPwd.Text.Trim());
                                }
                            }

                            if (rdbExchangeServer.Checked == false)
                            {
                                adusers = new List<ADUserDetails>();

                                SecureString passWord = new SecureString();
                                char[] password = txtExPwd.Text.Trim().ToCharArray();
                                foreach (char c in password)
                                { passWord.AppendChar(c); }
                                ADUserDetails aduserdetails = new ADUserDetails();

                                adusers = aduserdetails.EnumerateOnlineRecipients(passWord, txtExUser.Text.Trim());

                            }
                            IEnumerable<ADUserDetails> userQuery = adusers.Cast<ADUserDetails>();
                            IEnumerable<ADUserDetails> p1 = userQuery.Where(adUser => adUser.HomeServer.ToLower().Contains(string.Format("cn={0}", ExchangeServername.Text.Trim()).ToLower()));
                            adusers = p1.ToList();
                        }
                    }
                    try
                    {
                        if (exchgConnType == "publicfolders" && isEditMode) { LoadEditTaskSettings(); }
                        if (!bwLoadData.IsBusy && isBufferOut != false && exchgConnType=="publicfolders")
                            bwLoadData.RunWorkerAsync();
                    }
                    catch (Exception exp)
                    {
                        Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "fldsvalidation_loadpublicfolders", exp.Message);
                    }
                }
                if (tabindex == 1)
                {
                    bool iscontinue = true;
                    try
                    {
                        if (dgRecipients.Items.Count == 0 && rdoExRecipSelected.Checked)
                        {
                            iscontinue = false;
                            MessageBox.Show("Select atleast one recipient mailbox to continue", "Recipients", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            isBufferOut = false;
                        }
                        if (iscontinue)
                        {
                            if (isEditMode) { LoadEditTaskSettings(); }
                        }
                    }
                    catch (Exception exp)
                    {
                        isBufferOut = false;
                        MessageBox.Show(exp.Message, "Exchange login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    if (iscontinue)
                    {
                        if (!bwLoadData.IsBusy && isBufferOut != false)
                        {
                            DestinationFolders.Clear();
                            foreach (ListViewItem item in dgRecipients.Items)
                            {
                                if (!DestinationFolders.ContainsKey(item.SubItems[1].Text))
                                {
                                    DestinationFolders.Add(item.SubItems[1].Text, item.SubItems[0].Text);
                                }
                            }
                            if (mailboxfoldersQtreeview.Nodes[0].Nodes.Count == 0 || MultipleUsers)
                                bwLoadData.RunWorkerAsync();
                        }
                    }
                }
                if (tabindex == 2)
                {

                    isBufferOut = ValidateMailboxFolders();

                    try
                    {
                        ResetListMappings();
                        grdMultiListMapping.Rows.Clear();
                        grdMultiListMapping.Nodes.Clear();
                        grdMultiListMapping.Refresh();
                        grdMultiListMapping.Update();
                    }
                    catch (Exception exp)
                    {
                        Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "grdMultiListMapping_RowsClear", exp.Message);
                    }
                }
                if (tabindex == 3)
                {
                    try
                    {
                        progressBarFolders.Visible = true;

                        folderDetails = new List<FolderAttributeCollection>();
                        try
                        {

                            foreach (TreeNode parentNode in tvwFolderAttributes.Nodes)
                            {
                                IEnumerable<TreeNode> checkedNodes = parentNode.Nodes.Cast<TreeNode>().Where(checkedNode => checkedNode.Checked);

                                if (checkedNodes.ToList().Count > 0)
                                {
                                    foreach (TreeNode childNode in checkedNodes.ToList())
                                    {
                                        try
                                        {
                                            IEnumerable<FolderAttributeCollection> folderExist = folderDetails.Cast<FolderAttributeCollection>().Where(folderholder => folderholder.folderName.Equals(childNode.Parent.Text.Trim()) && folderholder.folderAttribute.Equals(childNode.Text.Trim()));
                                            if (folderExist.ToList().Count == 0)
                                            {
                                                folderDetails.Add(new FolderAttributeCollection { folderName = childNode.Parent.Text.Trim(), folderAttribute = childNode.Text.Trim() });
                                            }

                                        }
                                        catch (Exception exp)
                                        {
                                            Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "tabindex3_2nd", exp.Message);
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception exp)
                        {
                            Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "tabindex3_1st", exp.Message);
                        }
                    }
                    catch (Exception exp)
                    {
                        Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "tabindex3", exp.Message);
                    }
                }
                if (tabindex == 5)
                {
                    pnlDestinationOptions.Visible = false;
                    if (drpDestination.SelectedIndex == 0 || drpDestination.SelectedIndex == 1)
                    { pnlDestinationOptions.Visible = true; }

                }
                if (tabindex == 6)
                {
                    if ((Txt_thSiteUrl.Text != ""))
                    {
                        if ((drpDestination.SelectedIndex == 0 || drpDestination.SelectedIndex == 1) && chkMultipleLists.Checked)
                            multipleList = true;
                        else multipleList = false;
                        try
                        {
                            ClientContext ctx = new ClientContext(Txt_thSiteUrl.Text);
                            Cmb_LName.Items.Clear();
                            if (cmb_thAuthScheme.SelectedIndex == 0) // For windows authentication
                            {
                                try
                                {
                                    if (Txt_thUsername.Text == "")
                                    {
                                        this.errorProvider1.SetError(Txt_thUsername, "Enter a valid user name");
                                        isBufferOut = false;
                                    }
                                    else
                                    {
                                        this.errorProvider1.Clear();
                                        if (txtSharePointPassword.Text == "StoredCredentials")
                                            ctx.Credentials = CredentialCache.DefaultCredentials;
                                        else
                                        {
                                            if (Txt_thUsername.Text.Trim().Contains(@"\"))
                                            {
                                                string[] credentialArr = Txt_thUsername.Text.Trim().Split('\\');
                                                ctx.Credentials = new NetworkCredential(credentialArr[1], txtSharePointPassword.Text, credentialArr[0]);
                                            }
                                            else
                                            {
                                                ctx.Credentials = new NetworkCredential(Txt_thUsername.Text.Trim(), txtSharePointPassword.Text.Trim());
                                            }

                                            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(spsRemoteCertificateValidationCallback);
                                            try
                                            {
                                                ctx.ExecutingWebRequest += (objsender, obje) =>
                                                {
                                                    obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                                };
                                            }
                                            catch (Exception exp)
                                            {
                                                Utility.CLog.GetInstance().WriteToLog("ExchangeConnector", "fldsValidation()", exp.Message);
                                            }
                                            ProfileManager pm = new ProfileManager();
                                            string[] collec = pm.GetProfiles();
                                            if (!pm.IsProfileExists(Txt_thUsername.Text.Trim()))
                                            {
                                                try
                                                {
                                                    pm.AddProfile(Txt_thUsername.Text.Trim(), txtSharePointPassword.Text.Trim());
                                                    Utility.CLog.GetInstance().WriteToLog("ProfileManager", "AddProfile", Txt_thUsername.Text.Trim() + " added in credential manager");
                                                }
                                                catch (Exception exp)
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("ProfileManager", "AddProfile", exp.Message);
                                                }
                                            }

                                        }
                                        Web webSPClient = ctx.Web;
                                        ListCollection spLists = webSPClient.Lists;
                                        ctx.Load(spLists);
                                        ctx.ExecuteQuery();
                                        foreach (Microsoft.SharePoint.Client.List list in spLists)
                                        {
                                            try
                                            {
                                                if (rdbListsAndLibraries.Checked)  // Lists and libraries
                                                {
                                                    if (((list.BaseTemplate == 100) | (list.BaseTemplate == 101) | (list.BaseTemplate == 104) | (list.BaseTemplate == 105) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                                else if (rdbLists.Checked)  // Lists
                                                {
                                                    if (((list.BaseTemplate == 100) | (list.BaseTemplate == 105) | (list.BaseTemplate == 104) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                                else if (rdbLibraries.Checked) // Document libraries
                                                {
                                                    if (list.BaseTemplate == 101 && (list.BaseTemplate != 600) & (list.Hidden == false) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                            }
                                            catch (Exception exp)
                                            {
                                                Utility.CLog.GetInstance().WriteToLog("ExchangeConnectorAddLists_WndAuth", "drpListNames_Add", exp.Message);
                                            }
                                        }
                                        if (multipleList) { fndLsts(spLists); }
                                        if (isEditMode)
                                        {
                                            if (multipleList == false)
                                            {
                                                cmbOverriteMul.Text = taskDetails.OverWriteConditions;
                                                int elki = Cmb_LName.Items.IndexOf(taskDetails.DestList);
                                                if (elki != -1)
                                                {
                                                    Cmb_LName.SelectedIndex = elki;
                                                }
                                                else if (taskDetails.ListCreated.ToLower() == "true")
                                                {
                                                    Chk_thDstCreate.Checked = true;
                                                    Txt_thDstName.Text = taskDetails.DestList;
                                                    Cmb_ListTemplates.Text = taskDetails.lstTemplateType;
                                                }
                                                else
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                                }
                                            }
                                            else
                                            {
                                                cmbOverwriteMultiple.Text = taskDetails.OverWriteConditions;
                                            }
                                        }
                                        else
                                        {
                                            if (Cmb_LName.Items.Count > 0)
                                                Cmb_LName.SelectedIndex = 0;
                                        }
                                        isBufferOut = true;
                                    }
                                }
                                catch (System.NullReferenceException nullException)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("ExchangeconnectorfldValidation_EntCred", "TabIndex5", nullException.Message);
                                    MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }
                                catch (Exception exp)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("Exchangeconnector_fldValidation_EntCred", "TabIndex5", exp.Message);
                                    MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }

                            }
                            else if (cmb_thAuthScheme.SelectedIndex == 1) // For forms authentication
                            {
                                try
                                {
                                    if (Txt_thUsername.Text == "")
                                    {
                                        this.errorProvider1.SetError(Txt_thUsername, "Enter a valid user name");
                                        isBufferOut = false;
                                    }
                                    else
                                    {
                                        this.errorProvider1.Clear();
                                        if (txtSharePointPassword.Text == "StoredCredentials")
                                            ctx.Credentials = CredentialCache.DefaultCredentials;
                                        else
                                        {
                                            ctx.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                            ctx.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(Txt_thUsername.Text.Trim(), txtSharePointPassword.Text.Trim());
                                            ProfileManager pm = new ProfileManager();
                                            string[] collec = pm.GetProfiles();
                                            if (!pm.IsProfileExists(Txt_thUsername.Text.Trim()))
                                            {
                                                try
                                                {
                                                    pm.AddProfile(Txt_thUsername.Text.Trim(), txtSharePointPassword.Text.Trim());
                                                    Utility.CLog.GetInstance().WriteToLog("ProfileManager", "AddProfile", Txt_thUsername.Text.Trim() + "added in credential manager");
                                                }
                                                catch (Exception exp)
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("ProfileManager", "AddProfile", exp.Message);
                                                }
                                            }
                                        }
                                        Web webSPClient = ctx.Web;
                                        ListCollection spLists = webSPClient.Lists;
                                        ctx.Load(spLists);
                                        ctx.ExecuteQuery();
                                        foreach (Microsoft.SharePoint.Client.List list in spLists)
                                        {
                                            try
                                            {
                                                if (rdbListsAndLibraries.Checked)  // Lists and libraries
                                                {
                                                    if (((list.BaseTemplate == 100) | (list.BaseTemplate == 101) | (list.BaseTemplate == 104) | (list.BaseTemplate == 105) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                                else if (rdbLists.Checked)  // Lists
                                                {
                                                    if (((list.BaseTemplate == 100) | (list.BaseTemplate == 105) | (list.BaseTemplate == 104) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                                else if (rdbLibraries.Checked) // Document libraries
                                                {
                                                    if (list.BaseTemplate == 101 && (list.BaseTemplate != 600) & (list.Hidden == false) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                            }
                                            catch (Exception exp)
                                            {
                                                Utility.CLog.GetInstance().WriteToLog("AddLists_WndAuth", "drpListNames_Add", exp.Message);
                                            }
                                        }
                                        if (multipleList) { fndLsts(spLists); }
                                        if (isEditMode)
                                        {
                                            if (multipleList == false)
                                            {
                                                int elki = Cmb_LName.Items.IndexOf(taskDetails.DestList);
                                                cmbOverriteMul.Text = taskDetails.OverWriteConditions;
                                                if (elki != -1)
                                                {
                                                    Cmb_LName.SelectedIndex = elki;
                                                }
                                                else
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                                }
                                            }
                                            else
                                            {
                                                cmbOverwriteMultiple.Text = taskDetails.OverWriteConditions;
                                            }
                                        }
                                        else
                                        {
                                            if (Cmb_LName.Items.Count > 0)
                                                Cmb_LName.SelectedIndex = 0;
                                        }
                                        isBufferOut = true;
                                    }
                                }
                                catch (System.NullReferenceException nullException)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_EntCred", "TabIndex0", nullException.Message);
                                    MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }
                                catch (Exception exp)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_EntCred", "TabIndex0", exp.Message);
                                    MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }
                            }
                            else if (cmb_thAuthScheme.SelectedIndex == 2)
                            {
                                try
                                {
                                    if (Txt_thUsername.Text == "")
                                    {

                                        this.errorProvider1.SetError(Txt_thUsername, "Enter a valid user name");
                                        isBufferOut = false;
                                    }
                                    else
                                    {
                                        this.errorProvider1.Clear();
                                        if (txtSharePointPassword.Text == "StoredCredentials")
                                            ctx.Credentials = CredentialCache.DefaultCredentials;
                                        else
                                        {
                                            SecureString passWord = new SecureString();
                                            char[] password = txtSharePointPassword.Text.Trim().ToCharArray();
                                            foreach (char c in password)
                                            { passWord.AppendChar(c); }
                                            ctx.Credentials = new SharePointOnlineCredentials(Txt_thUsername.Text.Trim(), passWord);
                                            ProfileManager pm = new ProfileManager();
                                            string[] collec = pm.GetProfiles();
                                            if (!pm.IsProfileExists(Txt_thUsername.Text.Trim()))
                                            {
                                                try
                                                {
                                                    pm.AddProfile(Txt_thUsername.Text.Trim(), txtSharePointPassword.Text.Trim());
                                                    Utility.CLog.GetInstance().WriteToLog("ProfileManager", "AddProfile", Txt_thUsername.Text.Trim() + "added in credential manager");
                                                }
                                                catch (Exception exp)
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("ProfileManager", "AddProfile", exp.Message);
                                                }
                                            }
                                        }
                                        Web webSPClient = ctx.Web;
                                        ListCollection spLists = webSPClient.Lists;
                                        ctx.Load(spLists);
                                        ctx.ExecuteQuery();
                                        foreach (Microsoft.SharePoint.Client.List list in spLists)
                                        {
                                            try
                                            {
                                                if (rdbListsAndLibraries.Checked)  // Lists and libraries
                                                {
                                                    if (((list.BaseTemplate == 100) | (list.BaseTemplate == 101) | (list.BaseTemplate == 104) | (list.BaseTemplate == 105) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                                else if (rdbLists.Checked)  // Lists
                                                {
                                                    if (((list.BaseTemplate == 100) | (list.BaseTemplate == 105) | (list.BaseTemplate == 104) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                                else if (rdbLibraries.Checked) // Document libraries
                                                {
                                                    if (list.BaseTemplate == 101 && (list.BaseTemplate != 600) & (list.Hidden == false) & (list.IsApplicationList == false))
                                                    {
                                                        Cmb_LName.Items.Add(list.Title);
                                                    }
                                                }
                                            }
                                            catch (Exception exp)
                                            {
                                                Utility.CLog.GetInstance().WriteToLog("AddLists_WndAuth", "drpListNames_Add", exp.Message);
                                            }
                                        }
                                        if (multipleList) { fndLsts(spLists); }
                                        if (isEditMode)
                                        {
                                            if (multipleList == false)
                                            {
                                                int elki = Cmb_LName.Items.IndexOf(taskDetails.DestList);
                                                cmbOverriteMul.Text = taskDetails.OverWriteConditions;
                                                if (elki != -1)
                                                {
                                                    Cmb_LName.SelectedIndex = elki;
                                                }
                                                else
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                                }
                                            }
                                            else
                                            {
                                                cmbOverwriteMultiple.Text = taskDetails.OverWriteConditions;
                                            }
                                        }
                                        else
                                        {
                                            if (Cmb_LName.Items.Count > 0)
                                                Cmb_LName.SelectedIndex = 0;
                                        }
                                        isBufferOut = true;
                                    }
                                }
                                catch (System.NullReferenceException nullException)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_EntCred", "TabIndex0", nullException.Message);
                                    MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }
                                catch (Exception exp)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_EntCred", "TabIndex0", exp.Message);
                                    MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }
                            }
                            else if (cmb_thAuthScheme.SelectedIndex == 3)
                            {
                                try
                                {
                                    string SharePointUrl = Txt_thSiteUrl.Text.Trim();

                                    coll = GetAuthenticatedCookies(SharePointUrl);

                                    if (coll == null)
                                    {
                                        coll = GetAuthenticatedCookies(SharePointUrl, SharePointUrl, this, false);
                                    }

                                    ctx.ExecutingWebRequest += delegate (object sender, WebRequestEventArgs e)
                                    {
                                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                                        foreach (Cookie cookie in coll)
                                        {
                                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                        }
                                    };
                                    Web webSPClient = ctx.Web;
                                    ListCollection spLists = webSPClient.Lists;
                                    ctx.Load(spLists);
                                    ctx.ExecuteQuery();
                                    foreach (Microsoft.SharePoint.Client.List list in spLists)
                                    {
                                        try
                                        {
                                            if (rdbListsAndLibraries.Checked)  // Lists and libraries
                                            {
                                                if (((list.BaseTemplate == 100) | (list.BaseTemplate == 104) | (list.BaseTemplate == 101) | (list.BaseTemplate == 105) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                {
                                                    Cmb_LName.Items.Add(list.Title);
                                                }
                                            }
                                            else if (rdbLists.Checked)  // Lists
                                            {
                                                if (((list.BaseTemplate == 100) | (list.BaseTemplate == 104) | (list.BaseTemplate == 105) | (list.BaseTemplate == 107) | (list.BaseTemplate == 106) | (list.BaseTemplate == 171)) & ((list.BaseTemplate != 600) & (list.Hidden == false)) & (list.IsApplicationList == false))
                                                {
                                                    Cmb_LName.Items.Add(list.Title);
                                                }
                                            }
                                            else if (rdbLibraries.Checked) // Document libraries
                                            {
                                                if (list.BaseTemplate == 101 && (list.BaseTemplate != 600) & (list.Hidden == false) & (list.IsApplicationList == false))
                                                {
                                                    Cmb_LName.Items.Add(list.Title);
                                                }
                                            }
                                        }
                                        catch (Exception exp)
                                        {
                                            Utility.CLog.GetInstance().WriteToLog("AddLists_FedAuth", "drpListNames_Add", exp.Message);
                                        }
                                    }
                                    if (multipleList) { fndLsts(spLists); }
                                    if (isEditMode)
                                    {
                                        if (multipleList == false)
                                        {
                                            int elki = Cmb_LName.Items.IndexOf(taskDetails.DestList);
                                            cmbOverriteMul.Text = taskDetails.OverWriteConditions;
                                            if (elki != -1)
                                            {
                                                Cmb_LName.SelectedIndex = elki;
                                            }
                                            else
                                            {
                                                Utility.CLog.GetInstance().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                            }
                                        }
                                        else
                                        {
                                            cmbOverwriteMultiple.Text = taskDetails.OverWriteConditions;
                                        }
                                    }
                                    else
                                    {
                                        if (Cmb_LName.Items.Count > 0)
                                            Cmb_LName.SelectedIndex = 0;
                                    }
                                    isBufferOut = true;
                                }
                                catch (System.NullReferenceException nullException)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_FedAuth", "TabIndex0", nullException.Message);
                                    MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    isBufferOut = false;
                                }
                                catch (Exception exp)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_FedAuth", "TabIndex0", exp.Message);
                                    MessageBox.Show(exp.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                    isBufferOut = false;
                                }
                            }
                            if (isBufferOut)
                            {
                                if (Product.EvalType == Product.EvalTypeEnum.Eval)
                                {
                                    string evalFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}",System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                                    if (!Directory.Exists(evalFolder))
                                    {
                                        Directory.CreateDirectory(evalFolder);
                                    }
                                    string evalPath = string.Format(@"{0}\\eval.xml", evalFolder);
                                    if (!System.IO.File.Exists(evalPath))
                                    {
                                        try
                                        {
                                            if (MessageBox.Show(string.Format("You have selected {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period. Do you wish to continue?", Txt_thSiteUrl.Text.Trim()), "Evaluation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                            {
                                                DataTable table = new DataTable("EvalDetail");
                                                table.Columns.Add("Site");
                                                DataRow row = table.NewRow();
                                                ctx.Load(ctx.Site, s => s.Url);
                                                ctx.ExecuteQuery();
                                                row["Site"] = Utility.Encrypt(ctx.Site.Url);
                                                table.Rows.Add(row);
                                                table.WriteXml(evalPath);
                                            }
                                            else
                                            {
                                                isBufferOut = false;
                                            }
                                        }
                                        catch (Exception exp)
                                        {
                                            Utility.CLog.GetInstance().WriteToLog("ExchangeConnector", "EvalSiteWrite", exp.Message);
                                        }
                                    }
                                    else
                                    {
                                        try
                                        {
                                            XDocument xDoc = XDocument.Load(evalPath);
                                            IEnumerable<XElement> elements = xDoc.Descendants("EvalDetail");
                                            foreach (XElement rootElement in elements)
                                            {
                                                try
                                                {
                                                    string decryptedSite = rootElement.Element("Site").Value;
                                                    string evalSite = Utility.Decrypt(decryptedSite).TrimEnd('/');
                                                    ctx.Load(ctx.Site, s => s.Url);
                                                    ctx.ExecuteQuery();
                                                    if (string.Equals(ctx.Site.Url.TrimEnd('/'), evalSite, StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        isBufferOut = true;
                                                    }
                                                    else
                                                    {
                                                        isBufferOut = false;
                                                        MessageBox.Show(string.Format("You have already selected a site Collection {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period.", evalSite), "Evaluation Limit", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                                    }

                                                }
                                                catch (Exception exp)
                                                {
                                                    Utility.CLog.GetInstance().WriteToLog("ExchangeConnector", "EvalSiteRead", exp.Message);
                                                }
                                            }
                                        }
                                        catch (Exception exp)
                                        {
                                            Utility.CLog.GetInstance().WriteToLog("ExchangeConnector", "EvalSiteRead", exp.Message);
                                        }
                                    }
                                }
                            }
                            if (isBufferOut)
                            {
                                try
                                {
                                    ctx.Load(ctx.Web, s => s.Title);
                                    ctx.ExecuteQuery();
                                    if (!this.isEditMode)
                                    {
                                        cmbOverriteMul.SelectedIndex = 0;
                                        cmbOverwriteMultiple.SelectedIndex = 0;
                                    }
                                }
                                catch (Exception exp)
                                {
                                    Utility.CLog.GetInstance().WriteToLog("fldValidation_WebLoad", "TabIndex0", exp.Message);
                                }
                            }
                        }
                        catch (ArgumentException argExp)
                        {
                            Utility.CLog.GetInstance().WriteToLog("btnNext_Validation", "fldsValidation_ExchangeConnector", argExp.Message);
                            MessageBox.Show("Invalid URI: The format of the URI could not be determined.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            isBufferOut = false;
                        }
                        catch (Exception exp)
                        {
                            Utility.CLog.GetInstance().WriteToLog("btnNext_Validation", "fldsValidation_ExchangeConnector", exp.Message);
                            MessageBox.Show("Ensure whether the entered SharePoint URL is valid", "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            isBufferOut = false;
                        }
                    }
                    else
                    {
                        MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        isBufferOut = false;
                    }
                }
                if (tabindex == 7)
                {
                    if (Chk_thDstCreate.Checked == true && Txt_thDstName.Text.Trim() == "")
                    {
                        this.errorProvider1.SetError(Txt_thDstName, "List name cannot be empty");
                        isBufferOut = false;
                    }
                    if (Chk_thDstCreate.Checked == true && Cmb_ListTemplates.Text.Trim() == "")
                    {
                        this.errorProvider1.SetError(Cmb_ListTemplates, "List template cannot be empty");
                        isBufferOut = false;
                    }
                    if (Chk_thDstCreate.Checked == true)
                    {
                        this.errorProvider1.Clear();
                        if (Cmb_LName.Items.Contains(Txt_thDstName.Text.Trim()))
                        {
                            MessageBox.Show("List already exists. Specify an unique name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            isBufferOut = false;
                        }
                    }
                    if ((thRbSelList.Checked == true) && ((Cmb_LName.Text.Trim() == string.Empty)))
                    {
                        this.errorProvider1.Clear();
                        isBufferOut = false;
                        MessageBox.Show("Select a list to add items or ensure whether the entered site URL and credentials are valid", "List Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    LoadTreeViewNew();
                    if (isEditMode)
                    {
                        if (!taskDetails.TargetSpecificFolder)
                            rdoDefaultFolder.Checked = true;
                        else
                            rdoSpecificFolder.Checked = true;
                    }
                }
                if (tabindex == 8)
                {
                    if (tvwFolderHolder.SelectedNode == null && rdoSpecificFolder.Checked)
                    {
                        MessageBox.Show("Select a folder for adding the mail items", "Folder Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        isBufferOut = false;
                    }
                }
                if (tabindex == 9)
                {

                    List<string> folderNames = new List<string>();
                    List<string> sourcenames = new List<string>();
                    //split all folders
                    if (drpDestination.SelectedIndex == 0)
                    {
                        foreach (string ite in cmbFolders.Items)
                        {
                            folderNames.Add(ite);

                        }
                        folderNames.Sort();
                    }
                    else if (drpDestination.SelectedIndex == 1)
                    {
                        foreach (KeyValuePair<string, string> ite in cmbFolders.Items)
                        {
                            try
                            {
                                if (ite.Key.ToString().Contains('|')) { folderNames.Add(ite.Key.ToString().Split('|')[0]); }
                                else { folderNames.Add(ite.Key.ToString()); }
                            }
                            catch (Exception exp)
                            {
                                Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "fldsValidation_tabindex8", exp.Message);
                            }

                        }
                        folderNames.Sort();
                    }
                    foreach (TreeGridNode row in grdMultiListMapping.Nodes)
                    {
                        try
                        {
                            if (row.RowIndex != -1)
                            {
                                if (row.Tag.ToString().Contains('|')) { sourcenames.Add(row.Tag.ToString().Split('|')[0]); }
                                else { sourcenames.Add(row.Tag.ToString()); }

                            }
                        }
                        catch (Exception exp)
                        {
                            Utility.CLog.GetInstance().WriteToLog("exchangeconnector", "fldsValidation_tabindex8", exp.Message);
                        }


                    }
                    sourcenames.Sort();

                    //check whether the mapped sources and the available sources are equal
                    if (!folderNames.SequenceEqual(sourcenames))
                    {
                        MessageBox.Show("Some of folders or folder types are not mapped. Map all the folders and then click Next", "Folder Mapping", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        isBufferOut = false;

                    }
                    else
                    {
                        string isRepeat = string.Empty;

                        //for each folders mapped
                        foreach (TreeGridNode rowNode in grdMultiListMapping.Nodes)
                        {
                            int checkTrue = 0;

                            //for each of the selected folder, check whether atleast one column is selected
                            if (!rowNode.HasChildren)
                                isRepeat = "Some of the mapped folders doesn't have any columns mapped. Map atleast one column and then click Next";
                            else
                            {
                                foreach (TreeGridNode childRow in rowNode.Nodes)
                                {
                                    //check whether atleast one reference column is selected
                                    if (childRow.Cells[2].Value.ToString().ToLower() == "true")
                                        checkTrue++;
                                }
                                if (checkTrue == 0) isRepeat = "All the mapped folders must have atleast one reference column. Select a reference column and then click Next";
                            }

                        }
                        if (isRepeat != string.Empty) { isBufferOut = false; MessageBox.Show(isRepeat, "Folder Mapping", MessageBoxButtons.OK, MessageBoxIcon.Warning); }

                    }
                    SaveColumnMappings();
                }
                if (tabindex == 10)
                {
                    try
                    {
                        int enaBckb = 0;
                        for (int i = 0; i <= dgvUsrSpMapping.Rows.Count - 1; i++)
                        {
                            try
                            {
                                if (multipleList)
                                {
                                    DataGridViewCheckBoxCell cst =
                             dgvUsrSpMapping.Rows[i].Cells[3] as DataGridViewCheckBoxCell;
                                    if (cst.Value != null)
                                    {
                                        if (cst.Value.ToString().ToLower() == "true")
                                            enaBckb = enaBckb + 1;
                                    }
                                }
                                else
                                {
                                    if (Chk_thDstCreate.Checked)
                                    {
                                        DataGridViewCheckBoxCell cst =
                                    dgvUsrSpMapping.Rows[i].Cells[3] as DataGridViewCheckBoxCell;
                                        if (cst.Value != null)
                                        {
                                            if (cst.Value.ToString().ToLower() == "true")
                                                enaBckb = enaBckb + 1;
                                        }
                                    }
                                    else
                                    {
                                        DataGridViewCheckBoxCell cst =
                                    dgvUsrSpMapping.Rows[i].Cells[2] as DataGridViewCheckBoxCell;
                                        if (cst.Value != null)
                                        {
                                            if (cst.Value.ToString().ToLower() == "true")
                                                enaBckb = enaBckb + 1;
                                        }
                                    }
                                }

                            }
                            catch (Exception exp) { Utility.CLog.GetInstance().WriteToLog("MappingColumns", "Tab7_ColumnMappings", exp.Message + " i=" + i); }
                        }
                        string aDUserValMsg = fldAdUser();

                        if (aDUserValMsg == string.Empty)
                        {
                            if (enaBckb == 0)
                            {
                                MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                isBufferOut = false;
                                return isBufferOut;
                            }
                            else
                            {
                                try { SaveColumnMappings(); }
                                catch (Exception exp) { Utility.CLog.GetInstance().WriteToLog("FldValidation", "TabIndex8", exp.Message); }
                                isBufferOut = true;
                                return isBufferOut;
                            }
                        }
                        else
                        {
                            isBufferOut = false;
                            MessageBox.Show(aDUserValMsg, "Mappings Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                    catch (Exception exp) { Utility.CLog.GetInstance().WriteToLog("fldValidation", "fldValidation_Tab7", exp.Message); }

                }


            }
            catch (Exception exp)
            {
                isBufferOut = false;
                MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                Utility.CLog.GetInstance().WriteToLog("ExchangeConnector", "fldsValidation", exp.Message);
            }
            return isBufferOut;
        }
    }
}
