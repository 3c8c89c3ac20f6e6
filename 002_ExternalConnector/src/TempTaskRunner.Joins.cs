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
        private IContainer yvjqFZ;
        private Timer cik;
        private ProgressBar cil;
        private Label cim;
        private Label cin;
        private Label rNEoT;
        private Label cio;
        private Label hGgd3;
        private Label cip;
        private Label ciq;
        private Button haAhY;
        private Label cir;
        private Panel cis;
        private Label pn5LMZ;
        private Button cje;
        private Panel RCVZFZ;
        private Panel cjd;
        private Label hVqGk;
        private Label cjb;
        private Label cjc;
        private Label H4ILlZ;
        private Label H5dqoZ;
        private Label cja;
        private Label cit;
        private BackgroundWorker ciu;
        private Panel civ;
        private Label ciw;
        private Panel cix;
        private TextBox ciz;
        private Label ciy;
        #endregion

        #region Other names of the same controls
        private ProgressBar progMain { get { return cil; } }
        private ProgressBar progressBar { get { return cil; } }
        private ProgressBar progressBarStatus { get { return cil; } }
        private ProgressBar progressBar1 { get { return cil; } }
        private Label lblStatusText { get { return cin; } }
        private BackgroundWorker bgWorker { get { return ciu; } }
        private BackgroundWorker workerLoad { get { return ciu; } }
        private Timer timer1 { get { return cik; } }
        private Timer elapsedTimer { get { return cik; } }
        private Label lblTotalCount { get { return cjc; } }
        private Label lblCurrentCount { get { return cjb; } }
        private Label lblFolderName { get { return hVqGk; } }
        private Label lblProgressDetails { get { return pn5LMZ; } }
        private Panel pnlWindows { get { return RCVZFZ; } }
        private Panel logWorkerStatus { get { return cis; } }
        private TextBox lblTitle { get { return ciz; } }
        private Label lblStartTime1 { get { return ciw; } }
        private Label lblsource { get { return cip; } }
        private Label lblDestination { get { return cio; } }
        private Button pnlOffice365Mailbox { get { return cje; } }
        #endregion

        #region Other names of the task settings and the lists the constructor fills
        private GetXmlDetails chz { get { return GetInputXmlDetails; } }
        private GetXmlDetails readerSetting { get { return GetInputXmlDetails; } }
        private GetXmlDetails ckRunImport { get { return GetInputXmlDetails; } }
        private GetXmlDetails dataSourceSettings { get { return GetInputXmlDetails; } }
        private GetXmlDetails m_cboFolders { get { return GetInputXmlDetails; } }
        private List<ColumnMapping> DO8RC { get { return columnMap; } }
        private List<ColumnMappingDetails> ColumnMappingDetailsCollection2 { get { return mappingDetail; } }
        private List<RecipientDetails> RecipientCollection { get { return recipients; } }
        private List<string> selectedFolderSelectedTypes { get { return folderIds; } }
        #endregion

        #region Other names of the run's fields
        private Stopwatch cia { get { return stopwatch; } }
        private Stopwatch activeTimer { get { return stopwatch; } }
        private string cic { get { return currentTime; } }
        private string j7Uoq { get { return currentTimestamp; } }
        private SqlConnection sqlConn { get { return sqlServerConn; } set { sqlServerConn = value; } }
        private OracleConnection oraclesqlConn { get { return oracleConn; } set { oracleConn = value; } }
        private SqlDataReader readsqlData { get { return sqlReader; } set { sqlReader = value; } }
        private OracleDataReader readoraclesqlData { get { return oraReader; } set { oraReader = value; } }
        private OdbcDataReader readodbcData { get { return odbcReader; } set { odbcReader = value; } }
        private static CookieCollection cij { get { return cookies; } set { cookies = value; } }
        private static string oUKutZ;
        private List<NumFld> numberFields { get { return numFldArr; } set { numFldArr = value; } }
        private List<NumFld> eyhsmZ { get { return numFldArr; } }
        private List<SiteNumFld> currencyFields { get { return siteNumFldArr; } set { siteNumFldArr = value; } }
        private List<SiteNumFld> Xk4wWZ { get { return siteNumFldArr; } }
        private List<Fld> choiceFields { get { return fldArr; } set { fldArr = value; } }
        private List<Fld> K3wTr { get { return fldArr; } }
        private List<Lookup_Info> lookupFields { get { return lookUpInfo; } }
        #endregion

        #region Fields only some pieces declare
        /// <summary>End time of the run, written to the history as EndTime.</summary>
        private string LiuubZ = string.Empty;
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
        private class ew
        {
            public string term;

            public bool dgh(XElement t)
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
        private void ckm(List<ColumnMapping> columnMappings, GetXmlDetails taskDetails) { fetchItemCollection(columnMappings, taskDetails); }
        private void updateRecords(DataTable modified, DataTable added, DataTable deleted, List<ColumnMapping> mappings, string connectionString, GetXmlDetails taskDetails) { PerformSelectedOperation(modified, added, deleted, mappings, connectionString, taskDetails); }
        private void ckp(GetXmlDetails taskDetails) { TempTaskCreation(taskDetails); }
        private void UwVs(List<ColumnMapping> columnMappings, GetXmlDetails taskDetails) { RunPstImport(columnMappings, taskDetails); }
        private void OoTRW() { GetSummaryReportDetails(); }
        private static bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender as string); }
        #endregion
    }
}
