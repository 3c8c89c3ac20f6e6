// Stand-in for the EWS Managed API (Microsoft.Exchange.WebServices.Data): folders of the mailbox
// store (see MailStore.cs). A folder is a directory; its sub-directories are its child folders and
// its *.eml files its items. folder.xml may list permissions: <Permission User="Default" Level="Reviewer"/>.
// A mailbox's well-known folder (Inbox, Junk E-mail, ...) always exists: binding one the store has no
// directory for makes that directory, empty.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public class Folder
    {
        static readonly Dictionary<WellKnownFolderName, string> WellKnown = new Dictionary<WellKnownFolderName, string>
        {
            { WellKnownFolderName.Calendar, "Calendar" }, { WellKnownFolderName.Contacts, "Contacts" },
            { WellKnownFolderName.DeletedItems, "Deleted Items" }, { WellKnownFolderName.Drafts, "Drafts" },
            { WellKnownFolderName.Inbox, "Inbox" }, { WellKnownFolderName.Journal, "Journal" },
            { WellKnownFolderName.Notes, "Notes" },
            { WellKnownFolderName.SentItems, "Sent Items" }, { WellKnownFolderName.Tasks, "Tasks" },
            { WellKnownFolderName.JunkEmail, "Junk E-mail" }, { WellKnownFolderName.SyncIssues, "Sync Issues" },
            { WellKnownFolderName.SearchFolders, "Search Folders" },
            { WellKnownFolderName.MsgFolderRoot, "" },
        };

        internal ExchangeService service;
        internal string dir;
        string top;

        Folder(ExchangeService service, string dir)
        {
            this.service = service;
            this.dir = dir.TrimEnd(Path.DirectorySeparatorChar);
            string[] rel = this.dir.Substring(MailStore.Root.Length).Trim(Path.DirectorySeparatorChar).Split(Path.DirectorySeparatorChar);
            top = rel[0] == "PublicFolders" ? MailStore.PublicDir : Path.Combine(MailStore.Root, rel[0], rel.Length > 1 ? rel[1] : "");
        }

        public static Folder Bind(ExchangeService service, FolderId id)
        {
            service.Mailbox();
            string dir = MailStore.FromId(id.UniqueId);
            if (!Directory.Exists(dir))
                throw new Exception("The specified folder could not be found in the store.");
            return new Folder(service, dir);
        }

        public static Folder Bind(ExchangeService service, FolderId id, PropertySet propertySet) { return Bind(service, id); }

        public static Folder Bind(ExchangeService service, WellKnownFolderName name)
        {
            string box = service.Mailbox();
            string dir = name == WellKnownFolderName.PublicFoldersRoot ? MailStore.PublicDir : Path.Combine(MailStore.MailboxDir(box), WellKnown[name]);
            if (name != WellKnownFolderName.PublicFoldersRoot)
                Directory.CreateDirectory(dir);
            if (!Directory.Exists(dir))
                throw new Exception("The specified folder could not be found in the store.");
            return new Folder(service, dir);
        }

        public FolderId Id { get { return new FolderId(MailStore.ToId(dir)); } }

        public string DisplayName
        {
            get
            {
                if (dir == top) return top == MailStore.PublicDir ? "IPM_SUBTREE" : "Top of Information Store";
                return Path.GetFileName(dir);
            }
        }

        public int ChildFolderCount { get { return Directory.GetDirectories(dir).Length; } }

        /// <summary>The folder path, as PidTagFolderPathname gives it: each name after U+FFFE.</summary>
        string PathName
        {
            get { return dir.Substring(top.Length).Replace(Path.DirectorySeparatorChar, '\uFFFE'); }
        }

        public Collection<FolderPermission> Permissions
        {
            get
            {
                Collection<FolderPermission> list = new Collection<FolderPermission>();
                string file = Path.Combine(dir, "folder.xml");
                if (File.Exists(file))
                    foreach (XElement p in XElement.Load(file).Elements("Permission"))
                        list.Add(new FolderPermission((string)p.Attribute("User"), (FolderPermissionLevel)Enum.Parse(typeof(FolderPermissionLevel), (string)p.Attribute("Level"), true)));
                return list;
            }
        }

        public void Load(PropertySet propertySet)
        {
            service.Mailbox();
            if (!Directory.Exists(dir))
                throw new Exception("The specified folder could not be found in the store.");
        }

        public bool TryGetProperty(PropertyDefinitionBase propertyDefinition, out object value)
        {
            ExtendedPropertyDefinition ext = propertyDefinition as ExtendedPropertyDefinition;
            value = ext != null && ext.Tag == 0x66B5 ? PathName : null;
            return value != null;
        }

        public FindFoldersResults FindFolders(FolderView view)
        {
            service.Mailbox();
            SearchOption deep = view.Traversal == FolderTraversal.Deep ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly;
            List<Folder> all = Directory.GetDirectories(dir, "*", deep).OrderBy(d => d, StringComparer.OrdinalIgnoreCase)
                .Select(d => new Folder(service, d)).ToList();
            return new FindFoldersResults(all, view);
        }

        /// <summary>The child folders the filter holds for (a filter without conditions holds for all).</summary>
        public FindFoldersResults FindFolders(SearchFilter searchFilter, FolderView view)
        {
            FindFoldersResults children = FindFolders(new FolderView(int.MaxValue) { Traversal = view.Traversal });
            return new FindFoldersResults(children.Folders.Where(f => searchFilter == null || searchFilter.Matches(f)).ToList(), view);
        }

        public FindItemsResults<Item> FindItems(ItemView view) { return FindItems(null, view); }

        public FindItemsResults<Item> FindItems(SearchFilter searchFilter, ItemView view)
        {
            service.Mailbox();
            List<Item> all = Directory.GetFiles(dir, "*.eml").OrderBy(f => f, StringComparer.OrdinalIgnoreCase)
                .Select(f => Item.Open(service, f)).Where(i => searchFilter == null || searchFilter.Matches(i)).ToList();
            return new FindItemsResults<Item>(all, view);
        }
    }

    public enum FolderPermissionLevel
    {
        None, Owner, PublishingEditor, Editor, PublishingAuthor, Author, NoneditingAuthor, Reviewer, Contributor, Custom
    }

    public class UserId
    {
        public string DisplayName { get; internal set; }
    }

    public class FolderPermission
    {
        internal FolderPermission(string user, FolderPermissionLevel level)
        {
            bool standard = MailStore.Same(user, "Default") || MailStore.Same(user, "Anonymous");
            UserId = new UserId { DisplayName = standard ? null : user };
            PermissionLevel = level;
        }

        public UserId UserId { get; private set; }
        public FolderPermissionLevel PermissionLevel { get; private set; }
    }
}
