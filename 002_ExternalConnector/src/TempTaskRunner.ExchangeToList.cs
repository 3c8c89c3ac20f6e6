using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Data;
using System.Data.OracleClient;
using System.Reflection;
using System.Linq;

using System.Data.SqlClient;
using System.Net;
using System.Net.Mail;
using System.Net.Security;
using System.Data.Odbc;


using System.Data.Sql;
using System.DirectoryServices;
using System.Web.Services.Protocols;





using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using System.Management.Automation;
using System.Management.Automation.Runspaces;

namespace ExternalConnector
{
	public partial class TempTaskRunner : System.Windows.Forms.Form
	{

		//Exchange to Sharepoint
		public void RunExchangetoSP(List<ColumnMapping> mappingDetails, GetXmlDetails xmlDetails)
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

                if (this.progressBarStatus.InvokeRequired)
                {
                    this.progressBarStatus.Invoke((System.Windows.Forms.MethodInvoker)delegate (){
                       this.progressBarStatus.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
                        ;
                    });

                      this.progressBarStatus.Invoke((System.Windows.Forms.MethodInvoker)delegate (){
                       this.progressBarStatus.MarqueeAnimationSpeed = 30;
                        ;
                    });

                      this.lblStatus.Invoke((System.Windows.Forms.MethodInvoker)delegate (){
                       this.lblStatus.Text = "Fetching Folder and Item collection...";
                    });
                }
                else
                {
                    this.progressBarStatus.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
                    this.progressBarStatus.MarqueeAnimationSpeed = 30;
                    this.lblStatus.Text = "Fetching Folder and Item collection...";
                }
                ExchangeMailExtractor.ExchangeMail mail = new ExchangeMailExtractor.ExchangeMail();
                System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(ValidateServerCertificate);
                if (xmlDetails.DataBaseName.ToLower() != "exchange online")
                {
                    Service = new Microsoft.Exchange.WebServices.Data.ExchangeService(GetExchangeVersionType(xmlDetails.DataBaseName.ToLower()));

                }
                else
                {
                    Service = new Microsoft.Exchange.WebServices.Data.ExchangeService();
                }
                string strError = string.Empty;
                if (xmlDetails.DataBaseName.ToLower() != "exchange online")
                {
                    try
                    {
                        if (xmlDetails.DbUserName.Contains("\\"))
                        {
                            ProfileManager credentials = new ProfileManager();
                            mail = new ExchangeMailExtractor.ExchangeMail();
                            System.Net.NetworkCredential tempCredentials = (System.Net.NetworkCredential)credentials.GetNetworkCredential(xmlDetails.DbUserName);
                            string[] strArr = tempCredentials.UserName.Split('\\');
                            if (xmlDetails.DbAuthType.ToLower() == "default")
                            {
                                Service.UseDefaultCredentials = true;
                            }
                            else
                            {
                                Microsoft.Exchange.WebServices.Data.WebCredentials obj = new Microsoft.Exchange.WebServices.Data.WebCredentials(strArr[1].ToString(), tempCredentials.Password, strArr[0].ToString());
                                Service.Credentials = obj;
                                mail.Username = strArr[1];
                                mail.Domainname = strArr[0];
                                mail.password = tempCredentials.Password;

                            }

                            Service.Url = new Uri(@String.Format("HTTPS://{0}/EWS/Exchange.asmx", xmlDetails.DataSource));
                            mail.Servername = xmlDetails.DataSource;
                            mail.Exchangeversion = xmlDetails.DataBaseName;
                            mail.GetInput();
                            mail.Connect(Service);
                            strError = mail.strError;
                        }
                        else
                        {
                            ProfileManager credentials = new ProfileManager();
                            mail = new ExchangeMailExtractor.ExchangeMail();
                            System.Net.NetworkCredential tempCredentials = (System.Net.NetworkCredential)credentials.GetNetworkCredential(xmlDetails.DbUserName);
                            if (xmlDetails.DbAuthType.ToLower() == "default")
                            {
                                Service.UseDefaultCredentials = true;
                            }
                            else
                            {
                                Microsoft.Exchange.WebServices.Data.WebCredentials obj = new Microsoft.Exchange.WebServices.Data.WebCredentials(tempCredentials.UserName.ToString(), tempCredentials.Password, "");
                                Service.Credentials = obj;
                                mail.Username = tempCredentials.UserName;
                                mail.Domainname = "";
                                mail.password = tempCredentials.Password;
                            }
                            Service.Url = new Uri(@String.Format("HTTPS://{0}/EWS/Exchange.asmx", xmlDetails.DataSource));
                            mail.Servername = xmlDetails.DataSource;
                            mail.GetInput();
                            strError = mail.strError;
                        }
                    }
                    catch (Exception ex)
                    {
                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_!online", ex.Message);

                    }
                }
                else
                {

                    try
                    {
                        ProfileManager credentials = new ProfileManager();
                        mail = new ExchangeMailExtractor.ExchangeMail();
                        NetworkCredential objNetworkCredential = (NetworkCredential)credentials.GetNetworkCredential(xmlDetails.DbUserName);
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(ValidateServerCertificate);
                        if (xmlDetails.DbAuthType.ToLower() == "default")
                        {
                            
                            Service.UseDefaultCredentials = true;
                        }
                        else
                        {
                            
                            Service.Credentials = new Microsoft.Exchange.WebServices.Data.WebCredentials(objNetworkCredential.UserName, objNetworkCredential.Password, "");
                        }


                        Service.WebProxy =GetWebProxy();
                        Service.TraceEnabled = true;
                        Service.EnableScpLookup = false;

                        try
                        {
                            Service.Url = new Uri(@"https://outlook.office365.com/EWS/Exchange.asmx");
                        }
                        catch (Exception ex)
                        {
                            ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                            ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_online_AutoDiscover", ex.Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_online", ex.Message);
                    }

                }
                
                if (xmlDetails.ListCreated == "true")
                {
                    CreateColumns(GetDestinationContext(xmlDetails), xmlDetails.DestList, mappingDetails);
                }
                try
                {
                    Microsoft.Exchange.WebServices.Data.FindFoldersResults fresults = null;

                    if (GetInputXmlDetails.SelectedFolderOption == "foldertypes")
                    {
                        List<string> selectedfoldertypes = new List<string>();
                        selectedfoldertypes = selectedFolderSelectedTypes;

                        List<string> secondaryfolderlist = new List<string>();
                        secondaryfolderlist.AddRange(new string[] { "inbox", "drafts", "sent items", "deleted items", "calendar", "contacts", "journal", "junk e-mail", "junk mail", "notes", "outbox", "rss feeds", "sync issues", "conflicts", "local failures", "server failures", "tasks", "search folders", "unread mail"
       , "top of information store", "quick step settings", "junk email", "conversation action settings"});
                       
                        if (!xmlDetails.MultipleList)
                        {
                            foreach (string folder in selectedfoldertypes)
                            {
                                if (bgWorker.CancellationPending) break;
                                try
                                {
                                    int _offset = 0;
                                    int _pagesize = 1000;

                                    bool moreitems = true;

                                    var filteredCollection = new System.Collections.ObjectModel.Collection<Microsoft.Exchange.WebServices.Data.Folder>();

                                    if (folder != "publicfoldersrecursive" && folder != "messagefoldersrecursive")
                                    {
                                        if (folder.ToLower() == "publicfolders")
                                        {
                                            string destList = xmlDetails.DestList;
                                            while (moreitems)
                                            {
                                                Microsoft.Exchange.WebServices.Data.FolderView view = new Microsoft.Exchange.WebServices.Data.FolderView(_pagesize, _offset);
                                                Microsoft.Exchange.WebServices.Data.Folder folders = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetSelectedFolderCategory(folder));
                                                if (_offset == 0)
                                                    filteredCollection.Add(folders);

                                                fresults = Service.FindFolders(GetSelectedFolderCategory(folder), view);
                                                foreach (Microsoft.Exchange.WebServices.Data.Folder exchangeFolder in fresults.Folders)
                                                {
                                                    try
                                                    {
                                                        filteredCollection.Add(exchangeFolder);
                                                        if (selectedFolderSelectedTypes.Contains("publicfoldersrecursive"))
                                                        {
                                                            if (exchangeFolder.FindFolders(view).TotalCount > 0)
                                                            {
                                                                FindAllSubFolders(exchangeFolder, filteredCollection);
                                                            }
                                                        }


                                                    }
                                                    catch (Exception exception1)
                                                    {
                                                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_publicfolders_subfolders", exception1.Message);
                                                    }
                                                }
                                                if (!fresults.MoreAvailable)
                                                    moreitems = false;

                                                if (moreitems)
                                                    _offset = _offset + _pagesize;
                                            }
                                            if (this.lblTotalCount.InvokeRequired)
                                            {
                                                this.lblTotalCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblTotalCount.Text = filteredCollection.Count.ToString(); });
                                            }
                                            else
                                            {
                                                this.lblTotalCount.Text = filteredCollection.Count.ToString();
                                            }
                                            int currentCOunt = 0;
                                            using (IEnumerator<Microsoft.Exchange.WebServices.Data.Folder> enumerator2 = filteredCollection.GetEnumerator())
                                            {
                                                while (enumerator2.MoveNext())
                                                {
                                                    if (bgWorker.CancellationPending) break;
                                                    var folder3 = enumerator2.Current;
                                                    try
                                                    {
                                                        currentCOunt = currentCOunt + 1;
                                                        if (this.lblCurrentCount.InvokeRequired)
                                                        {
                                                            this.lblCurrentCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblCurrentCount.Text = currentCOunt.ToString(); });
                                                        }
                                                        else
                                                        {
                                                            this.lblCurrentCount.Text = currentCOunt.ToString();
                                                        }
                                                        if (this.lblFolderName.InvokeRequired)
                                                        {
                                                            this.lblFolderName.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblFolderName.Text = folder3.DisplayName; });
                                                        }
                                                        else
                                                        {
                                                            this.lblFolderName.Text = folder3.DisplayName;
                                                        }
                                                        if (this.lblProgressDetails.InvokeRequired)
                                                        {
                                                            this.lblProgressDetails.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", folder3.DisplayName); });
                                                        }
                                                        else
                                                        {
                                                            this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", folder3.DisplayName);
                                                        }
                                                        Microsoft.Exchange.WebServices.Data.Folder exchangeFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder3.Id);

                                                        RunExchangetoSPOnFolders(exchangeFolder, xmlDetails, mail, destList, folder, "Public Folders");
                                                    }
                                                    catch (Exception exception1)
                                                    {
                                                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse_filteredCollection", exception1.Message);


                                                    }

                                                }
                                            }


                                        }
                                        else
                                        {
                                            string destList = xmlDetails.DestList;

                                            foreach (RecipientDetails recipient in RecipientCollection)
                                            {
                                                if (bgWorker.CancellationPending) break;
                                                try
                                                {
                                                    bool isValidMailid = DoesEmailExist(Service, recipient.smtpAddress);
                                                    
                                                    if (isValidMailid)
                                                    {
                                                        Service.ImpersonatedUserId = new Microsoft.Exchange.WebServices.Data.ImpersonatedUserId(Microsoft.Exchange.WebServices.Data.ConnectingIdType.SmtpAddress, recipient.smtpAddress);
                                                    }
                                                    else
                                                    {
                                                        Service.ImpersonatedUserId = null;
                                                        continue;
                                                    }
                                                    filteredCollection = new System.Collections.ObjectModel.Collection<Microsoft.Exchange.WebServices.Data.Folder>();
                                                    moreitems = true;
                                                    _offset = 0;
                                                    while (moreitems)
                                                    {
                                                        Microsoft.Exchange.WebServices.Data.FolderView view = new Microsoft.Exchange.WebServices.Data.FolderView(_pagesize, _offset);

                                                        if (selectedfoldertypes.Contains("messagefoldersrecursive"))
                                                        {
                                                            view.Traversal = Microsoft.Exchange.WebServices.Data.FolderTraversal.Deep;
                                                        }

                                                        Microsoft.Exchange.WebServices.Data.Folder folders = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetSelectedFolderCategory(folder));
                                                        if (_offset == 0)
                                                            filteredCollection.Add(folders);

                                                        fresults = Service.FindFolders(GetSelectedFolderCategory(folder), view);



                                                        foreach (Microsoft.Exchange.WebServices.Data.Folder exchangeFolder in fresults.Folders)
                                                        {
                                                            try
                                                            {
                                                                if (folder == "custom")
                                                                {
                                                                    string parsedPath = string.Empty;
                                                                    Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition PidTagFolderPathnamePreview;
                                                                    PidTagFolderPathnamePreview = new Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition(0x66B5, Microsoft.Exchange.WebServices.Data.MapiPropertyType.String);
                                                                    Microsoft.Exchange.WebServices.Data.PropertySet propSet = new Microsoft.Exchange.WebServices.Data.PropertySet(Microsoft.Exchange.WebServices.Data.BasePropertySet.FirstClassProperties);
                                                                    propSet.Add(PidTagFolderPathnamePreview);
                                                                    object propValue = null;
                                                                    exchangeFolder.Load(propSet);
                                                                    exchangeFolder.TryGetProperty(PidTagFolderPathnamePreview, out propValue);
                                                                    parsedPath = System.Text.Encoding.Unicode.GetString(RemoveNullBytes(BitConverter.ToString(System.Text.Encoding.Unicode.GetBytes((string)propValue)).Replace("FE-FF", "5C-00").Replace("-", "")));
                                                                    var splitFolder = parsedPath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
                                                                    var parentFolder = string.Empty;
                                                                    if (splitFolder.Length > 0)
                                                                    {
                                                                        parentFolder = splitFolder[0].ToLower();
                                                                    }
                                                                    if (!secondaryfolderlist.Contains(exchangeFolder.DisplayName.ToLower()) && !secondaryfolderlist.Contains(parentFolder))
                                                                    {
                                                                        filteredCollection.Add(exchangeFolder);
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    filteredCollection.Add(exchangeFolder);
                                                                }


                                                            }
                                                            catch (Exception exception1)
                                                            {
                                                                ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                                ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse_filteredCollection", exception1.Message);

                                                            }

                                                        }
                                                        if (!fresults.MoreAvailable)
                                                            moreitems = false;

                                                        if (moreitems)
                                                            _offset = _offset + _pagesize;
                                                    }

                                                    if (this.lblTotalCount.InvokeRequired)
                                                    {
                                                        this.lblTotalCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblTotalCount.Text = filteredCollection.Count.ToString(); });
                                                    }
                                                    else
                                                    {
                                                        this.lblTotalCount.Text = filteredCollection.Count.ToString();
                                                    }
                                                    int currentCOunt = 0;
                                                    using (IEnumerator<Microsoft.Exchange.WebServices.Data.Folder> enumerator2 = filteredCollection.GetEnumerator())
                                                    {
                                                        while (enumerator2.MoveNext())
                                                        {
                                                            if (bgWorker.CancellationPending) break;
                                                            var folder3 = enumerator2.Current;
                                                            try
                                                            {
                                                                currentCOunt = currentCOunt + 1;
                                                                if (this.lblCurrentCount.InvokeRequired)
                                                                {
                                                                    this.lblCurrentCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblCurrentCount.Text = currentCOunt.ToString(); });
                                                                }
                                                                else
                                                                {
                                                                    this.lblCurrentCount.Text = currentCOunt.ToString();
                                                                }
                                                                if (this.lblFolderName.InvokeRequired)
                                                                {
                                                                    this.lblFolderName.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblFolderName.Text = recipient.displayName +" : "+ folder3.DisplayName; });
                                                                }
                                                                else
                                                                {
                                                                    this.lblFolderName.Text = recipient.displayName +" : " +folder3.DisplayName;
                                                                }
                                                                if (this.lblProgressDetails.InvokeRequired)
                                                                {
                                                                    this.lblProgressDetails.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblProgressDetails.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'",recipient.displayName, folder3.DisplayName); });
                                                                }
                                                                else
                                                                {
                                                                    this.lblProgressDetails.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder3.DisplayName);
                                                                }
                                                                Microsoft.Exchange.WebServices.Data.Folder exchangeFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder3.Id);

                                                                RunExchangetoSPOnFolders(exchangeFolder, xmlDetails, mail, destList, folder, recipient.smtpAddress);
                                                            }
                                                            catch (Exception exception1)
                                                            {
                                                                ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                                ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse_filteredCollection", exception1.Message);


                                                            }

                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                    ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);

                                                }

                                            }
                                        }

                                    }
                                }
                                catch (Exception ex)
                                {

                                    ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                    ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);
                                }
                            }


                        }
                        else
                        {
                            foreach (ColumnMappingDetails MapDetails in ColumnMappingDetailsCollection2)
                            {
                                if (bgWorker.CancellationPending) break;
                                
                                try
                                {
                                    int _offset = 0;
                                    int _pagesize = 1000;

                                    bool moreitems = true;

                                    var filteredCollection = new System.Collections.ObjectModel.Collection<Microsoft.Exchange.WebServices.Data.Folder>();
                                    string folder = string.Empty;
                                    if (MapDetails.fldName.Contains('|'))
                                    {
                                        folder = MapDetails.fldName.Split('|')[0].Trim();

                                    }
                                    if (folder != "publicfoldersrecursive" && folder != "messagefoldersrecursive")
                                    {
                                        if (folder.ToLower() == "publicfolders")
                                        {
                                            string destList = MapDetails.lstName;
                                            while (moreitems)
                                            {
                                                Microsoft.Exchange.WebServices.Data.FolderView view = new Microsoft.Exchange.WebServices.Data.FolderView(_pagesize, _offset);
                                                Microsoft.Exchange.WebServices.Data.Folder folders = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetSelectedFolderCategory(folder));
                                                if (_offset == 0)
                                                    filteredCollection.Add(folders);

                                                fresults = Service.FindFolders(GetSelectedFolderCategory(folder), view);
                                                foreach (Microsoft.Exchange.WebServices.Data.Folder exchangeFolder in fresults.Folders)
                                                {
                                                    try
                                                    {
                                                        filteredCollection.Add(exchangeFolder);
                                                        if (selectedFolderSelectedTypes.Contains("publicfoldersrecursive"))
                                                        {
                                                            if (exchangeFolder.FindFolders(view).TotalCount > 0)
                                                            {
                                                                FindAllSubFolders(exchangeFolder, filteredCollection);
                                                            }
                                                        }


                                                    }
                                                    catch (Exception exception1)
                                                    {
                                                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_publicfolders_subfolders", exception1.Message);
                                                    }
                                                }
                                                if (!fresults.MoreAvailable)
                                                    moreitems = false;

                                                if (moreitems)
                                                    _offset = _offset + _pagesize;
                                            }
                                            if (this.lblTotalCount.InvokeRequired)
                                            {
                                                this.lblTotalCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblTotalCount.Text = filteredCollection.Count.ToString(); });
                                            }
                                            else
                                            {
                                                this.lblTotalCount.Text = filteredCollection.Count.ToString();
                                            }
                                            int currentCOunt = 0;
                                            using (IEnumerator<Microsoft.Exchange.WebServices.Data.Folder> enumerator2 = filteredCollection.GetEnumerator())
                                            {
                                                while (enumerator2.MoveNext())
                                                {
                                                    if (bgWorker.CancellationPending) break;
                                                    var folder3 = enumerator2.Current;
                                                    try
                                                    {
                                                        currentCOunt = currentCOunt + 1;
                                                        if (this.lblCurrentCount.InvokeRequired)
                                                        {
                                                            this.lblCurrentCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblCurrentCount.Text = currentCOunt.ToString(); });
                                                        }
                                                        else
                                                        {
                                                            this.lblCurrentCount.Text = currentCOunt.ToString();
                                                        }
                                                        if (this.lblFolderName.InvokeRequired)
                                                        {
                                                            this.lblFolderName.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblFolderName.Text = folder3.DisplayName; });
                                                        }
                                                        else
                                                        {
                                                            this.lblFolderName.Text = folder3.DisplayName;
                                                        }
                                                        if (this.lblProgressDetails.InvokeRequired)
                                                        {
                                                            this.lblProgressDetails.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", folder3.DisplayName); });
                                                        }
                                                        else
                                                        {
                                                            this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", folder3.DisplayName);
                                                        }
                                                        Microsoft.Exchange.WebServices.Data.Folder exchangeFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder3.Id);

                                                        RunExchangetoSPOnFolders(exchangeFolder, xmlDetails, mail, destList, folder, "Public Folders");
                                                    }
                                                    catch (Exception exception1)
                                                    {
                                                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse_filteredCollection", exception1.Message);


                                                    }

                                                }
                                            }


                                        }
                                        else
                                        {
                                            string destList = MapDetails.lstName;

                                            foreach (RecipientDetails recipient in RecipientCollection)
                                            {
                                                if (bgWorker.CancellationPending) break;
                                                try
                                                {
                                                    bool isValidMailid = DoesEmailExist(Service, recipient.smtpAddress);
                                                    

                                                    if (isValidMailid)
                                                    {
                                                        Service.ImpersonatedUserId = new Microsoft.Exchange.WebServices.Data.ImpersonatedUserId(Microsoft.Exchange.WebServices.Data.ConnectingIdType.SmtpAddress, recipient.smtpAddress);
                                                    }
                                                    else
                                                    {
                                                        Service.ImpersonatedUserId = null;
                                                        continue;
                                                    }
                                                    filteredCollection = new System.Collections.ObjectModel.Collection<Microsoft.Exchange.WebServices.Data.Folder>();
                                                    moreitems = true;
                                                    _offset = 0;
                                                    while (moreitems)
                                                    {
                                                        Microsoft.Exchange.WebServices.Data.FolderView view = new Microsoft.Exchange.WebServices.Data.FolderView(_pagesize, _offset);

                                                        if (selectedFolderSelectedTypes.Contains("messagefoldersrecursive"))
                                                        {

                                                            view.Traversal = Microsoft.Exchange.WebServices.Data.FolderTraversal.Deep;
                                                        }

                                                        Microsoft.Exchange.WebServices.Data.Folder folders = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, GetSelectedFolderCategory(folder));
                                                        if (_offset == 0)
                                                            filteredCollection.Add(folders);

                                                        fresults = Service.FindFolders(GetSelectedFolderCategory(folder), view);



                                                        foreach (Microsoft.Exchange.WebServices.Data.Folder exchangeFolder in fresults.Folders)
                                                        {
                                                            try
                                                            {
                                                                if (folder == "custom")
                                                                {

                                                                    if (!secondaryfolderlist.Contains(exchangeFolder.DisplayName.ToLower()))
                                                                    {
                                                                        filteredCollection.Add(exchangeFolder);
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    filteredCollection.Add(exchangeFolder);
                                                                }


                                                            }
                                                            catch (Exception exception1)
                                                            {
                                                                ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                                ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse_filteredCollection", exception1.Message);

                                                            }

                                                        }
                                                        if (!fresults.MoreAvailable)
                                                            moreitems = false;

                                                        if (moreitems)
                                                            _offset = _offset + _pagesize;
                                                    }

                                                    if (this.lblTotalCount.InvokeRequired)
                                                    {
                                                        this.lblTotalCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblTotalCount.Text = filteredCollection.Count.ToString(); });
                                                    }
                                                    else
                                                    {
                                                        this.lblTotalCount.Text = filteredCollection.Count.ToString();
                                                    }
                                                    int currentCOunt = 0;
                                                    using (IEnumerator<Microsoft.Exchange.WebServices.Data.Folder> enumerator2 = filteredCollection.GetEnumerator())
                                                    {
                                                        while (enumerator2.MoveNext())
                                                        {
                                                            if (bgWorker.CancellationPending) break;
                                                            var folder3 = enumerator2.Current;
                                                            try
                                                            {
                                                                currentCOunt = currentCOunt + 1;
                                                                if (this.lblCurrentCount.InvokeRequired)
                                                                {
                                                                    this.lblCurrentCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblCurrentCount.Text = currentCOunt.ToString(); });
                                                                }
                                                                else
                                                                {
                                                                    this.lblCurrentCount.Text = currentCOunt.ToString();
                                                                }
                                                                if (this.lblFolderName.InvokeRequired)
                                                                {
                                                                    this.lblFolderName.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblFolderName.Text = recipient.displayName + " : " + folder3.DisplayName; });
                                                                }
                                                                else
                                                                {
                                                                    this.lblFolderName.Text = recipient.displayName + " : " + folder3.DisplayName;
                                                                }
                                                                if (this.lblProgressDetails.InvokeRequired)
                                                                {
                                                                    this.lblProgressDetails.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblProgressDetails.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder3.DisplayName); });
                                                                }
                                                                else
                                                                {
                                                                    this.lblProgressDetails.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", recipient.displayName, folder3.DisplayName);
                                                                }
                                                                Microsoft.Exchange.WebServices.Data.Folder exchangeFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, folder3.Id);

                                                                RunExchangetoSPOnFolders(exchangeFolder, xmlDetails, mail, destList, folder, recipient.smtpAddress);
                                                            }
                                                            catch (Exception exception1)
                                                            {
                                                                ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                                ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse_filteredCollection", exception1.Message);


                                                            }

                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                                    ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);

                                                }

                                            }
                                        }

                                    }
                                }
                                catch (Exception ex)
                                {

                                    ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                    ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);
                                }
                            }



                        }
                        
                    }
                    else if(GetInputXmlDetails.SelectedFolderOption == "availablefolders")
                    {
                        try
                        {
                            List<string> selectedfoldertypes = new List<string>();
                            selectedfoldertypes = selectedFolderSelectedTypes;
                            string emailId = string.Empty;

                            if (!xmlDetails.MultipleList)
                            {
                                if (this.lblTotalCount.InvokeRequired)
                                {
                                    this.lblTotalCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblTotalCount.Text = selectedFolderSelectedTypes.Count.ToString(); });
                                }
                                else
                                {
                                    this.lblTotalCount.Text = selectedFolderSelectedTypes.Count.ToString();
                                }
                                int currentCOunt = 0;
                                foreach (string folder in selectedfoldertypes)
                                {
                                    if (bgWorker.CancellationPending) break;
                                    try
                                    {
                                        
                                        string folderId = folder;
                                        string type = "Public Folders";
                                        if (folder.Contains('|'))
                                        {
                                            var exchDetails = folder.Split('|');
                                            emailId = exchDetails[1];
                                            folderId = exchDetails[0];
                                            bool isValidMailid = DoesEmailExist(Service, emailId.Trim());
                                          
                                            if (isValidMailid)
                                            {
                                                Service.ImpersonatedUserId = new Microsoft.Exchange.WebServices.Data.ImpersonatedUserId(Microsoft.Exchange.WebServices.Data.ConnectingIdType.SmtpAddress, emailId.Trim());
                                            }
                                            else
                                            {
                                                Service.ImpersonatedUserId = null;
                                            }

                                            type = emailId.Trim();
                                        }
                                        string destList = xmlDetails.DestList;
                                        Microsoft.Exchange.WebServices.Data.Folder exchangeFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, new Microsoft.Exchange.WebServices.Data.FolderId(folderId.Trim()));
                                        currentCOunt = currentCOunt + 1;
                                        if (this.lblCurrentCount.InvokeRequired)
                                        {
                                            this.lblCurrentCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblCurrentCount.Text = currentCOunt.ToString(); });
                                        }
                                        else
                                        {
                                            this.lblCurrentCount.Text = currentCOunt.ToString();
                                        }
                                        if (this.lblFolderName.InvokeRequired)
                                        {
                                            this.lblFolderName.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblFolderName.Text = exchangeFolder.DisplayName; });
                                        }
                                        else
                                        {
                                            this.lblFolderName.Text = exchangeFolder.DisplayName;
                                        }
                                        if (this.lblProgressDetails.InvokeRequired)
                                        {
                                            this.lblProgressDetails.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", exchangeFolder.DisplayName); });
                                        }
                                        else
                                        {
                                            this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", exchangeFolder.DisplayName);
                                        }
                                        RunExchangetoSPOnFolders(exchangeFolder, xmlDetails, mail, destList, folder, type);


                                    }
                                    catch (Exception ex)
                                    {
                                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);
                                    }
                                }
                            }
                            else
                            {
                                if (this.lblTotalCount.InvokeRequired)
                                {
                                    this.lblTotalCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblTotalCount.Text = ColumnMappingDetailsCollection2.Count.ToString(); });
                                }
                                else
                                {
                                    this.lblTotalCount.Text = ColumnMappingDetailsCollection2.Count.ToString();
                                }
                                int currentCOunt = 0;
                                foreach (ColumnMappingDetails MapDetails in ColumnMappingDetailsCollection2)
                                {
                                    if (bgWorker.CancellationPending) break;
                                    try
                                    {
                                        
                                        string folderId = MapDetails.fldName;
                                        string type = "Public Folders";
                                        if (MapDetails.fldName.Contains('|'))
                                        {
                                            var exchDetails = MapDetails.fldName.Split('|');
                                            if(exchDetails.Length==3)
                                            {
                                                emailId = exchDetails[1];
                                                bool isValidMailid = DoesEmailExist(Service, emailId.Trim());
                                               
                                                if (isValidMailid)
                                                {
                                                    Service.ImpersonatedUserId = new Microsoft.Exchange.WebServices.Data.ImpersonatedUserId(Microsoft.Exchange.WebServices.Data.ConnectingIdType.SmtpAddress, emailId.Trim());
                                                }
                                                else
                                                {
                                                    Service.ImpersonatedUserId = null;
                                                }
                                                type = emailId.Trim();
                                            }
                                            folderId = exchDetails[0];
                                        }
                                        string destList = MapDetails.lstName;
                                        Microsoft.Exchange.WebServices.Data.Folder exchangeFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, new Microsoft.Exchange.WebServices.Data.FolderId(folderId.Trim()));
                                        currentCOunt = currentCOunt + 1;
                                        if (this.lblCurrentCount.InvokeRequired)
                                        {
                                            this.lblCurrentCount.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblCurrentCount.Text = currentCOunt.ToString(); });
                                        }
                                        else
                                        {
                                            this.lblCurrentCount.Text = currentCOunt.ToString();
                                        }
                                        if (this.lblFolderName.InvokeRequired)
                                        {
                                            this.lblFolderName.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblFolderName.Text = exchangeFolder.DisplayName; });
                                        }
                                        else
                                        {
                                            this.lblFolderName.Text = exchangeFolder.DisplayName;
                                        }
                                        if (this.lblProgressDetails.InvokeRequired)
                                        {
                                            this.lblProgressDetails.Invoke((System.Windows.Forms.MethodInvoker)delegate () {this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", exchangeFolder.DisplayName); });
                                        }
                                        else
                                        {
                                            this.lblProgressDetails.Text = string.Format(" from Folder: '{0}'", exchangeFolder.DisplayName);
                                        }
                                        RunExchangetoSPOnFolders(exchangeFolder, xmlDetails, mail, destList, folderId, type);


                                    }
                                    catch (Exception ex)
                                    {
                                        ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                                        ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);

                                    }
                                }
                            }

                        }
                        catch (Exception ex)
                        {
                            ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                            ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_foldertypeselse", ex.Message);
                        }

                    }

                }
                catch (Exception ex)
                {

                    ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                    ScribeMessage.WriteToLog("temptaskrunner", "RunExchangetosp_FolderCollStart", ex.Message);
                }
               
                GetSummaryReportDetails();
            }
            catch (Exception ex)
            {
                ScribeMessage.ErrorLogPath = logFolder + "\\" + "ErrorLog";
                ScribeMessage.WriteToLog("TempTaskRunner", "RunExchangetoSP_start", ex.Message);
            }
        }
	}
}
