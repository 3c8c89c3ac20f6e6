// Stand-in for MsOnlineClaimsHelper, the SharePoint Online claims sign-in (WS-Trust token for
// the site's FedAuth/rtFa cookies). There is no identity provider here: any user is signed in
// with no cookies, which the SharePoint stand-in accepts. Global namespace, as its caller expects.
using System.Net;

public class MsOnlineClaimsHelper
{
    public MsOnlineClaimsHelper(string url, string username, string password)
    {
    }

    /// <summary>The cookies of the signed-in session: none.</summary>
    public CookieContainer getCookieContainer()
    {
        return new CookieContainer();
    }
}
