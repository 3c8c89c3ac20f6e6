using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml.Linq;

using Microsoft.Exchange.WebServices.Data;

namespace ExchangeMailExtractor
{
    /// <summary>
    /// One folder as GetAllFolders and GetPublicFolderByPath list it. FolderPath starts with the
    /// separator: "\Inbox\Projects".
    /// </summary>
    public class folderCollection
    {
        public string FName { get; set; }
        public string Id { get; set; }
        public string FolderPath { get; set; }
        public string PermissionUserName { get; set; }
        public string PermissionLevel { get; set; }
        public Dictionary<string, string> FolderPermissions { get; set; }
    }

    /// <summary>
    /// One condition of a query, saved as an element of iQs and read back by AddSearchFilters.
    /// </summary>
    public class qCollection
    {
        public string LOperator { get; set; }
        public string Field { get; set; }
        public string AOperator { get; set; }
        public string Value { get; set; }
    }

    /// <summary>
    /// One item to download, saved as an element of ItemIds and read back by DownloadItemAsEml.
    /// </summary>
    public class idCollection
    {
        public string Id { get; set; }
        public string AttachmentName { get; set; }
    }

    public class EmailMessageItems
    {
        public string Id { get; set; }
        public string Subject { get; set; }
    }

    public class TaskItems
    {
        public string Id { get; set; }
        public string Subject { get; set; }
    }

    public class PostItems
    {
        public string Id { get; set; }
        public string Subject { get; set; }
    }

    public class ContactItems
    {
        public string Id { get; set; }
        public string Subject { get; set; }
    }

    public class MeetingRequestItems
    {
        public string Id { get; set; }
        public string Subject { get; set; }
    }

    public class AppointmentItems
    {
        public string Id { get; set; }
        public string Subject { get; set; }
    }

    public partial class RequestManager
    {
        public interface IRequest
        {
        }
    }

    public class ExtendedProperties : Dictionary<string, object>
    {
    }

    public enum ExchangeObjectType
    {
        MailItems
    }

    public partial class ExchangeMail
    {
        #region Sign-in input (set by the callers before GetInput)
        public string Username { get; set; }
        public string Domainname { get; set; }
        public string password { get; set; }
        public string Servername { get; set; }
        public string Exchangeversion { get; set; }

        /// <summary>
        /// The message of the last failure; empty while everything went well.
        /// </summary>
        public string strError = string.Empty;
        #endregion

        #region The parts of a query, as SaveQuery writes them (a saved file gives them back)
        // <Credentials UserName Password DomainName ServerName/>
        public XElement credentials { get; set; }
        // <Folders FolderName AOperator FolderSize SubFolder FolderPath/>
        public XElement Folders { get; set; }
        // <Downloads DType="Items|Attachments" FilePath="folder ending in a separator"/>
        public XElement Downloads { get; set; }
        // <iQs><Query LOperator Field AOperator Value/>...</iQs>
        public XElement Queries { get; set; }
        // <ItemIds><Item Id AttachmentName/>...</ItemIds>
        public XElement ItemIds { get; set; }

        public string XmlFileSave { get { return queryFilePath; } set { queryFilePath = value; } }
        public Collection<qCollection> QueryCollection { get { return currentQueries; } set { currentQueries = value; } }
        public Collection<idCollection> IdCollection { get { return currentIds; } set { currentIds = value; } }
        public Collection<idCollection> IdCollection1 { get { return lastSavedIds; } }
        #endregion

        #region Results
        public List<folderCollection> FolderCollection { get; set; }
        public string RootFolderName { get; set; }
        public string RootFolderUserPermission { get; set; }
        public string RootFolderUserPermissionLevel { get; set; }
        public Collection<EmailMessageItems> EmailMessageItems { get; set; }
        public Collection<TaskItems> TaskItems { get; set; }
        public Collection<PostItems> PostItems { get; set; }
        public Collection<ContactItems> ContactItems { get; set; }
        public Collection<MeetingRequestItems> MeetingRequestItems { get; set; }
        public Collection<AppointmentItems> AppointmentItems { get; set; }
        public Collection<EmailMessageItems> EmailMessageItemCollection { get; set; }
        public Collection<TaskItems> TaskItemCollection { get; set; }
        public Collection<PostItems> PostItemCollection { get; set; }
        public Collection<ContactItems> ContactItemCollection { get; set; }
        public Collection<MeetingRequestItems> MeetingRequestItemCollection { get; set; }
        public Collection<AppointmentItems> AppoinmentItemCollection { get; set; }
        #endregion

        #region Working state
        private XElement queryDocument, savedCredentials, savedFolders, savedDownloads, savedQueries, savedItemIds, credentialsElement, foldersElement, downloadsElement, queriesElement, itemIdsElement;
        private Collection<qCollection> currentQueries = new Collection<qCollection>();
        private Collection<qCollection> earlierQueries = new Collection<qCollection>();
        private Collection<idCollection> currentIds = new Collection<idCollection>();
        private Collection<idCollection> lastSavedIds = new Collection<idCollection>();
        private string queryFilePath;
        // user, password, domain, server
        private string signInUser, signInPassword, signInDomain, signInServer;
        // folder name, operator, size, sub folders, path
        private string queryFolderName, queryFolderOperator, queryFolderSize, queryFolderPath = string.Empty;
        private bool querySubFolders;
        // download type and folder; what a file name may not hold
        private string downloadMode, downloadFolder = string.Empty;
        private string invalidFileNamePattern = "[\\\\/:*?\"<>|]";
        private string permissionUserName, permissionLevel;
        private Folder mailboxRootFolder;
        private List<folderCollection> fCollection;
        private Dictionary<string, string> rootFolderPermissions;
        private Collection<Dictionary<string, string>> an;
        private Dictionary<object, ExtendedProperties> itemCollection;
        private List<string> t, folderPermissionList;
        #endregion

        /// <summary>
        /// Turns the input into the parts of the query: Credentials from the sign-in properties,
        /// Queries from QueryCollection and ItemIds from IdCollection (each only when given), and reads
        /// them back into the working fields.
        /// </summary>
        public void GetInput()
        {
            queryDocument = new XElement("ExchangeMail");
            if (Username != null)
            {
                credentials = new XElement("Credentials",
                    new XAttribute("UserName", Username),
                    new XAttribute("Password", password ?? string.Empty),
                    new XAttribute("DomainName", Domainname ?? string.Empty),
                    new XAttribute("ServerName", Servername ?? string.Empty));
            }
            if (currentQueries != null && currentQueries.Count > 0)
            {
                Queries = new XElement("iQs", currentQueries.Select(c => new XElement("Query",
                    new XAttribute("LOperator", c.LOperator ?? string.Empty),
                    new XAttribute("Field", c.Field ?? string.Empty),
                    new XAttribute("AOperator", c.AOperator ?? string.Empty),
                    new XAttribute("Value", c.Value ?? string.Empty))));
            }
            if (IdCollection != null && IdCollection.Count > 0)
            {
                ItemIds = new XElement("ItemIds", IdCollection.Select(i => new XElement("Item",
                    new XAttribute("Id", i.Id ?? string.Empty),
                    new XAttribute("AttachmentName", i.AttachmentName ?? string.Empty))));
            }
            savedCredentials = credentials = credentials ?? new XElement("Credentials");
            savedFolders = Folders = Folders ?? new XElement("Folders");
            savedDownloads = Downloads = Downloads ?? new XElement("Downloads");
            savedQueries = Queries = Queries ?? new XElement("iQs");
            savedItemIds = ItemIds = ItemIds ?? new XElement("ItemIds");

            GetCredentials(ref signInUser, ref signInPassword, ref signInDomain, ref signInServer);
            GetFolderCriteria(ref queryFolderName, ref queryFolderOperator, ref queryFolderSize, ref querySubFolders, ref queryFolderPath);
            GetDownloadSettings(ref downloadMode, ref downloadFolder);
        }

        /// <summary>
        /// Signs in with the service and binds the mailbox's top folder, where Download and GetItems
        /// start. A refusal (wrong password, no mailbox) leaves its message in strError.
        /// </summary>
        public void Connect(ExchangeService service)
        {
            try
            {
                mailboxRootFolder = Folder.Bind(service, WellKnownFolderName.MsgFolderRoot);
            }
            catch (Exception ex)
            {
                strError = ex.Message;
            }
        }

        /// <summary>
        /// Lists every folder below the given well-known folders (of the impersonated mailbox, if the
        /// service impersonates one) into FolderCollection.
        /// </summary>
        public void GetAllFolders(List<WellKnownFolderName> folderNames, ExchangeService service)
        {
            ExtendedPropertyDefinition PidTagFolderPathname = new ExtendedPropertyDefinition(0x66B5, MapiPropertyType.String);
            PropertySet pset = new PropertySet(BasePropertySet.FirstClassProperties);
            pset.Add(PidTagFolderPathname);

            FolderView fv = new FolderView(Int32.MaxValue);
            fv.PropertySet = pset;
            fv.Traversal = FolderTraversal.Deep;

            fCollection = new List<folderCollection>();
            try
            {
                foreach (WellKnownFolderName folderName in folderNames)
                {
                    foreach (Folder folder in service.FindFolders(folderName, fv))
                    {
                        object val = null;
                        folder.TryGetProperty(PidTagFolderPathname, out val);
                        folderCollection fc = new folderCollection();
                        fc.FName = folder.DisplayName;
                        fc.Id = folder.Id.ToString();
                        fc.FolderPath = Encoding.Unicode.GetString(ConvertToByteArray(BitConverter.ToString(Encoding.Unicode.GetBytes((string)val)).Replace("FE-FF", "5C-00").Replace("-", "")));
                        fCollection.Add(fc);
                    }
                }
            }
            catch (Exception ex)
            {
                strError = ex.Message;
            }
            FolderCollection = fCollection;
            fCollection = null;
        }

        /// <summary>
        /// Runs the query on a folder (the top folder when null): finds the items that match the
        /// conditions in Queries, and saves those listed in ItemIds as Downloads says.
        /// </summary>
        public Collection<Item> GetItems(Folder currentFolder)
        {
            Collection<Item> items = new Collection<Item>();
            SearchFilter.SearchFilterCollection searchfilter = null;
            if (currentFolder == null)
                currentFolder = mailboxRootFolder;
            try
            {
                AddSearchFilters(ref searchfilter);
                foreach (Item item in currentFolder.FindItems(searchfilter, new ItemView(Int32.MaxValue)))
                {
                    items.Add(item);
                    DownloadItemAsEml(item);
                }
            }
            catch (Exception ex)
            {
                strError = ex.Message;
            }
            return items;
        }

        /// <summary>
        /// Sorts the items of a folder into the item collections by their kind.
        /// </summary>
        private void GetFolders(Folder folder, ExchangeService service)
        {
            foreach (Item item in folder.FindItems(new ItemView(Int32.MaxValue)))
            {
                string id = item.Id.ToString();
                if (item is Appointment)
                    AppointmentItems.Add(new AppointmentItems { Id = id, Subject = item.Subject });
                else if (item is MeetingRequest)
                    MeetingRequestItems.Add(new MeetingRequestItems { Id = id, Subject = item.Subject });
                else if (item is Task)
                    TaskItems.Add(new TaskItems { Id = id, Subject = item.Subject });
                else if (item is Contact)
                    ContactItems.Add(new ContactItems { Id = id, Subject = item.Subject });
                else if (item is PostItem)
                    PostItems.Add(new PostItems { Id = id, Subject = item.Subject });
                else
                    EmailMessageItems.Add(new EmailMessageItems { Id = id, Subject = item.Subject });
            }
        }

        private ExchangeVersion GetVersion(string serverVersion)
        {
            switch ((serverVersion ?? string.Empty).ToLower())
            {
                case "exchange 2007":
                    return ExchangeVersion.Exchange2007_SP1;
                case "exchange 2010":
                    return ExchangeVersion.Exchange2010_SP2;
                case "exchange 2013":
                    return ExchangeVersion.Exchange2013;
                default:
                    return ExchangeVersion.Exchange2010;
            }
        }

        private static bool WinHttpServerCertificateValidationDisable(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return true;
        }

        /// <summary>
        /// "5C00..." (hex, two digits a byte) to its bytes.
        /// </summary>
        private static byte[] ConvertToByteArray(string hex)
        {
            byte[] bytes = new byte[hex.Length / 2];
            for (int i = 0; i < bytes.Length; i++)
            {
                bytes[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
            }
            return bytes;
        }
    }
}
