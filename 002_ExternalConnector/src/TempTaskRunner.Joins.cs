/*
 * The controls InitializeComponent (CopyHelpersAndLayout) creates, declared once under the names it assigns, and the
 * names the other pieces of TempTaskRunner use for the same controls, fields and methods: each
 * forwards to the one thing it stands for (the designer control, the field the constructor fills,
 * the method under its written name).
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using System.Xml.Linq;
using Ews = Microsoft.Exchange.WebServices.Data;

namespace ExternalConnector
{
    public partial class TempTaskRunner
    {
        #region Designer controls (CopyHelpersAndLayout's InitializeComponent)
        private IContainer designerComponents;
        private Timer timer1;
        private ProgressBar progressBar1;
        private Label lblOverallProgress;
        private Label lblStatus;
        private Label lblAction;
        private Label lblDestProvider;
        private Label lblTaskDestination;
        private Label lblSrcProvider;
        private Label TimeLabel;
        private Button btnEndTask;
        private Label lblTaskSrc;
        private Panel pnlProgress;
        private Label lblCurMb;
        private Button btnDetails;
        private Panel pnlDetails;
        private Panel pnlDetailsSeparator;
        private Label lblCurFolder;
        private Label lblProcessedValue;
        private Label lblToProcessValue;
        private Label lblCurFolderCaption;
        private Label lblFoldersProcessedCaption;
        private Label lblTotalFolders;
        private Label ElapsedTimeLabel;
        private BackgroundWorker bgWorker;
        private Panel pnlTaskInfo;
        private Label lblDateTime;
        private Panel pnlHeader;
        private TextBox txtTaskValue;
        private Label lblTaskName;
        #endregion

        #region Other names of the same controls
        private ProgressBar progMain { get { return progressBar1; } }
        private ProgressBar progressBar { get { return progressBar1; } }
        private ProgressBar progressBarStatus { get { return progressBar1; } }
        private Label lblStatusText { get { return lblStatus; } }
        private BackgroundWorker workerLoad { get { return bgWorker; } }
        private Timer elapsedTimer { get { return timer1; } }
        private Label lblTotalCount { get { return lblToProcessValue; } }
        private Label lblCurrentCount { get { return lblProcessedValue; } }
        private Label lblFolderName { get { return lblCurFolder; } }
        private Label lblProgressDetails { get { return lblCurMb; } }
        private Label lblStartTime1 { get { return lblDateTime; } }
        private Label lblsource { get { return lblSrcProvider; } }
        private Label lblDestination { get { return lblDestProvider; } }
        #endregion

        #region Other names of the task settings and the lists the constructor fills
        private GetXmlDetails readerSetting { get { return GetInputXmlDetails; } }
        private GetXmlDetails ckRunImport { get { return GetInputXmlDetails; } }
        private GetXmlDetails dataSourceSettings { get { return GetInputXmlDetails; } }
        private List<ColumnMappingDetails> ColumnMappingDetailsCollection2 { get { return mappingDetail; } }
        private List<RecipientDetails> RecipientCollection { get { return recipients; } }
        private List<string> selectedFolderSelectedTypes { get { return folderIds; } }
        #endregion

        #region Other names of the run's fields
        private Stopwatch activeTimer { get { return stopwatch; } }
        private SqlConnection sqlConn { get { return sqlServerConn; } set { sqlServerConn = value; } }
        private OracleConnection oraclesqlConn { get { return oracleConn; } set { oracleConn = value; } }
        private SqlDataReader readsqlData { get { return sqlReader; } set { sqlReader = value; } }
        private OracleDataReader readoraclesqlData { get { return oraReader; } set { oraReader = value; } }
        private OdbcDataReader readodbcData { get { return odbcReader; } set { odbcReader = value; } }
        private static string cookieString;
        private List<NumFld> numberFields { get { return numFldArr; } set { numFldArr = value; } }
        private List<SiteNumFld> currencyFields { get { return siteNumFldArr; } set { siteNumFldArr = value; } }
        private List<Fld> choiceFields { get { return fldArr; } set { fldArr = value; } }
        private List<Lookup_Info> lookupFields { get { return lookUpInfo; } }
        #endregion

        #region Fields only some pieces declare
        /// <summary>End time of the run, written to the history as EndTime.</summary>
        private string taskEndTime = string.Empty;
        private List<string> bugNosCollection = new List<string>();
        private List<string> bugNosDeleted = new List<string>();
        private List<string> bugNosUpdated = new List<string>();
        private List<string> oracleDateColumn = new List<string>();
        /// <summary>Number of source rows of the run.</summary>
        private int olItems;
        private int totalCount;
        private GetXmlDetails currentTaskDetails { get { return GetInputXmlDetails; } }
        /// <summary>The current folder's sub-folders and found items (RunExchangetoSPOnFolders).</summary>
        private Collection<Ews.Folder> folderList = new Collection<Ews.Folder>();
        private List<Ews.Item> itemList = new List<Ews.Item>();
        #endregion

        /// <summary>Source providers of a list-to-database task (SPToDataSource's provider list).</summary>
        private enum DataSource { MSSql = 0, Oracle = 1, Intranet = 2, SNOW = 3, ODBC = 4 }

        /// <summary>Matches a term element of a term set by its name (FindTermGuid).</summary>
        private class TermNameMatcher
        {
            public string term;

            public bool HasTermName(XElement t)
            {
                return t.Descendants("Name").First().Value == term;
            }
        }

        #region Other names of the methods
        private string getLogPath() { return GetAppDataFolderForHistory(); }
        private string GetTermSetsForGroup(TaxonomyWebClient.Taxonomywebservice service, string sspId, string termSetId) { return GetTermSets(service, sspId, termSetId); }
        private Ews.ExchangeVersion GetExchangeVersionType(string version) { return GetExchangeVersion(version); }
        private Ews.WellKnownFolderName GetSelectedFolderCategory(string folderType) { return GetFolderType(folderType); }
        private Collection<Ews.Folder> FindAllSubFolders(Ews.Folder folder, Collection<Ews.Folder> folders) { return GetSubFOlders(folder, folders); }
        private static WebProxy GetWebProxy() { return GetTestProxyFromRegistry(); }
        private static byte[] RemoveNullBytes(string hex) { return HexToBytes(hex); }
        private bool DoesEmailExist(Ews.ExchangeService service, string smtpAddress) { return CanImpersonate(service, smtpAddress); }
        private int GetPublishFormat(string extension) { return GetExportFormat(extension); }
        private string BuildOdbcConnectionString(string driverName, GetXmlDetails taskDetails) { return GetConnectionString(driverName, taskDetails); }
        private string ModifiedODBC(string driverName, GetXmlDetails taskDetails) { return GetConnectionString(driverName, taskDetails); }
        private void updateRecords(DataTable modified, DataTable added, DataTable deleted, List<ColumnMapping> mappings, string connectionString, GetXmlDetails taskDetails) { PerformSelectedOperation(modified, added, deleted, mappings, connectionString, taskDetails); }
        private static bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender as string); }
        #endregion
    }
}
