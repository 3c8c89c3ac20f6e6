/*
 * Signs in to a SharePoint site with the cookie container from MsOnlineClaimsHelper, reads the
 * site title in one query and shows it in a message box. Any failure is written to the log and not
 * passed back to the caller.
 */
using System;
using Microsoft.SharePoint.Client;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class OnlineCredentials
    {
        public void getCookies(string url, string userName, string password)
        {

            try
            {
                using (ClientContext ctx = new ClientContext(url))
                {
                MsOnlineClaimsHelper co = new MsOnlineClaimsHelper(url, userName, password);
                System.Net.CookieContainer cContainer = co.getCookieContainer();
                // The handler must be attached before ExecuteQuery, because it runs on each
                // request the context sends. Each time it starts an empty container and copies in
                // only the cookies held for url.
                ctx.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>((websender, webe) =>
                {
                    webe.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                    webe.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                    foreach (System.Net.Cookie cookie in cContainer.GetCookies(new Uri(url)))
                    {
                        webe.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    }

                });
                // Only the Title property is requested, and it is not filled until ExecuteQuery
                // runs.
                ctx.Load(ctx.Web, webTitle => webTitle.Title);
                ctx.ExecuteQuery();
                MessageBox.Show(ctx.Web.Title);
                }
            }
            catch (Exception ex)
            {
                sp2010.LogManager logger = sp2010.LogManager.Instance();
                logger.WriteToLog("OnlineCredentials", "getCookies()", ex.Message);
            }

       }
    }
}
