// Stand-in for SharePoint CSOM (Microsoft.SharePoint.Client): folders and library files. A
// library's folders and files are real folders and files under its Files/ folder in the store
// (Store.cs); each has an item row in list.xml.
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client
{
    public class Folder : ClientObject
    {
        readonly List list;
        string url;
        FolderCollection folders;
        FileCollection files;

        /// <summary>A folder of the list; a null URL is the list's root folder.</summary>
        internal Folder(ClientContext context, List list, string serverRelativeUrl) : base(context)
        {
            this.list = list;
            url = serverRelativeUrl;
            filled = url != null;
        }

        internal override void Fill(Session s)
        {
            if (url == null) url = list.Resolve(s).RootUrl;
            filled = true;
        }

        internal string Url(Session s)
        {
            if (url == null) Fill(s);
            return url;
        }

        public string ServerRelativeUrl { get { EnsureFilled(); return url; } }

        public FolderCollection Folders
        {
            get { return folders ?? (folders = new FolderCollection(Context, list, this)); }
        }

        public FileCollection Files
        {
            get { return files ?? (files = new FileCollection(Context, list, this)); }
        }
    }

    public class FolderCollection : ClientObjectCollection<Folder>
    {
        readonly List list;
        readonly Folder parent;

        internal FolderCollection(ClientContext context, List list, Folder parent) : base(context)
        {
            this.list = list;
            this.parent = parent;
        }

        internal override void Fill(Session s)
        {
            ListData d = list.Resolve(s);
            string at = parent.Url(s);
            items = d.Items.Where(r => r.IsFolder && string.Equals(r.DirRef, at, StringComparison.OrdinalIgnoreCase))
                .Select(r => new Folder(Context, list, r.FileRef)).ToList();
            filled = true;
        }
    }

    public sealed class FileCreationInformation
    {
        public byte[] Content { get; set; }
        /// <summary>File name (in the folder), or a server-relative or absolute URL.</summary>
        public string Url { get; set; }
        public bool Overwrite { get; set; }
    }

    public class FileCollection : ClientObjectCollection<File>
    {
        readonly List list;
        readonly Folder parent;

        internal FileCollection(ClientContext context, List list, Folder parent) : base(context)
        {
            this.list = list;
            this.parent = parent;
        }

        internal override void Fill(Session s)
        {
            ListData d = list.Resolve(s);
            string at = parent.Url(s);
            items = d.Items.Where(r => !r.IsFolder && string.Equals(r.DirRef, at, StringComparison.OrdinalIgnoreCase))
                .Select(r => new File(Context)).ToList();
            filled = true;
        }

        /// <summary>Uploads the file into the folder at the next ExecuteQuery; an existing file is replaced only with Overwrite.</summary>
        public File Add(FileCreationInformation parameters)
        {
            var file = new File(Context);
            Context.Enqueue(s => file.Upload(s, list.Resolve(s), parent.Url(s), parameters));
            return file;
        }
    }

    public class File : ClientObject
    {
        internal File(ClientContext context) : base(context)
        {
            filled = true;
        }

        internal override void Fill(Session s)
        {
            filled = true;
        }


        internal void Upload(Session s, ListData d, string folder, FileCreationInformation info)
        {
            if (!d.IsLibrary) throw new ServerException("Files can be added only to a document library.", "System.ArgumentException");
            string target = info.Url ?? "";
            Uri abs;
            if (Uri.TryCreate(target, UriKind.Absolute, out abs) && (abs.Scheme == Uri.UriSchemeHttp || abs.Scheme == Uri.UriSchemeHttps))
                target = Uri.UnescapeDataString(abs.AbsolutePath);
            if (!target.StartsWith("/")) target = folder + "/" + target;
            string dirRef = target.Substring(0, target.LastIndexOf('/'));
            string leaf = target.Substring(target.LastIndexOf('/') + 1);
            if (leaf.Length == 0 || leaf.IndexOfAny(new[] { '\\', ':', '*', '?', '"', '<', '>', '|', '#', '%' }) >= 0)
                throw new ServerException("The file name is not valid.", "System.ArgumentException");
            if (!dirRef.Equals(d.RootUrl, StringComparison.OrdinalIgnoreCase)
                && !d.Items.Any(r => r.IsFolder && r.FileRef.Equals(dirRef, StringComparison.OrdinalIgnoreCase)))
                throw new ServerException("File Not Found.", "System.IO.FileNotFoundException");
            XElement who = s.Web.SignedInUser(s.CurrentLogin());
            string userValue = (string)who.Attribute("ID") + ";#" + (string)who.Attribute("Title");
            string now = Store.DateText(DateTime.UtcNow);
            ItemRow row = d.Items.FirstOrDefault(r => r.DirRef.Equals(dirRef, StringComparison.OrdinalIgnoreCase) && string.Equals(r.LeafRef, leaf, StringComparison.OrdinalIgnoreCase));
            if (row != null && !info.Overwrite)
                throw new ServerException("A file with the name " + row.FileRef.TrimStart('/') + " already exists. It was last modified by " + (row.Get("Editor") ?? "").Split('#').Last() + " on " + row.Get("Modified") + ".", "Microsoft.SharePoint.SPFileAlreadyExistsException");
            if (row == null)
            {
                row = new ItemRow { Id = d.NextId() };
                row.Values["FSObjType"] = "0";
                row.Values["FileDirRef"] = dirRef;
                row.Values["FileLeafRef"] = leaf;
                row.Values["Created"] = now;
                row.Values["Author"] = userValue;
                d.Items.Add(row);
            }
            row.Values["Modified"] = now;
            row.Values["Editor"] = userValue;
            string path = d.PathOf(row.FileRef);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            System.IO.File.WriteAllBytes(path, info.Content ?? new byte[0]);
            d.Dirty = true;
        }
    }
}
