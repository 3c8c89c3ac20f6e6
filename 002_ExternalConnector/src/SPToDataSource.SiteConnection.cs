using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Authentication;
using System.Net;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using SP = Microsoft.SharePoint.Client;
using IWIN = System.Security.Principal.WindowsIdentity;
using System.Web;
using System.Net.Security;
using System.Runtime.Serialization.Json;
using System.Xml.Linq;

namespace ExternalConnector
{
    public partial class SPToDataSource : System.Windows.Forms.Form
    {
        private void fldValidation_SrcContextLoad()
        {
            isSiteValid = false;
            if (txtSharePointSiteUrl.Text != "")
            {
                try
                {
                    using (var srcContext = new ClientContext(txtSharePointSiteUrl.Text.Trim()))
                    {

                    if (cmbSharePointAuthentication.SelectedIndex == 0)
                    {
                        #region Validation for SP On-premises

                        try
                        {
                            if (cmbSharePointUserName.Text == "")
                            {
                                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                if (txtSharePointPassword.Text == "StoredCredentials")
                                {
                                    srcContext.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    //Network domain name\user name and password
                                    if (cmbSharePointUserName.Text.Trim().Contains("\\"))
                                    {
                                        string[] credentials = cmbSharePointUserName.Text.Trim().Split('\\');
                                        srcContext.Credentials = new NetworkCredential(credentials[1], txtSharePointPassword.Text.Trim(), credentials[0]);
                                    }
                                    else
                                    {
                                        srcContext.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                    }

                                    ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(ValidateServerCertificate);
                                    try
                                    {
                                        srcContext.ExecutingWebRequest +=
                                            delegate(object objsender, WebRequestEventArgs obje)
                                            {
                                                obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                            };
                                    }
                                    catch (Exception exp)
                                    {
                                        Util ut = Util.getInstance();
                                        ut.WriteToLog("SPToDataSource", "editModeSrcList()", exp.Message);
                                    }

                                    ProfileManager profMgr = new ProfileManager();
                                    string[] str = profMgr.GetProfiles();

                                    if (!(profMgr.IsProfileExists(cmbSharePointUserName.Text.Trim())))
                                    {
                                        try
                                        {
                                            profMgr.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }
                                        catch (Exception exp)
                                        {
                                            Util ut = Util.getInstance();
                                            ut.WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", exp.Message);
                                        }
                                    }
                                }

                                Microsoft.SharePoint.Client.Web web = srcContext.Web;
                                ListCollection lstColl = web.Lists;
                                srcContext.Load(lstColl);
                                srcContext.ExecuteQuery();
                                cmbSharePointList.Items.Clear();
                                foreach (Microsoft.SharePoint.Client.List lst in lstColl)
                                {
                                    try
                                    {
                                        if (lst.BaseType == Microsoft.SharePoint.Client.BaseType.GenericList && lst.BaseTemplate != 600 && !lst.Hidden)
                                        {
                                            cmbSharePointList.Items.Add(lst.Title);
                                        }

                                    }
                                    catch (Exception exp)
                                    {
                                        Util ut = Util.getInstance();
                                        ut.WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", exp.Message);
                                        return;
                                    }

                                }
                                if (isEditMode)
                                {
                                }
                                else
                                {
                                    if (cmbSharePointList.Items.Count > 0) cmbSharePointList.SelectedIndex = 0;
                                }                                
                                isSiteValid = true;
                            }

                        }

                        catch (System.NullReferenceException nre)
                        {
                            isSiteValid = false;
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_FedAuth", "TabIndex0", nre.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        catch (Exception exp)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", exp.Message);
                            MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }

                        #endregion
                    }
                    else if (cmbSharePointAuthentication.SelectedIndex == 1)
                    {
                        #region Validation for SP on Cloud

                        try
                        {
                            if (cmbSharePointUserName.Text == "")
                            {
                                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                if (txtSharePointPassword.Text == "StoredCredentials")
                                {
                                    srcContext.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    srcContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                                    srcContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());

                                    ProfileManager profMgr = new ProfileManager();
                                    string[] str = profMgr.GetProfiles();

                                    if (!(profMgr.IsProfileExists(cmbSharePointUserName.Text.Trim())))
                                    {
                                        try
                                        {
                                            profMgr.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }
                                        catch (Exception exp)
                                        {
                                            Util ut = Util.getInstance();
                                            ut.WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", exp.Message);
                                        }
                                    }
                                }

                                Microsoft.SharePoint.Client.Web web = srcContext.Web;
                                ListCollection lstColl = web.Lists;
                                srcContext.Load(lstColl);
                                srcContext.ExecuteQuery();
                                cmbSharePointList.Items.Clear();
                                foreach (Microsoft.SharePoint.Client.List lst in lstColl)
                                {
                                    try
                                    {
                                        if (lst.BaseType == Microsoft.SharePoint.Client.BaseType.GenericList && lst.BaseTemplate != 600 && !lst.Hidden)
                                        {
                                            cmbSharePointList.Items.Add(lst.Title);
                                        }

                                    }
                                    catch (Exception exp)
                                    {
                                        Util ut = Util.getInstance();
                                        ut.WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", exp.Message);
                                        return;
                                    }

                                }
                                if (isEditMode)
                                {
                                }
                                else
                                {
                                    if (cmbSharePointList.Items.Count > 0) cmbSharePointList.SelectedIndex = 0;
                                }                                
                                isSiteValid = true;
                            }

                        }

                        catch (System.NullReferenceException nre)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_FedAuth", "TabIndex0", nre.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        catch (Exception exp)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", exp.Message);
                            MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        #endregion
                    }
                    else if (cmbSharePointAuthentication.SelectedIndex == 2)
                    {
                        #region Validation for Sp On Cloud(Office 365)
                        try
                        {

                            if (cmbSharePointUserName.Text == "")
                            {
                                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                if (txtSharePointPassword.Text == "StoredCredentials")
                                {
                                    srcContext.Credentials = CredentialCache.DefaultCredentials;
                                }
                                else
                                {
                                    SecureString securedPassword = new SecureString();
                                    string pwd = txtSharePointPassword.Text.Trim();
                                    for (int i = 0; i < pwd.Length; i++)
                                    {
                                        char passwordChar = pwd[i];
                                        securedPassword.AppendChar(passwordChar);
                                    }
                                    srcContext.Credentials = new SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), securedPassword);

                                    ProfileManager profMgr = new ProfileManager();
                                    string[] str = profMgr.GetProfiles();

                                    if (!(profMgr.IsProfileExists(cmbSharePointUserName.Text.Trim())))
                                    {
                                        try
                                        {
                                            profMgr.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                                        }
                                        catch (Exception exp)
                                        {
                                            Util ut = Util.getInstance();
                                            ut.WriteToLog("fldValidation_SrcProfileAdd", "TabIndex2", exp.Message);
                                        }
                                    }
                                }

                                Microsoft.SharePoint.Client.Web web = srcContext.Web;
                                ListCollection lstColl = web.Lists;
                                srcContext.Load(lstColl);
                                srcContext.ExecuteQuery();
                                cmbSharePointList.Items.Clear();
                                foreach (Microsoft.SharePoint.Client.List lst in lstColl)
                                {
                                    try
                                    {
                                        if (lst.BaseType == Microsoft.SharePoint.Client.BaseType.GenericList && lst.BaseTemplate != 600 && !lst.Hidden)
                                        {
                                            cmbSharePointList.Items.Add(lst.Title);
                                        }

                                    }
                                    catch (Exception exp)
                                    {
                                        Util ut = Util.getInstance();
                                        ut.WriteToLog("fldValidation_drpSrcListColl_Add", "TabIndex2", exp.Message);
                                        return;
                                    }

                                }
                                if (isEditMode)
                                {
                                }
                                else
                                {
                                    if (cmbSharePointList.Items.Count > 0) cmbSharePointList.SelectedIndex = 0;
                                }                                
                                isSiteValid = true;
                            }

                        }
                        catch (System.NullReferenceException nre)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_FedAuth", "TabIndex0", nre.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        catch (Exception exp)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_rdbSrcWnd", "TabIndex2", exp.Message);
                            MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        #endregion
                    }
                    else if (cmbSharePointAuthentication.SelectedIndex == 3)
                    {
                        #region Validation for SP Online (claims-based URL)

                        try
                        {
                            string cookieURL = txtSharePointSiteUrl.Text.Trim();
                            claimsCookies = GetAuthenticatedCookies(cookieURL);
                            if (claimsCookies == null)
                            {
                                claimsCookies = GetAuthenticatedCookies(cookieURL, cookieURL, this, false);
                            }

                            srcContext.ExecutingWebRequest +=
                                delegate(object srcsender, WebRequestEventArgs reqe)
                                {
                                    reqe.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                    reqe.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                                    foreach (Cookie cookie in claimsCookies)
                                    {
                                        reqe.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                    }
                                };

                            var web = srcContext.Web;
                            var lstColl = web.Lists;
                            srcContext.Load(lstColl);
                            srcContext.ExecuteQuery();
                            cmbSharePointList.Items.Clear();
                            foreach (Microsoft.SharePoint.Client.List lst in lstColl)
                            {
                                try
                                {
                                    if (lst.BaseType == Microsoft.SharePoint.Client.BaseType.GenericList && lst.BaseTemplate != 600 && !lst.Hidden)
                                    {
                                        cmbSharePointList.Items.Add(lst.Title);
                                    }

                                }
                                catch (Exception exp)
                                {
                                    Util ut = Util.getInstance();
                                    ut.WriteToLog("fldVal_drpSrcListCollection_Add", "TabIndex2", exp.Message);
                                    return;
                                }

                            }
                            if (isEditMode)
                            {
                            }
                            else
                            {
                                if (cmbSharePointList.Items.Count > 0) cmbSharePointList.SelectedIndex = 0;
                            }                          
                            isSiteValid = true;
                        }

                        catch (System.NullReferenceException nre)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_FedAuth", "TabIndex0", nre.Message);
                            MessageBox.Show("Cannot connect to SharePoint server. See error log for more information.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }
                        catch (Exception exp)
                        {
                            Util ut = Util.getInstance();
                            ut.WriteToLog("fldValidation_rdbFedAuth", "TabIndex2", exp.Message);
                            MessageBox.Show(exp.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            isSiteValid = false;
                        }

                        #endregion
                    }

                    #region Evaluation Limitation
                    try
                    {
                        if (isSiteValid)
                        {
                            if (Product.EvalType == Product.EvalTypeEnum.Eval)
                            {
                                string daFolderPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}",
                                                                        System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                                                        "Pelvera", "ExternalDataConnector", "2x", "Config");

                                if (!Directory.Exists(daFolderPath))
                                {
                                    Directory.CreateDirectory(daFolderPath);
                                }
                                string daFilePath = daFolderPath + "\\" + "eval.xml";

                                if (!(System.IO.File.Exists(daFilePath)))
                                {
                                    try
                                    {
                                        if (MessageBox.Show(string.Format("You have selected {0} for evaluation. Evaluation license allows only a single site Collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period. Do you wish to continue?", txtSharePointSiteUrl.Text.Trim()), "Evaluation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                        {
                                            DataTable dtEval = new DataTable("EvalDetail");
                                            dtEval.Columns.Add("Site");

                                            DataRow drEval = dtEval.NewRow();

                                            srcContext.Load(srcContext.Site, s => s.Url);
                                            srcContext.ExecuteQuery();
                                            drEval["Site"] = Utility.Encrypt(srcContext.Site.Url);

                                            dtEval.Rows.Add(drEval);
                                            dtEval.WriteXml(daFilePath);
                                        }
                                        else
                                        {
                                            isSiteValid = false;
                                        }

                                    }
                                    catch (Exception exp)
                                    {
                                        Util ut = Util.getInstance();
                                        ut.WriteToLog("frmSPDetails", "EvalSiteWrite", exp.Message);
                                    }
                                }
                                else
                                {
                                    try
                                    {
                                        XDocument xdo = XDocument.Load(daFilePath);
                                        IEnumerable<XElement> daSource = xdo.Descendants("EvalDetail");

                                        foreach (XElement el in daSource)
                                        {
                                            try
                                            {
                                                string str = el.Element("Site").Value as string;
                                                string net = Utility.Decrypt(str);
                                                string netSrc = net.TrimEnd(new char[] { '/' });
                                                srcContext.Load(srcContext.Site, s => s.Url);
                                                srcContext.ExecuteQuery();
                                                if (String.Equals(srcContext.Site.Url.TrimEnd(new char[] { '/' }), netSrc, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    isSiteValid = true;
                                                }
                                                else
                                                {
                                                    isSiteValid = false;
                                                    System.Windows.Forms.MessageBox.Show(string.Format("You have already selected a site collection {0} for evaluation. Evaluation license allows only a single site collection for integration between data source and SharePoint, you cannot change this site during the 30-day trial period.", netSrc), "Evaluation Limit", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                }
                                            }
                                            catch (Exception exp)
                                            {
                                                Util ut = Util.getInstance();
                                                ut.WriteToLog("frmSPDetails", "EvalSiteRead", exp.Message);
                                            }
                                        }
                                    }
                                    catch (Exception exp)
                                    {
                                        Util ut = Util.getInstance();
                                        ut.WriteToLog("frmSPDetails", "EvalSiteRead", exp.Message);
                                    }
                                }
                            }
                        }

                        if (isSiteValid)
                        {
                            srcContext.Load(srcContext.Web, sPrprop => sPrprop.Title);
                            srcContext.ExecuteQuery();
                        }
                    }
                    catch (Exception exp)
                    {
                        Util ut = Util.getInstance();
                        ut.WriteToLog("fldValidation_SrcContextLoad", "TabIndex2", exp.Message);
                    }


                    #endregion
                    }
                }

                catch (Exception exp)
                {
                    Util ut = Util.getInstance();
                    ut.WriteToLog("fldValidation_SrcContextLoad", "TabIndex2", exp.Message);
                    MessageBox.Show("Enter a valid site URL", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            else
            {
                MessageBox.Show("Source site URL cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        # region Code To Authenticate against ADFS Application

        /// <summary>
        /// Obtan the SharePoint cookies using the given URL
        /// </summary>
        /// <param name="targetSiteUrl">SharePoint site URL to authenicate the user's credentials</param>
        /// <param name="loginPageUrl">SharePoint login page URL to obtain user defined credentials</param>
        /// <param name="parentWindow">User interface window used for hosting the login web page</param>
        /// <param name="isSecondAttempt">true - indicates any existing cached user credentials should be removed;false - indicates user will be using default cached credentials</param>
        /// <returns>SharePoint cookies for the given URL</returns>
        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl, string loginPageUrl, System.Windows.Forms.Form parentWindow, bool isSecondAttempt)
        {
            using (ClaimsWebAuth claimsAuth = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                //we want to block until the response comes back from our method so....
                if (parentWindow == null)
                {
                    claimsCookies = claimsAuth.Show(isSecondAttempt);
                }
                else
                {
                    claimsCookies = claimsAuth.Show(parentWindow, isSecondAttempt);
                }
                cookieString = claimsAuth.CookieString;
                return claimsCookies;

            }
        }

        /// <summary>
        /// Get the authenticated Client SPO context using the group of passed in cookies
        /// </summary>
        /// <param name="targetSiteUrl">SharePoint target url to establish client context</param>
        /// <returns>Authenticated client context object</returns>
        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            if (claimsCookies == null) return null;
            //attempt to connect to site with no auth
            ClientContext clientContext = new ClientContext(targetSiteUrl);
            
            try
            {
                //add custom event handler which will attach the cookie to the request
                clientContext.ExecutingWebRequest +=
                    delegate(object sender, WebRequestEventArgs e)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                        e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        foreach (Cookie cookie in claimsCookies)
                            e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    };
            }
            catch
            {
                if (clientContext != null) clientContext.Dispose();
                throw;
            }

            return clientContext;
        }
        /// <summary>
        /// Obtain the SharePoint cookies using the given URL
        /// </summary>
        /// <param name="url">SharePoint URL to authenticate $user's credentials</param>
        /// <returns>SharePoint cookies for the given URL</returns>
        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (ClaimsWebAuth claimsAuth = new ClaimsWebAuth())
            {
                claimsCookies = claimsAuth.ExtractAuthCookiesFromUrl(url);
                cookieString = claimsAuth.CookieString;

                return claimsCookies;
            }
        }
        
        #endregion Authentication to ADFS Application 

        /// <summary>
        /// Returns the cookie string of SharePoint cookies
        /// </summary>
        public static string CookieString
        {
            get
            {
                return cookieString;
            }
        }

        private void chkBOSlb_Checked(object sender, EventArgs e)
        {

        }

        private void lblWindowsAuth_CheckedChanged(object sender, EventArgs e)
        {

        }

        private string getConnectionString(string odbcDriver)
        {
            string daConnectionString = string.Empty;
            if (odbcDriver.ToLower().Contains("sql server"))
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    daConnectionString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", odbcDriver, txtDataSource.Text.Trim(), cmbDatabaseName.SelectedItem);
                }
                else
                {
                    daConnectionString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", odbcDriver, txtDataSource.Text.Trim(), cmbDatabaseName.SelectedItem, cmbDatabaseUserName.Text, txtDatabasePassword.Text.Trim());
                }
            }
            if (odbcDriver.ToLower().Contains("mysql odbc"))
            {
                daConnectionString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", odbcDriver, txtDataSource.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
            }
            else if (odbcDriver.ToLower().Contains("oracle"))
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    daConnectionString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", odbcDriver, txtDataSource.Text.Trim());
                }
                else
                {
                    daConnectionString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", odbcDriver, txtDataSource.Text.Trim(), cmbDatabaseUserName.Text, txtDatabasePassword.Text.Trim());
                }
            }
            else if (odbcDriver.ToLower().Contains("*.mdb") || odbcDriver.ToLower().Contains("*.accdb") || odbcDriver.ToLower().Contains("*.db") || odbcDriver.ToLower().Contains("*.dbf"))
            {
                daConnectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", odbcDriver, txtDataSource.Text.Trim());
            }
            else if (odbcDriver.ToLower().Contains("*.xls") || odbcDriver.ToLower().Contains("*.xlsx") || odbcDriver.ToLower().Contains("*.xlsm"))
            {
                daConnectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", odbcDriver, txtDataSource.Text.Trim());
            }
            else if (odbcDriver.ToLower().Contains("*.csv"))
            {
                daConnectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", @"{" + odbcDriver + @"}", Path.GetDirectoryName(txtDataSource.Text.Trim()));
            }
            else
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    daConnectionString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", odbcDriver, txtDataSource.Text.Trim(), cmbDatabaseName.SelectedItem);
                }
                else
                {
                    daConnectionString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", odbcDriver, txtDataSource.Text.Trim(), cmbDatabaseName.SelectedItem, cmbDatabaseUserName.Text, txtDatabasePassword.Text.Trim());
                }
            }
            return daConnectionString;
        }

    }
}
