// Stand-in for the SharePoint server behind CSOM (Microsoft.SharePoint.Client): sites, lists,
// items and library files kept in a folder tree under the root named by SHAREPOINT_STUB_ROOT.
//   <root>/<host>[_<port>]/<site URL path>/web.xml   a site (web), <Web Title="..."/>
//   <site>/Lists/<name>/list.xml                     a list or library: <List> with <Fields>, <Items>
//   <site>/Lists/<name>/Files/...                    a library's folders and files
//   <top site>/users.xml                             the people EnsureUser finds (<Users><User/>)
//   <top site>/taxonomy.xml                          term store for taxonomy fields
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client
{
    /// <summary>One site (web) of the store, found from a site URL.</summary>
    internal sealed class WebData
    {
        public string Dir;               // folder of the site
        public string TopDir;            // folder of the site collection's top site
        public Uri Uri;                  // site URL as given, without trailing slash
        public string ServerRelativeUrl; // "/sites/hr" ("/" for a host's root site)
        public string SiteUrl;           // absolute URL of the site collection

        public string Title
        {
            get { return (string)XDocument.Load(Path.Combine(Dir, "web.xml")).Root.Attribute("Title") ?? ""; }
        }

        public string ListsDir { get { return Path.Combine(Dir, "Lists"); } }

        /// <summary>Maps http(s)://host[:port]/a/b to root/host[_port]/a/b; fails as an unreachable server does.</summary>
        public static WebData Open(string url)
        {
            Uri uri = new Uri(url.TrimEnd('/'));
            string root = Environment.GetEnvironmentVariable("SHAREPOINT_STUB_ROOT");
            string hostDir = string.IsNullOrEmpty(root) ? null
                : Store.Child(root, uri.IsDefaultPort ? uri.Host : uri.Host + "_" + uri.Port);
            if (hostDir == null)
                throw new WebException("The remote name could not be resolved: '" + uri.Host + "'", WebExceptionStatus.NameResolutionFailure);
            string dir = hostDir;
            var dirs = new List<string> { hostDir };
            foreach (string seg in Uri.UnescapeDataString(uri.AbsolutePath).Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                dir = dir == null ? null : Store.Child(dir, seg);
                dirs.Add(dir);
            }
            if (dir == null || !System.IO.File.Exists(Path.Combine(dir, "web.xml")))
                throw new WebException("The remote server returned an error: (404) Not Found.", WebExceptionStatus.ProtocolError);
            // The site collection is the highest site in the unbroken chain of sites above this one.
            int top = dirs.Count - 1;
            while (top > 0 && System.IO.File.Exists(Path.Combine(dirs[top - 1], "web.xml"))) top--;
            string path = uri.AbsolutePath.TrimEnd('/');
            string[] segs = path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            string siteUrl = uri.GetLeftPart(UriPartial.Authority) + string.Concat(segs.Take(top).Select(s => "/" + s));
            return new WebData
            {
                Dir = dir,
                TopDir = dirs[top],
                Uri = uri,
                ServerRelativeUrl = Uri.UnescapeDataString(path.Length == 0 ? "/" : path),
                SiteUrl = siteUrl
            };
        }

        /// <summary>Every list of the site, read from disk.</summary>
        public IEnumerable<string> ListDirs()
        {
            if (!Directory.Exists(ListsDir)) return new string[0];
            return Directory.GetDirectories(ListsDir).Where(d => System.IO.File.Exists(Path.Combine(d, "list.xml"))).OrderBy(d => d, StringComparer.Ordinal);
        }

        // ---- people (users.xml at the top site) ----
        string UsersFile { get { return Path.Combine(TopDir, "users.xml"); } }

        XDocument LoadUsers()
        {
            return System.IO.File.Exists(UsersFile) ? XDocument.Load(UsersFile) : new XDocument(new XElement("Users"));
        }

        static string Bare(string login)
        {
            string l = login ?? "";
            int bar = l.LastIndexOf('|');
            return bar >= 0 ? l.Substring(bar + 1) : l;
        }

        /// <summary>Finds a user by login (with or without claims prefix), e-mail, name or id text.</summary>
        public XElement FindUser(string key)
        {
            key = (key ?? "").Trim();
            foreach (XElement u in LoadUsers().Root.Elements("User"))
            {
                string login = (string)u.Attribute("LoginName") ?? "";
                if (string.Equals(login, key, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(Bare(login), Bare(key), StringComparison.OrdinalIgnoreCase)
                    || string.Equals((string)u.Attribute("Email"), key, StringComparison.OrdinalIgnoreCase)
                    || string.Equals((string)u.Attribute("Title"), key, StringComparison.OrdinalIgnoreCase)
                    || string.Equals((string)u.Attribute("ID"), key, StringComparison.Ordinal))
                    return u;
            }
            return null;
        }

        /// <summary>The signed-in user: found, or added as SharePoint adds a user at first sign-in.</summary>
        public XElement SignedInUser(string login)
        {
            XElement u = FindUser(login);
            if (u != null) return u;
            XDocument doc = LoadUsers();
            int id = doc.Root.Elements("User").Select(e => (int?)e.Attribute("ID") ?? 0).DefaultIfEmpty(0).Max() + 1;
            u = new XElement("User", new XAttribute("ID", id), new XAttribute("LoginName", login), new XAttribute("Title", Bare(login)));
            doc.Root.Add(u);
            doc.Save(UsersFile);
            return u;
        }

        // ---- taxonomy (taxonomy.xml at the top site) ----
        public XElement TermStore(Guid id)
        {
            string file = Path.Combine(TopDir, "taxonomy.xml");
            if (!System.IO.File.Exists(file)) return null;
            return XDocument.Load(file).Descendants("TermStore").FirstOrDefault(t => Store.SameGuid((string)t.Attribute("Id"), id));
        }
    }

    /// <summary>A field definition: the SharePoint Field schema element, built-in or from list.xml.</summary>
    internal sealed class FieldDef
    {
        public XElement Schema;
        public bool BuiltIn;
        public Guid ListId;

        public string InternalName { get { return (string)Schema.Attribute("Name") ?? (string)Schema.Attribute("StaticName") ?? Title; } }
        public string Title { get { return (string)Schema.Attribute("DisplayName") ?? (string)Schema.Attribute("Name"); } }
        public string TypeAsString { get { return (string)Schema.Attribute("Type") ?? "Text"; } }
        public bool ReadOnly { get { return Store.Bool(Schema.Attribute("ReadOnly")); } }
        public bool Hidden { get { return Store.Bool(Schema.Attribute("Hidden")); } }
        public bool Mult { get { return Store.Bool(Schema.Attribute("Mult")) || TypeAsString.EndsWith("Multi", StringComparison.Ordinal); } }
        public Guid Id
        {
            get
            {
                Guid g;
                return Guid.TryParse((string)Schema.Attribute("ID") ?? "", out g) ? g : Store.NameGuid(ListId + "/" + InternalName);
            }
        }

        public FieldType Kind
        {
            get
            {
                string t = TypeAsString;
                if (t == "LookupMulti") return FieldType.Lookup;
                if (t == "UserMulti") return FieldType.User;
                FieldType k;
                return Enum.TryParse(t, false, out k) && Enum.IsDefined(typeof(FieldType), k) ? k : FieldType.Invalid;
            }
        }

        public string[] Choices
        {
            get { return Schema.Descendants("CHOICE").Select(c => c.Value).ToArray(); }
        }

        public double? Number(string attr)
        {
            double d;
            return double.TryParse((string)Schema.Attribute(attr), NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : (double?)null;
        }

        /// <summary>Value of a Customization property (SspId, TermSetId) in the schema.</summary>
        public string Property(string name)
        {
            XElement p = Schema.Descendants("Property").FirstOrDefault(e => (string)e.Element("Name") == name);
            return p == null ? null : (string)p.Element("Value");
        }
    }

    /// <summary>One list item (or file/folder row) with its values as stored text.</summary>
    internal sealed class ItemRow
    {
        public int Id;
        public Dictionary<string, string> Values = new Dictionary<string, string>(StringComparer.Ordinal);

        public string Get(string name)
        {
            string v;
            return Values.TryGetValue(name, out v) ? v : null;
        }

        public bool IsFolder { get { return Get("FSObjType") == "1"; } }
        public string DirRef { get { return Get("FileDirRef"); } }
        public string LeafRef { get { return Get("FileLeafRef"); } }
        public string FileRef { get { return DirRef + "/" + LeafRef; } }
    }

    /// <summary>A list or library loaded from its list.xml (and, for libraries, its Files folder).</summary>
    internal sealed class ListData
    {
        public WebData Web;
        public string Dir;
        public XElement Root;
        public List<FieldDef> Fields = new List<FieldDef>();
        public List<ItemRow> Items = new List<ItemRow>();
        public bool Dirty;

        public string Title { get { return (string)Root.Attribute("Title") ?? Path.GetFileName(Dir); } }
        public Guid Id { get { return Guid.Parse((string)Root.Attribute("Id")); } }
        public int BaseTemplate { get { return (int?)Root.Attribute("BaseTemplate") ?? (BaseType == 1 ? 101 : 100); } }
        public int BaseType { get { return (int?)Root.Attribute("BaseType") ?? (((int?)Root.Attribute("BaseTemplate") ?? 100) == 101 ? 1 : 0); } }
        public bool IsLibrary { get { return BaseType == 1; } }
        public bool Hidden { get { return Store.Bool(Root.Attribute("Hidden")); } }
        public bool IsApplicationList { get { return Store.Bool(Root.Attribute("IsApplicationList")); } }
        public bool EnableFolderCreation
        {
            get { return Root.Attribute("EnableFolderCreation") == null ? IsLibrary : Store.Bool(Root.Attribute("EnableFolderCreation")); }
            set { Root.SetAttributeValue("EnableFolderCreation", value ? "TRUE" : "FALSE"); Dirty = true; }
        }
        public string FilesDir { get { return Path.Combine(Dir, "Files"); } }

        /// <summary>Server-relative URL of the root folder: /site/Lists/Name for lists, /site/Name for libraries.</summary>
        public string RootUrl
        {
            get
            {
                string web = Web.ServerRelativeUrl == "/" ? "" : Web.ServerRelativeUrl;
                return web + (IsLibrary ? "/" : "/Lists/") + Path.GetFileName(Dir);
            }
        }

        public static ListData Load(WebData web, string dir)
        {
            var l = new ListData { Web = web, Dir = dir };
            l.Root = XDocument.Load(Path.Combine(dir, "list.xml")).Root;
            if (l.Root.Attribute("Id") == null) { l.Root.SetAttributeValue("Id", Guid.NewGuid().ToString("B")); l.Dirty = true; }
            var custom = (l.Root.Element("Fields") ?? new XElement("Fields")).Elements("Field").ToList();
            foreach (XElement f in BuiltInFields(l.IsLibrary))
                if (!custom.Any(c => (string)c.Attribute("Name") == (string)f.Attribute("Name")))
                    l.Fields.Add(new FieldDef { Schema = f, BuiltIn = true, ListId = l.Id });
            foreach (XElement f in custom)
                l.Fields.Add(new FieldDef { Schema = f, ListId = l.Id });
            foreach (XElement e in (l.Root.Element("Items") ?? new XElement("Items")).Elements("Item"))
            {
                var row = new ItemRow { Id = (int)e.Attribute("ID") };
                foreach (XElement v in e.Elements())
                    row.Values[XmlConvert.DecodeName(v.Name.LocalName)] = v.Value;
                l.Complete(row);
                l.Items.Add(row);
            }
            if (l.IsLibrary) l.SyncFiles();
            return l;
        }

        /// <summary>Fills the values SharePoint keeps for every row when the seed leaves them out.</summary>
        void Complete(ItemRow row)
        {
            string now = Store.DateText(DateTime.UtcNow);
            if (row.Get("Created") == null) { row.Values["Created"] = now; Dirty = true; }
            if (row.Get("Modified") == null) row.Values["Modified"] = row.Values["Created"];
            if (row.Get("FSObjType") == null) row.Values["FSObjType"] = "0";
            if (row.Get("FileDirRef") == null) row.Values["FileDirRef"] = RootUrl;
            if (row.Get("FileLeafRef") == null) row.Values["FileLeafRef"] = row.Id + "_.000";
        }

        /// <summary>A library's files and folders dropped into Files/ get their item rows; rows whose file is gone go.</summary>
        void SyncFiles()
        {
            Directory.CreateDirectory(FilesDir);
            foreach (string path in Directory.GetFileSystemEntries(FilesDir, "*", SearchOption.AllDirectories).OrderBy(p => p, StringComparer.Ordinal))
            {
                string rel = path.Substring(FilesDir.Length).Replace('\\', '/');
                string dirRef = RootUrl + rel.Substring(0, rel.LastIndexOf('/'));
                string leaf = Path.GetFileName(path);
                if (Items.Any(r => r.DirRef == dirRef && r.LeafRef == leaf)) continue;
                var row = new ItemRow { Id = NextId() };
                row.Values["FSObjType"] = Directory.Exists(path) ? "1" : "0";
                row.Values["FileDirRef"] = dirRef;
                row.Values["FileLeafRef"] = leaf;
                row.Values["Created"] = Store.DateText(System.IO.File.GetLastWriteTimeUtc(path));
                Complete(row);
                Items.Add(row);
                Dirty = true;
            }
            int removed = Items.RemoveAll(r => !System.IO.File.Exists(PathOf(r.FileRef)) && !Directory.Exists(PathOf(r.FileRef)));
            if (removed > 0) Dirty = true;
        }

        /// <summary>Disk path of a library URL below the root folder.</summary>
        public string PathOf(string serverRelativeUrl)
        {
            string rel = serverRelativeUrl.Substring(RootUrl.Length).TrimStart('/');
            return rel.Length == 0 ? FilesDir : Path.Combine(FilesDir, rel.Replace('/', Path.DirectorySeparatorChar));
        }

        public int NextId()
        {
            int next = Math.Max((int?)Root.Attribute("NextId") ?? 1, Items.Select(i => i.Id + 1).DefaultIfEmpty(1).Max());
            Root.SetAttributeValue("NextId", next + 1);
            Dirty = true;
            return next;
        }

        public FieldDef Field(string nameOrTitle, bool internalNameFirst)
        {
            if (internalNameFirst)
            {
                FieldDef f = Fields.FirstOrDefault(d => d.InternalName == nameOrTitle);
                if (f != null) return f;
            }
            return Fields.FirstOrDefault(d => string.Equals(d.Title, nameOrTitle, StringComparison.OrdinalIgnoreCase));
        }

        public FieldDef FieldOrFail(string nameOrTitle, bool internalNameFirst)
        {
            FieldDef f = Field(nameOrTitle, internalNameFirst);
            if (f == null) throw new ServerException("Column '" + nameOrTitle + "' does not exist. It may have been deleted by another user.", "System.ArgumentException");
            return f;
        }

        public ItemRow Item(int id)
        {
            ItemRow r = Items.FirstOrDefault(i => i.Id == id);
            if (r == null) throw new ServerException("Item does not exist. It may have been deleted by another user.", "System.ArgumentException");
            return r;
        }

        public void Save()
        {
            var fields = new XElement("Fields", Fields.Where(f => !f.BuiltIn).Select(f => f.Schema));
            var items = new XElement("Items", Items.Select(r => new XElement("Item", new XAttribute("ID", r.Id),
                r.Values.Select(kv => new XElement(XmlConvert.EncodeLocalName(kv.Key), kv.Value)))));
            var root = new XElement(Root.Name, Root.Attributes(), fields, items);
            root.Save(Path.Combine(Dir, "list.xml"));
            Dirty = false;
        }

        static XElement F(string name, string title, string type, bool readOnly = false, bool hidden = false)
        {
            var e = new XElement("Field", new XAttribute("Name", name), new XAttribute("DisplayName", title), new XAttribute("Type", type));
            if (readOnly) e.SetAttributeValue("ReadOnly", "TRUE");
            if (hidden) e.SetAttributeValue("Hidden", "TRUE");
            return e;
        }

        /// <summary>The fields every SharePoint list (or library) has besides its own.</summary>
        static IEnumerable<XElement> BuiltInFields(bool library)
        {
            yield return F("ID", "ID", "Counter", true);
            yield return F("ContentType", "Content Type", "Computed");
            if (library) yield return F("FileLeafRef", "Name", "File");
            yield return F("Title", "Title", "Text");
            yield return F("Modified", "Modified", "DateTime", true);
            yield return F("Created", "Created", "DateTime", true);
            yield return F("Author", "Created By", "User", true);
            yield return F("Editor", "Modified By", "User", true);
            if (!library) yield return F("Attachments", "Attachments", "Attachments");
            yield return F("_ModerationStatus", "Approval Status", "ModStat", true, true);
            yield return F("FileRef", "URL Path", "Lookup", true, true);
            yield return F("FileDirRef", "Path", "Lookup", true, true);
            yield return F("FSObjType", "Item Type", "Lookup", true, true);
            if (!library) yield return F("FileLeafRef", "Name", "File", true, true);
        }
    }

    /// <summary>What one ExecuteQuery works on: the site and the lists it opened; changed lists are saved at the end.</summary>
    internal sealed class Session
    {
        public WebData Web;
        public ClientContext Context;
        readonly Dictionary<string, ListData> lists = new Dictionary<string, ListData>();

        public IEnumerable<ListData> AllLists()
        {
            return Web.ListDirs().Select(Open).ToList();
        }

        ListData Open(string dir)
        {
            ListData l;
            if (!lists.TryGetValue(dir, out l)) lists[dir] = l = ListData.Load(Web, dir);
            return l;
        }

        public ListData ListByTitle(string title)
        {
            ListData l = AllLists().FirstOrDefault(d => string.Equals(d.Title, title, StringComparison.OrdinalIgnoreCase));
            if (l == null) throw new ServerException("List '" + title + "' does not exist at site with URL '" + Web.Uri + "'.", "System.ArgumentException");
            return l;
        }

        public ListData ListById(Guid id)
        {
            ListData l = AllLists().FirstOrDefault(d => d.Id == id);
            if (l == null) throw new ServerException("List does not exist.\n\nThe page you selected contains a list that does not exist.  It may have been deleted by another user.", "System.ArgumentException");
            return l;
        }

        /// <summary>The list whose root folder holds this server-relative URL.</summary>
        public ListData ListByUrl(string serverRelativeUrl)
        {
            string url = serverRelativeUrl.TrimEnd('/');
            ListData l = AllLists().FirstOrDefault(d => url.Equals(d.RootUrl, StringComparison.OrdinalIgnoreCase)
                || url.StartsWith(d.RootUrl + "/", StringComparison.OrdinalIgnoreCase));
            if (l == null) throw new ServerException("File Not Found.", "System.IO.FileNotFoundException");
            return l;
        }

        public ListData Create(ListCreationInformation info)
        {
            if (AllLists().Any(d => string.Equals(d.Title, info.Title, StringComparison.OrdinalIgnoreCase)))
                throw new ServerException("A list, survey, discussion board, or document library with the specified title already exists in this Web site.  Please choose another title.", "Microsoft.SharePoint.SPException");
            string name = new string((info.Title ?? "").Where(c => char.IsLetterOrDigit(c) || c == ' ' || c == '_' || c == '-').ToArray()).Trim();
            if (name.Length == 0) throw new ServerException("The list title is not valid.", "System.ArgumentException");
            string dir = Path.Combine(Web.ListsDir, name);
            for (int n = 1; Directory.Exists(dir); n++) dir = Path.Combine(Web.ListsDir, name + n);
            Directory.CreateDirectory(dir);
            int template = info.TemplateType;
            var root = new XElement("List", new XAttribute("Title", info.Title), new XAttribute("Id", Guid.NewGuid().ToString("B")),
                new XAttribute("BaseTemplate", template), new XAttribute("BaseType", template == 101 ? 1 : 0));
            root.Save(Path.Combine(dir, "list.xml"));
            return Open(dir);
        }

        public void Save()
        {
            foreach (ListData l in lists.Values.Where(l => l.Dirty)) l.Save();
        }

        public string CurrentLogin()
        {
            return Context.SignInName();
        }
    }

    internal static class Store
    {
        public static bool Bool(XAttribute a)
        {
            string v = ((string)a ?? "").Trim();
            return v.Equals("TRUE", StringComparison.OrdinalIgnoreCase) || v == "1";
        }

        public static bool SameGuid(string text, Guid id)
        {
            Guid g;
            return Guid.TryParse(text ?? "", out g) && g == id;
        }

        public static Guid NameGuid(string name)
        {
            using (var md5 = MD5.Create()) return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(name)));
        }

        /// <summary>Child folder by name, matched without regard to case as SharePoint URLs are.</summary>
        public static string Child(string dir, string name)
        {
            if (!Directory.Exists(dir)) return null;
            string exact = Path.Combine(dir, name);
            if (Directory.Exists(exact)) return exact;
            return Directory.GetDirectories(dir).FirstOrDefault(d => string.Equals(Path.GetFileName(d), name, StringComparison.OrdinalIgnoreCase));
        }

        public static string DateText(DateTime d)
        {
            if (d.Kind == DateTimeKind.Unspecified) d = DateTime.SpecifyKind(d, DateTimeKind.Local);
            return d.ToUniversalTime().ToString("yyyy-MM-dd'T'HH:mm:ss'Z'", CultureInfo.InvariantCulture);
        }

        public static DateTime? ParseDate(string s)
        {
            DateTime d;
            if (DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeLocal, out d)
                || DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeLocal, out d))
                return DateTime.SpecifyKind(d, DateTimeKind.Utc);
            return null;
        }

        public static double? ParseNumber(string s)
        {
            double d;
            if (double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out d)
                || double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out d))
                return d;
            return null;
        }

        static string[] Multi(string raw)
        {
            return (raw ?? "").Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>Stored text to the value CSOM hands out for this kind of field.</summary>
        public static object Read(FieldDef f, string raw)
        {
            if (raw == null) return null;
            if (f == null) return raw;
            if (f.InternalName == "FSObjType" || f.InternalName == "FileRef" || f.InternalName == "FileDirRef") return raw;
            switch (f.Kind)
            {
                case FieldType.Counter:
                case FieldType.Integer:
                    int i;
                    return int.TryParse(raw, out i) ? i : (object)raw;
                case FieldType.Number:
                case FieldType.Currency:
                    double? d = ParseNumber(raw);
                    return d.HasValue ? d.Value : (object)raw;
                case FieldType.DateTime:
                    DateTime? dt = ParseDate(raw);
                    return dt.HasValue ? dt.Value : (object)raw;
                case FieldType.Boolean:
                    return raw == "1" || raw.Equals("true", StringComparison.OrdinalIgnoreCase);
                case FieldType.MultiChoice:
                    return Multi(raw);
                case FieldType.Lookup:
                case FieldType.User:
                    var values = new List<FieldLookupValue>();
                    string[] parts = Multi(raw);
                    for (int n = 0; n < parts.Length; n += 2)
                    {
                        int id;
                        int.TryParse(parts[n], out id);
                        string text = n + 1 < parts.Length ? parts[n + 1] : "";
                        values.Add(f.Kind == FieldType.User ? new FieldUserValue { LookupId = id, LookupValue = text } : new FieldLookupValue { LookupId = id, LookupValue = text });
                    }
                    if (f.Mult) return f.Kind == FieldType.User ? (object)values.Cast<FieldUserValue>().ToArray() : values.ToArray();
                    return values.FirstOrDefault();
            }
            if (f.TypeAsString == "TaxonomyFieldType")
            {
                string[] p = raw.Split('|');
                return new Taxonomy.TaxonomyFieldValue { Label = p[0], TermGuid = p.Length > 1 ? p[1] : "", WssId = -1 };
            }
            return raw;
        }

        /// <summary>The value as SharePoint shows it (FieldValuesAsText).</summary>
        public static string Text(FieldDef f, string raw)
        {
            object v = Read(f, raw);
            if (v == null) return "";
            if (v is DateTime) return ((DateTime)v).ToLocalTime().ToString("M/d/yyyy h:mm tt", CultureInfo.InvariantCulture);
            if (v is bool) return (bool)v ? "Yes" : "No";
            if (v is double) return ((double)v).ToString(CultureInfo.InvariantCulture);
            if (v is string[]) return string.Join("; ", (string[])v);
            if (v is FieldLookupValue) return ((FieldLookupValue)v).LookupValue;
            if (v is FieldLookupValue[]) return string.Join("; ", ((FieldLookupValue[])v).Select(x => x.LookupValue));
            if (v is Taxonomy.TaxonomyFieldValue) return ((Taxonomy.TaxonomyFieldValue)v).Label;
            if (f != null && f.TypeAsString == "TaxonomyFieldTypeMulti") return string.Join("; ", raw.Split(';').Select(t => t.Split('|')[0]));
            return v.ToString();
        }

        static ServerException Invalid(FieldDef f, object value)
        {
            return new ServerException("Invalid value '" + value + "' for the " + f.TypeAsString + " column '" + f.Title + "'.", "Microsoft.SharePoint.SPFieldValidationException");
        }

        /// <summary>A value set on an item to stored text, checked as the server checks it.</summary>
        public static string Write(Session s, FieldDef f, object value)
        {
            if (value == null) return null;
            string text = value is string ? (string)value : Convert.ToString(value, CultureInfo.InvariantCulture);
            if (value is string && text.Length == 0) return null;
            switch (f.Kind)
            {
                case FieldType.Counter:
                case FieldType.Integer:
                    int i;
                    if (value is int || int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out i)) return text;
                    throw Invalid(f, value);
                case FieldType.Number:
                case FieldType.Currency:
                    double? d = value is double || value is float || value is decimal || value is int || value is long ? Convert.ToDouble(value) : ParseNumber(text);
                    if (!d.HasValue) throw Invalid(f, value);
                    return d.Value.ToString("R", CultureInfo.InvariantCulture);
                case FieldType.DateTime:
                    DateTime? dt = value is DateTime ? (DateTime)value : ParseDate(text);
                    if (!dt.HasValue) throw Invalid(f, value);
                    return DateText(dt.Value);
                case FieldType.Boolean:
                    if (value is bool) return (bool)value ? "1" : "0";
                    string b = text.Trim().ToLowerInvariant();
                    if (b == "true" || b == "1" || b == "yes") return "1";
                    if (b == "false" || b == "0" || b == "no") return "0";
                    throw Invalid(f, value);
                case FieldType.MultiChoice:
                    IEnumerable<string> choices = value is string ? text.Split(new[] { ";#", ";" }, StringSplitOptions.RemoveEmptyEntries)
                        : ((System.Collections.IEnumerable)value).Cast<object>().Select(o => Convert.ToString(o));
                    return ";#" + string.Concat(choices.Select(c => c.Trim() + ";#"));
                case FieldType.Lookup:
                case FieldType.User:
                    var ids = new List<int>();
                    var singles = value is System.Collections.IEnumerable && !(value is string) ? ((System.Collections.IEnumerable)value).Cast<object>() : new[] { value };
                    foreach (object o in singles)
                    {
                        if (o is FieldLookupValue) { ids.Add(((FieldLookupValue)o).LookupId); continue; }
                        string t = Convert.ToString(o, CultureInfo.InvariantCulture);
                        int id;
                        if (int.TryParse(t.Split(new[] { ";#" }, StringSplitOptions.None)[0], out id)) { ids.Add(id); continue; }
                        if (f.Kind == FieldType.User && s.Web.FindUser(t) != null) { ids.Add((int)s.Web.FindUser(t).Attribute("ID")); continue; }
                        throw Invalid(f, value);
                    }
                    return string.Concat(ids.Select((id, n) => (n > 0 ? ";#" : "") + id + ";#" + LookupText(s, f, id)));
            }
            if (f.TypeAsString == "TaxonomyFieldType" && value is Taxonomy.TaxonomyFieldValue)
            {
                var tv = (Taxonomy.TaxonomyFieldValue)value;
                return tv.Label + "|" + tv.TermGuid;
            }
            return text;
        }

        /// <summary>The text shown for a lookup id: the target item's ShowField, or the user's name.</summary>
        static string LookupText(Session s, FieldDef f, int id)
        {
            if (f.Kind == FieldType.User)
            {
                XElement u = s.Web.FindUser(id.ToString(CultureInfo.InvariantCulture));
                if (u == null) throw new ServerException("The user does not exist or is not unique.", "System.ArgumentException");
                return (string)u.Attribute("Title");
            }
            string target = (string)f.Schema.Attribute("List");
            if (string.IsNullOrEmpty(target)) return "";
            Guid g;
            ListData l = Guid.TryParse(target, out g) ? s.ListById(g) : s.ListByTitle(target);
            ItemRow row = l.Item(id);
            return row.Get((string)f.Schema.Attribute("ShowField") ?? "Title") ?? "";
        }
    }
}
