// Stand-in for SharePoint CSOM (Microsoft.SharePoint.Client): lists, items and CAML queries over
// the folder store (Store.cs, Caml.cs). Reads fill at ExecuteQuery; AddItem/Update/DeleteObject
// and list changes are queued and written to list.xml (and a library's Files/) at ExecuteQuery.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client
{
    public class ListCollection : ClientObjectCollection<List>
    {
        internal ListCollection(ClientContext context) : base(context) { }

        public List GetByTitle(string title)
        {
            return new List(Context, title, null);
        }

        public List GetById(Guid id)
        {
            return new List(Context, null, id);
        }

        /// <summary>Creates the list (a folder with its list.xml) at the next ExecuteQuery.</summary>
        public List Add(ListCreationInformation parameters)
        {
            var list = new List(Context, parameters.Title, null);
            Context.Enqueue(s => list.Fill(s, s.Create(parameters)));
            return list;
        }

        internal override void Fill(Session s)
        {
            items = s.AllLists().Select(d => { var l = new List(Context, d.Title, d.Id); l.Fill(s, d); return l; }).ToList();
            filled = true;
        }
    }

    public sealed class ListCreationInformation
    {
        public string Title { get; set; }
        public int TemplateType { get; set; }
    }

    public enum BaseType
    {
        GenericList = 0,
        DocumentLibrary = 1
    }

    public enum ListTemplateType
    {
        GenericList = 100,
        Contacts = 105,
        Events = 106,
        Tasks = 107,
        TasksWithTimelineAndHierarchy = 171
    }

    public class List : ClientObject
    {
        readonly string byTitle;
        Guid? byId;
        string title, schemaXml, rootUrl;
        int baseTemplate;
        BaseType baseType;
        bool hidden, isApplicationList, enableFolderCreation, enableFolderCreationSet;
        FieldCollection fields;
        Folder rootFolder;

        internal List(ClientContext context, string title, Guid? id) : base(context)
        {
            byTitle = title;
            byId = id;
        }

        internal ListData Resolve(Session s)
        {
            return byId.HasValue ? s.ListById(byId.Value) : s.ListByTitle(byTitle);
        }

        internal override void Fill(Session s)
        {
            Fill(s, Resolve(s));
        }

        internal void Fill(Session s, ListData d)
        {
            byId = d.Id;
            title = d.Title;
            baseTemplate = d.BaseTemplate;
            baseType = (BaseType)d.BaseType;
            hidden = d.Hidden;
            isApplicationList = d.IsApplicationList;
            if (!enableFolderCreationSet) enableFolderCreation = d.EnableFolderCreation;
            rootUrl = d.RootUrl;
            int bias = -(int)TimeZoneInfo.Local.GetUtcOffset(DateTime.Now).TotalMinutes;
            schemaXml = new XElement("List", new XAttribute("ID", d.Id.ToString("B").ToUpperInvariant()), new XAttribute("Title", d.Title),
                new XAttribute("BaseType", d.BaseType), new XAttribute("ServerTemplate", d.BaseTemplate), new XAttribute("RootFolder", d.RootUrl),
                new XElement("RegionalSettings", new XElement("Language", 1033), new XElement("Locale", 1033), new XElement("TimeZone", bias)),
                new XElement("Fields", d.Fields.Select(f => f.Schema))).ToString(SaveOptions.DisableFormatting);
            filled = true;
        }

        public Guid Id { get { EnsureFilled(); return byId.Value; } }
        public string Title { get { EnsureFilled(); return title; } }
        public int BaseTemplate { get { EnsureFilled(); return baseTemplate; } }
        public BaseType BaseType { get { EnsureFilled(); return baseType; } }
        public bool Hidden { get { EnsureFilled(); return hidden; } }
        public bool IsApplicationList { get { EnsureFilled(); return isApplicationList; } }
        public string SchemaXml { get { EnsureFilled(); return schemaXml; } }
        public string DefaultViewUrl { get { EnsureFilled(); return rootUrl + (baseType == BaseType.DocumentLibrary ? "/Forms/AllItems.aspx" : "/AllItems.aspx"); } }
        public string DefaultDisplayFormUrl { get { EnsureFilled(); return rootUrl + (baseType == BaseType.DocumentLibrary ? "/Forms/DispForm.aspx" : "/DispForm.aspx"); } }

        public bool EnableFolderCreation
        {
            get { EnsureFilled(); return enableFolderCreation; }
            set { enableFolderCreation = value; enableFolderCreationSet = true; }
        }

        public FieldCollection Fields
        {
            get { return fields ?? (fields = new FieldCollection(Context, this)); }
        }

        public Folder RootFolder
        {
            get { return rootFolder ?? (rootFolder = new Folder(Context, this, null)); }
        }

        /// <summary>Writes the changed list settings at the next ExecuteQuery.</summary>
        public void Update()
        {
            Context.Enqueue(s =>
            {
                ListData d = Resolve(s);
                if (enableFolderCreationSet) d.EnableFolderCreation = enableFolderCreation;
                enableFolderCreationSet = false;
                Fill(s, d);
            });
        }

        public ListItemCollection GetItems(CamlQuery query)
        {
            return new ListItemCollection(Context, this, query);
        }

        public ListItem AddItem(ListItemCreationInformation parameters)
        {
            return new ListItem(Context, this, parameters);
        }

        public ListItem GetItemById(int id)
        {
            return new ListItem(Context, this, id);
        }
    }

    public sealed class CamlQuery
    {
        public string ViewXml { get; set; }
        public bool DatesInUtc { get; set; }
        public ListItemCollectionPosition ListItemCollectionPosition { get; set; }
    }

    public sealed class ListItemCollectionPosition
    {
        internal string PagingInfo { get; set; }
    }

    public class ListItemCollection : ClientObjectCollection<ListItem>
    {
        readonly List list;
        readonly CamlQuery query;
        ListItemCollectionPosition position;

        internal ListItemCollection(ClientContext context, List list, CamlQuery query) : base(context)
        {
            this.list = list;
            // The query is taken as it stands now, as CSOM serializes it when GetItems is called.
            this.query = new CamlQuery
            {
                ViewXml = query.ViewXml,
                DatesInUtc = query.DatesInUtc,
                ListItemCollectionPosition = query.ListItemCollectionPosition
            };
        }

        /// <summary>Position of the next page, or null when this page is the last.</summary>
        public ListItemCollectionPosition ListItemCollectionPosition
        {
            get { EnsureFilled(); return position; }
        }

        internal override void Fill(Session s)
        {
            ListData d = list.Resolve(s);
            items = Caml.Run(d, query, out position).Select(r => new ListItem(Context, list, d, r)).ToList();
            filled = true;
        }
    }

    public enum FileSystemObjectType
    {
        File = 0,
        Folder = 1
    }

    public sealed class ListItemCreationInformation
    {
        public FileSystemObjectType UnderlyingObjectType { get; set; }
        public string LeafName { get; set; }
        public string FolderUrl { get; set; }
    }

    /// <summary>FieldValuesAsText: the item's values as SharePoint shows them.</summary>
    public sealed class FieldStringValues
    {
        internal readonly Dictionary<string, string> values = new Dictionary<string, string>();

        public string this[string fieldName]
        {
            get
            {
                return values[fieldName];
            }
        }
    }

    public class ListItem : ClientObject
    {
        readonly List list;
        int id;
        ListItemCreationInformation create;
        readonly Dictionary<string, object> values = new Dictionary<string, object>();
        readonly HashSet<string> changed = new HashSet<string>();
        readonly FieldStringValues text = new FieldStringValues();

        internal ListItem(ClientContext context, List list, int id) : base(context)
        {
            this.list = list;
            this.id = id;
        }

        internal ListItem(ClientContext context, List list, ListItemCreationInformation create) : base(context)
        {
            this.list = list;
            this.create = create ?? new ListItemCreationInformation();
            filled = true;
        }

        internal ListItem(ClientContext context, List list, ListData d, ItemRow row) : base(context)
        {
            this.list = list;
            FillRow(d, row);
        }

        internal override void Fill(Session s)
        {
            if (create != null) return;
            ListData d = list.Resolve(s);
            FillRow(d, d.Item(id));
        }

        void FillRow(ListData d, ItemRow row)
        {
            id = row.Id;
            foreach (FieldDef f in d.Fields)
            {
                if (changed.Contains(f.InternalName)) continue;
                string raw = f.InternalName == "ID" ? row.Id.ToString(CultureInfo.InvariantCulture)
                    : f.InternalName == "FileRef" ? row.FileRef
                    : f.InternalName == "ContentType" ? (row.IsFolder ? "Folder" : d.IsLibrary ? "Document" : "Item")
                    : row.Get(f.InternalName);
                values[f.InternalName] = Store.Read(f, raw);
                text.values[f.InternalName] = raw == null ? "" : Store.Text(f, raw);
            }
            filled = true;
        }

        public int Id { get { EnsureFilled(); return id; } }

        public FileSystemObjectType FileSystemObjectType
        {
            get { EnsureFilled(); return create != null ? create.UnderlyingObjectType : Equals(values["FSObjType"], "1") ? FileSystemObjectType.Folder : FileSystemObjectType.File; }
        }

        /// <summary>The title, or the file or folder name where there is none.</summary>
        public string DisplayName
        {
            get
            {
                EnsureFilled();
                object t;
                string leaf = Convert.ToString(values.TryGetValue("FileLeafRef", out t) ? t : null);
                if (FileSystemObjectType == FileSystemObjectType.Folder) return leaf;
                string title = Convert.ToString(values.TryGetValue("Title", out t) ? t : null);
                if (!string.IsNullOrEmpty(title)) return title;
                return leaf == null ? "" : Path.GetFileNameWithoutExtension(leaf);
            }
        }

        public FieldStringValues FieldValuesAsText { get { EnsureFilled(); return text; } }

        public object this[string fieldName]
        {
            get
            {
                EnsureFilled();
                return values[fieldName];
            }
            set
            {
                values[fieldName] = value;
                changed.Add(fieldName);
            }
        }

        /// <summary>Adds the item, or writes its changed values, at the next ExecuteQuery.</summary>
        public void Update()
        {
            var pending = changed.ToDictionary(n => n, n => values[n]);
            changed.Clear();
            Context.Enqueue(s => Commit(s, pending));
        }

        void Commit(Session s, Dictionary<string, object> pending)
        {
            ListData d = list.Resolve(s);
            ItemRow row;
            string user = s.CurrentLogin();
            XElement who = s.Web.SignedInUser(user);
            string userValue = (string)who.Attribute("ID") + ";#" + (string)who.Attribute("Title");
            if (create != null)
            {
                string folder = string.IsNullOrEmpty(create.FolderUrl) ? d.RootUrl : create.FolderUrl.TrimEnd('/');
                if (!folder.StartsWith("/")) folder = d.RootUrl + "/" + folder;
                if (!folder.Equals(d.RootUrl, StringComparison.OrdinalIgnoreCase)
                    && !d.Items.Any(r => r.IsFolder && r.FileRef.Equals(folder, StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("File Not Found.", "System.IO.FileNotFoundException");
                bool isFolder = create.UnderlyingObjectType == FileSystemObjectType.Folder;
                if (d.IsLibrary && !isFolder)
                    throw new ServerException("To add an item to a document library, use SPFileCollection.Add()", "System.ArgumentException");
                if (isFolder && string.IsNullOrEmpty(create.LeafName))
                    throw new ServerException("The folder name is not valid.", "System.ArgumentException");
                if (isFolder && d.Items.Any(r => r.DirRef.Equals(folder, StringComparison.OrdinalIgnoreCase) && string.Equals(r.LeafRef, create.LeafName, StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("A file or folder with the name " + folder + "/" + create.LeafName + " already exists.", "Microsoft.SharePoint.SPException");
                row = new ItemRow();
                row.Values["FSObjType"] = isFolder ? "1" : "0";
                row.Values["FileDirRef"] = folder;
                row.Values["Created"] = row.Values["Modified"] = Store.DateText(DateTime.UtcNow);
                row.Values["Author"] = row.Values["Editor"] = userValue;
                Apply(s, d, row, pending);
                row.Id = d.NextId();
                row.Values["FileLeafRef"] = isFolder ? create.LeafName : row.Id + "_.000";
                if (isFolder && d.IsLibrary) Directory.CreateDirectory(d.PathOf(row.FileRef));
                d.Items.Add(row);
                create = null;
            }
            else
            {
                row = d.Item(id);
                row.Values["Modified"] = Store.DateText(DateTime.UtcNow);
                row.Values["Editor"] = userValue;
                Apply(s, d, row, pending);
            }
            d.Dirty = true;
            FillRow(d, row);
        }

        static void Apply(Session s, ListData d, ItemRow row, Dictionary<string, object> pending)
        {
            var written = new Dictionary<string, string>();
            foreach (KeyValuePair<string, object> kv in pending)
            {
                FieldDef f = d.Fields.FirstOrDefault(x => x.InternalName == kv.Key);
                if (f == null) throw new ServerException("Column '" + kv.Key + "' does not exist. It may have been deleted by another user.", "System.ArgumentException");
                if (f.InternalName == "ID" || f.InternalName == "FileRef" || f.InternalName == "FileDirRef" || f.InternalName == "FSObjType") continue;
                written[f.InternalName] = Store.Write(s, f, kv.Value);
            }
            foreach (KeyValuePair<string, string> kv in written)
            {
                if (kv.Value == null) row.Values.Remove(kv.Key);
                else row.Values[kv.Key] = kv.Value;
            }
        }

        /// <summary>The item's attachments: files kept in the list's Attachments/&lt;item id&gt;/ folder.</summary>
        public AttachmentCollection AttachmentFiles { get { return new AttachmentCollection(Context, list, this); } }

        /// <summary>Deletes the item (a folder with all below it, a file with its file) at the next ExecuteQuery.</summary>
        public void DeleteObject()
        {
            Context.Enqueue(s =>
            {
                ListData d = list.Resolve(s);
                ItemRow row = d.Item(id);
                string below = row.FileRef + "/";
                d.Items.RemoveAll(r => r == row || (row.IsFolder && (r.FileRef + "/").StartsWith(below, StringComparison.OrdinalIgnoreCase)));
                if (d.IsLibrary)
                {
                    string path = d.PathOf(row.FileRef);
                    if (Directory.Exists(path)) Directory.Delete(path, true);
                    else if (System.IO.File.Exists(path)) System.IO.File.Delete(path);
                }
                d.Dirty = true;
            });
        }
    }

    public sealed class AttachmentCreationInformation
    {
        public string FileName { get; set; }
        public System.IO.Stream ContentStream { get; set; }
    }

    public class Attachment : ClientObject
    {
        internal Attachment(ClientContext context, string fileName) : base(context) { FileName = fileName; filled = true; }

        internal override void Fill(Session s) { }

        public string FileName { get; private set; }
    }

    public class AttachmentCollection
    {
        readonly ClientContext context;
        readonly List list;
        readonly ListItem item;

        internal AttachmentCollection(ClientContext context, List list, ListItem item)
        {
            this.context = context;
            this.list = list;
            this.item = item;
        }

        /// <summary>Saves the file as an attachment of the (existing) item at the next ExecuteQuery.</summary>
        public Attachment Add(AttachmentCreationInformation attachmentCreationInfo)
        {
            var content = new MemoryStream();
            attachmentCreationInfo.ContentStream.CopyTo(content);
            string name = attachmentCreationInfo.FileName;
            context.Enqueue(s =>
            {
                ListData d = list.Resolve(s);
                ItemRow row = d.Item(item.Id);
                string folder = Path.Combine(d.Dir, "Attachments", row.Id.ToString(CultureInfo.InvariantCulture));
                Directory.CreateDirectory(folder);
                System.IO.File.WriteAllBytes(Path.Combine(folder, name), content.ToArray());
            });
            return new Attachment(context, name);
        }
    }
}
