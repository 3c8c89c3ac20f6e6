using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net;
using System.IO;
using System.Resources;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Security;
using System.Security.Principal;
using System.Security.Permissions;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint;

namespace ExternalConnector
{
    /// <summary>
    /// This windows form is responsible for database connection and validation of connection settings.
    /// </summary>
    public partial class frmSPDetails : System.Windows.Forms.Form
    {
        #region Events

       
        private bool fldsValidation(int PageIndex)
        {
            bool flag = true;
            Loading objLoading = new Loading();
            ep.Clear();
            try
            {
                if (PageIndex == 1)
                {
                    if (txtSharePointSiteUrl.Text != "")
                    {
                        using (ClientContext clientContext = new ClientContext(txtSharePointSiteUrl.Text))
                        {
                        if (cmboAuthType.SelectedIndex == 0)
                        {
                            #region Windows Auth

                            try
                            {
                                if (txtUser.Text == "")
                                {
                                    MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else
                                {
                                    if (txtpwd.Text == "StoredCredentials")
                                    {
                                        clientContext.Credentials =   CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        if (txtUser.Text.Trim().Contains("\\"))
                                        {
                                            string[] value = txtUser.Text.Trim().Split('\\');
                                            clientContext.Credentials = new NetworkCredential(value[1], txtpwd.Text.Trim(), value[0]);
                                        }
                                        else
                                        {
                                            clientContext.Credentials = new NetworkCredential(txtUser.Text.Trim(), txtpwd.Text.Trim());
                                        }
                                        System.Net.ServicePointManager.ServerCertificateValidationCallback =
                                        new System.Net.Security.RemoteCertificateValidationCallback(RemoteCertValidate);
                                        try
                                        {
                                            clientContext.ExecutingWebRequest += (objsender, obje) =>
                                            {
                                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                            };
                                        }
                                        catch (System.Exception ex)
                                        {
                                            Logger.GetLogger().WriteToLog("frmSPDetails", "fldsValidation()", ex.Message);
                                        }
                                        ProfileManager objprofiles = new ProfileManager();
                                        String[] profile = objprofiles.GetProfiles();
                                        if (!objprofiles.IsProfileExists(txtUser.Text.Trim()))
                                        {
                                            try
                                            {
                                                objprofiles.AddProfile(txtUser.Text.Trim(), txtpwd.Text.Trim());
                                                Logger.GetLogger().WriteToLog("ProfileManager", "AddProfile", txtUser.Text.Trim() + " added in credential manager");
                                            }
                                            catch (System.Exception ex)
                                            {
                                                Logger.GetLogger().WriteToLog("ProfileManager", "AddProfile", ex.Message);
                                            }
                                        }
                                    }


                                    Web web = clientContext.Web;
                                    ListCollection collList = web.Lists;
                                    clientContext.Load(collList);
                                    clientContext.ExecuteQuery();
                                    drpListNames.Items.Clear();
                                    Dictionary<string, string> listsDict = new Dictionary<string, string>();
                                    foreach (Microsoft.SharePoint.Client.List oList in collList)
                                    {
                                        try
                                        {
                                            if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && !oList.Hidden)
                                            {
                                                drpListNames.Items.Add(oList.Title);
                                            }

                                        }
                                        catch (System.Exception ex)
                                        {
                                            Logger.GetLogger().WriteToLog("AddLists_WndAuth", "drpListNames_Add", ex.Message);
                                        }

                                    }
                                    if (isEditMode)
                                    {
                                        int index = drpListNames.Items.IndexOf(taskDetails.DestList);

                                        if (index != -1)
                                        {
                                            drpListNames.SelectedIndex = index;
                                        }
                                        else if (taskDetails.ListCreated.ToLower() == "true")
                                        {
                                            chkDestNewList.Checked = true;
                                            txtNewListName.Text = taskDetails.DestList;
                                            cmbListTemplates.Text = taskDetails.lstTemplateType;
                                        }
                                        else
                                        {
                                            Logger.GetLogger().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                        }
                                    }
                                    else if (drpListNames.Items.Count > 0)
                                    {
                                        drpListNames.SelectedIndex = 0;
                                    }
                                    flag = true;
                                }

                            }
                            catch (System.NullReferenceException nullex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_EntCred", "TabIndex0", nullex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }

                            #endregion
                        }
                        else if (cmboAuthType.SelectedIndex == 1)
                        {
                            #region Forms Auth

                            try
                            {
                                if (txtUser.Text == "")
                                {
                                    MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else
                                {
                                    if (txtpwd.Text == "StoredCredentials")
                                    {
                                        clientContext.Credentials = System.Net.CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                        clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                        clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtUser.Text.Trim(), txtpwd.Text.Trim());
                                        ProfileManager objprofiles = new ProfileManager();
                                        String[] profile = objprofiles.GetProfiles();
                                        if (!objprofiles.IsProfileExists(txtUser.Text.Trim()))
                                        {
                                            try
                                            {
                                                objprofiles.AddProfile(txtUser.Text.Trim(), txtpwd.Text.Trim());
                                                Logger.GetLogger().WriteToLog("ProfileManager", "AddProfile", txtUser.Text.Trim() + "added in credential manager");
                                            }
                                            catch (System.Exception ex)
                                            {
                                                Logger.GetLogger().WriteToLog("ProfileManager", "AddProfile", ex.Message);
                                            }
                                        }
                                    }
                                    Web web = clientContext.Web;

                                    ListCollection collList = web.Lists;
                                    clientContext.Load(collList);
                                    clientContext.ExecuteQuery();
                                    drpListNames.Items.Clear();
                                    foreach (Microsoft.SharePoint.Client.List oList in collList)
                                    {
                                        try
                                        {
                                            if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && !oList.Hidden)
                                            {
                                                drpListNames.Items.Add(oList.Title);
                                            }

                                        }
                                        catch (System.Exception ex)
                                        {
                                            Logger.GetLogger().WriteToLog("AddLists_WndAuth", "drpListNames_Add", ex.Message);
                                        }

                                    }

                                    if (isEditMode)
                                    {
                                        int index = drpListNames.Items.IndexOf(taskDetails.DestList);
                                        if (index != -1)
                                        {
                                            drpListNames.SelectedIndex = index;
                                        }
                                        else
                                        {
                                            Logger.GetLogger().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                        }
                                    }
                                    else if (drpListNames.Items.Count > 0)
                                    {
                                        drpListNames.SelectedIndex = 0;
                                    }
                                    flag = true;
                                }

                            }
                            catch (System.NullReferenceException nullex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_EntCred", "TabIndex0", nullex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }

                            #endregion
                        }
                        else if (cmboAuthType.SelectedIndex == 2)
                        {
                            #region Online Auth
                            try
                            {
                                if (txtUser.Text == "")
                                {
                                    MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else
                                {
                                    if (txtpwd.Text == "StoredCredentials")
                                    {
                                        clientContext.Credentials = System.Net.CredentialCache.DefaultCredentials;
                                    }
                                    else
                                    {
                                       SecureString password = new SecureString();
                                        foreach (char c in txtpwd.Text.Trim())
                                        {
                                            password.AppendChar(c);
                                        }
                                        clientContext.Credentials = new SharePointOnlineCredentials(txtUser.Text.Trim(), password);
                                        ProfileManager objprofiles = new ProfileManager();
                                        String[] profile = objprofiles.GetProfiles();

                                        if (!objprofiles.IsProfileExists(txtUser.Text.Trim()))
                                        {
                                            try
                                            {
                                                objprofiles.AddProfile(txtUser.Text.Trim(), txtpwd.Text.Trim());
                                                Logger.GetLogger().WriteToLog("ProfileManager", "AddProfile", txtUser.Text.Trim() + "added in credential manager");
                                            }
                                            catch (System.Exception ex)
                                            {
                                                Logger.GetLogger().WriteToLog("ProfileManager", "AddProfile", ex.Message);
                                            }
                                        }

                                    }

                                    Web web = clientContext.Web;

                                    ListCollection collList = web.Lists;
                                    clientContext.Load(collList);
                                    clientContext.ExecuteQuery();
                                    drpListNames.Items.Clear();
                                    foreach (Microsoft.SharePoint.Client.List oList in collList)
                                    {
                                        try
                                        {
                                            if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && !oList.Hidden)
                                            {
                                                drpListNames.Items.Add(oList.Title);
                                            }

                                        }
                                        catch (System.Exception ex)
                                        {
                                            Logger.GetLogger().WriteToLog("AddLists_WndAuth", "drpListNames_Add", ex.Message);
                                        }
                                    }
                                    if (isEditMode)
                                    {
                                        int index = drpListNames.Items.IndexOf(taskDetails.DestList);

                                        if (index != -1)
                                        {
                                            drpListNames.SelectedIndex = index;
                                        }
                                        else
                                        {
                                            Logger.GetLogger().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                        }
                                    }
                                    else if (drpListNames.Items.Count > 0)
                                    {
                                        drpListNames.SelectedIndex = 0;
                                    }
                                    flag = true;
                                }

                            }
                            catch (System.NullReferenceException nullex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_EntCred", "TabIndex0", nullex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_EntCred", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }

                            #endregion
                        }
                        else if (cmboAuthType.SelectedIndex == 3)
                        {
                            #region Online Federated Auth
                            try
                            {


                                string url = txtSharePointSiteUrl.Text.Trim();
                                coll = GetAuthenticatedCookies(url);
                                if (coll == null)
                                {
                                    coll = GetAuthenticatedCookies(url, url, this, false);
                                }

                                clientContext.ExecutingWebRequest +=
                                delegate (object sender, Microsoft.SharePoint.Client.WebRequestEventArgs eargs)
                                {
                                    eargs.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                    eargs.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                                    foreach (Cookie rtFaCookie in coll)
                                    {
                                        eargs.WebRequestExecutor.WebRequest.CookieContainer.Add(rtFaCookie);
                                    }
                                };


                                Web web = clientContext.Web;

                                ListCollection collList = web.Lists;
                                clientContext.Load(collList);
                                clientContext.ExecuteQuery();
                                drpListNames.Items.Clear();
                                foreach (Microsoft.SharePoint.Client.List oList in collList)
                                {
                                    try
                                    {
                                        if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && !oList.Hidden)
                                        {
                                            drpListNames.Items.Add(oList.Title);
                                        }

                                    }
                                    catch (System.Exception ex)
                                    {
                                        Logger.GetLogger().WriteToLog("AddLists_FedAuth", "drpListNames_Add", ex.Message);
                                    }

                                }
                                if (isEditMode)
                                {
                                    int index = drpListNames.Items.IndexOf(taskDetails.DestList);

                                    if (index != -1)
                                    {
                                        drpListNames.SelectedIndex = index;
                                    }
                                    else
                                    {
                                        Logger.GetLogger().WriteToLog("EditTask()", "fldsValidation", "Ensure whether the destination list exists");
                                    }
                                }
                                else if (drpListNames.Items.Count > 0)
                                {
                                    drpListNames.SelectedIndex = 0;
                                }

                                flag = true;
                            }
                            catch (System.NullReferenceException nullex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_FedAuth", "TabIndex0", nullex.Message);
                                MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_FedAuth", "TabIndex0", ex.Message);
                                MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                                flag = false;
                            } 
                            #endregion
                        }
                        if (flag)
                        {
                            if (Product.EvalType == Product.EvalTypeEnum.Eval)
                            {
                                string path = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                                if (!Directory.Exists(path))
                                {
                                    Directory.CreateDirectory(path);
                                }
                                string filePath = string.Format(@"{0}\\eval.xml", path);
                                if (!System.IO.File.Exists(filePath))
                                {
                                    try
                                    {
                                        if (MessageBox.Show(string.Format("You have selected {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period. Do you wish to continue?", txtSharePointSiteUrl.Text.Trim()), "Evaluation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                        {
                                            DataTable evalDT = new DataTable("EvalDetail");
                                            evalDT.Columns.Add("Site");
                                            DataRow evalldrw = evalDT.NewRow();
                                            clientContext.Load(clientContext.Site, s => s.Url);
                                            clientContext.ExecuteQuery();
                                            evalldrw["Site"] = Utility.Encrypt(clientContext.Site.Url);
                                            evalDT.Rows.Add(evalldrw);
                                            evalDT.WriteXml(filePath);
                                        }
                                        else
                                        {
                                            flag = false;
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        Logger.GetLogger().WriteToLog("frmSPDetails", "EvalSiteWrite", ex.Message);
                                    }
                                }
                                else
                                {
                                    try
                                    {
                                        XDocument loaded = XDocument.Load(filePath);

                                        IEnumerable<XElement> key = loaded.Descendants("EvalDetail");
                                        foreach (XElement Site in key)
                                        {
                                            try
                                            {
                                                String site = Site.Element("Site").Value;
                                                site = Utility.Decrypt(site);
                                                String checkhere = site.TrimEnd('/');
                                                clientContext.Load(clientContext.Site, s => s.Url);
                                                clientContext.ExecuteQuery();
                                                if (clientContext.Site.Url.TrimEnd('/').Equals(checkhere, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    flag = true;
                                                }
                                                else
                                                {
                                                    flag = false;
                                                    MessageBox.Show(string.Format("You have already selected a site Collection {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period.", checkhere), "Evaluation Limit", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                                }
                                            }
                                            catch (System.Exception ex)
                                            {
                                                Logger.GetLogger().WriteToLog("frmSPDetails", "EvalSiteRead", ex.Message);
                                            }
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        Logger.GetLogger().WriteToLog("frmSPDetails", "EvalSiteRead", ex.Message);
                                    }
                                }
                            }
                        }

                        if (flag)
                        {
                            try
                            {
                                clientContext.Load(clientContext.Web, web => web.Title);
                                clientContext.ExecuteQuery();
                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("fldValidation_WebLoad", "TabIndex0", ex.Message);
                            }
                        }
                        }
                    }
                    else
                    {
                        MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        flag = false;
                    }

                }
                else if (PageIndex == 0)
                {
                    try
                    {

                        txt_ConnectionString.Text = cmb_databasename.Text;
                        if (cmb_databasename.SelectedIndex == 0)
                        {

                            #region SQLServer
                            if (txt_servername.Text == "")
                            {
                                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            else if (rbSQLAuthentication.Checked && txt_username.Text == "")
                            {
                                MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            else if (txt_dbname.Text == "")
                            {
                                MessageBox.Show("Select an external data source for importing to list", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            #endregion

                        }
                        else if (cmb_databasename.SelectedIndex == 1)
                        {

                            #region OracleServer
                            if (txt_servername.Text == "")
                            {
                                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            else if (rbSQLAuthentication.Checked)
                            {
                                if (txt_username.Text == "")
                                {
                                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                            }
                            #endregion

                        }
                        else if ((cmb_databasename.SelectedIndex) > 1 && (cmb_databasename.SelectedIndex) < 4)
                        {

                            #region CSV/XL
                            if (txt_servername.Text == "")
                            {
                                MessageBox.Show("Select a file to import list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            else
                            {
                             
                                if (cmb_databasename.SelectedIndex == 2)
                                {
                                    if (!System.IO.File.Exists(txt_servername.Text.Trim()) || Path.GetExtension(txt_servername.Text.Trim().ToLower()) != ".csv")
                                    {
                                        MessageBox.Show("Select a valid .csv file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        flag = false;
                                    }
                                }
                                else if (cmb_databasename.SelectedIndex == 3)
                                {
                                    if (!System.IO.File.Exists(txt_servername.Text.Trim()) || Path.GetExtension(txt_servername.Text.Trim().ToLower()) != ".xlsx")
                                    {
                                        MessageBox.Show("Select a valid .xlsx file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        flag = false;
                                    }
                                }
                                if (flag)
                                {
                                    DataTable sourceData = PullData(txt_servername.Text.Trim(),string.Empty, cmb_databasename.SelectedIndex);
                                    dataGridView1.DataSource = sourceData;
                                    return true;
                                }
                            }
                            #endregion

                        }
                        else if ((cmb_databasename.SelectedIndex) == 5)
                        {
                            #region 3rd Party
                            if (txt_Dsource.Text.ToLower().Contains("sql server") ||
                                  txt_Dsource.Text.ToLower().Contains("mysql"))
                            {
                                if (txt_servername.Text == "")
                                {
                                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else if (rbSQLAuthentication.Checked && txt_username.Text == "")
                                {
                                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else if (txt_dbname.Text.Trim() == "")
                                {
                                    MessageBox.Show("Select an external data source for importing to list", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                            }
                            else if (txt_Dsource.Text.ToLower().Contains("oracle"))
                            {
                                if (txt_servername.Text == "")
                                {
                                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else if (rbSQLAuthentication.Checked)
                                {
                                    if (txt_username.Text == "")
                                    {
                                        MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                        flag = false;
                                    }
                                }
                            }
                            else if (txt_Dsource.Text.ToLower().Contains("*.mdb") ||
                                txt_Dsource.Text.ToLower().Contains("*.accdb") ||
                                txt_Dsource.Text.ToLower().Contains("*.xls") ||
                                txt_Dsource.Text.ToLower().Contains("*.xlsx") ||
                                 txt_Dsource.Text.ToLower().Contains("*.csv"))
                            {
                                if (txt_servername.Text == "")
                                {
                                    MessageBox.Show("Select a file to import list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                                else if (!System.IO.File.Exists(txt_servername.Text.Trim()))
                                {
                                    MessageBox.Show("Select a valid file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }

                            }
                            else
                            {
                                if (txt_servername.Text.ToLower() == string.Empty)
                                {
                                    MessageBox.Show("Select a file to import list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    flag = false;
                                }
                            }
                            #endregion
                        }
                        else if ((cmb_databasename.SelectedIndex) == 4)
                        {
                            if (txtSrcSiteColl.Text == "")
                            {
                                MessageBox.Show("Source site cannot be empty", "Enter a site URL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                            else if (txtSrcSiteList.Text == "")
                            {
                                MessageBox.Show("Select a valid list to perform this operation", "Select a list", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.GetLogger().WriteToLog("SQLAuthentication", "TabIndex1", ex.Message);
                        MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        flag = false;
                    }
                }
                else if (PageIndex == 2)
                {
                    if (cmb_databasename.SelectedIndex == 0)
                    {
                        #region SQlQueryWizard

                        if (rbWindowsAuthentication.Checked)
                        {
                            connString = "Data Source=" + txt_servername.Text.Trim() + "; Initial Catalog=" + txt_dbname.Text.Trim() +
                                "; Integrated Security=True;";
                            displayConnString = connString;

                        }
                        else if (rbSQLAuthentication.Checked)
                        {
                            connString = new System.Data.SqlClient.SqlConnectionStringBuilder { DataSource = txt_servername.Text.Trim(), InitialCatalog = txt_dbname.Text.Trim(), UserID = txt_username.Text.Trim(), Password = rtf_password.Text.Trim() }.ConnectionString;
                            displayConnString = "Data Source=" + txt_servername.Text.Trim() + "; Initial Catalog=" + txt_dbname.Text.Trim() +
                                "; User ID=" + txt_username.Text.Trim() + ";";
                            ProfileManager objprofiles = new ProfileManager();
                            String[] profile = objprofiles.GetProfiles();

                            if (!objprofiles.IsProfileExists(txt_username.Text.Trim()))
                            {
                                objprofiles.AddProfile(txt_username.Text.Trim(), rtf_password.Text.Trim());
                            }


                        }
                        #endregion
                    }
                    else if (cmb_databasename.SelectedIndex == 6)
                    {
                        loadMappings();
                        try
                        {
                            nullText(); //Checkings
                        }
                        catch (System.Exception ex)
                        {
                            Logger.GetLogger().WriteToLog("FldValidation", "TabIndex4", ex.Message);
                        }
                    }
                    else if (cmb_databasename.SelectedIndex == 1)
                    {
                        if (rbWindowsAuthentication.Checked)
                        {
                            connString = "Data Source=" + txt_servername.Text.Trim() + "; Integrated Security=yes;";
                            displayConnString = connString;
                        }
                        else if (rbSQLAuthentication.Checked)
                        {
                            connString = new System.Data.OracleClient.OracleConnectionStringBuilder { DataSource = txt_servername.Text.Trim(), UserID = txt_username.Text.Trim(), Password = rtf_password.Text.Trim() }.ConnectionString;
                            displayConnString = "Data Source=" + txt_servername.Text.Trim() + "; User ID=" + txt_username.Text.Trim() + ";";

                            ProfileManager objprofiles = new ProfileManager();
                            String[] profile = objprofiles.GetProfiles();

                            if (!objprofiles.IsProfileExists(txt_username.Text.Trim()))
                            {
                                objprofiles.AddProfile(txt_username.Text.Trim(), rtf_password.Text.Trim());
                            }

                        }
                    }
                    else if ((cmb_databasename.SelectedIndex) == 5)
                    {
                        connString = thirdpartyservers(txt_Dsource.Text);
                        ProfileManager objprofiles = new ProfileManager();
                        String[] profile = objprofiles.GetProfiles();
 
                        if (!objprofiles.IsProfileExists(txt_username.Text.Trim()))
                        {
                            objprofiles.AddProfile(txt_username.Text.Trim(), rtf_password.Text.Trim());
                        }
                    }

                    lbl_Conn_string.Text = displayConnString;
                    if (chkDestNewList.Checked && (txtNewListName.Text == "") && radionextNlist.Checked)
                    {
                        ep.SetError(txtNewListName, "List name cannot be null");
                        flag = false;
                    }
                    if (chkDestNewList.Checked && (cmbListTemplates.Text.Trim() == "") && radionextNlist.Checked)
                    {
                        ep.SetError(cmbListTemplates, "List template cannot be null");
                        flag = false;
                    }
                    if (chkNextExstList.Checked && (txtNextExstList.Text.Trim() == ""))
                    {
                        ep.SetError(txtNextExstList, "Select a list to publish");
                        flag = false;
                    }
                    if ((chkPublishFile.Checked) && ((txtsitePath.Text.Trim() == "")))
                    {
                        ep.SetError(txtsitePath, "Export path cannot be empty");
                        flag = false;
                    }
                    if ((chkPublishFile.Checked) && (txtsitePath.Text.Trim() != ""))
                    {
                        try
                        {
                            if (!(Directory.Exists(Path.GetDirectoryName(txtsitePath.Text.Trim()))))
                            {
                                MessageBox.Show("Export path is not valid", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                            }
                        }
                        catch (System.Exception ex)
                        {
                            flag = false;
                            Logger.GetLogger().WriteToLog("frmSPDetails", "fldsvalidation", ex.Message);
                            MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                    if ((chkNextExstList.Checked) && (txtSite.Text.Trim() == ""))
                    {
                        ep.SetError(this.txtSite, "Publish URL cannot be empty");
                        flag = false;
                    }
                    if ((chkNextExstList.Checked) && (txtsiteFile.Text.Trim() == ""))
                    {
                        ep.SetError(this.txtsiteFile, "Publish file name cannot be empty");
                        flag = false;
                    }
                    if ((chkNextExstList.Checked) && txtsiteFile.Text.Trim().IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                    {
                        flag = false;
                        MessageBox.Show("Publish file name contains some invalid characters. Remove them and click Next", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    if (chkDestNewList.Checked)
                    {
                        if (drpListNames.Items.Contains(txtNewListName.Text.Trim()))
                        {
                            MessageBox.Show("List already exists. Specify an unique name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            flag = false;
                        }
                    }
                    if (!(radionextNlist.Checked || chkNextExstList.Checked || chkPublishFile.Checked))
                    {
                        flag = false;
                        MessageBox.Show("Select at least one option to proceed", "Publish", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    if (dr_lstUpdate.Checked && drpListNames.Text.Trim() == string.Empty)
                    {
                        flag = false;
                        ep.SetError(drpListNames, "Select a list to add items or ensure whether the entered site URL and credentials are valid");
                    }

                    if ((cmb_databasename.SelectedIndex) == 4 && radionextNlist.Checked)
                    {
                        loadMappings();
                    }

                }
                else if (PageIndex == 3 && radionextNlist.Checked)
                {
                    try
                    {
                        nullText();
                    }
                    catch (System.Exception ex)
                    {
                        Logger.GetLogger().WriteToLog("FldValidation", "TabIndex4", ex.Message);
                    }
                    string query = string.Empty;

                    if (lbl_Conn_string.Text.Trim() == "")
                    {
                        MessageBox.Show("Connection string cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        flag = false;
                    }
                    if (optquery.Checked)
                    {
                        if (txt_query.Text.Trim() != "")
                        {
                            if (!(cmb_databasename.SelectedIndex == 1))
                            {
                                query = txt_query.Text.Trim();
                                Match fromMatch = Regex.Match(query, @"\bfrom\b", RegexOptions.IgnoreCase);
                                if (fromMatch.Success)
                                {
                                    countQuery = "select count(*) " + query.Substring(fromMatch.Index);
                                }
                            }
                            else
                            {
                                query = txt_query.Text.Trim();
                                Match fromMatch = Regex.Match(query, @"\bfrom\b", RegexOptions.IgnoreCase);
                                if (fromMatch.Success)
                                {
                                    countQuery = "select count(*) " + query.Substring(fromMatch.Index);
                                }

                            }

                        }
                        else
                        {
                            MessageBox.Show("Query cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            flag = false;
                        }
                    }
                    if (optstoreproc.Checked)
                    {
                        if (txt_stp.Text.Trim() != "")
                        {
                            if (!(cmb_databasename.SelectedIndex == 1))
                            {
                                query = txt_stp.Text.Trim();
                                Match fromMatch = Regex.Match(query, @"\bfrom\b", RegexOptions.IgnoreCase);
                                if (fromMatch.Success)
                                {
                                    countQuery = "select count(*) " + query.Substring(fromMatch.Index);
                                }
                            }
                            else
                            {
                                query = txt_stp.Text.Trim();
                                Match fromMatch = Regex.Match(query, @"\bfrom\b", RegexOptions.IgnoreCase);
                                if (fromMatch.Success)
                                {
                                    countQuery = "select count(*) " + query.Substring(fromMatch.Index);
                                }

                            }
                        }
                        else
                        {
                            MessageBox.Show("Query cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            flag = false;
                        }
                    }

                    if (countQuery == string.Empty)
                    {
                        if (!(cmb_databasename.SelectedIndex == 1))
                        {

                            Match fromMatch = Regex.Match(query, @"\bfrom\b", RegexOptions.IgnoreCase);
                            if (fromMatch.Success)
                            {
                                countQuery = "select count(*) " + query.Substring(fromMatch.Index);
                            }

                        }
                        else
                        {

                            Match fromMatch = Regex.Match(query, @"\bfrom\b", RegexOptions.IgnoreCase);
                            if (fromMatch.Success)
                            {
                                countQuery = "select count(*) " + query.Substring(fromMatch.Index);
                            }
                        }
                    }

                    if ((lbl_Conn_string.Text.Trim() != "") && (query != ""))
                    {
                        try
                        {
                            interfaceclass obj = new interfaceclass();
                            string queryerr = obj.querysyntax(query, connString, cmb_databasename.SelectedIndex);
                            if (queryerr == "")
                            {
                                flag = true;
                                loadMappings();
                            }
                            else
                            {
                                flag = false;
                                MessageBox.Show(queryerr, "Query", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            }
                        }

                        catch (System.Exception ex)
                        {
                            Logger.GetLogger().WriteToLog("frmSPDetails", "Fldsvalidation_QueryVerify", ex.Message);
                            flag = false;
                        }
                    }
                }
                else if (PageIndex == 3 && (chkNextExstList.Checked || chkPublishFile.Checked))
                {
                    try
                    {
                        nullText(); //Checkings
                    }
                    catch (System.Exception ex)
                    {
                        Logger.GetLogger().WriteToLog("FldValidation", "TabIndex4", ex.Message);
                    }
                    if (lbl_Conn_string.Text.Trim() == "")
                    {
                        MessageBox.Show("Connection string cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        flag = false;
                    }
                    if (optquery.Checked)
                    {
                        if (txt_query.Text.Trim() == "")
                        {
                            MessageBox.Show("Query cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            flag = false;
                        }
                    }
                    if (optstoreproc.Checked)
                    {
                        if (txt_stp.Text.Trim() == "")
                        {
                            MessageBox.Show("Query cannot be empty", "Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            flag = false;
                        }
                    }
                }
                else if (PageIndex == 4 && radionextNlist.Checked)
                {
                    loadMappings();
                    try
                    {
                        nullText(); //Checkings
                    }
                    catch (System.Exception ex)
                    {
                        Logger.GetLogger().WriteToLog("FldValidation", "TabIndex4", ex.Message);
                    }
                }
                else if (PageIndex == 4 && (chkNextExstList.Checked || chkPublishFile.Checked))
                {
                    try
                    {
                        nullText(); //Checkings
                    }
                    catch (System.Exception ex)
                    {
                        Logger.GetLogger().WriteToLog("FldValidation", "TabIndex4", ex.Message);
                    }
                }
                else if (PageIndex == 5)
                {
                    try
                    {
                        int selectedreferenceColumns = 0;


                        for (int j = 0; j <= dataGridView_ColumnMappings.Rows.Count - 1; j++)
                        {
                            try
                            {
                                if (chkDestNewList.Checked)
                                {
                                    DataGridViewCheckBoxCell chkcell = dataGridView_ColumnMappings.Rows[j].Cells[3] as DataGridViewCheckBoxCell;
                                    if (chkcell.Value != null)
                                    {
                                        if (chkcell.Value.ToString().ToLower() == "true")
                                        {
                                            selectedreferenceColumns++;
                                        }
                                    }

                                }
                                else
                                {
                                    DataGridViewCheckBoxCell chkcell = dataGridView_ColumnMappings.Rows[j].Cells[2] as DataGridViewCheckBoxCell;

                                    if (chkcell.Value != null)
                                    {
                                        if (chkcell.Value.ToString().ToLower() == "true")
                                        {
                                            selectedreferenceColumns++;
                                        }
                                    }
                                }

                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("MappingColumns", "Tab7_ColumnMappings", ex.Message + " i=" + j);
                            }
                        }

                        string errors = checkerrors();

                        if (errors == string.Empty)
                        {
                            if (selectedreferenceColumns == 0)
                            {
                                MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                flag = false;
                                return false;
                            }
                            try
                            {
                                nullText(); //Checkings
                            }
                            catch (System.Exception ex)
                            {
                                Logger.GetLogger().WriteToLog("FldValidation", "TabIndex8", ex.Message);
                            }
                            flag = true;
                            return true;
                        }
                        else
                        {
                            flag = false;
                            MessageBox.Show(errors, "Mappings Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }
                    catch (System.Exception ex)
                    {
                        Logger.GetLogger().WriteToLog("fldValidation", "fldValidation_Tab7", ex.Message);
                        flag = false;
                    }
                }

            }
            catch (System.ArgumentException argex)
            {
                Logger.GetLogger().WriteToLog("btnNext_Validation", "fldsValidation", argex.Message);
                MessageBox.Show("Invalid URI: The format of the URI could not be determined.", "Context", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                flag = false;
            }
            catch (System.Exception ex)
            {
                Logger.GetLogger().WriteToLog("btnNext_Validation", "fldsValidation", ex.Message);
                MessageBox.Show("Ensure whether the entered SharePoint URL is valid", "Context", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                flag = false;
            }
            return flag;
        }
        #endregion
    }
}
