/*
 * Builds a DataTable from one of three sources (a query run through frmSPDetails.PullData, the
 * items of a SharePoint list, or a set of Exchange items) and writes it out as a CSV, xlsx or HTML
 * file. Every path ends in StartPublish, which picks a writer by format number. Each writer finds
 * an export folder from a settings XML file and writes a timestamped temporary file there. It can
 * copy that file to a user path, and then either uploads it to a SharePoint document library
 * through PublishFileToLibrary or deletes it. The instance field filteredTable carries pulled rows
 * into StartPublish, and the static cookie fields hold the result of the latest cookie login for
 * later contexts. Errors while gathering rows are logged, not thrown, while upload errors are
 * logged, the temporary file removed and the exception rethrown.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security;
using System.Security.Permissions;
using System.Security.Policy;
using System.Security.Principal;
using System.Windows.Forms;
using ExternalConnector;
using IO = System.IO;
using File = System.IO.File;
using Microsoft.SharePoint.Client;
using System.Xml;
using System.Web;
using Pelvera.Common.Logger;

namespace ExternalConnector
{
    public class PublishFile
    {
        /// <summary>
        /// Shared between the pull step and StartPublish: publish replaces it with the pulled
        /// table, while listPublish adds columns and rows to whatever it already holds, so calling
        /// listPublish twice on one instance appends the second list's rows after the first.
        /// </summary>
        public System.Data.DataTable filteredTable = new System.Data.DataTable();
        public uint columnReferenceIndex = 1;
        public uint rowReferenceIndex = 1;
        public string RecurrData = string.Empty;
        public int calEventType = 0;

        /// <summary>
        /// publish the data to CSV, xlsx or HTML
        /// </summary>
        public void publish(string dataSource, string connString, string selectStatement, int sourceIndex, int publishFormat, string pubUrl, string listName, string fileName, string overwriteConditions, PublishAuthTypes authSettings,bool exportChecked,string exportPath,bool publishtoLibrary)
        {
            // Source indexes 2 and 3 take their connection string from dataSource, so for those
            // the connString argument is ignored.
            if (sourceIndex == 2 || sourceIndex == 3)
            {
                connString = dataSource;
            }
            try
            {
                // Index 4 skips the pull, so the table published is whatever filteredTable already
                // holds, an empty table on a fresh instance.
                if (sourceIndex != 4)
                {
                    frmSPDetails frmSpTables = new frmSPDetails("", false, 0);
                    filteredTable = frmSpTables.PullData(connString, selectStatement, sourceIndex);
                }
            }
            catch (Exception ex)
            {
                // A failed pull is logged and the method returns without publishing; exceptions
                // from StartPublish lie outside this try and reach the caller.
                LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                log.WriteToLog("PublishUrl", "PublishUrl()", ex.Message);
                return;
            }
            StartPublish( filteredTable, publishFormat, pubUrl, listName, fileName, authSettings, overwriteConditions, exportChecked, exportPath,publishtoLibrary);
        }

        /// <summary>
        /// publish the items of a SharePoint list to CSV, xlsx or HTML
        /// </summary>
        public void listPublish(string srcUrl, string srcAuthType, string srcList, string srcUserName, string srcCredType, int publishFormat, string pubUrl, string listName, string fileName, string overwriteConditions, PublishAuthTypes authSettings, CookieCollection srcCookies, bool exportChecked, string exportPath, bool publishtoLibrary)
        {
            try
            {
                // The context is disposed at the end of the using block, before StartPublish runs,
                // so publishing only sees the rows already copied into filteredTable.
                using (ClientContext srcContext = new ClientContext(srcUrl))
                {
                    ProfileManager profiles = new ProfileManager();
                    // Authentication is chosen by srcAuthType compared case-insensitively; an
                    // unrecognized value leaves the context with no credentials set.
                    if (srcAuthType.ToLower() == "federatedauthentication")
                    {
                        // The handler runs before every request the context sends, giving each one
                        // a fresh cookie container filled from srcCookies and the default network
                        // credentials for the proxy.
                        srcContext.ExecutingWebRequest += delegate (object senderWebRequest, WebRequestEventArgs eWebRequest)
                        {
                            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                            foreach (Cookie c in srcCookies)
                            {
                                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
                            }
                        };
                    }
                    else if (srcAuthType.ToLower() == "formsauthentication")
                    {
                        // Forms and cloud modes both look up the stored credential for srcUserName
                        // through ProfileManager, cast it to NetworkCredential and use its user
                        // name and password.
                        NetworkCredential formsUser = (NetworkCredential)profiles.GetNetworkCredential(srcUserName);
                        srcContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                        srcContext.FormsAuthenticationLoginInfo = new FormsAuthenticationLoginInfo(formsUser.UserName, formsUser.Password);
                    }
                    else if (srcAuthType.ToLower() == "cloudauthentication")
                    {
                        NetworkCredential cloudUser = (NetworkCredential)profiles.GetNetworkCredential(srcUserName);
                        // SharePointOnlineCredentials takes the password as a SecureString, so the
                        // plain password is copied into one character by character.
                        SecureString securedPassword = new SecureString();
                        foreach (char c in cloudUser.Password)
                        {
                            securedPassword.AppendChar(c);
                        }
                        srcContext.Credentials = new SharePointOnlineCredentials(cloudUser.UserName, securedPassword);
                    }
                    else if (srcAuthType.ToLower() == "windowsauthentication")
                    {
                        // "default" in any case uses the process's own Windows credentials; any
                        // other value uses the stored profile credential.
                        if (srcCredType.ToLower() == "default")
                        {
                            srcContext.Credentials = CredentialCache.DefaultCredentials;
                        }
                        else
                        {
                            srcContext.Credentials = profiles.GetNetworkCredential(srcUserName);
                        }
                    }
                    // This first round trip only loads field definitions, which fix the table's
                    // columns before any item is read.
                    List srcSPList = srcContext.Web.Lists.GetByTitle(srcList);
                    srcContext.Load(srcSPList.Fields);
                    srcContext.ExecuteQuery();
                    // the list's own columns: neither hidden nor read-only
                    List<Field> exportFields = new List<Field>();
                    foreach (Field fld in srcSPList.Fields)
                    {
                        // Fields whose title is already a column are skipped, which covers columns
                        // left from an earlier call and two fields sharing a title; only fields
                        // added here are copied from the items.
                        if (!fld.Hidden && !fld.ReadOnlyField && !filteredTable.Columns.Contains(fld.Title))
                        {
                            filteredTable.Columns.Add(fld.Title);
                            exportFields.Add(fld);
                        }
                    }
                    CamlQuery camlQuery = new CamlQuery();
                    // Items are fetched in pages of at most 1000; for 2500 items the loop runs
                    // three times (1000, 1000, 500) and the third page returns a null
                    // ListItemCollectionPosition, which ends it.
                    camlQuery.ViewXml = @"<View><RowLimit>1000</RowLimit></View>";
                    do
                    {
                        ListItemCollection srcItems = srcSPList.GetItems(camlQuery);
                        srcContext.Load(srcItems);
                        srcContext.ExecuteQuery();
                        foreach (ListItem srcItem in srcItems)
                        {
                            // Each page takes two round trips: one for the items, then one that
                            // loads FieldValuesAsText for all of them, giving every value as
                            // display text.
                            srcContext.Load(srcItem, fldValueasText => fldValueasText.FieldValuesAsText);
                        }
                        srcContext.ExecuteQuery();
                        foreach (ListItem srcItem in srcItems)
                        {
                            // One row per item; cells in columns not added by this call stay
                            // DBNull.
                            DataRow dr = filteredTable.NewRow();
                            foreach (Field fld in exportFields)
                            {
                                // Columns are named by field Title, but the text values are keyed
                                // by InternalName, so each exported field needs both.
                                dr[fld.Title] = srcItem.FieldValuesAsText[fld.InternalName];
                            }
                            filteredTable.Rows.Add(dr);
                        }
                        // Carrying this page's position into the query is what makes the next
                        // GetItems continue after it.
                        camlQuery.ListItemCollectionPosition = srcItems.ListItemCollectionPosition;
                    } while (camlQuery.ListItemCollectionPosition != null);
                }
            }
            catch (Exception ex)
            {
                // Any failure in authentication, field loading or paging is logged and ends the
                // call without publishing, even if some pages were already added to filteredTable.
                LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                log.WriteToLog("PublishFile", "listPublish()", ex.Message);
                return;
            }
            StartPublish(filteredTable, publishFormat, pubUrl, listName, fileName, authSettings, overwriteConditions, exportChecked, exportPath, publishtoLibrary);
        }

        /// <summary>
        /// Builds a fixed thirteen-column table, fills one row per Exchange item through
        /// GetPropertyValue, and writes it to exportPath in the format its extension names; it
        /// never uploads to a library.
        /// </summary>
        public void ExchangePublish(List<Microsoft.Exchange.WebServices.Data.Item> itemColl, string exportPath, Microsoft.Exchange.WebServices.Data.ExchangeService service)
        {
            try
            {
                DataTable dt = new DataTable();
                // Column names double as keys: GetPropertyValue switches on each ColumnName, so a
                // column renamed here without a matching case comes out empty.
                dt.Columns.Add("Folder Name");
                dt.Columns.Add("Folder Path");
                dt.Columns.Add("Has Attachments");
                dt.Columns.Add("From");
                dt.Columns.Add("To");
                dt.Columns.Add("Body");
                dt.Columns.Add("Subject");
                dt.Columns.Add("DateTimeCreated");
                dt.Columns.Add("DateTimeReceived");
                dt.Columns.Add("DateTimeSent");
                dt.Columns.Add("ItemSize");
                dt.Columns.Add("Item Last Modified Name");
                dt.Columns.Add("Item Last Modified Time");
                foreach (Microsoft.Exchange.WebServices.Data.Item item in itemColl)
                {
                    try
                    {
                        // If loading the item or adding its row fails, the error is logged and
                        // that item is skipped while the rest continue; GetPropertyValue swallows
                        // its own errors, so a failing column gives an empty cell, not a skipped
                        // row.
                        item.Load();
                        DataRow dr;
                        dr = dt.NewRow();
                        foreach (DataColumn dc in dt.Columns)
                        {
                            dr[dc] = GetPropertyValue(item, dc.ColumnName, service);
                        }
                        dt.Rows.Add(dr);
                        dt.AcceptChanges();
                    }
                    catch (Exception excep)
                    {
                        LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                        log.WriteToLog("PublishFile", "ExchangePublish()_ForEach", excep.Message);
                    }
                }
                string format = Path.GetExtension(exportPath);
                // Passes exportChecked true and publishtoLibrary false with no library settings,
                // so the file is copied to exportPath and the temporary copy deleted; an extension
                // other than .xlsx or .html gives CSV.
                StartPublish(dt, GetPublishFormat(format), "", "", "", null, "",true,exportPath,false);

            }
            catch (Exception ex)
            {
                // Errors outside the per-item loop, including those from writing the file, are
                // logged here and not rethrown.
                LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                log.WriteToLog("PublishFile", "ExchangePublish()", ex.Message);
            }
        }

        /// <summary>
        /// Maps a file extension, case-insensitively, to the format numbers StartPublish uses:
        /// ".XLSX" gives 1, ".html" gives 2, and anything else, including ".htm", ".csv" or an
        /// empty string, gives 0 (CSV).
        /// </summary>
        private int GetPublishFormat(string extension)
        {
            switch (extension.ToLower())
            {
                case ".xlsx":
                    return 1;
                case ".html":
                    return 2;
            }
            return 0;
        }

        /// <summary>
        /// Dispatches on the format number: 0 writes CSV, 1 writes xlsx, and every other value, not
        /// only 2, writes HTML.
        /// </summary>
        public void StartPublish( DataTable filteredTable, int publishFormat, string pubUrl, string listName, string fileName, PublishAuthTypes authSettings, string overwriteConditions, bool exportChecked, string exportPath,bool publishtoLibrary)
        {

            if (publishFormat == 0)
            {
                publishToCSV(filteredTable, pubUrl, listName, fileName, authSettings, overwriteConditions, exportChecked, exportPath,publishtoLibrary);
            }
            else if (publishFormat == 1)
            {
                publishToExcel(filteredTable, pubUrl, listName, fileName, authSettings, overwriteConditions, exportChecked, exportPath,publishtoLibrary);
            }
            else
            {
                publishToHtml(filteredTable, pubUrl, listName, fileName, authSettings, overwriteConditions, exportChecked, exportPath,publishtoLibrary);
            }
        }


        /// <summary>
        /// Writes dt to a timestamped CSV in the export folder, then optionally copies it to
        /// exportPath and either uploads or deletes it; publishToExcel and publishToHtml repeat
        /// these steps with their own writer and file name prefix.
        /// </summary>
        private void publishToCSV(DataTable dt, string pubUrl, string listName, string fileName, PublishAuthTypes authSettings,string overwriteConditions, bool exportChecked, string exportPath, bool publishtoLibrary)
        {
            string appdataLocationPath = string.Empty;
            // The config folder under the common application data folder is created if missing,
            // although only settings.xml inside it is read.
            string settingsFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),"Pelvera","ExternalDataConnector","2x","Config");
            if (!Directory.Exists(settingsFolder))
            {
                Directory.CreateDirectory(settingsFolder);
            }
            string settingsFile = string.Format("{0}\\settings.xml", settingsFolder);
            // Without settings.xml the export folder is Export under the common documents folder;
            // with it, each AppdataFolder element's Location plus "\Export" overwrites the
            // previous one, so the last element wins.
            if (!File.Exists(settingsFile))
            {
                appdataLocationPath = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "Export");
            }
            else
            {
                System.Xml.Linq.XDocument settingsXdocument = System.Xml.Linq.XDocument.Load(settingsFile);
                var appDataDetails = settingsXdocument.Descendants("AppdataFolder");
                foreach (var folder in appDataDetails)
                {
                    // An AppdataFolder without a Location child makes .Value throw; that is logged
                    // and the path keeps its previous value.
                    try
                    {
                          appdataLocationPath = string.Format("{0}\\{1}", folder.Element("Location").Value, "Export");
                    }
                    catch (Exception exAppFolder)
                    {
                        LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                        log.WriteToLog("PublishFile", "AppDataFolderRead", exAppFolder.Message);

                    }
                }
            }
            // When settings.xml exists but yields no path, for example with no AppdataFolder
            // element, ConnectorParent.AppDataPath() supplies the base folder.
            if (string.IsNullOrEmpty(appdataLocationPath))
            {
                appdataLocationPath = ConnectorParent.AppDataPath() + "\\Export";
            }
            if (!Directory.Exists(appdataLocationPath))
            {
                Directory.CreateDirectory(appdataLocationPath);
            }
            // The name embeds the current time to the second, as
            // exportcsv_yyyy-MM-dd-HH-mm-ss.csv.
            string destFilename = string.Format("{0}\\exportcsv_{1}.csv", appdataLocationPath, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"));
            Pelvera.ReportServices.CustomCSVExport csvobj = new Pelvera.ReportServices.CustomCSVExport();
            csvobj.Productname = "External Data Connector for SharePoint";
            csvobj.ProductVersion = Product.Version;
            csvobj.InputFileName = destFilename;
            csvobj.ReportName = "new";
            csvobj.IsEval = false;
            // The writer is driven in order: StartReportProcessing, then the table rows, then
            // EndReportProcessing; the copy and upload below read destFilename only after that.
            csvobj.StartReportProcessing();
            csvobj.AppendDataFromDatatable(ref dt);
            csvobj.EndReportProcessing("");
            if (exportChecked)
            {
                // An existing exportPath is not overwritten: for a target ...\report.csv that
                // exists, the copy goes to ...\report_yyyy-MM-dd-HH-mm-ss.csv in the same folder.
                if (!File.Exists(exportPath))
                {
                    File.Copy(destFilename, exportPath);
                }
                else
                {
                    string sourceDir = Path.GetDirectoryName(exportPath);
                    string sourcefilename1 = Path.GetFileNameWithoutExtension(exportPath);
                    string sourceExt1 = Path.GetExtension(exportPath);
                    string existingFilename = string.Format("{0}\\{1}_{2}{3}", sourceDir, sourcefilename1, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"), sourceExt1);
                    File.Copy(destFilename, existingFilename);
                }
            }
            // The temporary file is removed on both branches: PublishFileToLibrary deletes it
            // after the upload or on failure, and otherwise it is deleted here.
            if (publishtoLibrary)
            {
                PublishFileToLibrary(pubUrl, listName, fileName, destFilename, overwriteConditions, authSettings);
            }
            else
            {
                if (System.IO.File.Exists(destFilename))
                {
                    File.Delete(destFilename);
                }
            }
        }

        /// <summary>
        /// Same flow as publishToCSV, writing through the xlsx writer into an exportxlsx_ file with
        /// the .xlsx extension.
        /// </summary>
        private void publishToExcel(DataTable dt, string pubUrl, string listName, string fileName, PublishAuthTypes authSettings, string overwriteConditions, bool exportChecked, string exportPath, bool publishtoLibrary)
        {
            string appdataLocationPath = string.Empty;

            string settingsFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
            if (!Directory.Exists(settingsFolder))
            {
                Directory.CreateDirectory(settingsFolder);
            }
            string settingsFile = string.Format("{0}\\settings.xml", settingsFolder);
            if (!File.Exists(settingsFile))
            {
                appdataLocationPath = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "Export");
            }
            else
            {
                System.Xml.Linq.XDocument settingsXdocument = System.Xml.Linq.XDocument.Load(settingsFile);
                var appDataDetails = settingsXdocument.Descendants("AppdataFolder");
                foreach (var folder in appDataDetails)
                {
                    try
                    {
                        appdataLocationPath = string.Format("{0}\\{1}", folder.Element("Location").Value, "Export");
                    }
                    catch (Exception exAppFolder)
                    {
                        LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                        log.WriteToLog("PublishFile", "AppDataFolderRead", exAppFolder.Message);

                    }
                }
            }
            if (string.IsNullOrEmpty(appdataLocationPath))
            {
                appdataLocationPath = ConnectorParent.AppDataPath() + "\\Export";
            }
            string savePath = appdataLocationPath;
            if (!Directory.Exists(savePath))
            {
                Directory.CreateDirectory(savePath);
            }
            string destFilename = string.Format("{0}\\exportxlsx_{1}.xlsx", savePath, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"));
            Pelvera.ReportServices.CustomExcelExport excelobj = new Pelvera.ReportServices.CustomExcelExport();
            excelobj.Productname = "External Data Connector for SharePoint";
            excelobj.productVersion = Product.Version;
            excelobj.InputFileName = destFilename;
            excelobj.Reportname = "new";
            excelobj.IsEval = false;
            excelobj.StartReportProcessing();
            excelobj.AppendDataFromDataTable(dt);
            excelobj.EndReportProcessing("");
            if (exportChecked)
            {
                // Copies to exportPath or, when that file exists, to a timestamped sibling name,
                // as in the CSV path.
                if (!File.Exists(exportPath))
                {
                    File.Copy(destFilename, exportPath);
                }
                else
                {
                    string sourceDir = Path.GetDirectoryName(exportPath);
                    string sourcefilename1 = Path.GetFileNameWithoutExtension(exportPath);
                    string sourceExt1 = Path.GetExtension(exportPath);
                    string existingFilename = string.Format("{0}\\{1}_{2}{3}", sourceDir, sourcefilename1, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"), sourceExt1);
                    File.Copy(destFilename, existingFilename);
                }
            }
            if (publishtoLibrary)
            {
                // An upload failure rethrows out of this method, so the temporary file is then
                // removed by PublishFileToLibrary rather than by the else branch.
                PublishFileToLibrary(pubUrl, listName, fileName, destFilename, overwriteConditions, authSettings);
            }
            else
            {
                if (System.IO.File.Exists(destFilename))
                {
                    File.Delete(destFilename);
                }
            }
        }

        /// <summary>
        /// Same flow as publishToCSV, writing through the HTML writer into an exporthtml_ file with
        /// the .html extension.
        /// </summary>
        private void publishToHtml(DataTable dt, string pubUrl, string listName, string fileName, PublishAuthTypes authSettings, string overwriteConditions, bool exportChecked, string exportPath, bool publishtoLibrary)
        {
            string appdataLocationPath = string.Empty;

            string settingsFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
            if (!Directory.Exists(settingsFolder))
            {
                Directory.CreateDirectory(settingsFolder);
            }
            string settingsFile = string.Format("{0}\\settings.xml", settingsFolder);
            if (!File.Exists(settingsFile))
            {
               appdataLocationPath = string.Format("{0}\\{1}\\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "Export");
            }
            else
            {
                System.Xml.Linq.XDocument settingsXdocument = System.Xml.Linq.XDocument.Load(settingsFile);
                var appDataDetails = settingsXdocument.Descendants("AppdataFolder");
                foreach (var folder in appDataDetails)
                {
                    try
                    {
                      appdataLocationPath = string.Format("{0}\\{1}", folder.Element("Location").Value, "Export");
                    }
                    catch (Exception exAppFolder)
                    {
                        LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                        log.WriteToLog("PublishFile", "AppDataFolderRead", exAppFolder.Message);

                    }
                }
            }
            if (string.IsNullOrEmpty(appdataLocationPath))
            {
                appdataLocationPath = ConnectorParent.AppDataPath() + "\\Export";
            }
            string savePath = appdataLocationPath;
            if (!Directory.Exists(savePath))
            {
                Directory.CreateDirectory(savePath);
            }
            string destFilename = string.Format("{0}\\exporthtml_{1}.html", savePath, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"));
            Pelvera.ReportServices.CustomHTMLExport htmlobj = new Pelvera.ReportServices.CustomHTMLExport();
            htmlobj.Productname = "External Data Connector for SharePoint";
            htmlobj.ProductVersion = Product.Version;
            htmlobj.InputFileName = destFilename;
            htmlobj.ReportName = "new";
            htmlobj.IsEval = false;
            htmlobj.StartReportProcessing();
            htmlobj.AppendDataFromDataTable(ref dt);
            htmlobj.EndReportProcessing("");
            if (exportChecked)
            {
                // Copies to exportPath or, when that file exists, to a timestamped sibling name,
                // as in the CSV path.
                if (!File.Exists(exportPath))
                {
                    File.Copy(destFilename, exportPath);
                }
                else
                {
                    string sourceDir = Path.GetDirectoryName(exportPath);
                    string sourcefilename1 = Path.GetFileNameWithoutExtension(exportPath);
                    string sourceExt1 = Path.GetExtension(exportPath);
                    string existingFilename = string.Format("{0}\\{1}_{2}{3}", sourceDir, sourcefilename1, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"), sourceExt1);
                    File.Copy(destFilename, existingFilename);
                }
            }
            if (publishtoLibrary)
            {
                PublishFileToLibrary(pubUrl, listName, fileName, destFilename, overwriteConditions, authSettings);
            }
            else
            {
                if (System.IO.File.Exists(destFilename))
                {
                    File.Delete(destFilename);
                }
            }
        }

        /// <summary>
        /// Uploads exportFile to the library listName at siteURL under fileName plus the export
        /// file's extension, authenticating by authSettings.AuthType and handling an existing file
        /// by the phrases in overwriteConditions. exportFile is deleted at the end on success and
        /// in the catch on failure, which logs and rethrows.
        /// </summary>
        private void PublishFileToLibrary(string siteURL, string listName, string fileName, string exportFile, string overwriteConditions, PublishAuthTypes authSettings)
        {
            try
            {
                 // The extension comes from the temporary file, so a fileName of "report" with an
                 // xlsx export is uploaded as "report.xlsx".
                 string srcExtension = Path.GetExtension(exportFile);
                using (var clientContext = new ClientContext(siteURL))
                {
                    #region Authentication
                    if (authSettings.AuthType == 0)
                    {
                        // The literal password "StoredCredentials" selects the process's own
                        // Windows credentials instead of an explicit account.
                        if (authSettings.PassWord == "StoredCredentials")
                        {
                            clientContext.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        }   
                        else
                        {
                            if (authSettings.UserName.Contains(@"\"))
                            {
                                string[] domain = authSettings.UserName.Split('\\');
                                clientContext.Credentials = new System.Net.NetworkCredential(domain[1], authSettings.PassWord, domain[0]);
                            }
                            else
                            {
                                clientContext.Credentials = new NetworkCredential(authSettings.UserName, authSettings.PassWord);
                            }
                            // This callback is process-wide, so from here on every HTTPS
                            // connection in the process, not only this context's, accepts a server
                            // certificate only when it has no policy errors.
                            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(ValidateServerCertificate);
                            try
                            {
                                clientContext.ExecutingWebRequest += new EventHandler<Microsoft.SharePoint.Client.WebRequestEventArgs>(delegate(object objsender, Microsoft.SharePoint.Client.WebRequestEventArgs obje)
                                {
                                    // The header is added to every request this context sends.
                                    obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                                });
                            }
                            catch (Exception ex)
                            {
                                LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                                log.WriteToLog("PublishFile", "PublishFileToLibrary()", ex.Message);
                            }                        
                        }                       
                    }
                    else if (authSettings.AuthType == 1)
                    {
                        // AuthType 1 is forms login with the plain user name and password.
                        clientContext.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication;
                        clientContext.FormsAuthenticationLoginInfo = new
                        FormsAuthenticationLoginInfo(authSettings.UserName, authSettings.PassWord);
                    }
                    else if (authSettings.AuthType == 2)
                    {
                        // AuthType 2 uses SharePoint Online credentials, which need the password
                        // as a SecureString.
                        SecureString securedPassword = new SecureString();
                        string passwordCheck = authSettings.PassWord;
                        foreach (char c in passwordCheck)
                        {
                            securedPassword.AppendChar(c);
                        }
                        clientContext.Credentials = new SharePointOnlineCredentials(authSettings.UserName, securedPassword);
                    }
                    else if (authSettings.AuthType == 3)
                    {
                        // AuthType 3 first extracts cookies for siteURL without a window; if that
                        // yields null, an interactive login runs with siteURL as both target and
                        // login page, no parent window, as a first attempt. Any other AuthType
                        // leaves the context without credentials.
                        System.Net.CookieCollection coll = GetAuthenticatedCookies(siteURL);

                        if (coll == null)
                        {
                            coll = GetAuthenticatedCookies(siteURL, siteURL, null, false);
                        }
                        // The handler fills a fresh cookie container from coll for each request,
                        // as in listPublish.
                        clientContext.ExecutingWebRequest += delegate (object senderWebRequest, Microsoft.SharePoint.Client.WebRequestEventArgs eWebRequest)
                        {
                            eWebRequest.WebRequestExecutor.WebRequest.CookieContainer = new System.Net.CookieContainer();
                            eWebRequest.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                            foreach (System.Net.Cookie c in coll)
                            {
                                eWebRequest.WebRequestExecutor.WebRequest.CookieContainer.Add(c);
                            }
                        };
                    }
                    #endregion
                    Web web = clientContext.Web;
                    // This ExecuteQuery sends the first request with the chosen authentication, so
                    // sign-in problems surface here before the list is touched.
                    clientContext.Load(web.Lists);
                    clientContext.ExecuteQuery();
                    List oList = web.Lists.GetByTitle(listName);
                    CamlQuery oQuery = new CamlQuery();
                    // Finds items whose file name (FileLeafRef) equals fileName plus extension;
                    // SecurityElement.Escape encodes characters such as &, < and quotes so they
                    // cannot break the CAML XML, for example "R&D.csv" is sent as R&amp;D.csv.
                    string caml = string.Format("<View><Query><Where><Eq><FieldRef Name='{0}'/><Value Type='Text'>{1}</Value></Eq></Where></Query></View>", "FileLeafRef", SecurityElement.Escape(fileName+srcExtension));
                    oQuery.ViewXml =caml;
                    ListItemCollection collListItem = oList.GetItems(oQuery);
                    clientContext.Load(collListItem);
                    clientContext.ExecuteQuery();
                    FileCreationInformation newFile = new FileCreationInformation();
                    // The whole file is read into memory once, and the same
                    // FileCreationInformation is reused by whichever branch uploads.
                    newFile.Content = System.IO.File.ReadAllBytes(exportFile);
                    // With no match the file is uploaded under its plain name and
                    // overwriteConditions is not consulted.
                    if (collListItem.Count == 0)
                    {
                        newFile.Url = string.Format("{0}{1}", fileName, srcExtension);
                        clientContext.Load(oList.RootFolder.Files);
                        clientContext.ExecuteQuery();
                        Microsoft.SharePoint.Client.File uploadFile = oList.RootFolder.Files.Add(newFile);
                        clientContext.Load(uploadFile);
                        clientContext.ExecuteQuery();
                    }
                    // With a match, the three phrases are tested separately by substring, so they
                    // are not exclusive: a value holding several runs each matching branch in this
                    // order, and a value holding none uploads nothing.
                    if (collListItem.Count != 0)
                    {
                        if (overwriteConditions.Contains("Overwrite"))
                        {
                            // The items are copied into a new list before deletion, and each
                            // delete is sent on its own before the new file is added under the
                            // same name.
                            foreach (ListItem oListItem in new List<ListItem>(collListItem))
                            {
                                oListItem.DeleteObject();
                                clientContext.ExecuteQuery();
                            }
                            newFile.Url = string.Format("{0}{1}", fileName, srcExtension);
                            clientContext.Load(oList.RootFolder.Files);
                            clientContext.ExecuteQuery();
                            Microsoft.SharePoint.Client.File uploadFile = oList.RootFolder.Files.Add(newFile);
                            clientContext.Load(uploadFile);
                            clientContext.ExecuteQuery();
                        }
                    }
                    if (collListItem.Count != 0)
                    {
                        if (overwriteConditions.Contains("Add as new list item"))
                        {
                            // Keeps the existing file and uploads beside it with a timestamp, as
                            // fileName_yyyy-MM-dd-HH-mm-ss plus the extension.
                            newFile.Url = string.Format("{0}_{1}{2}", fileName, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"), srcExtension);
                            clientContext.Load(oList.RootFolder.Files);
                            clientContext.ExecuteQuery();
                            Microsoft.SharePoint.Client.File uploadFile = oList.RootFolder.Files.Add(newFile);
                            clientContext.Load(uploadFile);
                            clientContext.ExecuteQuery();
                        }
                    }
                    if (collListItem.Count != 0)
                    {
                        if (overwriteConditions.Contains("Add as a new version"))
                        {
                            newFile.Url = string.Format("{0}{1}", fileName, srcExtension);
                            // Overwrite=true lets Files.Add replace the file at the same URL
                            // instead of failing on the clash.
                            newFile.Overwrite = true;
                            clientContext.Load(oList.RootFolder.Files);
                            clientContext.ExecuteQuery();
                            Microsoft.SharePoint.Client.File uploadFile = oList.RootFolder.Files.Add(newFile);
                            clientContext.Load(uploadFile);
                            clientContext.ExecuteQuery();
                        }
                    }
                  // Reached only when every branch succeeded, whether or not anything was
                  // uploaded.
                  System.IO.File.Delete(exportFile);
                }
            }
            catch (Exception ex)
            {
                // Logs, removes the temporary file if still present, and rethrows the original
                // exception to the caller.
                LogManager log = Logger.JalnovexLoggingFactory.getJalnovexLoggingInstance();
                log.WriteToLog("PublishUrl", "PublishFile()", ex.Message);
                if (System.IO.File.Exists(exportFile))
                {
                    System.IO.File.Delete(exportFile);
                }
                throw;
            }
        }

        /// <summary>
        /// Static, so the cookies from the latest login are shared by all instances and by every
        /// context built by GetAuthenticatedContext; either GetAuthenticatedCookies overload
        /// replaces them.
        /// </summary>
        static System.Net.CookieCollection authCookies = null;
        /// <summary>
        /// Cookie text captured together with authCookies and exposed through CookieString; empty
        /// until a login method has run.
        /// </summary>
        static string cookieString = string.Empty;

        /// <summary>
        /// Passes parentWindow to Show when one is given and otherwise uses the overload without
        /// it; the returned cookies and the cookie text replace the static fields, and the cookies
        /// are returned.
        /// </summary>
        public static System.Net.CookieCollection GetAuthenticatedCookies(string targetSiteUrl, string loginPageUrl, System.Windows.Forms.Form parentWindow, bool isSecondAttempt)
        {
            // Calling this constructor will block until the user is logged in and the form closes
            using (ClaimsWebAuth webAuth = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                if (parentWindow == null)
                {
                    authCookies = webAuth.Show(isSecondAttempt);
                }
                else
                {
                    authCookies = webAuth.Show(parentWindow, isSecondAttempt);
                }
                cookieString = webAuth.CookieString;
            }
        
            return authCookies;
        }

        public static ClientContext GetAuthenticatedContext(string targetSiteUrl)
        {
            // Returns null until a login has stored cookies; otherwise the caller owns the
            // returned context and must dispose it.
            if (authCookies == null)
            {
                return null;
            }
            else
            {
                ClientContext ctx = new ClientContext(targetSiteUrl);
                try
                {
                    ctx.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(
                        delegate(object sender, WebRequestEventArgs e)
                            {
                                
                                // The delegate reads the static authCookies at request time, so a
                                // later login changes the cookies this existing context sends.
                                e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                                e.WebRequestExecutor.WebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;

                                foreach (Cookie cook in authCookies)
                                    e.WebRequestExecutor.WebRequest.CookieContainer.Add(cook);
                            });
                }
                catch
                {
                    // If attaching the handler throws, the new context is disposed before the
                    // exception continues, so it is not left open.
                    if (ctx != null)
                    {
                        ctx.Dispose();
                    }
                    throw;
                }
                return ctx;
            }
        }

        /// <summary>
        /// Non-interactive variant: stores the cookies from ExtractAuthCookiesFromUrl and the
        /// cookie text in the static fields; PublishFileToLibrary treats a null result as the cue
        /// to fall back to the interactive overload.
        /// </summary>
        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (ClaimsWebAuth webAuth = new ClaimsWebAuth())
            {
                authCookies = webAuth.ExtractAuthCookiesFromUrl(url);
                cookieString = webAuth.CookieString;
            }
            return authCookies;
        }

        /// <summary>
        /// Called after automation completes the authentication process and obtains cookies
        /// </summary>
        public static string CookieString
        {
            // Returns the cookie text from the most recent GetAuthenticatedCookies call of either
            // overload, or an empty string if none has run.
            get
            {
                return cookieString;
            }
        }
        /// <summary>
        /// Installed as the process-wide certificate callback in PublishFileToLibrary; accepts a
        /// certificate only when the SSL policy check reported no errors.
        /// </summary>
        bool ValidateServerCertificate(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Returns one column's value for one Exchange item, chosen by exact column name.
        /// returnValue starts empty and is set only at the end of a case, so any exception,
        /// swallowed by the empty catch, yields an empty string, as does a null result.
        /// </summary>
        private object GetPropertyValue(Microsoft.Exchange.WebServices.Data.Item item, string columnName, Microsoft.Exchange.WebServices.Data.ExchangeService service)
        {
            object returnValue = string.Empty;
            try
            {
                object otaskValues = null;
                object oTextBody = null;
                // The parent folder is bound on every call, that is once per column per item, even
                // for columns that do not use it.
                Microsoft.Exchange.WebServices.Data.Folder y = Microsoft.Exchange.WebServices.Data.Folder.Bind(service, item.ParentFolderId);
                // Both property sets start from the first-class properties; a case adds one
                // extended property and reloads, bringing that property alongside the standard
                // ones.
                Microsoft.Exchange.WebServices.Data.PropertySet properties1 = new Microsoft.Exchange.WebServices.Data.PropertySet(Microsoft.Exchange.WebServices.Data.BasePropertySet.FirstClassProperties);
                Microsoft.Exchange.WebServices.Data.PropertySet folderDetail = new Microsoft.Exchange.WebServices.Data.PropertySet(Microsoft.Exchange.WebServices.Data.BasePropertySet.FirstClassProperties);

                switch (columnName)
                {
                    case "Folder Name":
                        returnValue = y.DisplayName;
                        break;
                    case "Folder Path":
                        // Reads a string extended property by its tag from the parent folder;
                        // TryGetProperty leaves the value null when absent, and Convert.ToString
                        // turns that into an empty string.
                        Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition FolderPathElementPath = new Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition(0x66B5, Microsoft.Exchange.WebServices.Data.MapiPropertyType.String);
                        object FolderPathElementValue = null;
                        folderDetail.Add(FolderPathElementPath);
                        y.Load(folderDetail);
                        y.TryGetProperty(FolderPathElementPath, out FolderPathElementValue);


                        // The text is encoded as UTF-16LE, written as hyphenated hex, FE-FF
                        // sequences replaced by 5C-00, hyphens removed and decoded back; for "A"
                        // that is 41-00, then 4100, then bytes 41 00, then "A" again, so only
                        // replaced pairs change.
                        string sValue = System.Text.Encoding.Unicode.GetString(ConvertHexToBytes
                            (BitConverter.ToString(System.Text.Encoding.Unicode.GetBytes(Convert.ToString(FolderPathElementValue))).
                            Replace("FE-FF", "5C-00").
                            Replace("-", "")));
                        returnValue = sValue;
                        break;
                    case "Has Attachments":
                        returnValue = item.HasAttachments;
                        break;
                    case "From":
                        // From and Body each load one string extended property by tag; if the item
                        // lacks it the value is null, ToString throws, and the catch leaves the
                        // cell empty.
                        Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition propDef = new Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition(0x0C1A, Microsoft.Exchange.WebServices.Data.MapiPropertyType.String);
                        properties1.Add(propDef);
                        item.Load(properties1);
                        item.TryGetProperty(propDef, out otaskValues);
                        returnValue = otaskValues.ToString();
                        break;
                    case "To":
                        returnValue = item.DisplayTo;
                        break;
                    case "Body":
                        Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition oextendeddefTextBody = new Microsoft.Exchange.WebServices.Data.ExtendedPropertyDefinition(0x1000, Microsoft.Exchange.WebServices.Data.MapiPropertyType.String);
                        properties1.Add(oextendeddefTextBody);
                        item.Load(properties1);
                        item.TryGetProperty(oextendeddefTextBody, out oTextBody);
                        returnValue = oTextBody.ToString();
                        break;
                    case "Subject":
                        returnValue = item.Subject;
                        break;
                    case "DateTimeCreated":
                        returnValue = item.DateTimeCreated;
                        break;
                    case "DateTimeReceived":
                        returnValue = item.DateTimeReceived;
                        break;
                    case "DateTimeSent":
                        returnValue = item.DateTimeSent;
                        break;
                    case "ItemSize":
                        returnValue = item.Size;
                        break;
                    case "Item Last Modified Name":
                        returnValue = item.LastModifiedName;
                        break;
                    case "Item Last Modified Time":
                        returnValue = item.LastModifiedTime;
                        break;
                    // Unknown column names reach here with otaskValues still null, so the call
                    // throws and the result is an empty string.
                    default:
                        returnValue = otaskValues.ToString();
                        break;
                }
            }
            catch (Exception)
            {
            }
            // Null results, such as a missing display name, become an empty string so the row gets
            // text rather than null.
            if (returnValue == null)
            {
                returnValue = string.Empty;
            }
            return returnValue;
        }

        /// <summary>
        /// Turns a string of hex digit pairs into bytes, two characters per byte: "4100" gives
        /// {0x41, 0x00}, and an empty string gives an empty array.
        /// </summary>
        static byte[] ConvertHexToBytes(string strHex)
        {
            byte[] sHexByte = new byte[strHex.Length / 2];
            for (int i = 0; i < strHex.Length; i += 2)
            {
                sHexByte[(i / 2)] = System.Convert.ToByte(strHex.Substring(i, 2), 16);
            }
            return sHexByte;
        }
    }
}
