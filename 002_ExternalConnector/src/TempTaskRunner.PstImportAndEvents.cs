using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Management.Automation;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using System.Xml.Linq;
using Outlook = Microsoft.Office.Interop.Outlook;

namespace ExternalConnector
{
    public partial class TempTaskRunner : Form
    {
        private void RunPstImport(List<ColumnMapping> columnMappings, GetXmlDetails taskDetails)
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

                if (progressBar1.InvokeRequired)
                {
                    progressBar1.Invoke(new MethodInvoker(() => progressBar1.Style = ProgressBarStyle.Marquee));
                    progressBar1.Invoke(new MethodInvoker(() => progressBar1.MarqueeAnimationSpeed = 30));
                    lblStatus.Invoke(new MethodInvoker(() => lblStatus.Text = "Fetching Folder and Item collection..."));
                }
                else
                {
                    progressBar1.Style = ProgressBarStyle.Marquee;
                    progressBar1.MarqueeAnimationSpeed = 30;
                    lblStatus.Text = "Fetching Folder and Item collection...";
                }

                Outlook.NameSpace mapiNamespace = null;
                Outlook.Store pstStore = null;
                bool storeAdded = false;
                try
                {
                    Outlook.Application outlookApp = (Outlook.Application)Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid("0006F03A-0000-0000-C000-000000000046")));
                    mapiNamespace = outlookApp.GetNamespace("MAPI");
                    bool storeAlreadyOpen = false;
                    foreach (Outlook.Store openStore in mapiNamespace.Stores)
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
                        mapiNamespace.AddStore(taskDetails.DataSource);
                        storeAdded = true;
                    }

                    foreach (Outlook.Store store in mapiNamespace.Stores)
                    {
                        try
                        {
                            if (string.Equals(store.FilePath, taskDetails.DataSource, StringComparison.OrdinalIgnoreCase))
                            {
                                pstStore = store;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }

                    if (pstStore != null)
                    {
                        Outlook.MAPIFolder rootFolder = pstStore.GetRootFolder();
                        List<Outlook.MAPIFolder> folderCollection = new List<Outlook.MAPIFolder>();

                        foreach (Outlook.Folder topFolder in rootFolder.Folders)
                        {
                            try
                            {
                                folderCollection.Add(topFolder);
                                if (topFolder.Folders.Count != 0)
                                {
                                    GetPstSubFolders(topFolder, ref folderCollection);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                ErrorLogger.GetInstance().WriteToLog(ModuleName, "runpstimport", ex.Message);
                            }
                        }

                        if (lblToProcessValue.InvokeRequired)
                        {
                            lblToProcessValue.Invoke(new MethodInvoker(() => lblToProcessValue.Text = folderCollection.Count.ToString()));
                        }
                        else
                        {
                            lblToProcessValue.Text = folderCollection.Count.ToString();
                        }

                        int currentCount = 0;
                        foreach (Outlook.MAPIFolder folder in folderCollection)
                        {
                            Outlook.MAPIFolder currentFolder = folder;
                            try
                            {
                                currentCount++;
                                if (lblProcessedValue.InvokeRequired)
                                {
                                    lblProcessedValue.Invoke(new MethodInvoker(() => lblProcessedValue.Text = currentCount.ToString()));
                                }
                                else
                                {
                                    lblProcessedValue.Text = currentCount.ToString();
                                }

                                if (lblCurFolder.InvokeRequired)
                                {
                                    lblCurFolder.Invoke(new MethodInvoker(() => lblCurFolder.Text = Path.GetFileName(taskDetails.DataSource) + " : " + currentFolder.Name));
                                }
                                else
                                {
                                    lblCurFolder.Text = Path.GetFileName(taskDetails.DataSource) + " : " + currentFolder.Name;
                                }

                                if (lblCurMb.InvokeRequired)
                                {
                                    lblCurMb.Invoke(new MethodInvoker(() => lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", Path.GetFileName(taskDetails.DataSource), currentFolder.Name)));
                                }
                                else
                                {
                                    lblCurMb.Text = string.Format(" from Mailbox: '{0}' Folder: '{1}'", Path.GetFileName(taskDetails.DataSource), currentFolder.Name);
                                }

                                if (currentFolder.DefaultItemType == Outlook.OlItemType.olMailItem)
                                {
                                    ProcessFolder(currentFolder, taskDetails, taskDetails.DestList, Path.GetFileNameWithoutExtension(taskDetails.DataSource));
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                ErrorLogger.GetInstance().WriteToLog(ModuleName, "Runpstimport_foldertypeselse_filteredCollection", ex.Message);
                            }
                        }
                    }
                    else
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog("temptaskrunner", "Runpstimport", "There are no stores available in the selected PST file");
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog(ModuleName, "Runpstimport_FolderCollStart", ex.Message);
                }
                finally
                {
                    if (storeAdded && pstStore != null)
                    {
                        try
                        {
                            mapiNamespace.RemoveStore(pstStore.GetRootFolder());
                        }
                        catch (Exception ex)
                        {
                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogger.GetInstance().WriteToLog(ModuleName, "Runpstimport_RemoveStore", ex.Message);
                        }
                    }
                }

                GetSummaryReportDetails();
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog(ModuleName, "RunPSTImport_start", ex.Message);
            }
        }

        private void GetPstSubFolders(Outlook.Folder parentFolder, ref List<Outlook.MAPIFolder> folderCollection)
        {
            string methodName = "GetPSTSubFolders";
            try
            {
                foreach (Outlook.Folder subFolder in parentFolder.Folders)
                {
                    try
                    {
                        folderCollection.Add(subFolder);
                        if (subFolder.Folders.Count > 0)
                        {
                            GetPstSubFolders(subFolder, ref folderCollection);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                        ErrorLogger.GetInstance().WriteToLog(ModuleName, methodName, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog(ModuleName, methodName, ex.Message);
            }
        }

        private void BgWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            try
            {
                if (progressBar1.InvokeRequired)
                {
                    progressBar1.Invoke(new MethodInvoker(() => progressBar1.Value = e.ProgressPercentage));
                }
                else
                {
                    progressBar1.Value = e.ProgressPercentage;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("temptaskrunner", "bgWorker_ProgressChanged", ex.Message);
            }
        }

        private void BgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            string taskResult = string.Empty;
            try
            {
                if (taskCancelled)
                {
                    if (lblStatus.InvokeRequired)
                    {
                        lblStatus.Invoke(new MethodInvoker(() => lblStatus.Text = "Connection terminated."));
                    }
                    else
                    {
                        lblStatus.Text = "Connection terminated.";
                    }
                    taskResult = "Copy Canceled";
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("ScheduledTask", "RunWorkerCompletedEventArgs()", "Task Canceled");
                }
                else if (e.Error != null)
                {
                    if (lblStatus.InvokeRequired)
                    {
                        lblStatus.Invoke(new MethodInvoker(() => lblStatus.Text = "Error while performing background operation."));
                    }
                    else
                    {
                        lblStatus.Text = "Error while performing background operation.";
                    }
                    taskResult = "Error while performing background operation";
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("ScheduledTask", "RunWorkerCompletedEventArgs()", "Error while performing background operation");
                }
                else
                {
                    if (lblStatus.InvokeRequired)
                    {
                        lblStatus.Invoke(new MethodInvoker(() => lblStatus.Text = "Copy Completed..."));
                    }
                    else
                    {
                        lblStatus.Text = "Copy Completed...";
                    }
                    taskResult = "Copy Completed";
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("ScheduledTask", "RunWorkerCompletedEventArgs()", "Task Completed");
                }

                taskEndTime = DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                WriteTaskSettings(taskResult);

                try
                {
                    if (GetInputXmlDetails.CompleteAction != string.Empty && GetInputXmlDetails.CompleteAction != null)
                    {
                        Process.Start(GetInputXmlDetails.CompleteAction);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("ScheduledTask", "ProcessStart()", ex.Message);
                }

                if (InvokeRequired)
                {
                    Invoke(new MethodInvoker(() => Close()));
                }
                else
                {
                    Close();
                }

                if (GetInputXmlDetails.TaskType == "dbtosp" && GetInputXmlDetails.RdbDestination.ToLower() == "true")
                {
                    TempTaskCreation(GetInputXmlDetails);
                }
                if (GetInputXmlDetails.TaskType == "extosp" && GetInputXmlDetails.RdbDestination.ToLower() == "true" && !GetInputXmlDetails.MultipleList)
                {
                    TempTaskCreation(GetInputXmlDetails);
                }
                if (GetInputXmlDetails.TaskType == "msgtosp" && GetInputXmlDetails.RdbDestination.ToLower() == "true" && !GetInputXmlDetails.MultipleList)
                {
                    TempTaskCreation(GetInputXmlDetails);
                }

                taskCancelled = false;
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "bgWork_RunWorkerCompleted()", ex.Message);
            }
        }

        private void BtnEndTask_Click(object sender, EventArgs e)
        {
            try
            {
                string message = "This action will terminate the copy operation." + Environment.NewLine
                    + "Items may have been partially copied." + Environment.NewLine
                    + "Are you sure you want to proceed?";

                if (MessageBox.Show(message, "End Copy", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
                {
                    taskCancelled = true;
                    bgWorker.CancelAsync();
                    string taskResult = "Copy Canceled";
                    taskEndTime = DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                    WriteTaskSettings(taskResult);

                    if (lblStatus.InvokeRequired)
                    {
                        lblStatus.Invoke(new MethodInvoker(() => lblStatus.Text = "Connection terminated by user. Finishing Process.. Please Wait.."));
                    }
                    else
                    {
                        lblStatus.Text = "Connection terminated by user. Finishing Process.. Please Wait..";
                    }

                    if (InvokeRequired)
                    {
                        Invoke(new MethodInvoker(() => Close()));
                    }
                    else
                    {
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "btnEndTask_Click()", ex.Message);
            }
        }

        private void ElapsedTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                if (stopwatch.IsRunning)
                {
                    TimeSpan elapsed = stopwatch.Elapsed;
                    TimeLabel.Text = string.Format("{0:00}.{1:00}:{2:00}:{3:00}", elapsed.Days, elapsed.Hours, elapsed.Minutes, elapsed.Seconds);
                }
            }
            catch (Exception ex)
            {
                TimeLabel.Text = string.Empty;
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "ElapsedTimer_Tick()", ex.Message);
            }
        }

        private string GetConnectionString(string driverName, GetXmlDetails taskDetails)
        {
            string connectionString = string.Empty;
            string driver = driverName.ToLower();
            bool windowsAuthentication = taskDetails.DbAuthType.ToLower() == "windowsauthentication";

            if (driver.Contains("sql server"))
            {
                if (windowsAuthentication)
                {
                    connectionString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", driverName, taskDetails.DataSource, taskDetails.DataBaseName);
                }
                else
                {
                    NetworkCredential credential = (NetworkCredential)new ProfileManager().GetNetworkCredential(taskDetails.DbUserName);
                    connectionString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", driverName, taskDetails.DataSource, taskDetails.DataBaseName, credential.UserName, credential.Password);
                }
            }
            else if (driver.Contains("mysql odbc"))
            {
                NetworkCredential credential = (NetworkCredential)new ProfileManager().GetNetworkCredential(taskDetails.DbUserName);
                connectionString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", driverName, taskDetails.DataSource, taskDetails.DataBaseName, credential.UserName, credential.Password);
            }
            else if (driver.Contains("sql anywhere"))
            {
                if (windowsAuthentication)
                {
                    connectionString = string.Format("Driver={0};DatabaseName={1};EngineName={2};Trusted_Connection=yes;LINKs=tcpip(host={3})", driverName, taskDetails.DataBaseName, taskDetails.DataSource, taskDetails.SAPHost);
                }
                else
                {
                    NetworkCredential credential = (NetworkCredential)new ProfileManager().GetNetworkCredential(taskDetails.DbUserName);
                    connectionString = string.Format("Driver={0};DatabaseName={1};EngineName={2};uid={3};pwd={4};LINKs=tcpip(host={5})", driverName, taskDetails.DataBaseName, taskDetails.DataSource, credential.UserName, credential.Password, taskDetails.SAPHost);
                }
            }
            else if (driver.Contains("oracle"))
            {
                if (windowsAuthentication)
                {
                    connectionString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", driverName, taskDetails.DataSource);
                }
                else
                {
                    NetworkCredential credential = (NetworkCredential)new ProfileManager().GetNetworkCredential(taskDetails.DbUserName);
                    connectionString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", driverName, taskDetails.DataSource, credential.UserName, credential.Password);
                }
            }
            else if (driver.Contains("*.mdb") || driver.Contains("*.accdb") || driver.Contains("*.db") || driver.Contains("*.dbf"))
            {
                connectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", driverName, taskDetails.DataSource);
            }
            else if (driver.Contains("*.xls") || driver.Contains("*.xlsx") || driver.Contains("*.xlsm"))
            {
                connectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", driverName, taskDetails.DataSource);
            }
            else if (driver.Contains("*.csv"))
            {
                connectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", "{" + driverName + "}", Path.GetDirectoryName(taskDetails.DataSource));
            }
            else
            {
                if (windowsAuthentication)
                {
                    connectionString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", driverName, taskDetails.DataSource, taskDetails.DataBaseName);
                }
                else
                {
                    NetworkCredential credential = (NetworkCredential)new ProfileManager().GetNetworkCredential(taskDetails.DbUserName);
                    connectionString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", driverName, taskDetails.DataSource, taskDetails.DataBaseName, credential.UserName, credential.Password);
                }
            }

            return connectionString;
        }

        private void WriteTaskSettings(string taskResult)
        {
            try
            {
                DataTable historyTable = new DataTable("TaskHistory");
                DataRow row = historyTable.NewRow();
                historyTable.Columns.Add("TaskName");
                historyTable.Columns.Add("StartTime");
                historyTable.Columns.Add("EndTime");
                historyTable.Columns.Add("TaskResult");
                historyTable.Columns.Add("totalRecords");
                historyTable.Columns.Add("RecordsTobeAdded");
                historyTable.Columns.Add("AddedRecords");
                historyTable.Columns.Add("SkippedRecords");
                historyTable.Columns.Add("RecordstobeModified");
                historyTable.Columns.Add("ModifiedRecords");
                historyTable.Columns.Add("RecordstobeDeleted");
                historyTable.Columns.Add("DeletedRecords");
                historyTable.Columns.Add("RecordstobeOverwritten");
                historyTable.Columns.Add("OverWrittenRecords");
                historyTable.Columns.Add("FoldersProcessed");

                row["totalRecords"] = totalRecords;
                row["RecordsTobeAdded"] = RecordsTobeAdded;
                row["AddedRecords"] = AddedRecords;
                row["SkippedRecords"] = SkippedRecords;
                row["RecordstobeModified"] = RecordstobeModified;
                row["ModifiedRecords"] = ModifiedRecords;
                row["RecordstobeDeleted"] = RecordstobeDeleted;
                row["DeletedRecords"] = DeletedRecords;
                row["RecordstobeOverwritten"] = RecordstobeOverwritten;
                row["OverWrittenRecords"] = OverWrittenRecords;
                row["FoldersProcessed"] = FoldersProcessed;
                row["TaskName"] = _TaskName;
                row["StartTime"] = currentTime;
                row["EndTime"] = taskEndTime;
                row["TaskResult"] = taskResult;
                historyTable.Rows.Add(row);
                historyTable.AcceptChanges();

                string configFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}",
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(configFolder))
                {
                    Directory.CreateDirectory(configFolder);
                }

                string settingsFile = string.Format("{0}\\settings.xml", configFolder);
                if (!File.Exists(settingsFile))
                {
                    historyTable.WriteXml(string.Format("{0}\\{1}\\{2}\\{3}\\{4}\\{5}\\{6}",
                        Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments),
                        "ExternalDataConnector2x", "RunnowTasks", _TaskName, "TaskHistory", currentTimestamp, "TaskHistory.xml"));
                }
                else
                {
                    XDocument settings = XDocument.Load(settingsFile);
                    foreach (XElement appDataFolder in settings.Descendants("AppdataFolder"))
                    {
                        try
                        {
                            historyTable.WriteXml(string.Format("{0}\\{1}\\{2}\\{3}\\{4}\\{5}",
                                appDataFolder.Element("Location").Value,
                                "RunnowTasks", _TaskName, "TaskHistory", currentTimestamp, "TaskHistory.xml"));
                        }
                        catch (Exception ex)
                        {
                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogger.GetInstance().WriteToLog("TempTaskRunner", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogger.GetInstance().WriteToLog("temptaskrunner", "WriteTaskSettings", ex.Message);
            }
        }

        private int GetExportFormat(string extension)
        {
            switch (extension.ToLower())
            {
                case ".csv":
                    return 0;
                case ".xlsx":
                    return 1;
                case ".html":
                    return 2;
            }
            return 0;
        }
    }
}
