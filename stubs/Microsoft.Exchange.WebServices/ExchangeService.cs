// Stand-in for the EWS Managed API (Microsoft.Exchange.WebServices.Data): the service, sign-in,
// impersonation, ids, views and result pages, over the mailbox store in MailStore.cs.
// Sign-in is a plain stand-in: no autodiscover, no TLS; the Url only has to be set.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Net;

namespace Microsoft.Exchange.WebServices.Data
{
    public enum ExchangeVersion { Exchange2007_SP1, Exchange2010, Exchange2010_SP2, Exchange2013 }

    public enum ConnectingIdType { SmtpAddress }

    public enum WellKnownFolderName
    {
        Calendar, Contacts, DeletedItems, Drafts, Inbox, Journal, Notes, SentItems, Tasks,
        MsgFolderRoot, PublicFoldersRoot, JunkEmail, SearchFolders, SyncIssues
    }

    public abstract class ExchangeCredentials
    {
    }

    public class WebCredentials : ExchangeCredentials
    {
        internal string user, password, domain;

        public WebCredentials(string username, string password) : this(username, password, string.Empty) { }

        public WebCredentials(string username, string password, string domain)
        {
            this.user = username;
            this.password = password;
            this.domain = domain;
        }
    }

    public class ImpersonatedUserId
    {
        internal string id;

        public ImpersonatedUserId(ConnectingIdType idType, string id) { this.id = id; }
    }

    public class ExchangeService
    {
        public ExchangeService() : this(ExchangeVersion.Exchange2013) { }

        public ExchangeService(ExchangeVersion requestedServerVersion) { }

        public ExchangeCredentials Credentials { get; set; }
        public bool UseDefaultCredentials { get; set; }
        public Uri Url { get; set; }
        public IWebProxy WebProxy { get; set; }
        public bool TraceEnabled { get; set; }
        public bool EnableScpLookup { get; set; }
        public ImpersonatedUserId ImpersonatedUserId { get; set; }

        public FindFoldersResults FindFolders(WellKnownFolderName parentFolderName, FolderView view)
        {
            return Folder.Bind(this, parentFolderName).FindFolders(view);
        }

        public FindFoldersResults FindFolders(FolderId parentFolderId, FolderView view)
        {
            return Folder.Bind(this, parentFolderId).FindFolders(view);
        }

        /// <summary>Signs in on every request and answers the mailbox it acts for: the
        /// impersonated one if set, else the signed-in user's own.</summary>
        internal string Mailbox()
        {
            if (Url == null)
                throw new Exception("The Url property on the ExchangeService object must be set.");
            string own;
            WebCredentials c = Credentials as WebCredentials;
            if (UseDefaultCredentials)
                own = MailStore.Mailboxes().Where(m => MailStore.Same((string)m.Attribute("Alias"), Environment.UserName)).Select(m => (string)m.Attribute("SmtpAddress")).FirstOrDefault();
            else
                own = MailStore.SignIn(c == null ? null : c.user, c == null ? null : c.password, c == null ? null : c.domain);
            string box = ImpersonatedUserId != null ? ImpersonatedUserId.id : own;
            if (box == null || !File.Exists(Path.Combine(MailStore.MailboxDir(box), "mailbox.xml")))
                throw new Exception("The SMTP address has no mailbox associated with it.");
            return box;
        }
    }

    public class FolderId
    {
        public FolderId(string uniqueId) { UniqueId = uniqueId; }

        internal string UniqueId { get; private set; }

        public override string ToString() { return UniqueId; }
        public override bool Equals(object obj) { FolderId o = obj as FolderId; return o != null && o.UniqueId == UniqueId; }
        public override int GetHashCode() { return UniqueId.GetHashCode(); }
    }

    public class ItemId
    {
        internal ItemId(string uniqueId) { UniqueId = uniqueId; }

        internal string UniqueId { get; private set; }

        public override string ToString() { return UniqueId; }
        public override bool Equals(object obj) { ItemId o = obj as ItemId; return o != null && o.UniqueId == UniqueId; }
        public override int GetHashCode() { return UniqueId.GetHashCode(); }
    }

    public enum FolderTraversal { Shallow, Deep }

    public enum BasePropertySet { FirstClassProperties }

    public enum BodyType { HTML, Text }

    public class PropertySet : IEnumerable<PropertyDefinitionBase>
    {
        List<PropertyDefinitionBase> properties = new List<PropertyDefinitionBase>();

        public PropertySet(BasePropertySet basePropertySet) { }

        public PropertySet(params PropertyDefinitionBase[] additionalProperties) { properties.AddRange(additionalProperties); }

        public BodyType? RequestedBodyType { get; set; }

        public void Add(PropertyDefinitionBase property) { properties.Add(property); }

        public IEnumerator<PropertyDefinitionBase> GetEnumerator() { return properties.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public abstract class PagedView
    {
        protected PagedView(int pageSize, int offset)
        {
            PageSize = pageSize;
            Offset = offset;
        }

        internal int PageSize { get; set; }
        internal int Offset { get; set; }
        public PropertySet PropertySet { get; set; }

        internal void Page<T>(IList<T> all, Collection<T> page, out bool more, out int? next)
        {
            foreach (T t in all.Skip(Offset).Take(PageSize))
                page.Add(t);
            more = Offset + page.Count < all.Count;
            next = more ? Offset + page.Count : (int?)null;
        }
    }

    public class FolderView : PagedView
    {
        public FolderView(int pageSize) : base(pageSize, 0) { }
        public FolderView(int pageSize, int offset) : base(pageSize, offset) { }

        public FolderTraversal Traversal { get; set; }
    }

    public class ItemView : PagedView
    {
        public ItemView(int pageSize) : base(pageSize, 0) { }
    }

    public class FindFoldersResults : IEnumerable<Folder>
    {
        internal FindFoldersResults(IList<Folder> all, FolderView view)
        {
            bool more;
            int? next;
            Folders = new Collection<Folder>();
            view.Page(all, Folders, out more, out next);
            TotalCount = all.Count;
            MoreAvailable = more;
        }

        public Collection<Folder> Folders { get; private set; }
        public int TotalCount { get; private set; }
        public bool MoreAvailable { get; private set; }

        public IEnumerator<Folder> GetEnumerator() { return Folders.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class FindItemsResults<TItem> : IEnumerable<TItem> where TItem : Item
    {
        internal FindItemsResults(IList<TItem> all, ItemView view)
        {
            bool more;
            int? next;
            Items = new Collection<TItem>();
            view.Page(all, Items, out more, out next);
        }

        internal Collection<TItem> Items { get; private set; }

        public IEnumerator<TItem> GetEnumerator() { return Items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
