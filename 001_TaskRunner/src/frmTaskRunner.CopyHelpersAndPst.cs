using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Data;
using ExternalConnector;
using ExternalConnector.TaxonomyWebClient;
using Microsoft.Exchange.WebServices.Data;
using System.Xml.Linq;
using System.Globalization;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Outlook = Microsoft.Office.Interop.Outlook;

namespace TaskRunner
{
    public partial class frmTaskRunner : System.Windows.Forms.Form
    {
        /// <summary>
        /// Code for SPO
        /// </summary>
        /// <param name="folderName">folder path eg FolderTest/Test1/</param>
        /// <param name="baseFolderUrl">folder path starting with the parent folder</param>
        private string folderCreationUrl(ClientContext context, Microsoft.SharePoint.Client.List list, string folderName, string baseFolderUrl)
        {
            string oUrl = string.Empty;
            string FolderRelativeURL = string.Empty;
            try
            {
                context.Load(list.RootFolder, oRelativeUrl => oRelativeUrl.ServerRelativeUrl, oFolders => oFolders.Folders);
                context.ExecuteQuery();

                if (!list.EnableFolderCreation)
                {
                    list.EnableFolderCreation = true;
                    list.Update();
                }
                try
                {
                    ListItemCreationInformation ci = new ListItemCreationInformation();
                    ci.UnderlyingObjectType = FileSystemObjectType.Folder;
                    ci.LeafName = baseFolderUrl;
                    ListItem item = list.AddItem(ci);
                    item["Title"] = baseFolderUrl;
                    item.Update();
                    context.Load(item);
                    context.ExecuteQuery();
                }
                catch (Exception ex)
                {
                    LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                    LogCreator.WriteToLog("taskrunnerform", "folderCreationUrl_rootfolder", ex.Message);
                }
                FolderRelativeURL = string.Format("{0}/{1}", list.RootFolder.ServerRelativeUrl, baseFolderUrl);

                ListItemCreationInformation liNew = new ListItemCreationInformation();
                liNew.UnderlyingObjectType = FileSystemObjectType.Folder;
                oUrl = string.Format("{0}/{1}{2}", list.RootFolder.ServerRelativeUrl, baseFolderUrl, folderName.Replace("\\", "/"));

                string[] foldernameArray = folderName.Split(new string[] { @"\" }, StringSplitOptions.RemoveEmptyEntries);
                liNew.FolderUrl = FolderRelativeURL;
                string initialCreationFolderUrl = FolderRelativeURL;
                if (foldernameArray.Length > 1)
                {
                    for (int foldercnt = 0; foldercnt < foldernameArray.Length - 1; foldercnt++)
                    {
                        try
                        {
                            ListItemCreationInformation liSubItems = new ListItemCreationInformation();
                            liSubItems.UnderlyingObjectType = FileSystemObjectType.Folder;
                            if (foldercnt != 0)
                            {
                                initialCreationFolderUrl = initialCreationFolderUrl + "/" + foldernameArray[foldercnt - 1];
                            }
                            liSubItems.FolderUrl = initialCreationFolderUrl;
                            liSubItems.LeafName = foldernameArray[foldercnt];
                            ListItem itemSubItem = list.AddItem(liSubItems);
                            itemSubItem["Title"] = foldernameArray[foldercnt];
                            itemSubItem.Update();
                            context.Load(itemSubItem);
                            context.ExecuteQuery();
                        }
                        catch (Exception ex)
                        {
                            LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                            LogCreator.WriteToLog("taskrunnerform", "folderCreationUrl_recursivefoldercreation", ex.Message);
                        }
                    }
                    int lastSlash = oUrl.LastIndexOf('/');
                    string foldernotcreated = oUrl.Substring(0, lastSlash);
                    liNew.FolderUrl = foldernotcreated;

                }
                liNew.LeafName = foldernameArray[foldernameArray.Length - 1];

                ListItem itemfolder = list.AddItem(liNew);
                itemfolder["Title"] = foldernameArray[foldernameArray.Length - 1];
                itemfolder.Update();
                context.Load(itemfolder);
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                LogCreator.WriteToLog("taskrunnerform", "folderCreationUrl", ex.Message);
            }
            return oUrl;
        }

        private void btnDetails_Click(object sender, EventArgs e)
        {
            if (pnlDetails.Visible)
            {
                pnlDetails.Visible = false;
                grpScheduleDesc.Height = 96;
                this.Height = 255;
                btnDetails.Text = "&Details >>";
            }
            else
            {
                pnlDetails.Visible = true;
                grpScheduleDesc.Height = 203;
                this.Height = 359;
                btnDetails.Text = "<< &Details";
            }
        }
        /// <summary>
        /// Gets Date Range
        /// </summary>

        public string GetDateRange(string condition, string value)
        {
            string range = string.Empty;
            try
            {
                switch(condition.ToLower())
                {
                    case "yesterday":
                        DateTime yesterday = DateTime.Now.AddDays(-1);
                        range = yesterday.ToShortDateString();
                        break;
                    case "today":
                        range = DateTime.Now.ToShortDateString();
                        break;
                    case "in the last 7 days":
                        DateTime day = DateTime.Now.AddDays(-7);
                        range = string.Format("{0} to {1}", day.ToShortDateString(), DateTime.Now.ToShortDateString());
                        break;
                    case "last week":
                        {
                            DayOfWeek weekStart = DayOfWeek.Sunday;

                            DateTime startOfLastWeek = DateTime.Today;
                            while (startOfLastWeek.DayOfWeek != weekStart)
                            {
                                startOfLastWeek = startOfLastWeek.AddDays(-1);
                            }

                            DateTime startOfPreviousWeek = startOfLastWeek.AddDays(-7);
                            DateTime endOfPreviousWeek = startOfLastWeek.AddDays(-1);

                            range = string.Format("{0} to {1}", startOfPreviousWeek.ToShortDateString(), endOfPreviousWeek.ToShortDateString());
                        }
                        break;

                    case "this week":
                        {
                            DayOfWeek weekStart = DayOfWeek.Sunday;

                            DateTime thisWeekStart = DateTime.Today;
                            while (thisWeekStart.DayOfWeek != weekStart)
                            {
                                thisWeekStart = thisWeekStart.AddDays(-1);
                            }

                            DateTime thisWeekEnd = thisWeekStart.AddDays(6);
                            
                            range = string.Format("{0} to {1}", thisWeekStart.ToShortDateString(), thisWeekEnd.ToShortDateString());
                        }
                        break;

                    case "last month":
                        {
                            DateTime prevMonth = DateTime.Today;
                            DateTime firstDayOfMonth = new DateTime(prevMonth.Year,prevMonth.Month, 1);
                            DateTime dtStart = firstDayOfMonth.AddMonths(-1);
                            DateTime dtEnd = firstDayOfMonth.AddDays(-1);
                            range = string.Format("{0} to {1}", dtStart.ToShortDateString(),dtEnd.ToShortDateString());
                        }
                        break;
                    case "this month":
                        {
                            DateTime thismonthFirstdate = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
                            DateTime thismonthLastdate = new DateTime(DateTime.Now.Year, DateTime.Now.Month, (DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month)));
                            range = string.Format("{0} to {1}",thismonthFirstdate.ToShortDateString(), thismonthLastdate.ToShortDateString());
                        }
                        break;
                    default:
                        range = value;
                        break;
                }

            }
            catch (Exception ex)
            {
                 LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                 LogCreator.WriteToLog("taskrunnerform", "GetDateRange", ex.Message);
            }
            return range;
        }

        /// <summary>
        /// This method is to check the impersonating account has atleast ReadOnly permission to access the targetuser mailbox
        /// </summary>
        private bool DoAudit(Microsoft.Exchange.WebServices.Data.ExchangeService service, string targetuser)
        {
            try
            {
                service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, targetuser);
                Microsoft.Exchange.WebServices.Data.Folder testFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(service, WellKnownFolderName.JunkEmail);
                return true;
            }
            catch
            {
                return false;
            }
        }

        private string FormatTerm(string term)
        {
            return string.Format("<is><i>{0}</i></is>", term);
        }

        private string GetTerms(ExternalConnector.TaxonomyWebClient.Taxonomywebservice service, string groupName, string termStore)
        {
            string result = string.Empty;
            string errorcodevalue = string.Empty;
            try
            {
                Taxonomywebservice clientsvc = service;
                string groupNameParam = FormatTerm(groupName.ToString());
                string termStoreParam = FormatTerm(termStore.ToString());
                int lcidParam = System.Globalization.CultureInfo.CurrentUICulture.LCID;
                DateTime startdate = DateTime.Now;
                startdate = startdate.ToUniversalTime();
                string verstamp = startdate.Ticks.ToString();
                result = clientsvc.GetTermSets(groupNameParam, termStoreParam, lcidParam, FormatTerm(verstamp), FormatTerm("0"), out errorcodevalue);
            }
            catch (Exception ex)
            {
                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                LogCreator.WriteToLog("taskrunnerform", "GetTerms", ex.Message);
            }
            return result;
        }
        public string FindTermGuid(XElement termSetElement, string term)
        {
            string id = string.Empty;
            try
            {
                var findElementq = termSetElement.Descendants("T").Where(t => t.Descendants("Name").First().Value == term);

                IEnumerable<XAttribute> result = findElementq.Select(t => t.Attribute("a9"));
                if ((result != null) && (result.Count() > 0))
                {
                    id = result.First().Value.ToString();
                }
            }
            catch (Exception ex)
            {
                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                LogCreator.WriteToLog("taskrunnerform", "FindTermGuid", ex.Message);
            }
            return id;
        }

        /// <summary>
        /// StartProcessPSTFiles
        /// </summary>
        private void StartProcessPSTFiles(List<ColumnMapping> mappingCollection, TaskXmlDetails taskDetails)
        {
            Microsoft.Office.Interop.Outlook.Application app ;
            Microsoft.Office.Interop.Outlook.NameSpace ns = null;
            Microsoft.Office.Interop.Outlook.Store storeToImport = null;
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
                if (progressBar1.InvokeRequired)
                {
                    progressBar1.Invoke(new MethodInvoker(delegate()
                    {
                        progressBar1.Style = ProgressBarStyle.Marquee;
                    }));
                    progressBar1.Invoke(new MethodInvoker(delegate()
                    {
                        progressBar1.MarqueeAnimationSpeed = 30;
                    }));
                    lblStatus.Invoke(new MethodInvoker(delegate()
                    {
                        lblStatus.Text = "Fetching Folder and Item collection...";
                    }));
                }
                else
                {
                    progressBar1.Style = ProgressBarStyle.Marquee;
                    progressBar1.MarqueeAnimationSpeed = 30;
                    lblStatus.Text = "Fetching Folder and Item collection...";
                }


                #region "One Account..."
                string folder = string.Empty;
                bool storeAdded = false;
                try
                {
                    app = (Microsoft.Office.Interop.Outlook.Application)Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid("0006F03A-0000-0000-C000-000000000046")));
                    ns = app.GetNamespace("MAPI");

                    bool storeAlreadyOpen = false;
                    foreach (Microsoft.Office.Interop.Outlook.Store openStore in ns.Stores)
                    {
                        try
                        {
                            if (string.Equals(openStore.FilePath, taskDetails.DataSource, StringComparison.OrdinalIgnoreCase))
                            {
                                storeAlreadyOpen = true;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }

                    if (!storeAlreadyOpen)
                    {
                        ns.AddStore(taskDetails.DataSource);
                        storeAdded = true;
                    }

                    storeToImport = null;

                    foreach (Microsoft.Office.Interop.Outlook.Store store in ns.Stores)
                    {
                        try
                        {
                            if (string.Equals(store.FilePath, taskDetails.DataSource, StringComparison.OrdinalIgnoreCase))
                            {
                                storeToImport = store;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }

                    if (storeToImport != null)
                    {
                        Microsoft.Office.Interop.Outlook.MAPIFolder rootFolder = storeToImport.GetRootFolder();

                        List<Microsoft.Office.Interop.Outlook.MAPIFolder> folderCollection = new List<Microsoft.Office.Interop.Outlook.MAPIFolder>();
                        Microsoft.Office.Interop.Outlook.Folders subFolders = rootFolder.Folders;

                        foreach (Microsoft.Office.Interop.Outlook.Folder subFolder in subFolders)
                        {
                            try
                            {
                                folderCollection.Add(subFolder);
                                if (subFolder.Folders.Count != 0)
                                {
                                    GetPSTSubFolders(subFolder, ref folderCollection);
                                }
                            }
                            catch (Exception ex)
                            {
                                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                                LogCreator.WriteToLog(ModuleName, "runpstimport", ex.Message);
                            }
                        }
                        if (lblFolderCount.InvokeRequired)
                        {
                            lblFolderCount.Invoke(new MethodInvoker(delegate()
                            {
                                lblFolderCount.Text = folderCollection.Count.ToString();
                            }));
                        }
                        else
                        {
                            lblFolderCount.Text = folderCollection.Count.ToString();
                        }

                        int currentCOunt = 0;
                        foreach (Microsoft.Office.Interop.Outlook.MAPIFolder folder1 in folderCollection)
                        {
                            try
                            {
                                currentCOunt += 1;
                                if (lblFoldersProcessed.InvokeRequired)
                                {
                                    lblFoldersProcessed.Invoke(new MethodInvoker(delegate()
                                    {
                                        lblFoldersProcessed.Text = currentCOunt.ToString();
                                    }));
                                }
                                else
                                {
                                    lblFoldersProcessed.Text = currentCOunt.ToString();
                                }


                                if (lblCurFolder.InvokeRequired)
                                {
                                    lblCurFolder.Invoke(new MethodInvoker(delegate()
                                    {
                                        lblCurFolder.Text = Path.GetFileName(taskDetails.DataSource) + " : " + folder1.Name;
                                    }));
                                }
                                else
                                {
                                    lblCurFolder.Text = Path.GetFileName(taskDetails.DataSource) + " : " + folder1.Name;
                                }
                                if (lblCurMb.InvokeRequired)
                                {
                                    lblCurMb.Invoke(new MethodInvoker(delegate()
                                    {
                                        lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", Path.GetFileName(taskDetails.DataSource), folder1.Name);
                                    }));
                                }
                                else
                                {
                                    lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", Path.GetFileName(taskDetails.DataSource), folder1.Name);
                                }
                                ProcessFolder(folder1, taskDetails, taskDetails.DestList, Path.GetFileNameWithoutExtension(taskDetails.DataSource));

                            }
                            catch (Exception ex)
                            {
                                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                                LogCreator.WriteToLog(ModuleName, "Runpstimport_foldertypeselse_filteredCollection", ex.Message);
                            }
                        }
                    }
                    else
                    {
                        LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                        LogCreator.WriteToLog("taskrunnerform", "Runpstimport", "There are no stores available in the selected PST file");
                    }
                }
                catch (Exception ex)
                {
                    LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                    LogCreator.WriteToLog(ModuleName, "Runpstimport_FolderCollStart", ex.Message);
                }
                finally
                {
                    if (storeAdded && storeToImport != null)
                    {
                        try
                        {
                            ns.RemoveStore(storeToImport.GetRootFolder());
                        }
                        catch (Exception ex)
                        {
                            LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                            LogCreator.WriteToLog(ModuleName, "Runpstimport_RemoveStore", ex.Message);
                        }
                    }
                }
                #endregion
                CompletedAllWork();
            }
            catch (Exception ex)
            {
                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                LogCreator.WriteToLog(ModuleName, "RunPSTImport_start", ex.Message);
            }
        }
        private void GetPSTSubFolders(Microsoft.Office.Interop.Outlook.Folder subFolder, ref List<Microsoft.Office.Interop.Outlook.MAPIFolder> reff_folderCollection)
        {
            string methodName = "GetPSTSubFolders";
            try
            {
                foreach (Microsoft.Office.Interop.Outlook.Folder f in subFolder.Folders)
                {
                    try
                    {
                        reff_folderCollection.Add(f);
                        if (f.Folders.Count > 0)
                        {
                            GetPSTSubFolders(f, ref reff_folderCollection);
                        }
                    }
                    catch (Exception ex)
                    {
                        LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                        LogCreator.WriteToLog(ModuleName, methodName, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogCreator.ErrorLogPath = (logFolder + "\\ErrorLog");
                LogCreator.WriteToLog(ModuleName, methodName, ex.Message);
            }
        }
    }
}
