using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using System.IO;
using System.Data;
using System.Net;
using System.ServiceModel;
using System.Security;
using System.Security.Cryptography;
using Microsoft.SharePoint.Client;
using System.Management;
using System.Collections;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using Microsoft.Win32;

namespace ExternalConnector
{
    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {
        private void validateSite()
        {
            isSiteValid = false;
            if (textBoxSiteUrl.Text != "")
            {
                try
                {
                    using (ClientContext clientContext = new ClientContext(textBoxSiteUrl.Text.Trim()))
                    {

                    if (comboBoxAuthentication.SelectedIndex == 0)
                    {
                        try
                        {
                            if (cmbSharePointUserName.Text == "")
                            {
                                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                if (textBoxSitePassword.Text == "StoredCredentials")
                                {
                                    clientContext.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    if (cmbSharePointUserName.Text.Trim().Contains("\\"))
                                    {
                                        string[] userID = (cmbSharePointUserName.Text.Trim()).Split('\\');
                                        clientContext.Credentials = new NetworkCredential(userID[1], textBoxSitePassword.Text.Trim(), userID[0]);
                                    }
                                    else
                                    {
                                        clientContext.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                                    }
                                    // SSL Certificate Error Check code
                                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(OnRemoteCertificateValidationCallback);
                                    //End SSL Certificate Error Check code
                                    try
                                    {
                                        clientContext.ExecutingWebRequest += (objsender, obje) =>
                                        {
                                            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                        };
                                    }
                                    catch (Exception err)
                                    {
                                        ErrMsg.CreateErrorLog().WriteToLog("SPToDataSource", "editModeSrcList()", err.Message);
                                    }

                                    ProfileManager obj = new ProfileManager();
                                    string[] profiles = obj.GetProfiles();

                                    if (!obj.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                                    {
                                        try
                                        {
                                            obj.AddProfile(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                                        }
                                        catch (Exception err)
                                        {
                                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", err.Message);
                                        }
                                    }
                                }
                                Web web = clientContext.Web;
                                ListCollection lstColl = web.Lists;
                                clientContext.Load(lstColl);
                                clientContext.ExecuteQuery();
                                comboBoxLibrary.Items.Clear();
                                foreach (List lst in lstColl)
                                {
                                    try
                                    {
                                        if (lst.BaseType == BaseType.DocumentLibrary && !lst.IsApplicationList && lst.BaseTemplate != 600 && !lst.Hidden)
                                        {
                                            comboBoxLibrary.Items.Add(lst.Title);
                                        }
                                    }
                                    catch (Exception err)
                                    {
                                        ErrMsg.CreateErrorLog().WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", err.Message);
                                    }
                                }
                                if (isEditMode == false && comboBoxLibrary.Items.Count > 0)
                                {
                                    comboBoxLibrary.SelectedIndex = 0;
                                }
                                isSiteValid = true;
                            }
                        }
                        catch (NullReferenceException err)
                        {
                            isSiteValid = false;
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_FedAuth", "TabIndex0", err.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        catch (Exception err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", err.Message);
                            MessageBox.Show(err.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                    }
                    else if (comboBoxAuthentication.SelectedIndex == 1)
                    {
                        try
                        {
                            if (cmbSharePointUserName.Text == "")
                            {
                                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                if (textBoxSitePassword.Text == "StoredCredentials")
                                {
                                    clientContext.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                    clientContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());

                                    ProfileManager obj = new ProfileManager();
                                    string[] profiles = obj.GetProfiles();

                                    if (!obj.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                                    {
                                        try
                                        {
                                            obj.AddProfile(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                                        }
                                        catch (Exception err)
                                        {
                                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", err.Message);
                                        }
                                    }
                                }
                                Web web = clientContext.Web;
                                ListCollection lstColl = web.Lists;
                                clientContext.Load(lstColl);
                                clientContext.ExecuteQuery();
                                comboBoxLibrary.Items.Clear();
                                foreach (List lst in lstColl)
                                {
                                    try
                                    {
                                        if (lst.BaseType == BaseType.DocumentLibrary && !lst.IsApplicationList && lst.BaseTemplate != 600 && !lst.Hidden)
                                        {
                                            comboBoxLibrary.Items.Add(lst.Title);
                                        }
                                    }
                                    catch (Exception err)
                                    {
                                        ErrMsg.CreateErrorLog().WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", err.Message);
                                    }
                                }
                                if (isEditMode == false && comboBoxLibrary.Items.Count > 0)
                                {
                                    comboBoxLibrary.SelectedIndex = 0;
                                }
                                isSiteValid = true;
                            }
                        }
                        catch (NullReferenceException err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_FedAuth", "TabIndex0", err.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        catch (Exception err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", err.Message);
                            MessageBox.Show(err.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                    }
                    else if (comboBoxAuthentication.SelectedIndex == 2)
                    {
                        try
                        {
                            if (cmbSharePointUserName.Text == "")
                            {
                                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                if (textBoxSitePassword.Text == "StoredCredentials")
                                {
                                    clientContext.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    SecureString secPassword = new SecureString();
                                    string originalPassword = textBoxSitePassword.Text.Trim();
                                    
                                    foreach (Char c in originalPassword)
                                        secPassword.AppendChar(c);
                                   
                                    clientContext.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), secPassword);
                                    ProfileManager obj = new ProfileManager();
                                    string[] profiles = obj.GetProfiles();

                                    if (!obj.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                                    {
                                        try
                                        {
                                            obj.AddProfile(cmbSharePointUserName.Text.Trim(), textBoxSitePassword.Text.Trim());
                                        }
                                        catch (Exception err)
                                        {
                                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", err.Message);
                                        }
                                    }
                                }
                                Web web = clientContext.Web;
                                ListCollection lstColl = web.Lists;
                                clientContext.Load(lstColl);
                                clientContext.ExecuteQuery();
                                
                                comboBoxLibrary.Items.Clear();
                                foreach (List lst in lstColl)
                                {
                                    try
                                    {
                                        if (lst.BaseType == BaseType.DocumentLibrary && !lst.IsApplicationList && lst.BaseTemplate != 600 && !lst.Hidden)
                                        {
                                            comboBoxLibrary.Items.Add(lst.Title);
                                        }
                                    }
                                    catch (Exception err)
                                    {
                                        ErrMsg.CreateErrorLog().WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", err.Message);
                                    }
                                }
                                if (isEditMode == false && comboBoxLibrary.Items.Count > 0)
                                {
                                    comboBoxLibrary.SelectedIndex = 0;
                                }
                                isSiteValid = true;
                            }
                        }
                        catch (NullReferenceException err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_FedAuth", "TabIndex0", err.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        catch (Exception err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", err.Message);
                            MessageBox.Show(err.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                    }
                    else if (comboBoxAuthentication.SelectedIndex == 3)
                    {
                        try
                        {
                            string targetSite = textBoxSiteUrl.Text.Trim();
                            coll = GetAuthenticatedCookies(targetSite);
                            if (coll == null) coll = GetAuthenticatedCookies(targetSite, targetSite, this,false);
                            clientContext.ExecutingWebRequest += delegate(object srcsender, WebRequestEventArgs reqe)
                            {
                                reqe.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                reqe.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                                foreach (Cookie c in coll)
                                {
                                    reqe.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
                                }
                            };

                            Web web = clientContext.Web;
                            ListCollection lstColl = web.Lists;
                            clientContext.Load(lstColl);
                            clientContext.ExecuteQuery();

                            comboBoxLibrary.Items.Clear();
                            foreach (List lst in lstColl)
                            {
                                try
                                {
                                    if (lst.BaseType == BaseType.DocumentLibrary && !lst.IsApplicationList && lst.BaseTemplate != 600 && !lst.Hidden)
                                    {
                                        comboBoxLibrary.Items.Add(lst.Title);
                                    }
                                }
                                catch (Exception err)
                                {
                                    ErrMsg.CreateErrorLog().WriteToLog("fldVal_drpSrcListCollection_Add", "TabIndex2", err.Message);
                                }
                            }

                            if (isEditMode == false && comboBoxLibrary.Items.Count > 0)
                            {
                                comboBoxLibrary.SelectedIndex = 0;
                            }
                            isSiteValid = true;
                        }
                        catch (NullReferenceException err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_FedAuth", "TabIndex0", err.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        catch (Exception err)
                        {
                            ErrMsg.CreateErrorLog().WriteToLog("fldValidation_rdbFedAuth", "TabIndex2", err.Message);
                            MessageBox.Show(err.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                    }

                    try
                    {
                        if (isSiteValid)
                        {
                            if (Product.EvalType == Product.EvalTypeEnum.Eval)
                            {
                                string evalpath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                                if (!Directory.Exists(evalpath))
                                {
                                    Directory.CreateDirectory(evalpath);
                                }
                                string evalfile = string.Format(@"{0}\\eval.xml", evalpath);
                                if (!System.IO.File.Exists(evalfile))
                                {
                                    try
                                    {
                                        if (MessageBox.Show("You have selected " + textBoxSiteUrl.Text.Trim() + " for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period. Do you wish to continue?", "Evaluation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                                        {
                                            DataTable evaldetails = new DataTable("EvalDetail");
                                            // Create new DataColumn, set DataType,ColumnName
                                            // and add to DataTable.
                                            evaldetails.Columns.Add("Site");
                                            // Create new DataRow objects and add to DataTable.
                                            DataRow row = evaldetails.NewRow();
                                            clientContext.Load(clientContext.Site, s => s.Url);
                                            clientContext.ExecuteQuery();
                                            row["Site"] = Utility.Encrypt(clientContext.Site.Url);
                                            evaldetails.Rows.Add(row);
                                            evaldetails.WriteXml(evalfile);
                                        }
                                        else
                                        {
                                            isSiteValid = false;
                                        }
                                    }
                                    catch (Exception err)
                                    {
                                        ErrMsg.CreateErrorLog().WriteToLog("DbToSPLibrary", "EvalSiteWrite", err.Message);
                                    }
                                }
                                else
                                {
                                    try
                                    {
                                        XDocument xdoc = XDocument.Load(evalfile);
                                        IEnumerable<XElement> EvalDetails = xdoc.Descendants("EvalDetail");
                                        foreach (var eval in EvalDetails)
                                        {
                                            try
                                            {
                                                string evalsiteURL = eval.Element("Site").Value;
                                                string str = Utility.Decrypt(evalsiteURL);
                                                string siteURL = str.TrimEnd('/');
                                                clientContext.Load(clientContext.Site, s => s.Url);
                                                clientContext.ExecuteQuery();
                                                if (string.Equals((clientContext.Site.Url).TrimEnd('/'), siteURL, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    isSiteValid = true;
                                                }
                                                else
                                                {
                                                    isSiteValid = false;
                                                    MessageBox.Show("You have already selected a site collection " + siteURL + " for evaluation. Evaluation license allows only a single site collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period.", "Evaluation Limit", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                                }
                                            }
                                            catch (Exception err)
                                            {
                                                ErrMsg.CreateErrorLog().WriteToLog("DbToSPLibrary", "EvalSiteRead", err.Message);
                                            }
                                        }

                                    }
                                    catch (Exception err)
                                    {
                                        ErrMsg.CreateErrorLog().WriteToLog("DbToSPLibrary", "EvalSiteRead", err.Message);
                                    }
                                }
                            }
                        }
                        if (isSiteValid)
                        {
                            clientContext.Load(clientContext.Web, s => s.Title);
                            clientContext.ExecuteQuery();
                        }
                    }
                    catch (Exception err)
                    {
                        ErrMsg.CreateErrorLog().WriteToLog("fldValidation_SrcContextLoad", "TabIndex2", err.Message);
                    }
                    }
                }
                catch (Exception err)
                {
                    ErrMsg.CreateErrorLog().WriteToLog("fldValidation_SrcContextLoad", "TabIndex2", err.Message);
                    MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            else
            {
                MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        // Display login modal dialog and return true CookieCollection value.
        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl, string loginPageUrl, System.Windows.Forms.Form parentWindow, bool isSecondAttempt)
        {
            using (ClaimsWebAuth w = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                if (parentWindow == null)
                {
                    claimsCookies = w.Show(isSecondAttempt);
                }
                else
                {
                    claimsCookies = w.Show(parentWindow, isSecondAttempt);
                }
                cookieString = w.CookieString;
            }
            return claimsCookies;
        }

        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            if (claimsCookies == null)
            {
                return null;
            }
            else
            {
                ClientContext ctx = new ClientContext(targetSiteUrl);
                try
                {
                    ctx.ExecutingWebRequest += delegate(object sender, WebRequestEventArgs e)
                    {
                        System.Net.CookieContainer cc = new System.Net.CookieContainer();
                        e.WebRequestExecutor.WebRequest.CookieContainer = cc;
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (Cookie c in claimsCookies)
                        {
                            cc.Add(c);
                        }
                    };
                }
                catch
                {
                    if (ctx != null)
                        ctx.Dispose();
                    throw;
                }
                return ctx;
            }
        }

        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (ClaimsWebAuth w = new ClaimsWebAuth())
            {
                claimsCookies = w.ExtractAuthCookiesFromUrl(url);
                cookieString = w.CookieString;
            }
            return claimsCookies;
        }

        private bool OnRemoteCertificateValidationCallback(object sender, System.Security.Cryptography.X509Certificates.X509Certificate cert, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }
        //End Certificate Validation
}
}
