using System;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using Form = System.Windows.Forms.Form;
namespace ExternalConnector
{
    public partial class frmSPDetails : Form
    {
        void LoadTaskSettings()
        {
            try
            {
                #region Load Task Settings
                if (isEditMode)
                {
                    txtTaskName.Text = treeSelectedNode;
                    txtTaskName.Enabled = false;
                }
                else
                {
                    txtTaskName.Text = "";
                }
                if (cmbSharePointAuthentication.SelectedIndex == 0)
                {
                    txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (cmbSharePointAuthentication.SelectedIndex == 1)
                {
                    txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (cmbSharePointAuthentication.SelectedIndex == 2)
                {
                    txtDestinationUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if (cmbSharePointAuthentication.SelectedIndex == 3)
                {
                    txtDestinationUser.Text = "Use Federated Authentication";
                }

                if ((cboSourceType.SelectedIndex != 4) && (rdbWindowsAuthentication.Checked))
                {
                    txtSourceUser.Text = cmbSharePointUserName.Text.Trim();
                }
                if ((cboSourceType.SelectedIndex != 4) && (rdbSqlAuthentication.Checked))
                {
                    txtSourceUser.Text = cmbDatabaseUserName.Text.Trim();
                }
                if ((cmbSourceAuthentication.SelectedIndex == 0) && (cboSourceType.SelectedIndex == 4))
                {
                    txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                }
                if ((cmbSourceAuthentication.SelectedIndex == 1) && (cboSourceType.SelectedIndex == 4))
                {
                    txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                }

                if ((cmbSourceAuthentication.SelectedIndex == 2) && (cboSourceType.SelectedIndex == 4))
                {
                    txtSourceUser.Text = cmbSourceUserName.Text.Trim();
                }
                if ((cmbSourceAuthentication.SelectedIndex == 3) && (cboSourceType.SelectedIndex == 4))
                {
                    txtSourceUser.Text = "Use Federated Authentication";
                }

                #endregion Load Task Settings
            }
            catch (Exception eload)
            {
                new clsExceptionHandler().WriteToLog("FldValidation", "LoadTaskSettings()", eload.Message);
            }
        }

        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl,
            string loginPageUrl, Form parentWindow, bool isSecondAttempt)
        {
            using (ClaimsWebAuth wnd = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                if (parentWindow == null)
                {
                    claimsCookies = wnd.Show(isSecondAttempt);
                }

                else
                {
                    claimsCookies = wnd.Show(parentWindow, isSecondAttempt);
                }

                cookieString = wnd.CookieString;
            }
            return claimsCookies;
        }

        /// <summary>

        /// Gets an authenticated ClientContext instance that use to perform read/write operations on the specified provider host

        /// </summary>
        /// <param name="targetSiteUrl">Target site that the application want to perform read/write operation, could be host web or app web</param>
        /// <returns>An authencated ClientContext instance</returns>
        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            if (claimsCookies == null)
                return null;
            ClientContext ctx = new ClientContext(targetSiteUrl);
            try
            {
                ctx.ExecutingWebRequest += (sender, e) =>
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                    foreach (Cookie cookie in claimsCookies)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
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

        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (ClaimsWebAuth wnd = new ClaimsWebAuth())
            {
                claimsCookies = wnd.ExtractAuthCookiesFromUrl(url);
                cookieString = wnd.CookieString;
            }

            return claimsCookies;
        }

        public static string CookieString
        {
            get { return cookieString; }
        }
        public void bannerText(int tabindex)
        {
            try
            {
                if (tabindex == 1)
                {
                    lblBannerTitle.Text = "Select destination SharePoint location";
                    lblBannerDescription.Text = "Specify the URL of a SharePoint site to create list items from external data source";
                }
                if (tabindex == 0)
                {
                    lblBannerTitle.Text = "Select the external data source";
                    lblBannerDescription.Text = "Specify the data source details which contains the details to create list items";
                }
                if (tabindex == 2)
                {
                    lblBannerTitle.Text = "Specify the list details to add/publish items";
                    lblBannerDescription.Text = "Select a list to add list items or specify a list name to add items from data source";
                }
                if (tabindex == 3)
                {
                    lblBannerTitle.Text = "External Data Source summary";
                    lblBannerDescription.Text = "Shows the summary of external data source to be imported";
                }
                if (tabindex == 4)
                {
                    lblBannerTitle.Text = "File Contents";
                    lblBannerDescription.Text = "Shows the content of the file which is to be imported";
                }
                if (tabindex == 5)
                {
                    lblBannerTitle.Text = "Column mapping";
                    lblBannerDescription.Text = "Select column from SharePoint list to match with a column in external data source";
                }
                if (tabindex == 6)
                {
                    lblBannerTitle.Text = "Configure Connection startup";
                    lblBannerDescription.Text = "Enter an unique name for the Connection and specify trigger settings.";
                }
            }
            catch (Exception eBanner)
            {
                new clsExceptionHandler().WriteToLog("BannerText", "AssignBannerText", eBanner.Message);
            }
        }

        void radMyCredentials_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbSqlAuthentication.Checked)
            {
                cmbDatabaseUserName.Enabled = true;
                txtDatabasePassword.Enabled = true;
            }
            else
            {
                cmbDatabaseUserName.Enabled = false;
                txtDatabasePassword.Enabled = false;
            }
        }

        void radMyCredentials_CheckedChanged_1(object sender, EventArgs e)
        {
            if (rdbSqlAuthentication.Checked)
            {
                cmbDatabaseUserName.Enabled = true;
                txtDatabasePassword.Enabled = true;
            }
            else
            {
                cmbDatabaseUserName.Enabled = false;
                txtDatabasePassword.Enabled = false;
            }
        }

        void radIntegratedAuthentication_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbExistingList.Checked)
            {
                txtNewListName.Enabled = false;
                cmbListTemplate.Enabled = false;
                cmbExistingList.Enabled = true;
            }
            else
            {
                txtNewListName.Enabled = true;
                cmbListTemplate.Enabled = true;
                cmbExistingList.Enabled = false;
            }
        }

        void radIntegratedAuthentication_CheckedChanged_1(object sender, EventArgs e)
        {
            if (rdbExistingList.Checked)
            {
                txtNewListName.Enabled = false;
                cmbListTemplate.Enabled = false;
                cmbExistingList.Enabled = true;
            }
            else
            {
                txtNewListName.Enabled = true;
                cmbListTemplate.Enabled = true;
                cmbExistingList.Enabled = false;
            }
        }
        public int lstTemplateType(string selectTemplate)
        {
            int ltemplateId = 0;
            switch (selectTemplate)
            {
                case "GenericList": ltemplateId = 100; break;
                case "Announcements": ltemplateId = 104; break;
                case "Contacts": ltemplateId = 105; break;
                case "Tasks": ltemplateId = 107; break;
                default: ltemplateId = 100; break;
            }
            return ltemplateId;
        }

    }
}
