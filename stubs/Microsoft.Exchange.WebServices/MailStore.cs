// Stand-in for the Exchange server behind the EWS Managed API (Microsoft.Exchange.WebServices.Data):
// a mailbox store on disk under the folder named by the environment variable EXCHANGE_STUB_ROOT.
//   Mailboxes/<smtp address>/mailbox.xml   <Mailbox DisplayName Alias Password [Domain] [ServerName]/>
//   Mailboxes/<smtp address>/<folder>/...  mailbox folders (Inbox, Sent Items, Calendar, ...)
//   PublicFolders/<folder>/...             public folders
//   <folder>/folder.xml                    optional: <Folder><Permission User Level/>...</Folder>
//   <folder>/<name>.eml                    an item (MIME, attachments inside), <name>.eml.xml its other
//                                          properties: <Item ItemClass="IPM.Appointment" Start=".." ...>
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("System.Management.Automation")]

namespace Microsoft.Exchange.WebServices.Data
{
    internal static class MailStore
    {
        internal static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("EXCHANGE_STUB_ROOT");
                if (string.IsNullOrEmpty(root))
                    throw new Exception("The request failed. The remote name could not be resolved (EXCHANGE_STUB_ROOT is not set).");
                return Path.GetFullPath(root);
            }
        }

        internal static string MailboxDir(string smtp) { return Path.Combine(Root, "Mailboxes", smtp); }

        internal static string PublicDir { get { return Path.Combine(Root, "PublicFolders"); } }

        /// <summary>Every mailbox.xml of the store, with its folder name as SmtpAddress.</summary>
        internal static IEnumerable<XElement> Mailboxes()
        {
            string dir = Path.Combine(Root, "Mailboxes");
            if (!Directory.Exists(dir)) yield break;
            foreach (string mb in Directory.GetDirectories(dir).OrderBy(d => d, StringComparer.OrdinalIgnoreCase))
            {
                string file = Path.Combine(mb, "mailbox.xml");
                if (!File.Exists(file)) continue;
                XElement x = XElement.Load(file);
                x.SetAttributeValue("SmtpAddress", Path.GetFileName(mb));
                yield return x;
            }
        }

        /// <summary>Signs a user in: the name is the SMTP address or the Alias (with or without
        /// "DOMAIN\"), the password must equal the mailbox's Password attribute.</summary>
        internal static string SignIn(string user, string password, string domain)
        {
            if (user != null && user.Contains("\\"))
            {
                domain = user.Split('\\')[0];
                user = user.Split('\\')[1];
            }
            foreach (XElement mb in Mailboxes())
            {
                bool named = Same(user, (string)mb.Attribute("SmtpAddress")) || Same(user, (string)mb.Attribute("Alias"));
                bool inDomain = string.IsNullOrEmpty(domain) || mb.Attribute("Domain") == null || Same(domain, (string)mb.Attribute("Domain"));
                if (named && inDomain && password != null && password == (string)mb.Attribute("Password"))
                    return (string)mb.Attribute("SmtpAddress");
            }
            throw new Exception("The request failed. The remote server returned an error: (401) Unauthorized.");
        }

        internal static bool Same(string a, string b) { return a != null && b != null && string.Equals(a, b, StringComparison.OrdinalIgnoreCase); }

        /// <summary>Ids are the store-relative path, base64-encoded.</summary>
        internal static string ToId(string path)
        {
            string rel = Path.GetFullPath(path).Substring(Root.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, '/');
            return Convert.ToBase64String(Encoding.UTF8.GetBytes(rel));
        }

        internal static string FromId(string id)
        {
            string path = null;
            try { path = Path.GetFullPath(Path.Combine(Root, Encoding.UTF8.GetString(Convert.FromBase64String(id)))); }
            catch (FormatException) { }
            if (path == null || !path.StartsWith(Root) || (!Directory.Exists(path) && !File.Exists(path)))
                throw new Exception("The specified object was not found in the store.");
            return path;
        }

        internal static XElement Sidecar(string file)
        {
            return file != null && File.Exists(file) ? XElement.Load(file) : new XElement("Item");
        }

        internal static DateTime ParseDate(string value)
        {
            DateTimeOffset d;
            value = Regex.Replace(Regex.Replace(value, @"\(.*?\)", ""), @"([+-]\d\d)(\d\d)\s*$", "$1:$2").Trim();
            if (DateTimeOffset.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out d))
                return d.LocalDateTime;
            return DateTime.Parse(value, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>A small MIME reader: headers, multipart bodies, base64 and quoted-printable.</summary>
    internal class MimeEntity
    {
        static readonly Encoding Latin1 = Encoding.GetEncoding("iso-8859-1");
        internal Dictionary<string, string> Headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        internal List<MimeEntity> Parts = new List<MimeEntity>();
        string raw = string.Empty;

        internal static MimeEntity Parse(byte[] data) { return Parse(Latin1.GetString(data)); }

        static MimeEntity Parse(string text)
        {
            MimeEntity e = new MimeEntity();
            Match split = Regex.Match(text, @"\r?\n\r?\n");
            string head = split.Success ? text.Substring(0, split.Index) : text;
            e.raw = split.Success ? text.Substring(split.Index + split.Length) : string.Empty;
            foreach (Match m in Regex.Matches(Regex.Replace(head, @"\r?\n[ \t]+", " "), @"^([^:\r\n]+):[ \t]*(.*?)\r?$", RegexOptions.Multiline))
                if (!e.Headers.ContainsKey(m.Groups[1].Value.Trim()))
                    e.Headers[m.Groups[1].Value.Trim()] = m.Groups[2].Value;
            string boundary = e.Param("Content-Type", "boundary");
            if (e.MediaType.StartsWith("multipart/") && boundary != null)
            {
                string[] chunks = Regex.Split(e.raw, "^--" + Regex.Escape(boundary) + @"(?:--)?[ \t]*\r?$", RegexOptions.Multiline);
                for (int i = 1; i < chunks.Length - 1; i++)
                    e.Parts.Add(Parse(Regex.Replace(chunks[i], @"^\n|\r?\n$", "")));
            }
            return e;
        }

        internal string Header(string name)
        {
            string v;
            return Headers.TryGetValue(name, out v) ? DecodeWords(Encoding.UTF8.GetString(Latin1.GetBytes(v))) : null;
        }

        internal string Param(string header, string name)
        {
            string v;
            if (!Headers.TryGetValue(header, out v)) return null;
            Match m = Regex.Match(v, @"(?:^|;)\s*" + name + @"\s*=\s*(?:""([^""]*)""|([^;\s]*))", RegexOptions.IgnoreCase);
            return m.Success ? DecodeWords(m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Value) : null;
        }

        internal string MediaType
        {
            get { string v; return Headers.TryGetValue("Content-Type", out v) ? v.Split(';')[0].Trim().ToLowerInvariant() : "text/plain"; }
        }

        internal string FileName { get { return Param("Content-Disposition", "filename") ?? Param("Content-Type", "name"); } }

        internal bool IsAttachment
        {
            get
            {
                string d = Header("Content-Disposition") ?? string.Empty;
                return d.Trim().StartsWith("attachment", StringComparison.OrdinalIgnoreCase) || FileName != null || MediaType == "message/rfc822";
            }
        }

        internal byte[] Content
        {
            get
            {
                string enc = (Header("Content-Transfer-Encoding") ?? string.Empty).Trim().ToLowerInvariant();
                if (enc == "base64") return Convert.FromBase64String(Regex.Replace(raw, "[^A-Za-z0-9+/=]", ""));
                if (enc == "quoted-printable") return QuotedPrintable(Regex.Replace(raw, @"=\r?\n", ""));
                return Latin1.GetBytes(raw);
            }
        }

        internal string Text
        {
            get
            {
                Encoding enc = Encoding.UTF8;
                try { enc = Encoding.GetEncoding(Param("Content-Type", "charset") ?? "utf-8"); } catch (ArgumentException) { }
                return enc.GetString(Content);
            }
        }

        /// <summary>All leaves, depth first.</summary>
        internal IEnumerable<MimeEntity> Leaves()
        {
            if (Parts.Count == 0) return new[] { this };
            return Parts.SelectMany(p => p.Leaves());
        }

        static byte[] QuotedPrintable(string s)
        {
            List<byte> bytes = new List<byte>();
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '=' && i + 2 < s.Length && Uri.IsHexDigit(s[i + 1]) && Uri.IsHexDigit(s[i + 2]))
                {
                    bytes.Add(Convert.ToByte(s.Substring(i + 1, 2), 16));
                    i += 2;
                }
                else bytes.Add((byte)s[i]);
            }
            return bytes.ToArray();
        }

        static string DecodeWords(string s)
        {
            return Regex.Replace(s, @"=\?([^?]+)\?([BbQq])\?([^?]*)\?=(\s+(?==\?))?", m =>
            {
                Encoding enc = Encoding.UTF8;
                try { enc = Encoding.GetEncoding(m.Groups[1].Value); } catch (ArgumentException) { }
                byte[] b = m.Groups[2].Value.ToUpperInvariant() == "B" ? Convert.FromBase64String(m.Groups[3].Value) : QuotedPrintable(m.Groups[3].Value.Replace('_', ' '));
                return enc.GetString(b);
            });
        }
    }
}
