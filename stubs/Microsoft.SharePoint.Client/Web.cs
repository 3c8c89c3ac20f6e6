// Stand-in for SharePoint CSOM (Microsoft.SharePoint.Client): site, web, people and the
// collection base, over the folder store (Store.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client
{
    /// <summary>A collection filled at ExecuteQuery (or when first read).</summary>
    public abstract class ClientObjectCollection<T> : ClientObject, IEnumerable<T> where T : ClientObject
    {
        internal List<T> items = new List<T>();

        internal ClientObjectCollection(ClientContext context) : base(context) { }

        public int Count
        {
            get { EnsureFilled(); return items.Count; }
        }

        public IEnumerator<T> GetEnumerator()
        {
            EnsureFilled();
            return items.ToList().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class Site : ClientObject
    {
        string url;

        internal Site(ClientContext context) : base(context) { }

        public string Url
        {
            get { EnsureFilled(); return url; }
        }

        internal override void Fill(Session s)
        {
            url = s.Web.SiteUrl;
            filled = true;
        }
    }

    public class Web : ClientObject
    {
        string title;
        ListCollection lists;

        internal Web(ClientContext context) : base(context) { }

        public string Title
        {
            get { EnsureFilled(); return title; }
        }

        public ListCollection Lists
        {
            get { return lists ?? (lists = new ListCollection(Context)); }
        }

        /// <summary>Finds a person the site knows (users.xml) by login, e-mail or name; unknown people fail at ExecuteQuery.</summary>
        public User EnsureUser(string logonName)
        {
            var user = new User(Context, logonName);
            Context.Enqueue(user.Fill);
            return user;
        }

        internal override void Fill(Session s)
        {
            title = s.Web.Title;
            filled = true;
        }
    }

    public class Principal : ClientObject
    {
        internal readonly string key;
        int id;
        string loginName;

        internal Principal(ClientContext context, string key) : base(context)
        {
            this.key = key;
        }

        public int Id
        {
            get { EnsureFilled(); return id; }
        }

        public string LoginName
        {
            get { EnsureFilled(); return loginName; }
        }

        internal override void Fill(Session s)
        {
            XElement u = s.Web.FindUser(key);
            if (u == null) throw new ServerException("The specified user " + key + " could not be found.", "Microsoft.SharePoint.SPException");
            id = (int)u.Attribute("ID");
            loginName = (string)u.Attribute("LoginName");
            filled = true;
        }
    }

    public class User : Principal
    {
        internal User(ClientContext context, string key) : base(context, key) { }
    }
}
