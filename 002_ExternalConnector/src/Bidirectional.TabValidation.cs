using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Security;
using System.Security.Cryptography;
using System.Web;
using System.Net;
using Microsoft.SharePoint.Client;
using System.Xml.Linq;
using System.Data;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.SharePoint.Client.Taxonomy;

namespace ExternalConnector
{
    public partial class Bidirectional : System.Windows.Forms.Form
    {
        #region Validating Fields

        private Boolean fldsValidation(int TabIndex)
        {
            Boolean proceed = true;

            try
            {
                if (TabIndex == 1)
                {
                    if (tbSiteURL.Text != "")
                    {
                        using (ClientContext clientContext = new ClientContext(tbSiteURL.Text))
                        {

                        #region For Enterprise Mode

                        if (cbAuthMode.SelectedIndex == 0)
                        {
                            try
                            {
                                if (tbSPUserName.Text == "")
                                {
                                    MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                                else
                                {
                                    if (cbctlUsePropsCred.Text == "StoredCredentials")
                                    {
                                        clientContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        if (tbSPUserName.Text.Trim().Contains(@"\"))
                                        {
                                            string[] str = tbSPUserName.Text.Trim().Split('\\');
                                            clientContext.Credentials = new NetworkCredential(str[1], cbctlUsePropsCred.Text.Trim(), str[0]);
                                        }
                                        else
                                        {
                                            /* SharePoint 2013 allows members to enter the credential either of three forms:
                                            User name
                                            Domain/User name
                                            Users e-mail address
                                            to avaoid this issue the below if-else condition is added and implemented*/
                                            clientContext.Credentials = new NetworkCredential(tbSPUserName.Text.Trim(), cbctlUsePropsCred.Text.Trim());
                                        }
                                        ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);
                                    }
                                    if (cbctlUsePropsCred.Text != "StoredCredentials")
                                    {
                                        try
                                        {
                                            clientContext.ExecutingWebRequest += delegate(object objsender, WebRequestEventArgs obje)
                                            {
                                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                            };
                                        }
                                        catch (Exception ex)
                                        {
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("frmSPDetails", "fldsValidation()", ex.Message);
                                        }
                                        ProfileManager profile1 = new ProfileManager();
                                        string[] Userlist = profile1.GetProfiles();
                                        if (!profile1.IsProfileExists(tbSPUserName.Text.Trim()))
                                        {
                                            try
                                            {
                                                profile1.AddProfile(tbSPUserName.Text.Trim(), cbctlUsePropsCred.Text.Trim());
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("ProfileManager", "AddProfile", tbSPUserName.Text.Trim() + " added in credential manager");
                                            }
                                            catch (Exception ex)
                                            {
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("ProfileManager", "AddProfile", ex.Message);
                                            }
                                        }
                                    }

                                    //fetching all the lists from the specified sharepoint site
                                    Web web = clientContext.Web;
                                    ListCollection collList = web.Lists;
                                    clientContext.Load(collList);
                                    clientContext.ExecuteQuery();

                                    drpListNames.Items.Clear();
                                    //storing all lists title names in combobox control
                                    foreach (List ls in collList)
                                    {
                                        try
                                        {
                                            if ((ls.BaseType == BaseType.GenericList && ls.BaseTemplate != 600 && ls.Hidden == false))
                                            {
                                                drpListNames.Items.Add(ls.Title);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("AddLists_WndAuth", "drpListNames_Add", ex.Message);
                                        }
                                    }

                                    if (isEditMode == true)
                                    {
                                        #region -- edit mode --

                                        int itemIndex = drpListNames.Items.IndexOf(taskDetails.DestList);

                                        if (!Equals(itemIndex, -1))
                                        {
                                            drpListNames.SelectedIndex = itemIndex;
                                        }
                                        else if (taskDetails.ListCreated.ToLower() == "true")
                                        {
                                            chkCreateList.Checked = true;
                                            tbCreatedListName.Text = taskDetails.DestList;
                                            tbListTemplate.Text = taskDetails.lstTemplateType;
                                        }
                                        else
                                        {
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                        }

                                        #endregion
                                    }
                                    else if (drpListNames.Items.Count > 0)
                                        drpListNames.SelectedIndex = 0;

                                    proceed = true;
                                }
                            }
                            catch (NullReferenceException ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            catch (Exception ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                        }

                        #endregion

                        #region Form-based Authentication

                        else if (cbAuthMode.SelectedIndex == 1)
                        {
                            try
                            {
                                if (tbSPUserName.Text == "")
                                {
                                    MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                                else
                                {
                                    if (cbctlUsePropsCred.Text == "StoredCredentials")
                                    {
                                        clientContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                        clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(tbSPUserName.Text.Trim(), cbctlUsePropsCred.Text.Trim());

                                        ProfileManager profile1 = new ProfileManager();
                                        string[] Userlist = profile1.GetProfiles();
                                        if (!profile1.IsProfileExists(tbSPUserName.Text.Trim()))
                                        {
                                            try
                                            {
                                                profile1.AddProfile(tbSPUserName.Text.Trim(), cbctlUsePropsCred.Text.Trim());
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("ProfileManager", "AddProfile", tbSPUserName.Text.Trim() + "added in credential manager");
                                            }
                                            catch (Exception ex)
                                            {
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("ProfileManager", "AddProfile", ex.Message);
                                            }
                                        }
                                    }

                                    Web web = clientContext.Web;

                                    //fetching all the lists from the specified sharepoint site
                                    ListCollection collList = web.Lists;
                                    clientContext.Load(collList);
                                    clientContext.ExecuteQuery();

                                    drpListNames.Items.Clear();
                                    //storing all lists title names in combobox control
                                    foreach (List ls in collList)
                                    {
                                        try
                                        {
                                            if ((ls.BaseType == BaseType.GenericList && ls.BaseTemplate != 600 && ls.Hidden == false))
                                            {
                                                drpListNames.Items.Add(ls.Title);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("AddLists_WndAuth", "drpListNames_Add", ex.Message);
                                        }
                                    }

                                    if (isEditMode == true)
                                    {
                                        int itemIndex = drpListNames.Items.IndexOf(taskDetails.DestList);
                                        if (!Equals(itemIndex, -1))
                                            drpListNames.SelectedIndex = itemIndex;
                                        else
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                    }
                                    else if (drpListNames.Items.Count > 0)
                                        drpListNames.SelectedIndex = 0;

                                    proceed = true;
                                }
                            }
                            catch (NullReferenceException ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            catch (Exception ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                        }

                        #endregion

                        #region SharePoint Online

                        else if (cbAuthMode.SelectedIndex == 2)
                        {
                            try
                            {
                                if (tbSPUserName.Text == "")
                                {
                                    MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                                else
                                {
                                    if (cbctlUsePropsCred.Text == "StoredCredentials")
                                    {
                                        clientContext.Credentials = CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        SecureString pwd = new SecureString();
                                        char[] pwd1 = cbctlUsePropsCred.Text.Trim().ToCharArray();
                                        foreach (var character in pwd1)
                                        {
                                            pwd.AppendChar(character);
                                        }

                                        clientContext.Credentials = new SharePointOnlineCredentials(tbSPUserName.Text.Trim(), pwd);

                                        ProfileManager profile1 = new ProfileManager();
                                        string[] Userlist = profile1.GetProfiles();
                                        if (!profile1.IsProfileExists(tbSPUserName.Text.Trim()))
                                        {
                                            try
                                            {
                                                profile1.AddProfile(tbSPUserName.Text.Trim(), cbctlUsePropsCred.Text.Trim());
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("ProfileManager", "AddProfile", tbSPUserName.Text.Trim() + "added in credential manager");
                                            }
                                            catch (Exception ex)
                                            {
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("ProfileManager", "AddProfile", ex.Message);
                                            }
                                        }
                                    }

                                    Web web = clientContext.Web;

                                    //fetching all the lists from the specified sharepoint site
                                    ListCollection collList = web.Lists;
                                    clientContext.Load(collList);
                                    clientContext.ExecuteQuery();

                                    drpListNames.Items.Clear();
                                    //storing all lists title names in combobox control
                                    foreach (List ls in collList)
                                    {
                                        #region -- adding all lists --

                                        try
                                        {
                                            if ((ls.BaseType == BaseType.GenericList && ls.BaseTemplate != 600 && ls.Hidden == false))
                                            {
                                                drpListNames.Items.Add(ls.Title);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("AddLists_WndAuth", "drpListNames_Add", ex.Message);
                                        }

                                        #endregion
                                    }

                                    if (isEditMode == true)
                                    {
                                        int itemIndex = drpListNames.Items.IndexOf(taskDetails.DestList);

                                        if (!Equals(itemIndex, -1))
                                            drpListNames.SelectedIndex = itemIndex;
                                        else
                                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                    }
                                    else if (drpListNames.Items.Count > 0)
                                        drpListNames.SelectedIndex = 0;
                                    proceed = true;
                                }
                                
                            }
                            catch (NullReferenceException ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            catch (Exception ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                        }

                        #endregion

                        #region Federation Authentication

                        else if (cbAuthMode.SelectedIndex == 3)
                        {
                            try
                            {
                                string url = tbSiteURL.Text.Trim();

                                coll = GetAuthenticatedCookies(url);

                                if (coll == null)
                                {
                                    coll = GetAuthenticatedCookies(url, url, this, false);
                                }

                                clientContext.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((object sender, WebRequestEventArgs e) =>
                                {

                                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();

                                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                                    foreach (Cookie c in coll)
                                    {
                                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
                                    }
                                });

                                Web web = clientContext.Web;

                                //fetching all the lists from the specified sharepoint site
                                ListCollection collList = web.Lists;
                                clientContext.Load(collList);
                                clientContext.ExecuteQuery();

                                drpListNames.Items.Clear();
                                //storing all lists title names in combobox control
                                foreach (List ls in collList)
                                {
                                    try
                                    {
                                        if (ls.BaseType == BaseType.GenericList)
                                        {
                                            drpListNames.Items.Add(ls.Title);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("AddLists_FedAuth", "drpListNames_Add", ex.Message);
                                    }
                                }

                                if (isEditMode == true)
                                {
                                    int itemIndex = drpListNames.Items.IndexOf(taskDetails.DestList);

                                    if (!Equals(itemIndex, -1))
                                        drpListNames.SelectedIndex = itemIndex;
                                    else
                                        EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                }
                                else if (drpListNames.Items.Count > 0)
                                    drpListNames.SelectedIndex = 0;

                                proceed = true;
                            }
                            catch (NullReferenceException ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_FedAuth", "TabIndex0", ex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            catch (Exception ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_FedAuth", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                                proceed = false;
                            }
                        }
                        #endregion

                        if (proceed == true)
                        {
                            if (Product.EvalType == Product.EvalTypeEnum.Eval)
                            {
                                string strConfigPath = String.Format(@"{0}\{1}\{2}\{3}\{4}",
                                            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                                if (!Directory.Exists(strConfigPath))
                                {
                                    Directory.CreateDirectory(strConfigPath);
                                }
                                string SiteXmlPath = String.Format(@"{0}\\eval.xml", strConfigPath);
                                if (!System.IO.File.Exists(SiteXmlPath))
                                {
                                    try
                                    {
                                        if (MessageBox.Show(String.Format("You have selected {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period. Do you wish to continue?", tbSiteURL.Text.Trim()), "Evaluation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                                        {
                                            DataTable dt = new DataTable("EvalDetail");
                                            dt.Columns.Add("Site");
                                            DataRow dr = dt.NewRow();
                                            clientContext.Load(clientContext.Site, s => s.Url);
                                            clientContext.ExecuteQuery();
                                            dr["Site"] = Utility.Encrypt(clientContext.Site.Url);
                                            dt.Rows.Add(dr);
                                            dt.WriteXml(SiteXmlPath);
                                        }
                                        else
                                        {
                                            proceed = false;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("frmSPDetails", "EvalSiteWrite", ex.Message);
                                    }
                                }
                                else
                                {
                                    try
                                    {
                                        XDocument doc = XDocument.Load(SiteXmlPath);
                                        IEnumerable<XElement> records = doc.Descendants("EvalDetail");
                                        foreach (XElement c in records)
                                        {
                                            try
                                            {
                                                string strSiteUrl = c.Element("Site").Value;
                                                string strDecryptURL = Utility.Decrypt(strSiteUrl);
                                                string strCustomerSite = strDecryptURL.TrimEnd(new char[] { '/' });
                                                clientContext.Load(clientContext.Site, s => s.Url);
                                                clientContext.ExecuteQuery();
                                                if (String.Equals(clientContext.Site.Url.TrimEnd(new char[] { '/' }), strCustomerSite, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    proceed = true;
                                                }
                                                else
                                                {
                                                    proceed = false;
                                                    MessageBox.Show(String.Format("You have already selected a site Collection {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period.", strCustomerSite), "Evaluation Limit", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("frmSPDetails", "EvalSiteRead", ex.Message);
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("frmSPDetails", "EvalSiteRead", ex.Message);
                                    }
                                }
                            }

                            #region SP web
                            if (proceed == true)
                            {
                                try
                                {
                                    clientContext.Load(clientContext.Web, s => s.Title);
                                    clientContext.ExecuteQuery();
                                }
                                catch (Exception ex)
                                {
                                    EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation_WebLoad", "TabIndex0", ex.Message);
                                }
                            }
                            #endregion
                        }
                        }
                    }
                    else
                    {
                        MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }
                }
                else if (TabIndex == 0)
                {
                    #region TabIndex 0

                    try
                    {
                        ctltxtDBName.Text = cbDBServer.Text;
                        if (cbDBServer.SelectedIndex <= 1)
                        {
                            if (ctltxtServerName.Text == "")
                            {
                                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            else if (ctlchkSQLConnOptions.Checked && ctltxtUserName.Text == "")
                            {
                                MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            else if (txtTableView.Text == "")
                            {
                                MessageBox.Show("Select an external data source for importing to list", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                        }
                        else if (cbDBServer.SelectedIndex > 1 && cbDBServer.SelectedIndex < 4)
                        {
                            //Text Files
                            if (ctltxtServerName.Text == "")
                            {
                                MessageBox.Show("Select a file to import list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            else
                            {

                                if (cbDBServer.SelectedIndex == 2)
                                {
                                    //CSV
                                    if (!System.IO.File.Exists(ctltxtServerName.Text.Trim()) || Path.GetExtension(ctltxtServerName.Text.Trim().ToLower()) != ".csv")
                                    {
                                        MessageBox.Show("Select a valid .csv file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        proceed = false;
                                    }
                                }
                                else if (cbDBServer.SelectedIndex == 3)
                                {
                                    //Excel
                                    if (!System.IO.File.Exists(ctltxtServerName.Text.Trim()) || Path.GetExtension(ctltxtServerName.Text.Trim().ToLower()) != ".xlsx")
                                    {
                                        MessageBox.Show("Select a valid .xlsx file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        proceed = false;
                                    }
                                }

                                if (proceed == true)
                                {
                                    DataTable dtFileData = PullData(ctltxtServerName.Text.Trim(), "", cbDBServer.SelectedIndex);
                                    dgvSourcePreview.DataSource = dtFileData;
                                    return true;
                                }
                            }
                        }
                        else if (cbDBServer.SelectedIndex == 5)
                        {
                            if (tbDatasource.Text.ToLower().Contains("sql server"))
                            {
                                if (ctltxtServerName.Text == "")
                                {
                                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                                else if (ctlchkSQLConnOptions.Checked && ctltxtUserName.Text == "")
                                {
                                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                                else if (txtTableView.Text.Trim() == "")
                                {
                                    MessageBox.Show("Select an external data source for importing to list", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                            }
                            if (tbDatasource.Text.ToLower().Contains("*.mdb") || tbDatasource.Text.ToLower().Contains("*.xls") || tbDatasource.Text.ToLower().Contains("*.xlsx") || tbDatasource.Text.ToLower().Contains("*.csv"))
                            {
                                if (ctltxtServerName.Text == "")
                                {
                                    MessageBox.Show("Select a file to import list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                                else if (!System.IO.File.Exists(ctltxtServerName.Text.Trim()))
                                {
                                    MessageBox.Show("Select a valid file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    proceed = false;
                                }
                            }
                        }
                        else if (cbDBServer.SelectedIndex == 4)
                        {
                            if (txtSourceSPSite.Text == "")
                            {
                                MessageBox.Show("Source site cannot be empty", "Enter a site URL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                            else if (SPListBox.Text == "")
                            {
                                MessageBox.Show("Select a valid list to perform this operation", "Select a list", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }


                        }
                    }
                    catch (Exception ex)
                    {
                        EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("SQLAuthentication", "TabIndex1", ex.Message);
                        MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        proceed = false;
                    }

                    #endregion
                }
                else if (TabIndex == 2)
                {
                    #region TabIndex 2

                    if (cbDBServer.SelectedIndex == 0)
                    {
                        if (rbtnWindowAuth.Checked)
                        {
                            connString = "Data Source=" + ctltxtServerName.Text.Trim() + "; Initial Catalog=" + txtTableView.Text.Trim() + "; Integrated Security=True;";
                            displayConnString = connString;
                        }
                        else if (ctlchkSQLConnOptions.Checked)
                        {
                            SqlConnectionStringBuilder sqlBuilder = new SqlConnectionStringBuilder();
                            sqlBuilder.DataSource = ctltxtServerName.Text.Trim();
                            sqlBuilder.InitialCatalog = txtTableView.Text.Trim();
                            sqlBuilder.UserID = ctltxtUserName.Text.Trim();
                            sqlBuilder.Password = tbPassword.Text.Trim();
                            connString = sqlBuilder.ConnectionString;
                            displayConnString = "Data Source=" + ctltxtServerName.Text.Trim() + "; Initial Catalog=" + txtTableView.Text.Trim() + "; User ID=" + ctltxtUserName.Text.Trim() + ";";
                            ProfileManager profile1 = new ProfileManager();
                            string[] Userlist = profile1.GetProfiles();
                            if (!profile1.IsProfileExists(ctltxtUserName.Text.Trim()))
                                profile1.AddProfile(ctltxtUserName.Text.Trim(), tbPassword.Text.Trim());
                        }
                    }
                    else if (cbDBServer.SelectedIndex == 1)
                    {
                        if (rbtnWindowAuth.Checked)
                        {
                            connString = "Data Source=" + ctltxtServerName.Text.Trim() + "; Integrated Security=yes;";
                            displayConnString = connString;
                        }
                        else if (ctlchkSQLConnOptions.Checked)
                        {
                            OracleConnectionStringBuilder orclBuilder = new OracleConnectionStringBuilder();
                            orclBuilder.DataSource = ctltxtServerName.Text.Trim();
                            orclBuilder.UserID = ctltxtUserName.Text.Trim();
                            orclBuilder.Password = tbPassword.Text.Trim();
                            connString = orclBuilder.ConnectionString;
                            displayConnString = "Data Source=" + ctltxtServerName.Text.Trim() + "; User ID=" + ctltxtUserName.Text.Trim() + ";";

                            ProfileManager profile1 = new ProfileManager();
                            string[] Userlist = profile1.GetProfiles();
                            if (!profile1.IsProfileExists(ctltxtUserName.Text.Trim()))
                                profile1.AddProfile(ctltxtUserName.Text.Trim(), tbPassword.Text.Trim());
                        }
                    }
                    else if (cbDBServer.SelectedIndex == 5)
                    {
                        connString = DataSourcesToAPI(tbDatasource.Text);
                    }

                    ConnStringBox.Text = displayConnString;
                    if (chkCreateList.Checked == true && tbCreatedListName.Text == "" && btnCreateNewList.Checked)
                    {
                        MessageBox.Show("List name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }

                    if (chkCreateList.Checked == true && tbListTemplate.Text.Trim() == "" && btnCreateNewList.Checked)
                    {
                        MessageBox.Show("List template cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }

                    if (chkBidirectionalPublish.Checked == true && txtDataToPublish.Text.Trim() == "")
                    {
                        MessageBox.Show("Select a list to publish", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }

                    if (chkExport.Checked == true && txtExport.Text.Trim() == "")
                    {
                        MessageBox.Show("Export path cannot be empty", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }

                    if (chkExport.Checked == true && txtExport.Text.Trim() != "")
                    {
                        try
                        {
                            if (Directory.Exists(Path.GetDirectoryName(txtExport.Text.Trim())))
                            {
                                // the export folder exists; earlier results stand
                            }
                            else
                            {
                                MessageBox.Show("Export path is not valid", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                proceed = false;
                            }
                        }
                        catch (Exception ex)
                        {
                            proceed = false;
                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("frmSPDetails", "fldsvalidation", ex.Message);
                            MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }

                    if (chkBidirectionalPublish.Checked == true && txtPublishFileName.Text.Trim() == "")
                    {
                        MessageBox.Show("Publish file name cannot be empty", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }


                    if (chkCreateList.Checked == true)
                    {
                        if (drpListNames.Items.Contains(tbCreatedListName.Text.Trim()))
                        {
                            MessageBox.Show("List already exists. Specify an unique name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            proceed = false;
                        }
                    }

                    if (cbDBServer.SelectedIndex == 4 && btnCreateNewList.Checked)
                    {
                        loadMappings();
                    }

                    #endregion
                }
                else if (TabIndex == 3 && btnCreateNewList.Checked)
                {
                    #region TabIndex 3

                    string queryTextValue = string.Empty;
                    if (ConnStringBox.Text.Trim() == "")
                    {
                        MessageBox.Show("Connection string cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }

                    if (queryText.Text.Trim() != "")
                    {
                        queryTextValue = queryText.Text.Trim();
                    }
                    else
                    {
                        MessageBox.Show("Query cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        proceed = false;
                    }

                    if (countQuery == string.Empty)
                    {
                        System.Text.RegularExpressions.Match fromMatch = System.Text.RegularExpressions.Regex.Match(queryTextValue, @"\bfrom\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                        if (fromMatch.Success)
                            countQuery = "select count(*) " + queryTextValue.Substring(fromMatch.Index);
                    }

                    if (ConnStringBox.Text.Trim() != "" && queryTextValue != "")
                    {
                        try
                        {
                            interfaceclass ss = new interfaceclass();
                            string queryerror = ss.querysyntax(queryTextValue.Trim(), connString, cbDBServer.SelectedIndex);
                            int NoOfRecords = 0;
                            if (queryerror == "")
                            {
                                string s1 = ss.Getfinalresult(countQuery, connString, cbDBServer.SelectedIndex);
                                if (s1 != "")
                                {
                                    NoOfRecords = int.Parse(s1);
                                    queryerror = int.Parse(s1) + " record(s) matches your query";
                                }

                                if (NoOfRecords > 0)
                                {
                                    loadMappings();
                                    proceed = true;
                                }
                                else
                                {
                                    proceed = false;
                                    MessageBox.Show("There are no records available for this query. Modify the query before proceeding this operation", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                }
                            }
                            else
                            {
                                proceed = false;
                                MessageBox.Show(queryerror, "Query", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            }
                        }
                        catch (Exception ex)
                        {
                            EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("frmSPDetails", "Fldsvalidation_QueryVerify", ex.Message);
                            proceed = false;
                        }
                    }

                    #endregion
                }
                else if (TabIndex == 4 && btnCreateNewList.Checked)
                {
                    loadMappings();
                }
                else if (TabIndex == 5)
                {
                    #region Tab Index 5

                    try
                    {
                        int selCount = 0;
                        for (int i = 0; i <= tabMappedFields.Rows.Count - 1; i++)
                        {
                            try
                            {
                                if (chkCreateList.Checked)
                                {
                                    DataGridViewCheckBoxCell cells = tabMappedFields.Rows[i].Cells[3] as DataGridViewCheckBoxCell;
                                    if (cells.Value != null)
                                    {
                                        if (cells.Value.ToString().ToLower() == "true")
                                        {
                                            selCount++;
                                        }
                                    }
                                }
                                else
                                {
                                    DataGridViewCheckBoxCell cells = tabMappedFields.Rows[i].Cells[2] as DataGridViewCheckBoxCell;
                                    if (cells.Value != null)
                                    {
                                        if (cells.Value.ToString().ToLower() == "true")
                                        {
                                            selCount++;
                                        }
                                    }
                                }

                            }
                            catch (Exception ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + i);
                            }
                        }

                        if (selCount == 0)
                        {
                            MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return false;
                        }
                        else
                        {
                            try
                            {
                                assigningData();
                            }
                            catch (Exception ex)
                            {
                                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("FldValidation", "TabIndex8", ex.Message);
                            }
                            return true;
                        }
                    }
                    catch (Exception ex)
                    {
                        EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("fldValidation", "fldValidation_Tab7", ex.Message);
                    }

                    #endregion
                }
            }
            catch (Exception ex)
            {
                EventLogger.SharePointtoSQL_Log.EventLog.WriteToLog("btnNext_Validation", "fldsValidation", ex.Message);
            }

            return proceed;
        }

        #endregion
    }
}
