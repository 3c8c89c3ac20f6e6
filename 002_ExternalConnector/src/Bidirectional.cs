/*
 * Windows Forms wizard that gathers settings for a data-transfer task between an external database
 * (SQL Server, Oracle or ODBC) and a list destination, then creates the task to run now or on a
 * schedule. The constructor reads the log folder from an optional settings.xml, starts the shared
 * logger, checks the evaluation license, and then either loads an existing task for editing or
 * fills in defaults for a new one. Next validates the current tab before it advances and refreshes
 * the banner, Previous steps back, and Finish picks the task type from the trigger radio buttons.
 * Query-building state (tables, columns, conditions, joins) is held in public fields on the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Odbc;
using System.Data.OleDb;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Management.Automation;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Management;
using Pelvera.ReportServices;
using System.Web.Services.Protocols;

namespace ExternalConnector
{
    public partial class Bidirectional : Form
    {        
        #region variables

        /// <summary>
        /// Readers for each supported source kind; they are paired with the connection fields cn,
        /// cnOracle and cnMySql below.
        /// </summary>
        SqlDataReader SQLDataReader;
        OracleDataReader OracleDataReader;
        OdbcDataReader MySqlReader;
        private Panel panel1;
        private PictureBox pictureBox1;
        private Label lblDes;
        private Label lblTask;
        private Panel panel2;
        private Button btnCancel;
        private Button btnNext;
        private Button btnFinish;
        private Button btnPrevious;
        private Panel panel3;
        private WizardTabControl wizardTabControl;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private Panel panel4;
        private Label label1;
        private ComboBox ddlSourceSites;
        private Label label2;
        private ComboBox txtAuthenticatedBy;
        private Button button1;
        private Label label3;
        private TextBox textBox1;
        private Label label4;
        private Label label5;
        private Label label6;
        private TextBox textBox2;
        private Label label7;
        private ComboBox comboBox1;
        private Label label8;
        private Panel panel5;
        private Panel panel6;
        private GroupBox groupBox1;
        private Button button2;
        private ComboBox comboBox2;
        private GroupBox groupBox2;
        private TextBox textBox3;
        private Label label9;
        private Label label10;
        private ComboBox ddldestSite;
        private Label label11;
        private Button button3;
        private ComboBox cmbAssignUserFrom;
        private Label label12;
        private TextBox textBox4;
        private Label label13;
        private Label label14;
        private Panel panel7;
        private GroupBox groupBox3;
        private Button button4;
        private ComboBox ddlSourceAuth;
        private TextBox textBox5;
        private Label label15;
        private Label label16;
        private RadioButton radioButton1;
        private RadioButton radioButton2;
        private Button button5;
        private TextBox textBox6;
        private Label label17;
        private ComboBox cmbLogType;
        private Label label18;
        private GroupBox groupBox4;
        private Button button6;
        private ComboBox comboBox3;
        private Label label19;
        private ComboBox comboBox4;
        private Label label20;
        private TabPage tabPage3;
        private Panel panel8;
        private Label label21;
        private Button button7;
        private TextBox textBox7;
        private CheckBox checkBox1;
        private CheckBox checkBox2;
        private CheckBox checkBox3;
        private Panel panel9;
        private Button button8;
        private Label label22;
        private ComboBox ddlMethod;
        private ComboBox ddlMethodAssignedTo;
        private TextBox textBox8;
        private Label label23;
        private ComboBox comboBox5;
        private Label label24;
        private TextBox textBox9;
        private Label label25;
        private Panel panel10;
        private CheckBox checkBox4;
        private Label label26;
        private ComboBox ddlDForm;
        private ComboBox cmbProfiles;
        private Label label27;
        private ComboBox comboBox6;
        private TextBox textBox10;
        private Label label28;
        private RadioButton radioButton3;
        private RadioButton radioButton4;
        private TabPage tabPage4;
        private Panel panel11;
        private Button button9;
        private TextBox textBox11;
        private Label label29;
        private Label label30;
        private TextBox textBox12;
        private Label label31;
        private Label label32;
        private TabPage tabPage5;
        private Panel panel12;
        private Label label33;
        private Panel panel13;
        private DataGridView dataGridView1;
        private TabPage tabPage6;
        private Panel panel14;
        private Label label34;
        private CheckBox checkBox5;
        private Label label35;
        private DataGridView dataGridView2;
        private Button button10;
        private TabPage tabPage7;
        private GroupBox groupBox5;
        private Label label36;
        private Button button11;
        private TextBox textBox13;
        private GroupBox grpTrigger;
        private RadioButton rdbtnSchedule;
        private RadioButton rdbtnRunNow;
        private GroupBox groupBox6;
        private Panel panel15;
        internal GroupBox groupBox7;
        internal NumericUpDown numericUpDown1;
        internal Label label37;
        internal Label label38;
        internal GroupBox groupBox8;
        internal Label label39;
        internal DateTimePicker dtprLogStart;
        internal GroupBox groupBox9;
        internal NumericUpDown numericUpDown2;
        internal CheckBox checkBox6;
        internal CheckBox checkBox7;
        internal CheckBox checkBox8;
        internal CheckBox checkBox9;
        internal CheckBox checkBox10;
        internal CheckBox checkBox11;
        internal CheckBox checkBox12;
        internal Label label40;
        internal Label label41;
        internal GroupBox groupBox10;
        internal Button button12;
        internal RadioButton radioButton5;
        internal RadioButton radioButton6;
        internal ComboBox comboBox7;
        internal Label label42;
        internal Label label43;
        internal NumericUpDown numericUpDown3;
        internal ComboBox comboBox8;
        internal GroupBox pnlBrowse;
        internal NumericUpDown numericUpDown4;
        internal Label label44;
        internal Label label45;
        private DateTimePicker dtimLogStop;
        private Label label46;
        private ComboBox ddlLogValue;
        private Label label47;
        private GroupBox groupBox11;
        private Label label48;
        private Label label49;
        private Label label50;
        private TextBox textBox14;
        private TextBox textBox15;
        private TextBox textBox16;
        private Label label51;
        private Label label52;
        private Label label53;
        private Panel panel16;
        private RadioButton radioButton7;
        private RadioButton radioButton8;
        private Button button13;
        private OpenFileDialog openFileDialog1;
        private SaveFileDialog saveFileDialog1;

        /// <summary>
        /// Month names in one string, separated by " | " with a space on each side.
        /// </summary>
        string monthNames = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER";
        /// <summary>
        /// Cookie collections start as null and stay null until code outside the constructor
        /// assigns them.
        /// </summary>
        public System.Net.CookieCollection coll = null;
        public System.Net.CookieCollection srcCollection = null;
        /// <summary>
        /// Query-building lists start empty on every new form and are public, so other code can
        /// fill them in.
        /// </summary>
        public List<string> tables = new List<string>();
        public List<string> selectedcolumns = new List<string>();
        public List<string> columnconditionlist = new List<string>();
        /// <summary>
        /// WHERE clause text, empty until it is set; an empty value adds no condition.
        /// </summary>
        public string where = "";
        public List<JoinMapping> joinPreviewDetails = new List<JoinMapping>();
        /// <summary>
        /// Connections are created without a connection string, so each needs one assigned before
        /// Open is called.
        /// </summary>
        SqlConnection cn = new SqlConnection();
        OracleConnection cnOracle = new OracleConnection();
        OdbcConnection cnMySql = new OdbcConnection();
        IContainer components = null;
	#endregion

        #region properties
        public string fldTypeAsString { get; set; }
        public PublishAuthTypes authSettings { get; set; }
        public string CommonDocumentsFolder { get; set; }
        public string logFolder { get; set; }
        public string logPath { get; set; }
        /// <summary>
        /// Set from the constructor's EditMode argument; it chooses between loading an existing
        /// task and filling in defaults for a new one.
        /// </summary>
        public bool isEditMode { get; set; }
        /// <summary>
        /// Task text from the constructor; in edit mode it is the key passed to getTaskdetails.
        /// </summary>
        public string treeSelectedNode { get; set; }
        public int nodeIndex { get; set; }
        public string selectStatement { get; set; }
        /// <summary>
        /// Filled only in edit mode, and only when the license has not expired; otherwise it stays
        /// null.
        /// </summary>
        public GetXmlDetails taskDetails { get; set; }
        public string displayConnString { get; set; }
        public string connString { get; set; }
        public string FinalQuery { get; set; }
        #endregion

        #region constructors
        /// <summary>
        /// Initializes the wizard. taskText names the task, EditMode selects edit or create, and
        /// treeIndex is stored in nodeIndex. Any exception in the body is logged, and the form is
        /// still returned to the caller.
        /// </summary>
        public Bidirectional(string taskText, bool EditMode, int treeIndex)
        {
            try
            {

                // Must run first, because every control used below is created here.
                InitializeComponent();
                nodeIndex = treeIndex;
                // Setting SelectedIndex to 0 on a combo box with no items throws
                // ArgumentOutOfRangeException; the outer catch logs it and skips every later step.
                ddlSourceSites.SelectedIndex = 0;
                ddldestSite.SelectedIndex = 0;
                treeSelectedNode = taskText;
                isEditMode = EditMode;
                ddlDForm.SelectedIndex = 0;
                ddlMethod.SelectedIndex = 0;
                ddlMethodAssignedTo.SelectedIndex = 0;
                grpTrigger.Enabled = true;

                // Config folder under CommonApplicationData, built from fixed segments; it is
                // created if absent so the settings.xml check below has a folder to look in.
                string AppDataFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");

                if (!Directory.Exists(AppDataFolder))
                {
                    Directory.CreateDirectory(AppDataFolder);
                }
                var filePath = AppDataFolder + @"\settings.xml";
                // Without settings.xml the log folder defaults to a folder under CommonDocuments.
                if (!File.Exists(filePath))
                {
                    logFolder = string.Format(@"{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
                }
                else
                {
                    var xdoc = XDocument.Load(filePath);
                    var descendants = xdoc.Descendants("AppdataFolder");
                    // Each AppdataFolder element overwrites logFolder, so with several elements
                    // the last readable Location wins.
                    foreach (var descendant in descendants)
                    {
                        // An element with no Location child throws NullReferenceException; it is
                        // logged and the loop moves on to the next element.
                        try
                        {
                            logFolder = descendant.Element("Location").Value;
                        }
                        catch (Exception ex)
                        {

                            Logger.GetInstance().WriteToLog("frmSPDetails", "EvalSiteRead", ex.Message);
                        }
                    }
                }

                // Covers both a settings file with no usable Location and a Location with an empty
                // value.
                if (string.IsNullOrEmpty(logFolder))
                {
                    logFolder = ConnectorParent.AppDataPath();
                }
                // The folder must exist before the logger writes its ErrorLog files under it.
                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }

                // Logger setup has to precede the first WriteToLog call so that writes use these
                // product fields and this error path.
                Logger.Start(LogFileType.Text);
                Logger.GetInstance().ProductLongName = "External Data Connector for SharePoint";
                Logger.GetInstance().ProductName = "ExternalDataConnector";
                Logger.GetInstance().GatewaySignalName = "External Data Connector Gateway";
                Logger.GetInstance().ProductVersion = Product.Version;
                Logger.GetInstance().ErrorLogPath = logFolder + @"\ErrorLog";
                Logger.GetInstance().WriteToLog("App Start", "", "");

                
                // License data lives one level above the Config folder used for settings.xml.
                var appDataDirectory = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
                var lm = new LicenseManager();
                lm.SetAppDataFolder(appDataDirectory);
                lm.SetProductLongName(Product.FullName);
                lm.SetProductShortName("External Data Connector");
                lm.SetApplicationVersion(Product.Version);
                // The status returned by the license manager is cast to an int and then to
                // Product.EvalTypeEnum, so both enums must share the same numeric values.
                int EvalStatus = (int)lm.GetEvalStatus("EDC", Product.Version,LicenseKey.SiteCollections.Farm);
                Product.EvalType = (Product.EvalTypeEnum)EvalStatus;


                // Any status except Expired lets the wizard set itself up; Expired shows a message
                // and closes the form.
                if (Product.EvalType != Product.EvalTypeEnum.Expired)
                {

                    if (isEditMode)
                    {
                        // Edit mode sets the log window defaults, with stop five minutes after
                        // start, before loading the saved task.
                        ddlLogValue.SelectedIndex = 0;
                        dtprLogStart.Value = DateTime.Now;
                        dtimLogStop.Value = DateTime.Now.AddMinutes(5);
                        Logger.GetInstance().WriteToLog("NewTaskInitialize", "frmSPDetails()", "Edit task Initialized");
                        taskDetails = getTaskdetails(treeSelectedNode);
                    }
                    else
                    {
                        cmbLogType.SelectedIndex = 0; 
                        ddlLogValue.SelectedIndex = 0;
                        pnlBrowse.Dock = DockStyle.Fill;
                        // The same profile names fill all three "authenticated by" combo boxes.
                        var pm = new ProfileManager();
                        var profileNames = pm.GetProfiles();
                        txtAuthenticatedBy.Items.AddRange(profileNames);//sharepoint site authenticated by
                        ddlSourceAuth.Items.AddRange(profileNames);//source site authenticated by
                        cmbAssignUserFrom.Items.AddRange(profileNames);

                        dtprLogStart.Value = DateTime.Now;
                        dtimLogStop.Value = DateTime.Now.AddMinutes(5);
                        // Defaults are set before bannerText so the first tab shows its title and
                        // description once setup is done.
                        SetDefaultValues();
                        bannerText(wizardTabControl.SelectedIndex);

                        txtAuthenticatedBy.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                        cmbAssignUserFrom.Text = Environment.UserDomainName + "\\" + Environment.UserName;
                        // Button states follow the current tab. On the last tab Next is disabled
                        // and Finish and Cancel are enabled; on tab 0 Finish and Cancel are
                        // disabled; on any other tab only Finish is disabled.
                        if (wizardTabControl.SelectedIndex == wizardTabControl.TabCount - 1)
                        {
                            btnNext.Enabled = false;
                            btnFinish.Enabled = true;
                            btnCancel.Enabled = true;
                        }
                        else if (wizardTabControl.SelectedIndex == 0)
                        {
                            btnFinish.Enabled = false;
                            btnCancel.Enabled = false;
                        }
                        else
                        {
                            btnFinish.Enabled = false;
                            btnCancel.Enabled = true;
                        }
                        // cmbLogType was already set to 0 above; this sets it again after
                        // SetDefaultValues and the profile loading.
                        cmbLogType.SelectedIndex = 0;
                        cmbProfiles.SelectedIndex = 0;
                        Logger.GetInstance().WriteToLog("NewTaskInitialize", "frmSPDetails()", "Initialized");
                    }

                }
                else
                {
                    // The license check failed as expired; the message is shown and Close is
                    // called from inside the constructor.
                    MessageBox.Show("You have reached Day 30 in this 30-day evaluation version. Please purchase and register the product for further use", "External Data Connector license expired", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("NewTaskInitialize", "frmSPDetails()", ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Moves back one tab without validation. Unlike Next, it does not call bannerText, so the
        /// labels keep the text of the tab just left.
        /// </summary>
        private void btnPrevious_Click(object sender, EventArgs e)
        {

            wizardTabControl.SelectedIndex = wizardTabControl.SelectedIndex - 1;

        }

        /// <summary>
        /// Advances only when ValidateTabs accepts the current tab index. On failure the tab stays
        /// where it is, and the banner is not changed.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            // Wait cursor covers validation, which may take time; it is reset after both the pass
            // and fail paths.
            this.Cursor = Cursors.WaitCursor;
            bool flag = ValidateTabs(wizardTabControl.SelectedIndex);
            if (flag)
            {
                wizardTabControl.SelectedIndex = wizardTabControl.SelectedIndex + 1;
                bannerText(wizardTabControl.SelectedIndex);
            }
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Creates the task from the trigger choice: Run Now calls TempTaskCreation and Schedule
        /// calls ScheduleTaskCreation. With neither radio button checked nothing happens, and
        /// exceptions are logged rather than shown.
        /// </summary>
        private void btnFinish_Click(object sender, EventArgs e)
        {
            try
            {
                if (rdbtnRunNow.Checked)
                    TempTaskCreation();
                else if (rdbtnSchedule.Checked)
                    ScheduleTaskCreation();

            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("WizardFinishButton", "btnFinishClick", ex.Message);
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        #region Bannertext
        /// <summary>
        /// Sets the header title (lblTask) and description (lblDes) for tab index 0 through 6. For
        /// example, index 5 gives "Column mapping". Any other index leaves both labels as they
        /// were.
        /// </summary>
        public void bannerText(int tabindex)
        {
            try
            {
                if (tabindex == 1)
                {
                    lblTask.Text = "Select destination SharePoint location"; lblDes.Text = "Specify the URL of a SharePoint list to create list items from external data source";
                }
                else if (tabindex == 0)
                {
                    lblTask.Text = "Select the external data source"; lblDes.Text = "Specify the data source details which contains the details to create list items";
                }
               else if(tabindex==2)
               {
                   lblTask.Text = "Specify the list details to add/publish items"; lblDes.Text = "Select a list to add list items or specify a list name to add items from data source";
               }
                else if(tabindex==3)
               {
                   lblTask.Text="External Data Source summary"; lblDes.Text="Shows the summary of external data source to be imported";
               }
                else if (tabindex == 4)
                {
                    lblTask.Text = "File Contents"; lblDes.Text = "Shows the content of the file which is to be imported";
                }
               else if(tabindex==5)
               {
                   lblTask.Text="Column mapping"; lblDes.Text="Select column from SharePoint list to match with a column in external data source";
               }
               else if(tabindex==6)
               {
                   lblTask.Text="Configure Connection startup"; lblDes.Text="Enter an unique name for the connection and specify trigger settings.";
               }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("BannerText", "AssignBannerText", ex.Message);
            }
        }

        #endregion

    }
}
