using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Net.NetworkInformation;
using System.Security;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Web;
using System.Windows.Forms;
using System.Xml.Linq;
using ExternalConnector;

namespace TaskRunner
{
    public partial class frmTaskRunner : Form
    {

        #region WriteTaskSettings

        private void WriteTaskSettings(string TaskResult)
        {
            try
            {
                DataTable OutPut = new DataTable("TaskHistory");
                DataRow oRow = OutPut.NewRow();

                OutPut.Columns.Add("TaskName");
                OutPut.Columns.Add("StartTime");
                OutPut.Columns.Add("EndTime");
                OutPut.Columns.Add("TaskResult");
                OutPut.Columns.Add("totalRecords");
                OutPut.Columns.Add("RecordsTobeAdded");
                OutPut.Columns.Add("AddedRecords");
                OutPut.Columns.Add("SkippedRecords");
                OutPut.Columns.Add("RecordstobeModified");
                OutPut.Columns.Add("ModifiedRecords");
                OutPut.Columns.Add("RecordstobeDeleted");
                OutPut.Columns.Add("DeletedRecords");
                OutPut.Columns.Add("RecordstobeOverwritten");
                OutPut.Columns.Add("OverWrittenRecords");
                OutPut.Columns.Add("FoldersProcessed");

                oRow["totalRecords"] = totalRecords;
                oRow["RecordsTobeAdded"] = RecordsTobeAdded;
                oRow["AddedRecords"] = AddedRecords;
                oRow["SkippedRecords"] = SkippedRecords;
                oRow["RecordstobeModified"] = RecordstobeModified;
                oRow["ModifiedRecords"] = ModifiedRecords;
                oRow["RecordstobeDeleted"] = RecordstobeDeleted;
                oRow["DeletedRecords"] = DeletedRecords;
                oRow["RecordstobeOverwritten"] = RecordstobeOverwritten;
                oRow["OverWrittenRecords"] = OverWrittenRecords;
                oRow["TaskName"] = TaskName;
                oRow["StartTime"] = StartTime;
                oRow["EndTime"] = EndTime;
                oRow["TaskResult"] = TaskResult;
                oRow["FoldersProcessed"] = FoldersProcessed;
                OutPut.Rows.Add(oRow);
                OutPut.AcceptChanges();


                string strSettingPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");

                if (!System.IO.Directory.Exists(strSettingPath))
                {
                    System.IO.Directory.CreateDirectory(strSettingPath);
                }

                string filePath = string.Format("{0}\\settings.xml", strSettingPath);


                if (!System.IO.File.Exists(filePath))
                {
                   
                    OutPut.WriteXml(string.Format("{0}\\{1}\\{2}\\{3}\\{4}\\{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskHistory", TaskName, JobName, "TaskHistory.xml"));
                    

                }
                else
                {
                    XDocument Settings = XDocument.Load(filePath);
                    IEnumerable<XElement> AppDataFolders = Settings.Descendants("AppdataFolder");

                    foreach (XElement appdataFolder in AppDataFolders)
                    {
                        try
                        {
                            OutPut.WriteXml(string.Format("{0}\\{1}\\{2}\\{3}\\{4}", appdataFolder.Element("Location").Value, "TaskHistory", TaskName, JobName, "TaskHistory.xml"));

                        }
                        catch (Exception TaskHistoryIssues)
                        {
                            _Logger.ErrorLogPath = logFolder + @"\ErrorLog";
                            _Logger.WriteToLog("TaskRunnerFOrm", "AppDataFolderRead", TaskHistoryIssues.Message);
                        }
                    }
                }

            }
            catch (Exception issues)
            {
                _Logger.ErrorLogPath = logFolder + @"\ErrorLog";
                _Logger.WriteToLog("TaskRunnerForm", "WriteTaskSettings", issues.Message);
            }



        }

        #endregion

        #region ConnectionStringBuilder

        private string BuildConnectionString(string DataProviderRegistryKey, TaskXmlDetails taskDetails)
        {

            string connectionString = string.Empty;

            if (DataProviderRegistryKey.ToLower().Contains("sql server"))
            {
                //SqlConnection
                if (taskDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connectionString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", DataProviderRegistryKey, taskDetails.DataSource, taskDetails.DataBaseName);
                }
                else
                {
                    ProfileManager EDCCredmanager = new ProfileManager();
                    NetworkCredential DataBaseCredential = (NetworkCredential)EDCCredmanager.GetNetworkCredential(taskDetails.DbUserName);
                    connectionString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", DataProviderRegistryKey, taskDetails.DataSource, taskDetails.DataBaseName, DataBaseCredential.UserName, DataBaseCredential.Password);
                }

            }
            else if (DataProviderRegistryKey.ToLower().Contains("mysql odbc"))
            {
                ProfileManager EDCCredmanager = new ProfileManager();
                NetworkCredential DataBaseCredential = (NetworkCredential)EDCCredmanager.GetNetworkCredential(taskDetails.DbUserName);
                connectionString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", DataProviderRegistryKey, taskDetails.DataSource, taskDetails.DataBaseName, DataBaseCredential.UserName, DataBaseCredential.Password);
            }
            else if (DataProviderRegistryKey.ToLower().Contains("sql anywhere"))
            {
                if (taskDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connectionString = string.Format("Driver={0};DatabaseName={1};EngineName={2};Trusted_Connection=yes;LINKs=tcpip(host={3})", DataProviderRegistryKey, taskDetails.DataBaseName, taskDetails.DataSource, taskDetails.SAPHost);
                }
                else
                {
                    ProfileManager EDCCredmanager = new ProfileManager();
                    NetworkCredential DataBaseCredential = (NetworkCredential)EDCCredmanager.GetNetworkCredential(taskDetails.DbUserName);

                    connectionString = string.Format("Driver={0};DatabaseName={1};EngineName={2};uid={3};pwd={4};LINKs=tcpip(host={5})", DataProviderRegistryKey, taskDetails.DataBaseName, taskDetails.DataSource, DataBaseCredential.UserName, DataBaseCredential.Password, taskDetails.SAPHost);

                }
            }
            else if (DataProviderRegistryKey.ToLower().Contains("oracle"))
            {
                if (taskDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connectionString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", DataProviderRegistryKey, taskDetails.DataSource);
                }
                else
                {
                    ProfileManager EDCCredmanager = new ProfileManager();
                    NetworkCredential DataBaseCredential = (NetworkCredential)EDCCredmanager.GetNetworkCredential(taskDetails.DbUserName);


                    connectionString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", DataProviderRegistryKey, taskDetails.DataSource, DataBaseCredential.UserName, DataBaseCredential.Password);
                }



            }
            else if (DataProviderRegistryKey.ToLower().Contains("*.mdb") || DataProviderRegistryKey.ToLower().Contains("*.accdb") || DataProviderRegistryKey.ToLower().Contains("*.db") || DataProviderRegistryKey.ToLower().Contains("*.dbf"))
            {
                connectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", DataProviderRegistryKey, taskDetails.DataSource);
            }
            else if (DataProviderRegistryKey.ToLower().Contains("*.xls") || DataProviderRegistryKey.ToLower().Contains("*.xlsx") || DataProviderRegistryKey.ToLower().Contains("*.xlsm"))
            {
                connectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", DataProviderRegistryKey, taskDetails.DataSource);
            }
            else if (DataProviderRegistryKey.ToLower().Contains("*.csv"))
            {
                connectionString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", "{" + DataProviderRegistryKey + "}", Path.GetDirectoryName(taskDetails.DataSource));
            }
            else
            {
                //Any ODBC
                if (taskDetails.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connectionString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", DataProviderRegistryKey, taskDetails.DataSource, taskDetails.DataBaseName);
                }
                else
                {
                    ProfileManager EDCCredmanager = new ProfileManager();
                    NetworkCredential DataBaseCredential = (NetworkCredential)EDCCredmanager.GetNetworkCredential(taskDetails.DbUserName);
                    connectionString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", DataProviderRegistryKey, taskDetails.DataSource, taskDetails.DataBaseName, DataBaseCredential.UserName, DataBaseCredential.Password);
                }
            }

            return connectionString;

        }

        #endregion

        #region NoEmailExecXDoc

        private int NoEmailExecXDoc(string format)
        {
            switch (format.ToLower())
            {
                case ".csv":
                    return 0;
                case ".xlsx":
                    return 1;
                case ".html":
                    return 2;
                default: return 0;
            }

        }

        #endregion
    }
}
