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
                    pg.Text = treeSelectedNode;
                    pg.Enabled = false;
                }
                else
                {
                    pg.Text = "";
                }
                if (qp.SelectedIndex == 0)
                {
                    pe.Text = iQYILZ.Text.Trim();
                }
                if (qp.SelectedIndex == 1)
                {
                    pe.Text = iQYILZ.Text.Trim();
                }
                if (qp.SelectedIndex == 2)
                {
                    pe.Text = iQYILZ.Text.Trim();
                }
                if (qp.SelectedIndex == 3)
                {
                    pe.Text = "Use Federated Authentication";
                }

                if ((LdOQr.SelectedIndex != 4) && (ri.Checked))
                {
                    pf.Text = iQYILZ.Text.Trim();
                }
                if ((LdOQr.SelectedIndex != 4) && (SGg0YZ.Checked))
                {
                    pf.Text = su3w1.Text.Trim();
                }
                if ((qz.SelectedIndex == 0) && (LdOQr.SelectedIndex == 4))
                {
                    pf.Text = rb.Text.Trim();
                }
                if ((qz.SelectedIndex == 1) && (LdOQr.SelectedIndex == 4))
                {
                    pf.Text = rb.Text.Trim();
                }

                if ((qz.SelectedIndex == 2) && (LdOQr.SelectedIndex == 4))
                {
                    pf.Text = rb.Text.Trim();
                }
                if ((qz.SelectedIndex == 3) && (LdOQr.SelectedIndex == 4))
                {
                    pf.Text = "Use Federated Authentication";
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
                    nr = wnd.Show(isSecondAttempt);
                }

                else
                {
                    nr = wnd.Show(parentWindow, isSecondAttempt);
                }

                oUKutZ = wnd.CookieString;
            }
            return nr;
        }

        /// <summary>

        /// Gets an authenticated ClientContext instance that use to perform read/write operations on the specified provider host

        /// </summary>
        /// <param name="targetSiteUrl">Target site that the application want to perform read/write operation, could be host web or app web</param>
        /// <returns>An authencated ClientContext instance</returns>
        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            if (nr == null)
                return null;
            ClientContext ctx = new ClientContext(targetSiteUrl);
            try
            {
                ctx.ExecutingWebRequest += (sender, e) =>
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;

                    foreach (Cookie cookie in nr)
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
                nr = wnd.ExtractAuthCookiesFromUrl(url);
                oUKutZ = wnd.CookieString;
            }

            return nr;
        }

        public static string CookieString
        {
            get { return oUKutZ; }
        }
        public void bannerText(int tabindex)
        {
            try
            {
                if (tabindex == 1)
                {
                    nw.Text = "Select destination SharePoint location";
                    nx.Text = "Specify the URL of a SharePoint site to create list items from external data source";
                }
                if (tabindex == 0)
                {
                    nw.Text = "Select the external data source";
                    nx.Text = "Specify the data source details which contains the details to create list items";
                }
                if (tabindex == 2)
                {
                    nw.Text = "Specify the list details to add/publish items";
                    nx.Text = "Select a list to add list items or specify a list name to add items from data source";
                }
                if (tabindex == 3)
                {
                    nw.Text = "External Data Source summary";
                    nx.Text = "Shows the summary of external data source to be imported";
                }
                if (tabindex == 4)
                {
                    nw.Text = "File Contents";
                    nx.Text = "Shows the content of the file which is to be imported";
                }
                if (tabindex == 5)
                {
                    nw.Text = "Column mapping";
                    nx.Text = "Select column from SharePoint list to match with a column in external data source";
                }
                if (tabindex == 6)
                {
                    nw.Text = "Configure Connection startup";
                    nx.Text = "Enter an unique name for the Connection and specify trigger settings.";
                }
            }
            catch (Exception eBanner)
            {
                new clsExceptionHandler().WriteToLog("BannerText", "AssignBannerText", eBanner.Message);
            }
        }

        void radMyCredentials_CheckedChanged(object sender, EventArgs e)
        {
            if (SGg0YZ.Checked)
            {
                su3w1.Enabled = true;
                rf.Enabled = true;
            }
            else
            {
                su3w1.Enabled = false;
                rf.Enabled = false;
            }
        }

        void radMyCredentials_CheckedChanged_1(object sender, EventArgs e)
        {
            if (SGg0YZ.Checked)
            {
                su3w1.Enabled = true;
                rf.Enabled = true;
            }
            else
            {
                su3w1.Enabled = false;
                rf.Enabled = false;
            }
        }

        void radIntegratedAuthentication_CheckedChanged(object sender, EventArgs e)
        {
            if (qh.Checked)
            {
                qf.Enabled = false;
                qc.Enabled = false;
                qe.Enabled = true;
            }
            else
            {
                qf.Enabled = true;
                qc.Enabled = true;
                qe.Enabled = false;
            }
        }

        void radIntegratedAuthentication_CheckedChanged_1(object sender, EventArgs e)
        {
            if (qh.Checked)
            {
                qf.Enabled = false;
                qc.Enabled = false;
                qe.Enabled = true;
            }
            else
            {
                qf.Enabled = true;
                qc.Enabled = true;
                qe.Enabled = false;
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
