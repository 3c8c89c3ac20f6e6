namespace ExternalConnector
{
    using System;
    using System.Linq;
    using System.Net;
    using System.Net.Mail;
    using System.Net.Mime;
    using Pelvera.Common;
    using System.Management;
    using System.Data.SqlClient;
    using System.Net.Security;
    using System.Windows.Forms;
    using System.Diagnostics;
    using System.Security;
    using System.Data.Common;
    using System.Collections.Generic;
    using Microsoft.SharePoint.Client;
    using Microsoft.Exchange.WebServices.Data;
    using System.DirectoryServices.ActiveDirectory;
    using System.Xml.Serialization;
    using System.Security.Cryptography.X509Certificates;

    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        #region DES
        /// <summary>
        /// Method to return template type for schema
        /// </summary>
        /// <param name="selectTemplate"></param>
        /// <returns></returns>
        public int lstTemplateType(string selectTemplate)
        {
            int Mtemplate = 0;
            switch (selectTemplate)
            {
                case "GenericList":
                    Mtemplate = 100;
                    break;
                case "Announcements":
                    Mtemplate = 104;
                    break;
                case "Contacts":
                    Mtemplate = 105;
                    break;
                case "Tasks":
                    Mtemplate = 107;
                    break;
                default:
                    Mtemplate = 100;
                    break;
            }
            return Mtemplate;

        }
        #endregion
        #region DES
        /// <summary>
        /// Task to verify remote SSL certificate.
        /// </summary>
        private bool ValidateServerCertificateCallback(object sender, X509Certificate certificate, X509Chain chain,

                                                          SslPolicyErrors sslPolicyErrors)
        {

            return sslPolicyErrors == SslPolicyErrors.None;

        }
        #endregion

        #region DES
        /// <summary>
        /// Method to open the destination list in the browser after the list items are copied
        /// </summary>
        /// <param name="getDetails"></param>
        private void TempTaskCreation(GetXmlDetails getDetails)
        {

            if (getDetails.RdbDestination.ToLower() == "true")
            {
                DialogResult resultDest = MessageBox.Show("Do you wish to view the list where the list items are added?", "Copy Completed", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (resultDest == System.Windows.Forms.DialogResult.Yes)
                {
                    ClientContext myList = null;
                    try
                    {
                        myList = new ClientContext(getDetails.DestinationUrl);

                        if (getDetails.DestSPAuthenticationType.ToLower() == "windowsauthentication")
                        {
                            if (getDetails.WndCredType.ToLower() == "default")
                            {
                                myList.Credentials = CredentialCache.DefaultCredentials;
                            }
                            else
                            {
                                ProfileManager objPro = new ProfileManager();
                                NetworkCredential cred = (NetworkCredential)objPro.GetNetworkCredential(getDetails.DestWndUserName);

                                if (cred.UserName.Contains("\\"))
                                {
                                    string[] Credentials = cred.UserName.Split("\\".ToCharArray());
                                    myList.Credentials = new NetworkCredential(Credentials[1], cred.Password, Credentials[0]);
                                }
                                else
                                    myList.Credentials = new NetworkCredential(cred.UserName, cred.Password);

                                ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificateCallback;

                                try
                                {
                                    myList.ExecutingWebRequest += delegate (object objsender, WebRequestEventArgs obje)
                                    {
                                        obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                    };
                                }
                                catch (System.Exception exLoginCookie)
                                {
                                    GenericLogger logerrorEnableLogging = GenericLogger.Instance;
                                    logerrorEnableLogging.ErrorLogPath = logFolder + "\\ErrorLog";
                                    logerrorEnableLogging.WriteToLog("frmSPDetails", "TempTaskCreation()", exLoginCookie.Message);
                                }
                            }
                        }
                        else if (getDetails.DestSPAuthenticationType.ToLower() == "formsauthentication")
                        {

                            ProfileManager credFormsBased = new ProfileManager();
                            NetworkCredential crdFormsBased = (NetworkCredential)credFormsBased.GetNetworkCredential(getDetails.DestWndUserName);

                            myList.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                            myList.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(crdFormsBased.UserName, crdFormsBased.Password);
                        }
                        else if (getDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
                        {

                            try
                            {
                                ProfileManager profFormsBased = new ProfileManager();
                                NetworkCredential credFormsBased = (NetworkCredential)profFormsBased.GetNetworkCredential(getDetails.DestWndUserName);

                                SecureString sPasswordSecure = new SecureString();

                                foreach (char c in credFormsBased.Password)
                                    sPasswordSecure.AppendChar(c);

                                myList.Credentials = new SharePointOnlineCredentials(credFormsBased.UserName, sPasswordSecure);
                            }
                            catch (System.Exception exLoginCookie)
                            {
                                GenericLogger logerrorEnableLogging = GenericLogger.Instance;
                                logerrorEnableLogging.ErrorLogPath = logFolder + "\\ErrorLog";
                                logerrorEnableLogging.WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", exLoginCookie.Message);
                            }
                        }
                        else if (getDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
                        {

                            try
                            {
                                myList.ExecutingWebRequest += delegate (object senderWebRequest, WebRequestEventArgs eWebRequest)
                                {

                                    eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                    eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                                    foreach (Cookie cookie in coll)
                                    {
                                        eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                                    }
                                };
                            }
                            catch (System.Exception exLoginCookie)
                            {
                                GenericLogger logerrorEnableLogging = GenericLogger.Instance;
                                logerrorEnableLogging.ErrorLogPath = logFolder + "\\ErrorLog";
                                logerrorEnableLogging.WriteToLog("ListItemCreation", "ListItemCreation()_CookieColl", exLoginCookie.Message);
                            }
                        }
                        myList.Load(myList.Site, siteUrl => siteUrl.Url);
                        myList.ExecuteQuery();

                        ListCollection lstColl = myList.Web.Lists;
                        myList.Load(lstColl);
                        myList.ExecuteQuery();
                        string tskName = getDetails.DestList;
                        List lstURL = lstColl.GetByTitle(tskName);
                        myList.Load(lstURL, lstUrl => lstUrl.DefaultViewUrl, lstUrl => lstUrl.DefaultDisplayFormUrl);
                        myList.ExecuteQuery();

                        Uri webSiteAbsoluteURL = new Uri(myList.Site.Url);
                        string lstPath = string.Format("{0}://{1}:{2}{3}", webSiteAbsoluteURL.Scheme, webSiteAbsoluteURL.Host, webSiteAbsoluteURL.Port.ToString(), lstURL.DefaultViewUrl);

                        ProcessStartInfo lstProcessStartInfo = new ProcessStartInfo(lstPath);
                        Process.Start(lstProcessStartInfo);
                    }
                    catch (System.Exception exCopyToSPList)
                    {
                        GenericLogger logerrorEnableLogging = GenericLogger.Instance;
                        logerrorEnableLogging.ErrorLogPath = logFolder + "\\ErrorLog";
                        logerrorEnableLogging.WriteToLog("frmSPDetails", "btnFinish_Click- List Load", exCopyToSPList.Message);
                    }
                    finally
                    {
                        if (myList != null)
                            myList.Dispose();
                    }

                }
            }

        }
        #endregion
        #region DES
        /// <summary>
        /// Task to verify remote SSL certificate - For Link Picker
        /// </summary>
        private bool ValidateLinkPickerCertificate(object sender, X509Certificate certificate, X509Chain
          chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        ///  Fetching ExchangeVersion from UI
        /// </summary>
        /// <param name="xmlExchVersion"></param>
        /// <returns></returns>
        private ExchangeVersion GetExchangeVersion(string xmlExchVersion)
        {
            switch (xmlExchVersion.ToLower())
            {
                case ("exchange 2010"):
                    return ExchangeVersion.Exchange2010_SP2;
                case ("exchange 2013"):
                    return ExchangeVersion.Exchange2013;
                case ("exchange 2007"):
                    return ExchangeVersion.Exchange2007_SP1;
                default:
                    return ExchangeVersion.Exchange2010;
            }
        }
        #endregion
    }
}
