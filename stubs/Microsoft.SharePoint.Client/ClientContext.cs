// Stand-in for SharePoint CSOM (Microsoft.SharePoint.Client): the client context with its
// load/execute round trip, sign-in settings and the ExecutingWebRequest hook. Load and the
// object methods queue work; ExecuteQuery raises ExecutingWebRequest with a real HttpWebRequest,
// opens the site in the folder store (Store.cs) and runs the queue there. Any credentials are accepted.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Net;
using System.Security;

namespace Microsoft.SharePoint.Client
{
    public class ClientContext : IDisposable
    {
        readonly List<Action<Session>> queue = new List<Action<Session>>();
        Web web;
        Site site;

        public ClientContext(string webFullUrl)
        {
            if (string.IsNullOrEmpty(webFullUrl)) throw new ArgumentNullException("webFullUrl");
            Uri uri;
            if (!Uri.TryCreate(webFullUrl, UriKind.Absolute, out uri) || (uri.Scheme != Uri.UriSchemeHttp && uri.Scheme != Uri.UriSchemeHttps))
                throw new ArgumentException("Invalid URL: " + webFullUrl + ".", "webFullUrl");
            Url = webFullUrl.TrimEnd('/');
            AuthenticationMode = ClientAuthenticationMode.Default;
        }

        public ClientContext(Uri webFullUrl) : this(webFullUrl == null ? null : webFullUrl.ToString()) { }

        public string Url { get; private set; }
        public ICredentials Credentials { get; set; }
        public ClientAuthenticationMode AuthenticationMode { get; set; }
        public FormsAuthenticationLoginInfo FormsAuthenticationLoginInfo { get; set; }
        /// <summary>Null until the first request, then the version the server reports (SharePoint 2013).</summary>
        public Version ServerVersion { get; private set; }

        public Web Web { get { return web ?? (web = new Web(this)); } }
        public Site Site { get { return site ?? (site = new Site(this)); } }

        public event EventHandler<WebRequestEventArgs> ExecutingWebRequest;

        protected virtual void OnExecutingWebRequest(WebRequestEventArgs args)
        {
            EventHandler<WebRequestEventArgs> handler = ExecutingWebRequest;
            if (handler != null) handler(this, args);
        }

        /// <summary>Registers the object to be filled from the server at the next ExecuteQuery.</summary>
        public void Load<T>(T clientObject, params Expression<Func<T, object>>[] retrievals) where T : ClientObject
        {
            if (clientObject == null) throw new ArgumentNullException("clientObject");
            queue.Add(s => clientObject.Fill(s));
        }

        /// <summary>Registers a query over a collection; its result is there after the next ExecuteQuery.</summary>
        public IEnumerable<T> LoadQuery<T>(IEnumerable<T> clientObjects) where T : ClientObject
        {
            var result = new List<T>();
            queue.Add(s => { result.Clear(); result.AddRange(clientObjects); });
            return result;
        }

        public T CastTo<T>(ClientObject obj) where T : ClientObject
        {
            return obj.CastTo<T>();
        }

        /// <summary>Sends the queued work: the request hook runs, the site is reached, then each queued step in order.</summary>
        public void ExecuteQuery()
        {
            var request = (HttpWebRequest)WebRequest.Create(Url + "/_vti_bin/client.svc/ProcessQuery");
            request.Method = "POST";
            request.Credentials = Credentials;
            OnExecutingWebRequest(new WebRequestEventArgs(new WebRequestExecutor(request)));
            List<Action<Session>> work = queue.ToList();
            queue.Clear();
            Session s = OpenSession();
            try
            {
                foreach (Action<Session> step in work) step(s);
            }
            finally
            {
                s.Save();
            }
        }

        internal Session OpenSession()
        {
            var s = new Session { Web = WebData.Open(Url), Context = this };
            ServerVersion = new Version(15, 0, 4569, 1000);
            return s;
        }

        internal void Enqueue(Action<Session> step)
        {
            queue.Add(step);
        }

        /// <summary>Reads a value the code did not load first: the server is asked at once.</summary>
        internal void RunNow(Action<Session> read)
        {
            Session s = OpenSession();
            try { read(s); }
            finally { s.Save(); }
        }

        /// <summary>The login the requests are made with (forms, Online or Windows credentials).</summary>
        internal string SignInName()
        {
            if (AuthenticationMode == ClientAuthenticationMode.FormsAuthentication && FormsAuthenticationLoginInfo != null)
                return FormsAuthenticationLoginInfo.LoginName;
            var online = Credentials as SharePointOnlineCredentials;
            if (online != null) return online.UserName;
            NetworkCredential nc = Credentials == null ? null : Credentials.GetCredential(new Uri(Url), "NTLM");
            if (nc != null && !string.IsNullOrEmpty(nc.UserName))
                return string.IsNullOrEmpty(nc.Domain) ? nc.UserName : nc.Domain + "\\" + nc.UserName;
            return Environment.UserDomainName + "\\" + Environment.UserName;
        }

        public void Dispose()
        {
            queue.Clear();
        }
    }

    /// <summary>Base of the objects a ClientContext hands out; each knows how to fill itself from the store.</summary>
    public abstract class ClientObject
    {
        internal bool filled;

        internal ClientObject(ClientContext context)
        {
            Context = context;
        }

        public ClientContext Context { get; internal set; }

        internal abstract void Fill(Session s);

        internal void EnsureFilled()
        {
            if (!filled) Context.RunNow(Fill);
        }

        internal virtual T CastTo<T>() where T : ClientObject
        {
            var same = this as T;
            if (same != null) return same;
            throw new InvalidCastException("Cannot cast " + GetType().Name + " to " + typeof(T).Name + ".");
        }
    }

    public enum ClientAuthenticationMode
    {
        Default = 0,
        FormsAuthentication = 1,
        Anonymous = 2
    }

    public sealed class FormsAuthenticationLoginInfo
    {
        public FormsAuthenticationLoginInfo(string loginName, string password)
        {
            LoginName = loginName;
            Password = password;
        }

        public string LoginName { get; set; }
        public string Password { get; set; }
    }

    /// <summary>SharePoint Online sign-in: any user name and password are accepted.</summary>
    public sealed class SharePointOnlineCredentials : ICredentials
    {
        public SharePointOnlineCredentials(string username, SecureString password)
        {
            if (string.IsNullOrEmpty(username)) throw new ArgumentNullException("username");
            if (password == null) throw new ArgumentNullException("password");
            UserName = username;
        }

        public string UserName { get; private set; }

        public NetworkCredential GetCredential(Uri uri, string authType)
        {
            return new NetworkCredential(UserName, "");
        }
    }

    public sealed class WebRequestEventArgs : EventArgs
    {
        public WebRequestEventArgs(WebRequestExecutor webRequestExecutor)
        {
            WebRequestExecutor = webRequestExecutor;
        }

        public WebRequestExecutor WebRequestExecutor { get; private set; }
    }

    public sealed class WebRequestExecutor
    {
        internal WebRequestExecutor(HttpWebRequest request)
        {
            WebRequest = request;
        }

        public HttpWebRequest WebRequest { get; private set; }
    }

    /// <summary>An error the server reports for one request (unknown list, column or item, invalid value ...).</summary>
    public class ServerException : Exception
    {
        internal ServerException(string message, string serverErrorTypeName) : base(message)
        {
            ServerErrorTypeName = serverErrorTypeName;
        }

        internal string ServerErrorTypeName { get; private set; }
    }
}
