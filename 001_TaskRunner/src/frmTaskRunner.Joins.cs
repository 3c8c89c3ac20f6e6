/*
 * The names the pieces of the runner use for what another piece holds: the task settings and
 * lists the constructor loads (objTaskXmlDetails, arFolderValuesTocollection, arrMapping,
 * sharedfolderIds, arRecipients) under the names the jobs read; the run's fields; the field-limit
 * classes of DataSourceToList and FieldValuesAndEvents as the ones FieldInfo declares; the loggers the form itself carries; and the
 * methods called under other names, each forwarding to the one written.
 */
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Windows.Forms;
using ExternalConnector;
using ExternalConnector.TaxonomyWebClient;
using Microsoft.Exchange.WebServices.Data;
using Pelvera.Common.Logger;

namespace TaskRunner
{
    public partial class frmTaskRunner
    {
        #region The task settings and lists the constructor loads, under the jobs' names
        private TaskXmlDetails xmlDetails { get { return objTaskXmlDetails; } }
        private TaskXmlDetails exchangeFolderSettings { get { return objTaskXmlDetails; } }
        private TaskXmlDetails TaskRunnerGlobal { get { return objTaskXmlDetails; } }
        private TaskXmlDetails edc { get { return objTaskXmlDetails; } }
        private TaskXmlDetails currentTask { get { return objTaskXmlDetails; } }
        private List<ColumnMapping> mappingDetailsDB { get { return arFolderValuesTocollection; } }
        private List<ColumnMappingDetails> folderMappingList { get { return arrMapping; } }
        private List<string> folderSelectionList { get { return sharedfolderIds; } }
        private List<RecipientDetails> recipientList { get { return arRecipients; } }
        #endregion

        #region The run's fields
        /// <summary>The run's folder, TaskHistory\&lt;task&gt;\&lt;TimeStamp&gt;, holding its ErrorLog and TaskHistory.xml.</summary>
        private string logFolder;
        private static bool taskCancelled;
        private static CookieCollection cookieContainer;
        private static string cookieString;
        private string linuxTaskEndTime = string.Empty;
        private string TaskName { get { return Taskname; } }
        private string taskId { get { return Taskname; } }
        private string JobName { get { return TimeStamp; } }
        private string StartTime { get { return ScheduleRunTime; } }
        private string EndTime { get { return linuxTaskEndTime; } }
        private Stopwatch rachedTaskTimer { get { return objStopTime; } }
        private Stopwatch sw { get { return objStopTime; } }
        private List<string> listProperties = new List<string>();
        private DataTable consessionHistoryTable = new DataTable();
        private Dictionary<string, int> attachementlistForTargetItemId = new Dictionary<string, int>();
        private List<Thread> threadCollection = new List<Thread>();
        private List<string> camlList = new List<string>();
        private int itemsCount;
        private int totalRecordCount;
        private SqlConnection sqlConnection { get { return SqlCon; } set { SqlCon = value; } }
        private OracleConnection oracleConnection { get { return OracleCon; } set { OracleCon = value; } }
        private OdbcConnection odbcConnection { get { return oODbCon; } set { oODbCon = value; } }
        private SqlDataReader sqlReader;
        private OracleDataReader oracleReader;
        private OdbcDataReader odbcReader;
        /// <summary>The folders and items of the Exchange folder being copied (CommonCope).</summary>
        private Collection<Folder> folderList = new Collection<Folder>();
        private List<Item> itemList = new List<Item>();
        #endregion

        #region Field limits: DataSourceToList fills them, FieldValuesAndEvents reads them (the classes of FieldInfo)
        private class FieldDetails : NumberField { }
        private class FldMinMax : FieldDetails { }
        private class CurrencyFieldDetails : CurrencyField { }
        private class FldCurrMinMax : CurrencyFieldDetails { }
        private class FieldChoicesList : ChoiceField { public string FldInternalName { get { return FldInternamName; } } }
        private class FldChoiceList : FieldChoicesList { }
        private class FldLookup : LookUpFieldInfo { }

        private List<FldMinMax> numFldMinMaxPropertyItems = new List<FldMinMax>();
        private List<FldCurrMinMax> currFldMinMaxPropertyItems = new List<FldCurrMinMax>();
        private List<FldChoiceList> choiceFldPropertyItems = new List<FldChoiceList>();
        private List<FldLookup> lookUpFldPropertyItems = new List<FldLookup>();
        private IEnumerable FieldDetailList { get { return numFldMinMaxPropertyItems; } }
        private IEnumerable CurrencyFieldDetailList { get { return currFldMinMaxPropertyItems; } }
        private IEnumerable FldChoicesList { get { return choiceFldPropertyItems; } }

        /// <summary>The provider number of an ODBC source: 5 in a DB-to-list task (frmSPDetails, where 4 is a SharePoint list), 4 in the other tasks.</summary>
        private static int OdbcProvider(TaskXmlDetails xmlDetails)
        {
            return xmlDetails.TaskType.ToLower() == "dbtosp" ? 5 : 4;
        }

        /// <summary>Source providers (Helpers compares with Oracle).</summary>
        private enum DataSourceProvider { Oracle = 1 }
        #endregion

        #region The loggers the form carries (DataSourceToList, FieldValuesAndEvents, HistoryAndConnectionString)
        private string ErrorLogPath { get { return LogManager.GetInstance().ErrorLogPath; } set { LogManager.GetInstance().ErrorLogPath = value; } }
        private void WriteToLog(string module, string method, string message) { LogManager.GetInstance().WriteToLog(module, method, message); }
        private LogManager eDivision { get { return LogManager.GetInstance(); } }
        private LogManager _Logger { get { return LogManager.GetInstance(); } }
        #endregion

        #region Methods called under other names
        public void RunScheduledOperation(List<ColumnMapping> mappingDetails, TaskXmlDetails details) { RunScheduledLibraryOperation(mappingDetails, details); }
        private void SyncBusinessAreaWithDepartment(List<ColumnMapping> mappingDetails, TaskXmlDetails details) { StartProcessPSTFiles(mappingDetails, details); }
        private void GetSharePointToDataBaseData(List<ColumnMapping> mappingDetails, TaskXmlDetails task) { FetchItemCollection(mappingDetails, task); }
        private void DatabaseSync(DataTable updateTable, DataTable addTable, DataTable deleteTable, List<ColumnMapping> mappings, string connectionString, TaskXmlDetails task) { PerformSelectedOperation(updateTable, addTable, deleteTable, mappings, connectionString, task); }
        private void WriteTaskLogInfoToSPList(string taskResult) { WriteTaskSettings(taskResult); }
        private string dbconnstring(string driver, TaskXmlDetails task) { return BuildConnectionString(driver, task); }
        private string GetOdbcConnectionString(string driver, TaskXmlDetails task) { return BuildConnectionString(driver, task); }
        private int mimeType(string format) { return NoEmailExecXDoc(format); }
        private bool CertificateValidation(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender, certificate, chain, errors); }
        private ExchangeVersion GetEnumValue(string version) { return ConvertToExchangeVersion(version); }
        private static WebProxy GetWebProxy() { return GetProxy(); }
        private WellKnownFolderName GetWellKnowmFolderNameEnum(string folderType) { return ConvertToWellKnownFolderName(folderType); }
        private Collection<Folder> FetchRecursive(Folder parent, Collection<Folder> folders) { return AddSubFolders(parent, folders); }
        private bool IsSharedMailboxForImpersonation(ExchangeService service, string smtpAddress) { return DoAudit(service, smtpAddress); }
        private static byte[] GetByteArray(string hex) { return StringToByteArray(hex); }
        private string getTermValue(Taxonomywebservice service, string sspId, string termSetId) { return GetTerms(service, sspId, termSetId); }
        private void CompletedAllWork() { CommonCode(); }
        /// <summary>Before a run: empties the Export folder the publish and export steps write through.</summary>
        private void performCleanup() { DeleteExportFolderItems(); }
        #endregion
    }
}
