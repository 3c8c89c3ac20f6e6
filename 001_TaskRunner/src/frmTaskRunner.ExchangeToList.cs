using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.OracleClient;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Reflection;
using System.Text;
using System.Web.Services.Protocols;
using System.Windows.Forms;

using Microsoft.Exchange.WebServices.Data;

using ExchangeMailExtractor;

using ExternalConnector;

using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using Microsoft.Win32;

namespace TaskRunner
{
    public partial class frmTaskRunner : Form
    {
        //Push Exchange 2 SharePoint
        public void RunExchangetoSP(List<ColumnMapping> mappingDetails, TaskXmlDetails xmlDetails)
        {
            try
            {
                totalRecords = 0;
                FoldersProcessed = 0;
                SkippedRecords = 0;
                RecordstobeOverwritten = 0;
                RecordstobeModified = 0;
                ModifiedRecords = 0;
                RecordsTobeAdded = 0;
                AddedRecords = 0;
                OverWrittenRecords = 0;
                if (this.pbTaskRunner.InvokeRequired)
                {
                    pbTaskRunner.Invoke(new MethodInvoker(() => { pbTaskRunner.Style = ProgressBarStyle.Marquee; }));
                    pbTaskRunner.Invoke(new MethodInvoker(() => { pbTaskRunner.MarqueeAnimationSpeed = 30; }));
                    lblProcesssing.Invoke(new MethodInvoker(() => { lblProcesssing.Text = "Fetching Folder and Item collection..."; }));
                }
                else
                {
                    pbTaskRunner.Style = ProgressBarStyle.Marquee;
                    pbTaskRunner.MarqueeAnimationSpeed = 30;
                    lblProcesssing.Text = "Fetching Folder and Item collection...";
                }
                ExchangeMail Exchange_Mail = new ExchangeMail();
                System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);
                if (xmlDetails.DataBaseName.ToLower() != "exchange online")
                {

                    Service = new ExchangeService(GetEnumValue(xmlDetails.DataBaseName.ToLower()));
                }
                else
                {
                    Service = new ExchangeService();
                }
                string strErr = string.Empty;
                if (xmlDetails.DataBaseName.ToLower() != "exchange online")
                {
                    try
                    {
                        if (xmlDetails.DbUserName.Contains("\\"))
                        {
                            ProfileManager objProfileManager = new ProfileManager();
                            Exchange_Mail = new ExchangeMail();
                            NetworkCredential objNetworkCredential = (NetworkCredential)objProfileManager.GetNetworkCredential(xmlDetails.DbUserName);
                            string[] domain = { objNetworkCredential.Domain, objNetworkCredential.UserName };
                            if (xmlDetails.DbAuthType.ToLower() == "default")
                            {
                                this.Service.UseDefaultCredentials = true;
                            }
                            else
                            {
                                this.Service.Credentials = new WebCredentials(domain[1], objNetworkCredential.Password, domain[0]);
                                Exchange_Mail.Username = domain[1];
                                Exchange_Mail.Domainname = domain[0];
                                Exchange_Mail.password = objNetworkCredential.Password;
                            }

                            this.Service.Url = new Uri(string.Format("HTTPS://{0}/EWS/Exchange.asmx", xmlDetails.DataSource));

                            Exchange_Mail.Servername = xmlDetails.DataSource;
                            Exchange_Mail.Exchangeversion = xmlDetails.DataBaseName;
                            Exchange_Mail.GetInput();
                            Exchange_Mail.Connect(this.Service);
                            strErr = Exchange_Mail.strError;
                        }
                        else
                        {
                            ProfileManager ObjProfileManager = new ProfileManager();
                            Exchange_Mail = new ExchangeMail();
                            NetworkCredential ObjNetworkCredential = (NetworkCredential)ObjProfileManager.GetNetworkCredential(xmlDetails.DbUserName);
                            if (xmlDetails.DbAuthType.ToLower() == "default")
                            {
                                this.Service.UseDefaultCredentials = true;
                            }
                            else
                            {
                                this.Service.Credentials = new WebCredentials(ObjNetworkCredential.UserName, ObjNetworkCredential.Password, "");
                                Exchange_Mail.Username = ObjNetworkCredential.UserName;
                                Exchange_Mail.Domainname = "";
                                Exchange_Mail.password = ObjNetworkCredential.Password;

                            }

                            this.Service.Url = new Uri(string.Format("HTTPS://{0}/EWS/Exchange.asmx", xmlDetails.DataSource));
                            Exchange_Mail.Servername = xmlDetails.DataSource;
                            Exchange_Mail.GetInput();
                            strErr = Exchange_Mail.strError;

                        }
                    }
                    catch (Exception holderr)
                    {



                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_!online", holderr.Message);
                    }
                }
                else
                {
                    try
                    {
                        ProfileManager objProfileManager = new ProfileManager();
                        Exchange_Mail = new ExchangeMail();
                        NetworkCredential objNetworkCredential = (NetworkCredential)objProfileManager.GetNetworkCredential(xmlDetails.DbUserName);
                        System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);
                        if (xmlDetails.DbAuthType.ToLower() == "default")
                        {

                            this.Service.UseDefaultCredentials = true;
                        }
                        else
                        {

                            this.Service.Credentials = new WebCredentials(objNetworkCredential.UserName, objNetworkCredential.Password, "");
                        }


                        this.Service.WebProxy = GetWebProxy();
                        this.Service.TraceEnabled = true;

                        this.Service.EnableScpLookup = false;

                        try
                        {
                            this.Service.Url = new Uri("https://outlook.office365.com/EWS/Exchange.asmx");
                        }
                        catch (Exception autodiscoveryErr)
                        {


                            ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_online_AutoDiscover", autodiscoveryErr.Message);
                        }


                    }
                    catch (Exception holderr)
                    {


                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_online", holderr.Message);
                    }
                }
                if (xmlDetails.ListCreated == "true")
                {
                    CreateColumns(GetDestinationContext(xmlDetails), xmlDetails.DestList, mappingDetails);
                }
                try
                {



                    FindFoldersResults findfolderResults = null;

                    if (exchangeFolderSettings.SelectedFolderOption == "foldertypes")
                    {
                        List<string> folderTypesList = new List<string>();
                        folderTypesList = folderSelectionList;
                        List<string> ignoreList = new List<string>();
                        ignoreList.AddRange(new string[] {"inbox","drafts","sent items","deleted items","calendar","contacts",
                    "journal","junk e-mail","notes","outbox","rss feeds","sync issues","conflicts","local failures","server failures","tasks","search folders",
                    "unread mail","conversation action settings","news feed","quick step settings","suggested contacts"});

                        if (!xmlDetails.MultipleList)
                        {
                            foreach (string fn in folderTypesList)
                            {
                                try
                                {
                                    int offset = 0;
                                    int pageSize = 1000;
                                    bool more = true;
                                    Collection<Folder> filteredCollection = new Collection<Folder>();

                                    if (fn != "publicfoldersrecursive" && fn != "messagefoldersrecursive")
                                    {
                                        if (fn.ToLower() == "publicfolders")
                                        {
                                            string destList = xmlDetails.DestList;
                                            while (more)
                                            {
                                                FolderView view = new FolderView(pageSize, offset);
                                                Folder _folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetWellKnowmFolderNameEnum(fn));
                                                if (offset == 0)
                                                    filteredCollection.Add(_folder);
                                                findfolderResults = Service.FindFolders(GetWellKnowmFolderNameEnum(fn), view);
                                                foreach (Folder ofld in findfolderResults.Folders)
                                                {
                                                    Folder fld = ofld;
                                                    try
                                                    {
                                                        filteredCollection.Add(fld);
                                                        if (folderTypesList.Contains("publicfoldersrecursive"))
                                                        {
                                                            if (fld.FindFolders(view).TotalCount > 0)
                                                            {
                                                                FetchRecursive(fld, filteredCollection);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception recursiveErr)
                                                    {
                                                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_publicfolders", recursiveErr.Message);
                                                    }
                                                }
                                                if (!findfolderResults.MoreAvailable)
                                                    more = false;

                                                if (more)
                                                    offset += pageSize;
                                            }

                                            if (lblFolderCount.InvokeRequired) { lblFolderCount.Invoke(new MethodInvoker(() => { lblFolderCount.Text = filteredCollection.Count.ToString(); })); }
                                            else { lblFolderCount.Text = filteredCollection.Count.ToString(); }
                                            int currentCOunt = 0;
                                            foreach (Folder folder in filteredCollection)
                                            {
                                                try
                                                {
                                                    currentCOunt++;
                                                    if (lblFoldersProcessed.InvokeRequired) { lblFoldersProcessed.Invoke(new MethodInvoker(() => { lblFoldersProcessed.Text = currentCOunt.ToString(); })); }
                                                    else { lblFoldersProcessed.Text = currentCOunt.ToString(); }
                                                    if (lblCurFolder.InvokeRequired) { lblCurFolder.Invoke(new MethodInvoker(() => { lblCurFolder.Text = folder.DisplayName; })); }
                                                    else { lblCurFolder.Text = folder.DisplayName; }
                                                    if (lblCurMb.InvokeRequired) { lblCurMb.Invoke(new MethodInvoker(() => { lblCurMb.Text = string.Format(" from Folder: '{0}'", folder.DisplayName); })); }
                                                    else { lblCurMb.Text = string.Format(" from Folder: '{0}'", folder.DisplayName); }
                                                    Folder exchange_folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder.Id);

                                                    CommonCope(exchange_folder, xmlDetails, Exchange_Mail, destList, fn, "Public Folders");
                                                }
                                                catch (Exception folderErr)
                                                {

                                                    ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_filteredCollection", folderErr.Message);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            string destList = xmlDetails.DestList;
                                            foreach (RecipientDetails recipient in recipientList.ToList())
                                            {
                                                if (IsSharedMailboxForImpersonation(Service, recipient.smtpAddress))
                                                {
                                                    Service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, recipient.smtpAddress);
                                                }
                                                else
                                                {
                                                    Service.ImpersonatedUserId = null;
                                                }
                                                filteredCollection = new Collection<Folder>();
                                                more = true;
                                                offset = 0;

                                                while (more)
                                                {

                                                    FolderView view = new FolderView(pageSize, offset);
                                                    if (folderTypesList.Contains("messagefoldersrecursive"))
                                                    {

                                                        view.Traversal = FolderTraversal.Deep;

                                                    }
                                                    Folder _folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetWellKnowmFolderNameEnum(fn));

                                                    if (offset == 0)
                                                        filteredCollection.Add(_folder);

                                                    findfolderResults = Service.FindFolders(GetWellKnowmFolderNameEnum(fn), view);
                                                    foreach (Folder ofld in findfolderResults.Folders)
                                                    {
                                                        Folder fld = ofld;
                                                        try
                                                        {
                                                            if (fn == "custom")
                                                            {
                                                                string fldPath = string.Empty;
                                                                ExtendedPropertyDefinition def = new ExtendedPropertyDefinition(0x66B5, MapiPropertyType.String);
                                                                PropertySet props = new PropertySet(BasePropertySet.FirstClassProperties);
                                                                props.Add(def);
                                                                object propVal = null;
                                                                fld.Load(props);
                                                                fld.TryGetProperty(def, out propVal);

                                                                fldPath = Encoding.Unicode.GetString(GetByteArray(BitConverter.ToString(Encoding.Unicode.GetBytes((string)propVal)).Replace("FE-FF", "5C-00").Replace("-", "")));
                                                                //Get the top parent folder
                                                                string[] PropPath = fldPath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
                                                                string topParent = string.Empty;
                                                                if (PropPath.Length > 0)
                                                                {
                                                                    topParent = PropPath[0].ToLower();
                                                                }
                                                                if (!ignoreList.Contains(fld.DisplayName.ToLower()) && !ignoreList.Contains(topParent))
                                                                {
                                                                    filteredCollection.Add(fld);
                                                                }
                                                            }
                                                            else
                                                            {
                                                                filteredCollection.Add(fld);
                                                            }

                                                        }
                                                        catch (Exception folderCountErr)
                                                        {

                                                            ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_filteredCollection", folderCountErr.Message);
                                                        }
                                                    }
                                                    if (!findfolderResults.MoreAvailable)
                                                        more = false;

                                                    if (more)
                                                        offset += pageSize;
                                                }

                                                if (lblFolderCount.InvokeRequired) { lblFolderCount.Invoke(new MethodInvoker(() => { lblFolderCount.Text = filteredCollection.Count.ToString(); })); }
                                                else { lblFolderCount.Text = filteredCollection.Count.ToString(); }
                                                int currentCOunt = 0;
                                                foreach (Folder folder in filteredCollection)
                                                {
                                                    try
                                                    {
                                                        currentCOunt++;
                                                        if (lblFoldersProcessed.InvokeRequired) { lblFoldersProcessed.Invoke(new MethodInvoker(() => { lblFoldersProcessed.Text = currentCOunt.ToString(); })); }
                                                        else { lblFoldersProcessed.Text = currentCOunt.ToString(); }
                                                        if (lblCurFolder.InvokeRequired) { lblCurFolder.Invoke(new MethodInvoker(() => { lblCurFolder.Text = recipient.displayName + " : " + folder.DisplayName; })); }
                                                        else { lblCurFolder.Text = recipient.displayName + " : " + folder.DisplayName; }
                                                        if (lblCurMb.InvokeRequired) { lblCurMb.Invoke(new MethodInvoker(() => { lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder.DisplayName); })); }
                                                        else { lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder.DisplayName); }
                                                        Folder exchange_folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder.Id);

                                                        CommonCope(exchange_folder, xmlDetails, Exchange_Mail, destList, fn, recipient.smtpAddress);
                                                    }
                                                    catch (Exception ex)
                                                    {

                                                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_filteredCollection", ex.Message);
                                                    }
                                                }

                                            }
                                        }

                                    }

                                }
                                catch (Exception finderr)
                                {

                                    ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse", finderr.Message);
                                }
                            }
                        }
                        else
                        {
                            foreach (ColumnMappingDetails colmaping in folderMappingList.ToArray())
                            {
                                try
                                {
                                    int offset = 0;
                                    int pageSize = 1000;
                                    bool more = true;
                                    string fn = string.Empty;

                                    if (colmaping.fldName.Contains('|'))
                                    {
                                        fn = colmaping.fldName.Split('|')[0].Trim();
                                    }
                                    Collection<Folder> filteredCollection = new Collection<Folder>();

                                    if (fn != "publicfoldersrecursive" && fn != "messagefoldersrecursive")
                                    {
                                        if (fn.ToLower() == "publicfolders")
                                        {
                                            string destList = colmaping.lstName;
                                            while (more)
                                            {
                                                FolderView view = new FolderView(pageSize, offset);
                                                Folder _folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetWellKnowmFolderNameEnum(fn));
                                                if (offset == 0)
                                                    filteredCollection.Add(_folder);
                                                findfolderResults = Service.FindFolders(GetWellKnowmFolderNameEnum(fn), view);
                                                foreach (Folder ofld in findfolderResults.Folders)
                                                {
                                                    Folder fld = ofld;
                                                    try
                                                    {
                                                        filteredCollection.Add(fld);
                                                        if (folderTypesList.Contains("publicfoldersrecursive"))
                                                        {
                                                            if (fld.FindFolders(view).TotalCount > 0)
                                                            {
                                                                FetchRecursive(fld, filteredCollection);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception recursiveErr)
                                                    {
                                                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_publicfolders", recursiveErr.Message);
                                                    }
                                                }
                                                if (!findfolderResults.MoreAvailable)
                                                    more = false;

                                                if (more)
                                                    offset += pageSize;
                                            }

                                            if (lblFolderCount.InvokeRequired) { lblFolderCount.Invoke(new MethodInvoker(() => { lblFolderCount.Text = filteredCollection.Count.ToString(); })); }
                                            else { lblFolderCount.Text = filteredCollection.Count.ToString(); }
                                            int currentCOunt = 0;
                                            foreach (Folder folder in filteredCollection)
                                            {
                                                try
                                                {
                                                    currentCOunt++;
                                                    if (lblFoldersProcessed.InvokeRequired) { lblFoldersProcessed.Invoke(new MethodInvoker(() => { lblFoldersProcessed.Text = currentCOunt.ToString(); })); }
                                                    else { lblFoldersProcessed.Text = currentCOunt.ToString(); }
                                                    if (lblCurFolder.InvokeRequired) { lblCurFolder.Invoke(new MethodInvoker(() => { lblCurFolder.Text = folder.DisplayName; })); }
                                                    else { lblCurFolder.Text = folder.DisplayName; }
                                                    if (lblCurMb.InvokeRequired) { lblCurMb.Invoke(new MethodInvoker(() => { lblCurMb.Text = string.Format(" from Folder: '{0}'", folder.DisplayName); })); }
                                                    else { lblCurMb.Text = string.Format(" from Folder: '{0}'", folder.DisplayName); }
                                                    Folder exchange_folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder.Id);

                                                    CommonCope(exchange_folder, xmlDetails, Exchange_Mail, destList, fn, "Public Folders");
                                                }
                                                catch (Exception folderErr)
                                                {

                                                    ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                    ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_filteredCollection", folderErr.Message);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            string destList = colmaping.lstName;
                                            foreach (RecipientDetails recipient in recipientList.ToList())
                                            {
                                                if (IsSharedMailboxForImpersonation(Service, recipient.smtpAddress))
                                                {
                                                    Service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, recipient.smtpAddress);
                                                }
                                                else
                                                {
                                                    Service.ImpersonatedUserId = null;
                                                }
                                                filteredCollection = new Collection<Folder>();
                                                more = true;
                                                offset = 0;

                                                while (more)
                                                {

                                                    FolderView view = new FolderView(pageSize, offset);
                                                    if (folderTypesList.Contains("messagefoldersrecursive"))
                                                    {

                                                        view.Traversal = FolderTraversal.Deep;

                                                    }
                                                    Folder _folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetWellKnowmFolderNameEnum(fn));

                                                    if (offset == 0)
                                                        filteredCollection.Add(_folder);
                                                    findfolderResults = Service.FindFolders(GetWellKnowmFolderNameEnum(fn), view);
                                                    foreach (Folder ofld in findfolderResults.Folders)
                                                    {
                                                        Folder fld = ofld;
                                                        try
                                                        {
                                                            if (fn == "custom" || colmaping.fldName == "custom")
                                                            {
                                                                if (!ignoreList.Contains(fld.DisplayName.ToLower()))
                                                                {
                                                                    filteredCollection.Add(fld);
                                                                }
                                                            }
                                                            else
                                                            {
                                                                filteredCollection.Add(fld);
                                                            }

                                                        }
                                                        catch (Exception folderCountErr)
                                                        {

                                                            ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                            ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_filteredCollection", folderCountErr.Message);
                                                        }
                                                    }
                                                    if (!findfolderResults.MoreAvailable)
                                                        more = false;

                                                    if (more)
                                                        offset += pageSize;
                                                }

                                                if (lblFolderCount.InvokeRequired) { lblFolderCount.Invoke(new MethodInvoker(() => { lblFolderCount.Text = filteredCollection.Count.ToString(); })); }
                                                else { lblFolderCount.Text = filteredCollection.Count.ToString(); }
                                                int currentCOunt = 0;
                                                foreach (Folder folder in filteredCollection)
                                                {
                                                    try
                                                    {
                                                        currentCOunt++;
                                                        if (lblFoldersProcessed.InvokeRequired) { lblFoldersProcessed.Invoke(new MethodInvoker(() => { lblFoldersProcessed.Text = currentCOunt.ToString(); })); }
                                                        else { lblFoldersProcessed.Text = currentCOunt.ToString(); }
                                                        if (lblCurFolder.InvokeRequired) { lblCurFolder.Invoke(new MethodInvoker(() => { lblCurFolder.Text = recipient.displayName + " : " + folder.DisplayName; })); }
                                                        else { lblCurFolder.Text = recipient.displayName + " : " + folder.DisplayName; }
                                                        if (lblCurMb.InvokeRequired) { lblCurMb.Invoke(new MethodInvoker(() => { lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder.DisplayName); })); }
                                                        else { lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder.DisplayName); }
                                                        Folder exchange_folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder.Id);

                                                        CommonCope(exchange_folder, xmlDetails, Exchange_Mail, destList, fn, recipient.smtpAddress);
                                                    }
                                                    catch (Exception ex)
                                                    {

                                                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse_filteredCollection", ex.Message);
                                                    }
                                                }

                                            }
                                        }
                                    }

                                }
                                catch (Exception finderr)
                                {

                                    ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse", finderr.Message);
                                }
                            }
                        }
                    }
                    else if (exchangeFolderSettings.SelectedFolderOption == "availablefolders")
                    {
                        try
                        {
                            List<string> selectedFolderList = new List<string>();
                            selectedFolderList = folderSelectionList;
                            string impersonatedUser = string.Empty;
                            if (!xmlDetails.MultipleList)
                            {

                                if (lblFolderCount.InvokeRequired) { lblFolderCount.Invoke(new MethodInvoker(() => { lblFolderCount.Text = folderSelectionList.Count.ToString(); })); }
                                else { lblFolderCount.Text = folderSelectionList.Count.ToString(); }
                                int currentCOunt = 0;
                                foreach (string fldId in folderSelectionList.ToList())
                                {
                                    try
                                    {
                                        string fId = fldId;
                                        string mailbox = "Public Folders";
                                        if (fldId.Contains('|'))
                                        {
                                            string[] fldIdMailbox = fldId.Split('|');
                                            impersonatedUser = fldIdMailbox[1];
                                            fId = fldIdMailbox[0];
                                            if (IsSharedMailboxForImpersonation(Service, impersonatedUser.Trim()))
                                            {
                                                Service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, impersonatedUser.Trim());
                                            }
                                            else
                                            {
                                                Service.ImpersonatedUserId = null;
                                            }
                                            mailbox = impersonatedUser.Trim();
                                        }
                                        string destList = xmlDetails.DestList;

                                        Folder exchange_folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, new FolderId(fId.Trim()));

                                        currentCOunt++;
                                        if (lblFoldersProcessed.InvokeRequired) { lblFoldersProcessed.Invoke(new MethodInvoker(() => { lblFoldersProcessed.Text = currentCOunt.ToString(); })); }
                                        else { lblFoldersProcessed.Text = currentCOunt.ToString(); }
                                        if (lblCurFolder.InvokeRequired) { lblCurFolder.Invoke(new MethodInvoker(() => { lblCurFolder.Text = exchange_folder.DisplayName; })); }
                                        else { lblCurFolder.Text = exchange_folder.DisplayName; }
                                        if (lblCurMb.InvokeRequired) { lblCurMb.Invoke(new MethodInvoker(() => { lblCurMb.Text = string.Format(" from Folder: '{0}'", exchange_folder.DisplayName); })); }
                                        else { lblCurMb.Text = string.Format(" from Folder: '{0}'", exchange_folder.DisplayName); }
                                        CommonCope(exchange_folder, xmlDetails, Exchange_Mail, destList, fldId, mailbox);

                                    }
                                    catch (Exception excGetfoldErr)
                                    {


                                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse", excGetfoldErr.Message);
                                    }
                                }

                            }
                            else
                            {
                                if (lblFolderCount.InvokeRequired) { lblFolderCount.Invoke(new MethodInvoker(() => { lblFolderCount.Text = folderMappingList.Count.ToString(); })); }
                                else { lblFolderCount.Text = folderMappingList.Count.ToString(); }
                                int currentCOunt = 0;
                                foreach (ColumnMappingDetails colmaping in folderMappingList.ToArray())
                                {
                                    try
                                    {
                                        string fId = colmaping.fldName;
                                        string mailbox = "Public Folders";
                                        if (colmaping.fldName.Contains('|'))
                                        {
                                            string[] fldIdMailbox = colmaping.fldName.Split('|');
                                            if (fldIdMailbox.Length == 3)
                                            {
                                                impersonatedUser = fldIdMailbox[1];
                                                if (IsSharedMailboxForImpersonation(Service, impersonatedUser.Trim()))
                                                {
                                                    Service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, impersonatedUser.Trim());
                                                }
                                                else
                                                {
                                                    Service.ImpersonatedUserId = null;
                                                }
                                                mailbox = impersonatedUser.Trim();
                                            }

                                            fId = fldIdMailbox[0];
                                        }
                                        string destList = colmaping.lstName;

                                        Folder exchange_folder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, new FolderId(fId.Trim()));

                                        currentCOunt++;
                                        if (lblFoldersProcessed.InvokeRequired) { lblFoldersProcessed.Invoke(new MethodInvoker(() => { lblFoldersProcessed.Text = currentCOunt.ToString(); })); }
                                        else { lblFoldersProcessed.Text = currentCOunt.ToString(); }
                                        if (lblCurFolder.InvokeRequired) { lblCurFolder.Invoke(new MethodInvoker(() => { lblCurFolder.Text = exchange_folder.DisplayName; })); }
                                        else { lblCurFolder.Text = exchange_folder.DisplayName; }
                                        if (lblCurMb.InvokeRequired) { lblCurMb.Invoke(new MethodInvoker(() => { lblCurMb.Text = string.Format(" from Folder: '{0}'", exchange_folder.DisplayName); })); }
                                        else { lblCurMb.Text = string.Format(" from Folder: '{0}'", exchange_folder.DisplayName); }
                                        CommonCope(exchange_folder, xmlDetails, Exchange_Mail, destList, fId, mailbox);
                                    }
                                    catch (Exception excGetfoldErr)
                                    {


                                        ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse", excGetfoldErr.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception testError)
                        {
                            ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_foldertypeselse", testError.Message);
                        }
                    }
                }
                catch (Exception excFolderCollError)
                {


                    ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetosp_FolderCollStart", excFolderCollError.Message);



                }
                CommonCode();
            }
            catch (Exception moreErr)
            {

                ErrorHandler.ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorHandler.WriteToLog("taskrunnerform", "RunExchangetoSP_start", moreErr.Message);
            }

        }
    }
}
