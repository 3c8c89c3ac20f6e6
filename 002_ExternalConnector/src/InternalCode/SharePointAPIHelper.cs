/*
 * Attaches authentication cookies from ClaimsWebAuth.Show to the web requests of a SharePoint
 * client context, in one of two ways. The subclass fetches the cookies lazily when its first
 * request executes and caches them for the lifetime of that context. The static
 * GetAuthenticatedContext helpers fetch the cookies up front instead. They return a plain
 * ClientContext whose ExecutingWebRequest handler adds those cookies to each request, or null when
 * no cookies come back.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Net;
using System.Windows;

namespace InternalCode
{
    internal class SharePointAPIHelper : ClientContext
    {
        public SharePointAPIHelper(string webFullUrl)
            : base(webFullUrl)
        { }

        public SharePointAPIHelper(Uri webFullUrl)
            : base(webFullUrl)
        { }

        /// <summary>
        /// Null until the first request; if fetching returns null it stays null, so the next
        /// request tries again.
        /// </summary>
        private CookieCollection authCookies;

        protected override void OnExecutingWebRequest(WebRequestEventArgs args)
        {
            string targetSiteUrl = this.Url;
            if (authCookies == null)
                authCookies = GetAuthenticatedCookies(targetSiteUrl, 925, 525);
            CookieCollection cookies = authCookies;
            if (cookies != null)
            {
                // A new container per request means each request carries exactly the cached
                // cookies and nothing left over from earlier requests.
                args.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                foreach (Cookie cookie in cookies)
                {
                    args.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                }
            }
            // Called after the cookies are set so that the base handling and any subscribers see
            // the prepared request.
            base.OnExecutingWebRequest(args);
        }
        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl, int popUpWidth, int popUpHeight)
        {
            CookieCollection cookies = null;
            ClaimsWebAuth authenticatedSect = new ClaimsWebAuth(targetSiteUrl, targetSiteUrl);
            cookies = authenticatedSect.Show(false);
            return cookies;
        }
        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            // Passes zero for both pop-up dimensions.
            return GetAuthenticatedContext(targetSiteUrl, 0, 0);
        }
        public static ClientContext GetAuthenticatedContext(string targetSiteUrl, int popUpWidth, int popUpHeight)
        {
            ClientContext clientContext;
            CookieCollection cookies = null;
            cookies = GetAuthenticatedCookies(targetSiteUrl, popUpWidth, popUpHeight);
            // A null result tells the caller that no context was created because no cookies were
            // obtained.
            if (cookies == null)
                return null;

            clientContext = new ClientContext(targetSiteUrl);
            try
            {
                // The handler captures the cookie collection, so every request from this context
                // reuses the same cookies and also sends the default network credentials to its
                // proxy.
                clientContext.ExecutingWebRequest += delegate (object sender, WebRequestEventArgs e)
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();

                    // Proxy Settings
                    e.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;


                    foreach (Cookie cookie in cookies)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    }
                };
            }
            catch
            {
                // If attaching the handler fails, the context is disposed before the exception is
                // rethrown, so no half-built context reaches the caller.
                if (clientContext != null)
                    clientContext.Dispose();
                throw;
            }

            return clientContext;
        }
    }
}
