/*
 * Stands in for the maker's wrapper of the Windows Credential Manager (Pelvera.Windows.Management).
 * The credentials live in one file, credentials.dat, encrypted for the current user with
 * ProtectedData (DPAPI on Windows, Mono's per-user key elsewhere), in $CREDENTIAL_STUB_ROOT, else
 * <ApplicationData>/Pelvera/CredentialStore. As with CredRead/CredDelete, loading or deleting a
 * credential that is not there throws.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace Pelvera.Windows.Management
{
    public enum StoredCredentialType
    {
        Generic = 1
    }

    public enum StoredCredentialPersistence
    {
        Enterprise = 3
    }

    public class StoredCredential : IDisposable
    {
        private static readonly object sync = new object();

        public StoredCredential(string targetName, StoredCredentialType type)
        {
            TargetName = targetName;
            Type = type;
        }

        public StoredCredential(string targetName, StoredCredentialType type, string userName, SecureString password, StoredCredentialPersistence persistence, string description)
            : this(targetName, type)
        {
            UserName = userName;
            Password = password.Copy();
            Persistence = persistence;
            Description = description;
        }

        public string TargetName { get; private set; }
        public StoredCredentialType Type { get; private set; }
        public string UserName { get; set; }
        public SecureString Password { get; set; }
        public StoredCredentialPersistence Persistence { get; set; }
        public string Description { get; set; }

        public static bool Exists(string targetName, StoredCredentialType type)
        {
            return Find(ReadStore(), targetName, type) != null;
        }

        public static void Delete(string targetName, StoredCredentialType type)
        {
            lock (sync)
            {
                XElement store = ReadStore();
                XElement entry = Find(store, targetName, type);
                if (entry == null)
                {
                    throw new InvalidOperationException("Element not found: " + targetName);
                }
                entry.Remove();
                WriteStore(store);
            }
        }

        public void Load()
        {
            XElement entry = Find(ReadStore(), TargetName, Type);
            if (entry == null)
            {
                throw new InvalidOperationException("Element not found: " + TargetName);
            }
            Fill(entry);
        }

        public void Save()
        {
            lock (sync)
            {
                XElement store = ReadStore();
                XElement entry = Find(store, TargetName, Type);
                if (entry != null)
                {
                    entry.Remove();
                }
                store.Add(new XElement("Credential",
                    new XAttribute("TargetName", TargetName),
                    new XAttribute("Type", Type),
                    new XAttribute("UserName", UserName ?? ""),
                    new XAttribute("Password", Plain(Password)),
                    new XAttribute("Persistence", Persistence),
                    new XAttribute("Description", Description ?? "")));
                WriteStore(store);
            }
        }

        public void Dispose()
        {
            if (Password != null)
            {
                Password.Dispose();
                Password = null;
            }
        }

        internal void Fill(XElement entry)
        {
            UserName = (string)entry.Attribute("UserName");
            Description = (string)entry.Attribute("Description");
            Persistence = (StoredCredentialPersistence)Enum.Parse(typeof(StoredCredentialPersistence), (string)entry.Attribute("Persistence"));
            SecureString password = new SecureString();
            foreach (char c in (string)entry.Attribute("Password"))
            {
                password.AppendChar(c);
            }
            Password = password;
        }

        private static XElement Find(XElement store, string targetName, StoredCredentialType type)
        {
            return store.Elements("Credential").FirstOrDefault(e => string.Equals((string)e.Attribute("TargetName"), targetName, StringComparison.OrdinalIgnoreCase)
                && (string)e.Attribute("Type") == type.ToString());
        }

        private static string Plain(SecureString secure)
        {
            if (secure == null)
            {
                return "";
            }
            IntPtr bstr = Marshal.SecureStringToBSTR(secure);
            try
            {
                return Marshal.PtrToStringBSTR(bstr);
            }
            finally
            {
                Marshal.ZeroFreeBSTR(bstr);
            }
        }

        private static string StoreFile()
        {
            string root = Environment.GetEnvironmentVariable("CREDENTIAL_STUB_ROOT");
            if (string.IsNullOrEmpty(root))
            {
                root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pelvera", "CredentialStore");
            }
            return Path.Combine(root, "credentials.dat");
        }

        internal static XElement ReadStore()
        {
            string file = StoreFile();
            if (!File.Exists(file))
            {
                return new XElement("Credentials");
            }
            byte[] plain = ProtectedData.Unprotect(File.ReadAllBytes(file), null, DataProtectionScope.CurrentUser);
            return XElement.Parse(Encoding.UTF8.GetString(plain));
        }

        private static void WriteStore(XElement store)
        {
            string file = StoreFile();
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            byte[] plain = Encoding.UTF8.GetBytes(store.ToString());
            File.WriteAllBytes(file, ProtectedData.Protect(plain, null, DataProtectionScope.CurrentUser));
        }
    }

    /// <summary>The stored credentials whose target matches the filter ("*", "prefix*" or a name).</summary>
    public class StoredCredentialCache : IEnumerable<StoredCredential>, IDisposable
    {
        private readonly List<StoredCredential> credentials = new List<StoredCredential>();

        public StoredCredentialCache(string filter)
        {
            foreach (XElement entry in StoredCredential.ReadStore().Elements("Credential"))
            {
                string target = (string)entry.Attribute("TargetName");
                bool match = filter == null || filter == "*"
                    || (filter.EndsWith("*") ? target.StartsWith(filter.TrimEnd('*'), StringComparison.OrdinalIgnoreCase) : string.Equals(target, filter, StringComparison.OrdinalIgnoreCase));
                if (match)
                {
                    StoredCredential credential = new StoredCredential(target, (StoredCredentialType)Enum.Parse(typeof(StoredCredentialType), (string)entry.Attribute("Type")));
                    credential.Fill(entry);
                    credentials.Add(credential);
                }
            }
        }

        public IEnumerator<StoredCredential> GetEnumerator()
        {
            return credentials.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Dispose()
        {
            foreach (StoredCredential credential in credentials)
            {
                credential.Dispose();
            }
            credentials.Clear();
        }
    }
}
