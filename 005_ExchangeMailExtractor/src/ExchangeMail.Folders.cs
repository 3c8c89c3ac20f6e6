using Microsoft.Exchange.WebServices.Data;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Mail;
using Attachment = Microsoft.Exchange.WebServices.Data.Attachment;
using System.Security.Cryptography;
using System.Text;


namespace ExchangeMailExtractor
{
    public partial class ExchangeMail
    {
        public Byte[] Download(Folder currentFolder, String folderName, String Id, string attachmentName, string downloadType)
        {
            var itemView = new ItemView(Int32.MaxValue);
            var folderView = new FolderView(Int32.MaxValue);
            Byte[] bytes = null;
            if (currentFolder == null)
                currentFolder = mailboxRootFolder;
            try
            {

                foreach (Folder folder in currentFolder.FindFolders(folderView))
                {
                   
                    if (String.Equals(folderName, folder.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                    {
                      
                        foreach (Item item in folder.FindItems(itemView))
                        {
                            var l_ItemId = item.Id.ToString();
                            if (Id == l_ItemId)
                            {
                                if (String.Equals(downloadType, "Items", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    item.Load(new PropertySet(ItemSchema.MimeContent));
                                    var mimeContent = item.MimeContent;
                                    bytes = mimeContent.Content;
                                }
                                if (String.Equals(downloadType, "Attachments", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    item.Load();
                                    foreach (Attachment attach in item.Attachments)
                                    {
                                        try
                                        {
                                            if (attach is FileAttachment)
                                            {
                                                if (String.Equals(attachmentName, attach.Name, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    var fileAttachment = attach as FileAttachment;

                                                    using (var fileStream = new FileStream(GetAttachmentFilePath(attach.Name), FileMode.Create, FileAccess.ReadWrite))
                                                    {
                                                        fileAttachment.Load(fileStream);
                                                    }
                                                }
                                            }
                                            else if (attach is ItemAttachment)
                                            {
                                                if (String.Equals(attachmentName, attach.Name, StringComparison.InvariantCultureIgnoreCase) || String.IsNullOrEmpty(attach.Name))
                                                {
                                                    var itemAttachment = attach as ItemAttachment;
                                                    itemAttachment.Load(new PropertySet(ItemSchema.MimeContent));
                                                    var mimeContent = itemAttachment.Item.MimeContent;
                                                    bytes = mimeContent.Content;
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            strError = ex.Message;
                                        }
                                    }
                                }

                            }

                        }

                        break;
                    }
                    {
                        bytes = DownloadFromFolder(folder, folderName, Id, attachmentName, downloadType);
                        if (bytes != null)
                        {
                            return bytes;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }


            return bytes;
        }

        private string GetAttachmentFilePath(string name)
        {
            string filePath = Path.GetFullPath(downloadFolder + name);
            string baseDirectory = Path.GetDirectoryName(Path.GetFullPath(downloadFolder + "_"));
            if (!String.Equals(Path.GetDirectoryName(filePath), baseDirectory, StringComparison.OrdinalIgnoreCase))
                throw new IOException("Invalid attachment name: " + name);
            return filePath;
        }

        private Byte[] DownloadFromFolder(Folder currentFolder, String folderName, String Id, string attachmentName, string downloadType)
        {
            var itemView = new ItemView(Int32.MaxValue);
            var folderView = new FolderView(Int32.MaxValue);
            Byte[] bytes = null;

            try
            {
                foreach (var folder in currentFolder.FindFolders(folderView))
                {
                    if (String.Equals(folderName, folder.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        foreach (var item in folder.FindItems(itemView))
                        {
                            var l_ItemId = item.Id.ToString();
                            if (Id == l_ItemId)
                            {
                                if (String.Equals(downloadType, "Items", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    item.Load(new PropertySet(ItemSchema.MimeContent));
                                    var mimeContent = item.MimeContent;
                                    bytes = mimeContent.Content;
                                    return bytes;
                                }
                                if (String.Equals(downloadType, "Attachments", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    item.Load();
                                    foreach (Attachment attach in item.Attachments)
                                    {
                                        try
                                        {
                                            if (attach is FileAttachment)
                                            {
                                                if (String.Equals(attachmentName, attach.Name, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    var fileAttachment = attach as FileAttachment;

                                                    using (var fileStream = new FileStream(GetAttachmentFilePath(attach.Name), FileMode.Create, FileAccess.ReadWrite))
                                                    {
                                                        fileAttachment.Load(fileStream);
                                                    }
                                                }
                                            }
                                            else if (attach is ItemAttachment)
                                            {
                                                if (String.Equals(attachmentName, attach.Name, StringComparison.InvariantCultureIgnoreCase) || String.IsNullOrEmpty(attach.Name))
                                                {
                                                    var itemAttachment = attach as ItemAttachment;
                                                    itemAttachment.Load(new PropertySet(ItemSchema.MimeContent));
                                                    var mimeContent = itemAttachment.Item.MimeContent;
                                                    bytes = mimeContent.Content;
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            strError = ex.Message;
                                        }
                                    }
                                }

                            }

                        }

                        break;
                    }
                    {
                        bytes = DownloadFromFolder(folder, folderName, Id, attachmentName, downloadType);
                        if (bytes != null)
                        {
                            return bytes;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return bytes;
        }

        public Folder GetPublicFolderByPath()
        {
            Dictionary<string, string> dictionaryPermission = new Dictionary<string, string>();

            ExtendedPropertyDefinition PidTagFolderPathname = new ExtendedPropertyDefinition(0x66B5, MapiPropertyType.String);
            PropertySet pset = new PropertySet(BasePropertySet.FirstClassProperties);
            pset.Add(PidTagFolderPathname);

            FolderView fv = new FolderView(Int32.MaxValue);
            fv.PropertySet = pset;

            fCollection = new List<folderCollection>();
            this.EmailMessageItems = new Collection<EmailMessageItems>();
            this.TaskItems = new Collection<TaskItems>();
            this.PostItems = new Collection<PostItems>();
            this.ContactItems = new Collection<ContactItems>();
            this.MeetingRequestItems = new Collection<MeetingRequestItems>();
            this.AppointmentItems = new Collection<AppointmentItems>();
            an = new Collection<Dictionary<string, string>>();

            //service initialization
            GetCredentials(ref signInUser, ref signInPassword, ref signInDomain, ref signInServer);
            GetFolderCriteria(ref queryFolderName, ref queryFolderOperator, ref queryFolderSize, ref querySubFolders, ref queryFolderPath);
            //validations
            ServicePointManager.ServerCertificateValidationCallback = WinHttpServerCertificateValidationDisable;

            var service = new ExchangeService(GetVersion(Exchangeversion));

            service.Credentials = new WebCredentials(signInUser, signInPassword, signInDomain);
            service.Url = new Uri("HTTPS://" + signInServer + "/EWS/Exchange.asmx");

            //Get Folder Path 
            string[] folderPath = queryFolderPath.Split(new char[] { '\\' });
            Folder searchFolders = null;
            Folder rootFolder = null;
            t = new List<string>();
            folderPermissionList = new List<string>();
            for (int m = 0; m < folderPath.Length; m++)
            {
                //Get the top level public folder
                if (0 == m)
                {
                    searchFolders = FindTopLevelPublicFolder(folderPath[m], service);
                    rootFolder = searchFolders;
                }
                else
                {
                    rootFolder = FindChildFolder(searchFolders.Id, folderPath[m], service);
                    searchFolders = rootFolder;
                }
            }

            //Build Folder Permission List

            try
            {
                FolderId folderHierId = rootFolder.Id;
                Folder folder = Folder.Bind(service, folderHierId, pset);
                if (folder.Permissions.Count != 0)
                {
                    for (int pCount = 0; pCount < folder.Permissions.Count; pCount++)
                    {
                        if (folder.Permissions[pCount].UserId == folder.Permissions[0].UserId)
                        {
                            dictionaryPermission.Add("Default", folder.Permissions[pCount].PermissionLevel.ToString());
                        }
                        if (folder.Permissions.Count > 1 && folder.Permissions[pCount].UserId == folder.Permissions[1].UserId)
                        {
                            dictionaryPermission.Add("Anonmys", folder.Permissions[pCount].PermissionLevel.ToString());
                        }
                        if (folder.Permissions[pCount].UserId.DisplayName != null)
                        {
                            FolderPermissionLevel folderPermissionLevel = folder.Permissions[pCount].PermissionLevel;
                            if (folderPermissionLevel.ToString() != null)
                            {
                                dictionaryPermission.Add(folder.Permissions[pCount].UserId.DisplayName.ToString(), folder.Permissions[pCount].PermissionLevel.ToString());

                            }
                        }
                    }
                }
                folderPermissionList.Clear();
            }
            catch (Exception ex)
            {
                strError = ex.Message;
            }


            this.RootFolderName = rootFolder.DisplayName;
            RootFolderUserPermission = permissionUserName;
            RootFolderUserPermissionLevel = permissionLevel;

            this.rootFolderPermissions = dictionaryPermission;

            GetFolders(rootFolder, service);
            permissionLevel = null;
            permissionUserName = null;
            #region Get SubFolder
            if (rootFolder.ChildFolderCount > 0)
            {
                try
                {
                    foreach (Folder childFolders in rootFolder.FindFolders(fv))
                    {
                        Dictionary<string, string> dictionaryFolder = new Dictionary<string, string>();
                        folderCollection fc = new folderCollection();
                        FolderId folderHierId = childFolders.Id;
                        try
                        {
                            Folder folder = Folder.Bind(service, folderHierId, pset);
                            if (folder.Permissions.Count != 0)
                            {
                                for (int pCount = 0; pCount < folder.Permissions.Count; pCount++)
                                {
                                    if (folder.Permissions[pCount].UserId == folder.Permissions[0].UserId)
                                    {
                                        dictionaryFolder.Add("Default", folder.Permissions[pCount].PermissionLevel.ToString());
                                    }
                                    if (folder.Permissions.Count > 1 && folder.Permissions[pCount].UserId == folder.Permissions[1].UserId)
                                    {
                                        dictionaryFolder.Add("Anonmys", folder.Permissions[pCount].PermissionLevel.ToString());
                                    }
                                    if (folder.Permissions[pCount].UserId.DisplayName != null)
                                    {
                                        FolderPermissionLevel folderPermissionLevel = folder.Permissions[pCount].PermissionLevel;
                                        if (folderPermissionLevel.ToString() != null)
                                        {

                                            dictionaryFolder.Add(folder.Permissions[pCount].UserId.DisplayName.ToString(), folder.Permissions[pCount].PermissionLevel.ToString());
                                        }
                                    }
                                }
                            }
                            folderPermissionList.Clear();
                        }
                        catch (Exception ex)
                        {
                            strError = ex.Message;
                        }
                        object val = null;
                        childFolders.TryGetProperty(PidTagFolderPathname, out val);
                        string fhPath = Encoding.Unicode.GetString(ConvertToByteArray(BitConverter.ToString(Encoding.Unicode.GetBytes((string)val)).Replace("FE-FF", "5C-00").Replace("-", "")));
                        fc.FName = childFolders.DisplayName;
                        fc.Id = childFolders.Id.ToString();
                        fc.FolderPath = fhPath;
                        fc.PermissionUserName = permissionUserName;
                        fc.PermissionLevel = permissionLevel;
                        fc.FolderPermissions = dictionaryFolder;
                        fCollection.Add(fc);
                        fc = null;
                        permissionUserName = null;
                        permissionLevel = null;
                    }
                }
                catch (Exception)
                {
                }
            }
            #endregion
            FolderCollection = fCollection;
            fCollection = null;
            EmailMessageItemCollection = this.EmailMessageItems;
            ContactItemCollection = this.ContactItems;
            TaskItemCollection = this.TaskItems;
            MeetingRequestItemCollection = this.MeetingRequestItems;
            AppoinmentItemCollection = this.AppointmentItems;
            PostItemCollection = this.PostItems;
            itemCollection = null;
            return rootFolder;
        }

        private Folder FindTopLevelPublicFolder(string folderName, ExchangeService service)
        {
            var messageboxFinrresults = service.FindFolders(WellKnownFolderName.PublicFoldersRoot, new FolderView(Int32.MaxValue));
            foreach (var folder in messageboxFinrresults.Where(folder => String.Equals(folder.DisplayName, folderName, StringComparison.InvariantCultureIgnoreCase)))
                return folder;
            throw new Exception("Top Level Folder not found: " + folderName);
        }
        private Folder FindChildFolder(FolderId parentFolderId, String folderName, ExchangeService service)
        {
            var messageboxFinrresults = service.FindFolders(parentFolderId, new FolderView(Int32.MaxValue));
            foreach (var folder in messageboxFinrresults.Where(folder => String.Equals(folder.DisplayName, folderName, StringComparison.InvariantCultureIgnoreCase)))
                return folder;
            throw new Exception("Folder not found: " + folderName);
        }
    }
}
