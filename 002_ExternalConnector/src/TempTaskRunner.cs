/*
 * Holds the state of a Windows Forms window: one data reader field for each of SQL Server, Oracle
 * and ODBC, controls for progress, wait, fetch, import and sync panels, a background worker, and
 * settings exposed through properties. The properties only read and write their backing fields,
 * with no checks.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;

namespace ExternalConnector
{
    public partial class TempTaskRunner : Form
    {
        #region Variables

        private const int BUFFER_SIZE = 512;
        /// <summary>
        /// Each reader starts null, and each provider has its own field because the three reader
        /// types differ.
        /// </summary>
        private SqlDataReader sqlReader = null;
        private OracleDataReader oraReader = null;
        private OdbcDataReader odbcReader = null;
        private Timer buffer_timer;
        private ProgressBar buffer_progressBar;
        private Label lblTotal;
        private Label label6;
        private Label label5;
        private Label label4;
        private Label label1;
        private Label label8;
        internal Label lblTime;
        private Button buffer_btnCancel;
        private Label label2;
        private Panel pnlinfo;
        private System.ComponentModel.BackgroundWorker _dbsyncWorker;
        private Panel panelWait;
        private Label statusInfo;
        private Panel panelFetch;
        private Label label3;
        private TextBox txtFetch;
        private Panel panelImporting;
        private Label label7;
        private Label label9;
        private Label lblError;
        private Label lblSynced;
        private Label lblDeleted;
        private Label lblInfo;
        private Panel panelSync;
        private Button btnClose;
        private Label label10;
        /// <summary>
        /// These paths stay null until set through their properties, whose setters accept any
        /// value, including null or empty.
        /// </summary>
        private string _historyPath;
        private string _logFolder;
        /// <summary>
        /// The setter keeps the caller's list reference, so the caller's later edits are seen here.
        /// </summary>
        private List<string> _queries;
        /// <summary>
        /// The flag is static, so it is shared by every TempTaskRunner instance.
        /// </summary>
        private static bool _taskCancelled;

        #endregion Variables

        #region Properties

        public string historyPath
        {
            get { return _historyPath; }
            set { _historyPath = value; }
        }

        public string logFolder
        {
            get { return _logFolder; }
            set { _logFolder = value; }
        }

        public List<string> queries
        {
            get
            {
                return _queries;
            }
            set
            {
                _queries = value;
            }
        }

        public static bool taskCancelled
        {
            get { return _taskCancelled; }
            set { _taskCancelled = value; }
        }

        #endregion Properties
    }
}
