// Stand-in for ClaimsWebAuth, the browser sign-in to a federated (ADFS/claims) SharePoint site
// that hands back the site's authentication cookies. There is no identity provider here: the
// sign-in completes at once with no cookies, and the SharePoint stand-in accepts the requests
// without them. Declared in the global namespace, where every caller finds it.
using System;
using System.Net;
using System.Windows.Forms;

public class ClaimsWebAuth : IDisposable
{
    readonly CookieCollection cookies = new CookieCollection();

    public ClaimsWebAuth()
    {
    }

    public ClaimsWebAuth(string targetSiteUrl, string loginPageUrl)
    {
    }

    /// <summary>The session cookies as one Cookie header value: empty, as there are none.</summary>
    public string CookieString
    {
        get { return string.Empty; }
    }

    /// <summary>Signs in (no window here) and returns the session cookies: none.</summary>
    public CookieCollection Show(bool isSecondAttempt)
    {
        return cookies;
    }

    public CookieCollection Show(Form parentWindow, bool isSecondAttempt)
    {
        return cookies;
    }

    /// <summary>The sign-in cookies a browser holds for this URL: none.</summary>
    public CookieCollection ExtractAuthCookiesFromUrl(string url)
    {
        return cookies;
    }

    public void Dispose()
    {
    }
}
