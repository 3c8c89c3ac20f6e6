using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using System.Net;
using System.Web.Services;
using System.Management.Automation;
using System.ServiceModel;
using System.Security.Policy;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using Microsoft.SharePoint.Client.Taxonomy;

namespace ExternalConnector
{
    public partial class frmSPDetails : System.Windows.Forms.Form
    {

        // Method to to retrieve list collection from SP Source.
        private void editModeSrcList(string val)
        {
            Loading load = new Loading();
            if (txtSrcSiteURL.Text != "")
            {
                try
                {
                    using (ClientContext ctx = new ClientContext(txtSrcSiteURL.Text.Trim()))
                    {
                    if (rdbSrcOffice.SelectedIndex == 0)
                    {
                        //Windows Auth Credentials for SP Source.
                        try
                        {

                            if (txtSrcUserName.Text == "")
                            {
                                System.Windows.Forms.MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            }
                            else
                            {
                                if (txtSrcPassword.Text == "StoredCredentials")
                                {
                                    ctx.Credentials = CredentialCache.DefaultCredentials  ;

                                }
                                else
                                {
                                    if (txtSrcUserName.Text.Trim().Contains("\\"))
                                    {
                                        string[] slash = txtSrcUserName.Text.Trim().Split('\\');
                                        ctx.Credentials = new NetworkCredential(slash[1], txtSrcPassword.Text.Trim(), slash[0]);
                                    }
                                    else
                                    {
                                        ctx.Credentials = new NetworkCredential(txtSrcUserName.Text.Trim(), txtSrcPassword.Text.Trim());
                                    }
                                    System.Net.ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(ValidateServerCertificate);
                                    try
                                    {
                                        ctx.ExecutingWebRequest += (objsender, obje) =>
                                        {
                                            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");

                                        };
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.GetInstance().WriteToLog("frmSPDetails", "editModeSrcList()", ex.Message);
                                    }

                                    ProfileManager profileManager = new ProfileManager();
                                    string[] existsProfiles = profileManager.GetProfiles();
                                    if (!profileManager.IsProfileExists(txtSrcUserName.Text.Trim()))
                                    {
                                        try
                                        {
                                            profileManager.AddProfile(txtSrcUserName.Text.Trim(), txtSrcPassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.GetInstance().WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", ex.Message);
                                        }
                                    }

                                }

                                Web web = ctx.Web;

                                ListCollection oLists = web.Lists;
                                ctx.Load(oLists);
                                ctx.ExecuteQuery();
                                drpSrcListCollection.Items.Clear();
                                foreach (List oList in oLists)
                                {
                                    try
                                    {
                                        if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && oList.Hidden == false)
                                        {
                                            drpSrcListCollection.Items.Add(oList.Title);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.GetInstance().WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", ex.Message);
                                    }
                                }
                                if (isEditMode)
                                {
                                    int index = drpSrcListCollection.Items.IndexOf(val);
                                    drpSrcListCollection.SelectedIndex = index;
                                }
                               
                                else if (drpSrcListCollection.Items.Count > 0)
                                {
                                    drpSrcListCollection.SelectedIndex = 0;
                                }
                                
                            }

                        }
                        catch (NullReferenceException nullex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_FedAuth", "TabIndex0", nullex.Message);
                            System.Windows.Forms.MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }

                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", ex.Message);
                            System.Windows.Forms.MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }

                    //Forms auth details for SP 15 Onpremise
                    else if (rdbSrcOffice.SelectedIndex == 1)
                    {
                        try
                        {
                            if (txtSrcUserName.Text == "")
                            {
                                System.Windows.Forms.MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            }
                            else
                            {
                                if (txtSrcPassword.Text == "StoredCredentials")
                                {
                                    ctx.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    ctx.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                    ctx.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(txtSrcUserName.Text.Trim(), txtSrcPassword.Text.Trim());
                                    ProfileManager profileManager = new ProfileManager();
                                    string[] existsProfiles = profileManager.GetProfiles();
                                    if (!profileManager.IsProfileExists(txtSrcUserName.Text.Trim()))
                                    {
                                        try
                                        {
                                            profileManager.AddProfile(txtSrcUserName.Text.Trim(), txtSrcPassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.GetInstance().WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", ex.Message);
                                        }
                                    }

                                }
                                Web web = ctx.Web;

                                ListCollection oLists = web.Lists;
                                ctx.Load(oLists);
                                ctx.ExecuteQuery();
                                drpSrcListCollection.Items.Clear();
                                foreach (List oList in oLists)
                                {
                                    try
                                    {
                                        if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && oList.Hidden == false)
                                        {
                                            drpSrcListCollection.Items.Add(oList.Title);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.GetInstance().WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", ex.Message);
                                    }
                                }

                                if (isEditMode)
                                {
                                    int index = drpSrcListCollection.Items.IndexOf(val);
                                    drpSrcListCollection.SelectedIndex = index;
                                }
                                else if (drpSrcListCollection.Items.Count > 0)
                                {
                                    drpSrcListCollection.SelectedIndex = 0;
                                }
                            }
                        }
                        catch (NullReferenceException nullex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_FedAuth", "TabIndex0", nullex.Message);
                            System.Windows.Forms.MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", ex.Message);
                            System.Windows.Forms.MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }

                    }

                    //Forms auth details for SP 365 Online
                    else if (rdbSrcOffice.SelectedIndex == 2)
                    {

                        try
                        {
                            if (txtSrcUserName.Text == "")
                            {
                                System.Windows.Forms.MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            }
                            else
                            {
                                if (txtSrcPassword.Text == "StoredCredentials")
                                {
                                    ctx.Credentials = CredentialCache.DefaultCredentials;

                                }
                                else
                                {
                                    System.Security.SecureString passWord = new System.Security.SecureString();
                                    foreach (char ch in txtSrcPassword.Text.Trim())
                                    {
                                        passWord.AppendChar(ch);
                                    }
                                    ctx.Credentials = new SharePointOnlineCredentials(txtSrcUserName.Text.Trim(), passWord);
                                    ProfileManager profileManager = new ProfileManager();
                                    string[] existsProfiles = profileManager.GetProfiles();
                                    if (!profileManager.IsProfileExists(txtSrcUserName.Text.Trim()))
                                    {
                                        try
                                        {
                                            profileManager.AddProfile(txtSrcUserName.Text.Trim(), txtSrcPassword.Text.Trim());
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.GetInstance().WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", ex.Message);
                                        }
                                    }
                                }
                                Web web = ctx.Web;

                                ListCollection oLists = web.Lists;
                                ctx.Load(oLists);
                                ctx.ExecuteQuery();
                                drpSrcListCollection.Items.Clear();
                                foreach (List oList in oLists)
                                {
                                    try
                                    {
                                        if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && oList.Hidden == false)
                                        {
                                            drpSrcListCollection.Items.Add(oList.Title);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.GetInstance().WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", ex.Message);
                                    }
                                }
                                if (isEditMode)
                                {
                                    int index = drpSrcListCollection.Items.IndexOf(val);
                                    drpSrcListCollection.SelectedIndex = index;
                                }
                                else if (drpSrcListCollection.Items.Count > 0)
                                {
                                    drpSrcListCollection.SelectedIndex = 0;
                                }

                            }
                        }
                        catch (NullReferenceException nullex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_FedAuth", "TabIndex0", nullex.Message);
                            System.Windows.Forms.MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", ex.Message);
                            System.Windows.Forms.MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }

                    }

                    else if (rdbSrcOffice.SelectedIndex == 3)
                    {
                        try
                        {
                            string url = txtSrcSiteURL.Text.Trim();
                            srcCollection = GetAuthenticatedCookies(url);

                            if (srcCollection == null)
                            {
                                srcCollection = GetAuthenticatedCookies(url, url, this, false);
                            }
                            ctx.ExecutingWebRequest += delegate(object srcsender, WebRequestEventArgs reqe)
                            {
                                reqe.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                reqe.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                                foreach (Cookie cookie1 in srcCollection)
                                    reqe.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie1);
                            };

                            Web web = ctx.Web;

                            ListCollection oLists = web.Lists;
                            ctx.Load(oLists);
                            ctx.ExecuteQuery();
                            drpSrcListCollection.Items.Clear();
                            foreach (List oList in oLists)
                            {
                                try
                                {
                                    if (oList.BaseType == BaseType.GenericList && oList.BaseTemplate != 600 && oList.Hidden == false)
                                    {
                                        drpSrcListCollection.Items.Add(oList.Title);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    Logger.GetInstance().WriteToLog("fldVal_drpSrcListCollection_Add", "TabIndex2", ex.Message);
                                }
                            }

                            if (isEditMode)
                            {
                                int index = drpSrcListCollection.Items.IndexOf(val);
                                drpSrcListCollection.SelectedIndex = index;
                            }
                            else if (drpSrcListCollection.Items.Count > 0)
                            {
                                drpSrcListCollection.SelectedIndex = 0;
                            }
                        }
                        catch (NullReferenceException nullex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_FedAuth", "TabIndex0", nullex.Message);
                            System.Windows.Forms.MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("fldValidation_rdbFedAuth", "TabIndex2", ex.Message);

                            System.Windows.Forms.MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }

                    try
                    {
                        ctx.Load(ctx.Web, s => s.Title);
                        ctx.ExecuteQuery();
                    }
                    catch (Exception ex)
                    {
                        Logger.GetInstance().WriteToLog("fldValidation_SrcContextLoad", "TabIndex2", ex.Message);
                    }
                    }

                }
                catch (Exception ex)
                {
                    Logger.GetInstance().WriteToLog("fldValidation_SrcContextLoad", "TabIndex2", ex.Message);
                    System.Windows.Forms.MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Source site URL cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
    }
}
