/*
 * Sets up a multi-page wizard for defining a data-transfer task. The constructor prepares the log
 * folder and logger, evaluates the license, and then either loads an existing task for editing or
 * fills defaults and credential profile lists for a new one. Next and Back move between tab pages,
 * skipping pages according to the selected source type index and the target checkboxes, and then
 * reset the Back, Next and Finish buttons from the page they land on. Query-building state such as
 * tables, columns, conditions, joins and the final query is read from MainForm's static members,
 * not stored here. Errors in the constructor and the handlers are logged, not rethrown.
 */
namespace ExternalConnector
{
	using System;
	using Microsoft.VisualBasic.CompilerServices;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data.Odbc;
	using System.Data.OracleClient;
	using System.Data.SqlClient;
	using System.IO;
	using System.Linq;
	using System.Management.Automation;
	using System.Net;
	using System.Web;
	using System.Web.Services.Protocols;
	using System.Windows.Forms;
	using System.Xml;
	using System.Xml.Linq;
	using Microsoft.SharePoint.Client;

	public partial class frmSPDetails : System.Windows.Forms.Form
	{
		#region DeclareVariables
		#region "Variables"
		private OdbcDataReader odaReader;
		private OracleDataReader aDataReader;
		private SqlDataReader sqlreader;

		/// <summary>
		/// The separator includes spaces, so splitting on '|' alone leaves names such as " FEBRUARY
		/// " that need trimming.
		/// </summary>
		private string monthNames = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER";
		public CookieCollection coll = null;
		public CookieCollection srcCollection = null;
		/// <summary>
		/// Each of these properties reads MainForm's static member on every access and keeps
		/// nothing here, so it always reflects what MainForm holds at that moment.
		/// </summary>
		public List<string> tables { get { return MainForm.tables; } }
		public List<string> selectedcolumns { get { return MainForm.selectedcolumns; } }
		public List<string> columnconditionlist { get { return MainForm.columnconditionlist; } }
		public string where { get { return MainForm.where; } }
		public List<JoinMapping> joinPreviewDetails { get { return MainForm.joinPreviewDetails; } }
		/// <summary>
		/// These connections are created without a connection string, so one must be assigned
		/// before any of them is opened.
		/// </summary>
		private SqlConnection sqlConnection = new SqlConnection();
		private OracleConnection oracleConnection = new OracleConnection();
		private OdbcConnection odbcConnection = new OdbcConnection();
		private IContainer components = null;
		#endregion
		#region "Controls"
		private Panel panel1;
		private Panel panel2;
		private Button btnCancelWizard;
		private Button btnBack;
		private Button btnNext;
		private Button btnFinish;
		private Label label1;
		private Label label2;
		private SplitContainer splitContainer1;
		private PictureBox pictureBox1;
		private OpenFileDialog openFileDialog1;
		private Label label3;
		private Label label4;
		private Label label5;
		private DataGridView dataGridView1;
		private TabPage tabPage1;
		private Panel panel3;
		private GroupBox grpTaskRunType;
		private RadioButton ScheduleRadioButton;
		private RadioButton TempRadioButton;
		private GroupBox groupBox1;
		private Panel panel4;
		internal GroupBox groupBox2;
		internal NumericUpDown numericUpDown1;
		internal Label label6;
		internal Label label7;
		internal GroupBox groupBox3;
		internal Label label8;
		internal DateTimePicker DateTextBox;
		internal GroupBox groupBox4;
		internal NumericUpDown numericUpDown2;
		internal CheckBox checkBox1;
		internal CheckBox checkBox2;
		internal CheckBox checkBox3;
		internal CheckBox checkBox4;
		internal CheckBox checkBox5;
		internal CheckBox checkBox6;
		internal CheckBox checkBox7;
		internal Label label9;
		internal Label label10;
		internal GroupBox groupBox5;
		internal Button button1;
		internal RadioButton radioButton1;
		internal RadioButton radioButton2;
		internal ComboBox cmbSharePointAuthentication;
		internal Label label11;
		internal Label label12;
		internal NumericUpDown numericUpDown3;
		internal ComboBox comboBox2;
		internal GroupBox pnlTaskDaily;
		internal NumericUpDown numericUpDown4;
		internal Label label13;
		internal Label label14;
		private DateTimePicker TimeTextBox;
		private Label label15;
		private ComboBox cboScheduleType;
		private Label label16;
		private GroupBox groupBox6;
		private Label label17;
		private Label label18;
		private Label label19;
		private TextBox textBox1;
		private TextBox textBox2;
		private TextBox txtTaskName;
		private Label label20;
		private TabPage tabPage2;
		private OneClickDataGrid gridColumnMapping;
		private Panel panel5;
		private Label label21;
		private CheckBox checkBox8;
		private Label label22;
		private TabPage tabPage3;
		private DataGridView dataGridView2;
		private Panel panel6;
		private Label label23;
		private TabPage tabPage4;
		private Label label24;
		private Label label25;
		private TextBox textBox3;
		private Label label26;
		private Label label27;
		private TabPage tabPage5;
		private CheckBox chkTargetDatabase;
		private CheckBox chkOnlyETL;
		private Panel panel7;
		private Label label28;
		private ComboBox cmbPublishFileFormat;
		private ComboBox cmbPublishOverwriteCondition;
		private TextBox textBox4;
		private Label label29;
		private ComboBox comboBox3;
		private Label label30;
		private TextBox textBox5;
		private Label label31;
		private Panel panel8;
		private Label label32;
		private ComboBox cmbWeekPart;
		private ComboBox cmbListTemplate;
		private Label label33;
		private ComboBox comboBox4;
		private TextBox textBox6;
		private Label label34;
		private RadioButton radioButton3;
		private RadioButton radioButton4;
		private TabPage tabPage6;
		private Button button2;
		private TextBox textBox7;
		private Label label35;
		private ComboBox cboSourceType;
		private Label label36;
		private TabPage tabPage7;
		private Panel panel9;
		private Panel panel10;
		private Label label37;
		private ComboBox cmbSourceAuthentication;
		private Label label38;
		private ComboBox cmbSourceUserName;
		private Button button3;
		private Label label39;
		private TextBox textBox8;
		private Label label40;
		private Label label41;
		private Label label42;
		private TextBox textBox9;
		private Label label43;
		private WizardTabControl wizardTab;
		private CheckBox checkBox9;
		private Panel panel11;
		private Panel panel12;
		private GroupBox groupBox7;
		private Label label44;
		private ComboBox cmbOverwriteCondition;
		private Label label45;
		private Button button4;
		private ComboBox cmbSharePointUserName;
		private Label label46;
		private TextBox textBox10;
		private Label label47;
		private Label label48;
		private Panel panel13;
		private GroupBox grpDestinationList;
		private ComboBox comboBox7;
		private Label label49;
		private GroupBox groupBox9;
		private Button button5;
		private ComboBox cmbDatabaseUserName;
		private TextBox textBox11;
		private Label label50;
		private Label label51;
		private RadioButton radioButton5;
		private RadioButton radioButton6;
		private GroupBox groupBox10;
		private ComboBox comboBox8;
		private TextBox textBox12;
		private Label label52;
		private Button button6;
		private ToolTip toolTip1;
		private Button button7;
		private Button button8;
		private Panel panel14;
		private RadioButton radioButton7;
		private Button button9;
		private Button button10;
		private TextBox textBox13;
		private RadioButton radioButton8;
		private Button button11;
		private ComboBox comboBox9;
		private Label label53;
		private SaveFileDialog saveFileDialog1;
		private GroupBox groupBox11;
		private Label label54;
		private Button button12;
		private TextBox textBox14;
		private Panel panel15;
		private Button button13;
		private TextBox textBox15;
		private CheckBox chkTargetFile;
		private Label label55;
		private TextBox textBox16;
		private TextBox textBox17;
		private Label label56;
		private ErrorProvider errorProvider1;
		private TextBox textBox18;
		private Label label57;
		#endregion
		#endregion
		#region "Code Blocks"

		public string fldTypeAsString { get; set; }
		public PublishAuthTypes authSettings { get; set; }
		public string CommonDocumentsFolder { get; set; }
		public string logFolder { get; set; }
		public string logPath { get; set; }
		/// <summary>
		/// Comes from the constructor's EditMode argument and decides whether the constructor loads
		/// an existing task or prepares a new one.
		/// </summary>
		public bool isEditMode { get; set; }
		/// <summary>
		/// Holds the task text passed to the constructor; in edit mode it is passed to
		/// UpdateTabDetails to fill the pages.
		/// </summary>
		public string treeSelectedNode { get; set; }
		public int nodeIndex { get; set; }
		public string selectStatement { get; set; }
		public GetXmlDetails taskDetails { get; set; }
		public string displayConnString { get; set; }
		public string connString { get; set; }
		public string FinalQuery { get { return MainForm.FinalQuery; } }
		#endregion
		#region "CODE BLOCK 5"

		#region
		/// <summary>
		/// Any exception inside this constructor is caught and logged, so the form can still open
		/// with only part of its setup done.
		/// </summary>
		public frmSPDetails(string taskText,bool EditMode,int treeIndex)
		{
			try
			{
				// The control fields above have no initializers and stay null until assigned, so
				// this call must come before any control is used below.
				initializeDialog();
				nodeIndex = treeIndex;
				// Setting SelectedIndex to 0 needs at least one item; an empty combo throws
				// ArgumentOutOfRangeException, which skips the rest of the constructor, including
				// the license check.
				cmbSourceAuthentication.SelectedIndex = 0; 
				cmbOverwriteCondition.SelectedIndex = 0; 
				treeSelectedNode = taskText;
				isEditMode = EditMode;
				cmbWeekPart.SelectedIndex = 0;
				cmbPublishFileFormat.SelectedIndex = 0;
				cmbPublishOverwriteCondition.SelectedIndex = 0;
				grpTaskRunType.Enabled =true;

				// The config folder sits under CommonApplicationData and is created on first run,
				// so the settings.xml check below only fails when the file itself is missing.
				string appPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");

				if (!System.IO.Directory.Exists(appPath))
				{
					 System.IO.Directory.CreateDirectory(appPath);
				}
				string infoFilePath = string.Format("{0}\\settings.xml",appPath);

				// Without settings.xml, the log folder defaults to a folder under the shared
				// CommonDocuments location.
				if (!System.IO.File.Exists(infoFilePath))
				{
					 logFolder = string.Format(@"{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
				}
				else {
					XDocument xDoc;
					// DTDs are skipped and no XmlResolver is set, so no external entities or
					// resources are fetched while the settings file is read.
					using (XmlReader settingsReader = XmlReader.Create(infoFilePath, new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }))
					{
						xDoc = XDocument.Load(settingsReader);
					}
					// If several AppdataFolder elements exist, the last one with a Location child
					// wins. A missing Location child makes Element return null, so reading Value
					// throws; that error is logged and the loop moves on.
					IEnumerable<XElement> elements = xDoc.Descendants("AppdataFolder");
					foreach (XElement el in elements)
					{
						try
						{
							logFolder = el.Element("Location").Value;
						}
						catch (Exception ex)
						{
							mFunctionLibrary.mLog.WriteToLog("frmSPDetails", "EvalSiteRead", ex.Message);
						}
					}
				}
				// Covers a Location element with empty text as well as a missing one; either way
				// the folder falls back to ConnectorParent.AppDataPath().
				if (string.IsNullOrEmpty(logFolder))
				{
					logFolder = ConnectorParent.AppDataPath();
				}
				if (!System.IO.Directory.Exists(logFolder))
				{
					System.IO.Directory.CreateDirectory(logFolder);
				}
				// The logger is configured before the "App Start" entry, so that entry and all
				// later ones go under logFolder\ErrorLog.
				mFunctionLibrary.SetLogFileSize(Pelvera.Windows.Application.Logging.LogFileType.Server);
				mFunctionLibrary.mLog.ProductLongName = "External Data Connector for SharePoint";
				mFunctionLibrary.mLog.ProductName = "ExternalDataConnector";
				mFunctionLibrary.mLog.GatewaySignalName = "External Data Connector Gateway";
				mFunctionLibrary.mLog.ProductVersion = Product.Version;
				mFunctionLibrary.mLog.ErrorLogPath = logFolder + "\\ErrorLog";
				mFunctionLibrary.mLog.WriteToLog("App Start", "", "");
				// The license path is the parent of the Config folder built above.
				string AppPathWithRegName = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
				Licensing.LicenseManager mEvalManager = new Licensing.LicenseManager();
				mEvalManager.SetLicensePath(AppPathWithRegName);
				mEvalManager.ProductTitle = Product.FullName;
				mEvalManager.ProductVersionKey = Product.Version;
				// The integer from Evaluate is cast straight to EvalTypeEnum; only the Expired
				// value blocks the wizard, and every other value lets it open.
				int mEvalInt = (int)mEvalManager.Evaluate("EDC", Product.Version, 1);
				Product.EvalType = (Product.EvalTypeEnum)mEvalInt;
				if (Product.EvalType != Product.EvalTypeEnum.Expired)
				{
					// The edit path does not fill the profile combos or call tabOnLoad; the page
					// contents come from UpdateTabDetails.
					if (isEditMode)
					{
						btnBack.Enabled = false;
						btnFinish.Enabled = false;
						cboScheduleType.SelectedIndex = 0;
						DateTextBox.Value = DateTime.Now;
						TimeTextBox.Value = DateTime.Now.AddMinutes(5);
						mFunctionLibrary.mLog.WriteToLog("NewTaskInitialize","frmSPDetails()","Edit task Initialized");
						taskDetails = UpdateTabDetails(treeSelectedNode);
					}
					else {
						cboSourceType.SelectedIndex = 0;
						cboScheduleType.SelectedIndex = 0;
						pnlTaskDaily.Dock = DockStyle.Fill;

						// The same profile names are offered for source, database and SharePoint
						// credentials.
						ProfileManager objProfMan = new ProfileManager();
						string[] fileNames = objProfMan.GetProfiles();
						cmbSourceUserName.Items.AddRange(fileNames);
						cmbDatabaseUserName.Items.AddRange(fileNames);
						//Target
						cmbSharePointUserName.Items.AddRange(fileNames);

						DateTextBox.Value = DateTime.Now;
						TimeTextBox.Value = DateTime.Now.AddMinutes(5);
						// tabOnLoad runs before bannerText so the banner matches the page that is
						// selected after setup.
						tabOnLoad();
						bannerText(wizardTab.SelectedIndex);
						cmbSourceUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
						cmbSharePointUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
						// The same three-way button rule is used in Next and Back: the last page
						// enables Finish, the first page disables Back, and any other page
						// disables Finish and enables Back.
						if (wizardTab.SelectedIndex == wizardTab.TabCount - 1)
						{
							btnNext.Enabled = false;
							btnFinish.Enabled = true;
							btnBack.Enabled = true;
						}
						else if (wizardTab.SelectedIndex == 0)
						{
							btnFinish.Enabled = false;
							btnBack.Enabled = false;
						}
						else {
							btnFinish.Enabled = false;
							btnBack.Enabled = true;
						}
						// Applied again after tabOnLoad so index 0 holds even if that call changed
						// the selection.
						cboSourceType.SelectedIndex = 0;
						cmbListTemplate.SelectedIndex = 0;
						mFunctionLibrary.mLog.WriteToLog("NewTaskInitialize","frmSPDetails()","Initialized");
					}
				}
				else {
					MessageBox.Show("You have reached Day 30 in this 30-day evaluation version. Please purchase and register the product for further use", "External Data Connector license expired", MessageBoxButtons.OK, MessageBoxIcon.Stop);
					// Close is attached to Load, so the form shuts as soon as it is shown rather
					// than from inside the constructor.
					this.Load += delegate { this.Close(); };
				}
			}
			catch (System.Exception ex)
			{
				mFunctionLibrary.mLog.WriteToLog("NewTaskInitialize","frmSPDetails()",ex.Message);
			}
		}
		#endregion
		#endregion
		#region "CODE BLOCK NavigationButton"

		#region "Next Button CLick"
		/// <summary>
		/// Moves forward one page unless validation of the current page fails, first jumping over
		/// pages that do not apply to the chosen source type and target.
		/// </summary>
		private void btnNext_Click(object sender, EventArgs e)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				// When validation fails, the page does not change, but the button states below are
				// still recomputed.
				bool commonValConditions = commonValidations(wizardTab.SelectedIndex);
				if (commonValConditions)
				{
					// These checks run in order, and each reads the index that earlier checks may
					// have changed. Example: source type 2 on page 2 moves to 3 at the
					// next-but-one check; with a database target and ETL-only unchecked it moves
					// to 5; the final +1 lands on page 6. Source type 4 on page 2 moves to 4, then
					// to 5 with a database target, and ends on 6, or on 5 without one.
					if (cboSourceType.SelectedIndex == 4 && wizardTab.SelectedIndex == 2)
					{
						wizardTab.SelectedIndex = 4;
					}
					// Source types 0 and 1 on page 3 skip ahead to 4, so Next lands on page 5.
					if (wizardTab.SelectedIndex == 3 && cboSourceType.SelectedIndex <=1)
					{
						wizardTab.SelectedIndex = 4;
					}
					if (wizardTab.SelectedIndex == 2 && cboSourceType.SelectedIndex > 1 && cboSourceType.SelectedIndex <= 3)
					{
						wizardTab.SelectedIndex = 3;
					}
					if (wizardTab.SelectedIndex == 2 && cboSourceType.SelectedIndex == 6)
					{
						wizardTab.SelectedIndex = 4;
					}
					if (wizardTab.SelectedIndex == 3 && cboSourceType.SelectedIndex == 5)
					{
						wizardTab.SelectedIndex = 4;
					}
					// With a database or file target and ETL-only unchecked, the jump to 5 makes
					// the increment below land on page 6.
					if (wizardTab.SelectedIndex == 3 && chkTargetDatabase.Checked && !chkOnlyETL.Checked)
					{
						wizardTab.SelectedIndex = 5;
					}
					if (wizardTab.SelectedIndex == 4 && chkTargetDatabase.Checked && !chkOnlyETL.Checked)
					{
						wizardTab.SelectedIndex = 5;
					}
					if (wizardTab.SelectedIndex == 4 && chkTargetFile.Checked && !chkOnlyETL.Checked)
					{
						wizardTab.SelectedIndex = 5;
					}
					// Every path ends with this single +1, so each jump above targets the page
					// just before the one that should be shown.
					wizardTab.SelectedIndex = wizardTab.SelectedIndex + 1;
					bannerText(wizardTab.SelectedIndex);
				}
				if (wizardTab.SelectedIndex == wizardTab.TabCount - 1)
				{
					btnNext.Enabled = false;
					btnFinish.Enabled = true;
					btnBack.Enabled = true;
				}
				else if (wizardTab.SelectedIndex == 0)
				{
					btnFinish.Enabled = false;
					btnBack.Enabled = false;
				}
				else {
					btnFinish.Enabled = false;
					btnBack.Enabled = true;
				}
				// The cursor is reset here only on the normal path; an exception leaves it as set
				// above.
				this.Cursor = Cursors.Default;
			}
			catch (System.Exception ex)
			{
				mFunctionLibrary.mLog.WriteToLog("WizardNextButton", "btnNext-Click()", ex.Message);
			}
		}
		#endregion

		#region "Back Button Click"
		/// <summary>
		/// Reverses the Next skips. The index is moved to one page past the target, and the final
		/// -1 lands on the page Next would have come from. Example: source type 4 on page 5 is set
		/// to 3 and ends on 2, matching the forward path 2 to 5.
		/// </summary>
		private void BackIconButton_Click(object sender, EventArgs e)
		{
			try
			{
				if (cboSourceType.SelectedIndex == 4 && wizardTab.SelectedIndex == 5)
				{
					wizardTab.SelectedIndex = 3;
				}
				if (wizardTab.SelectedIndex == 5 && cboSourceType.SelectedIndex <= 1)
				{
					wizardTab.SelectedIndex = 4;
				}
				if (wizardTab.SelectedIndex == 4 && cboSourceType.SelectedIndex > 1 && cboSourceType.SelectedIndex <= 3)
				{
					wizardTab.SelectedIndex = 3;
				}
				if (wizardTab.SelectedIndex == 5 && cboSourceType.SelectedIndex == 5)
				{
					wizardTab.SelectedIndex = 4;
				}
				if (cboSourceType.SelectedIndex == 6 && wizardTab.SelectedIndex ==5)
				{
					wizardTab.SelectedIndex = 3;
				}

				// From page 6 with a database target, source types 2, 3 and 6 return to page 2,
				// sources 0, 1 and 5 to page 3, and source 4 to page 2, each through the -1 below.
				if (wizardTab.SelectedIndex == 6 && !chkOnlyETL.Checked && chkTargetDatabase.Checked && (cboSourceType.SelectedIndex ==2 || cboSourceType.SelectedIndex==3 || cboSourceType.SelectedIndex==6))
				{
					wizardTab.SelectedIndex = 3;
				}
				if (wizardTab.SelectedIndex==6 && !chkOnlyETL.Checked && chkTargetDatabase.Checked && (cboSourceType.SelectedIndex<=1 || cboSourceType.SelectedIndex==5))
				{
					wizardTab.SelectedIndex = 4;
				}
				if (wizardTab.SelectedIndex == 6 && !chkOnlyETL.Checked && chkTargetDatabase.Checked && (cboSourceType.SelectedIndex==4))
				{
					wizardTab.SelectedIndex = 3;
				}
				// These are the same three cases for a file target, with the same pages.
				if (wizardTab.SelectedIndex==6 && !chkOnlyETL.Checked && chkTargetFile.Checked && (cboSourceType.SelectedIndex==2 || cboSourceType.SelectedIndex==3 || cboSourceType.SelectedIndex==6))
				{
					wizardTab.SelectedIndex = 3;
				}
				if (wizardTab.SelectedIndex == 6 && !chkOnlyETL.Checked && chkTargetFile.Checked && (cboSourceType.SelectedIndex <= 1 || cboSourceType.SelectedIndex == 5))
				{
					wizardTab.SelectedIndex = 4;
				}
				if (wizardTab.SelectedIndex == 6 && !chkOnlyETL.Checked && chkTargetFile.Checked && (cboSourceType.SelectedIndex == 4))
				{
					wizardTab.SelectedIndex = 3;
				}
				
				// There is no lower bound check here; the jumps above never go below 3, so the
				// page 0 case relies on Back being disabled there.
				wizardTab.SelectedIndex = wizardTab.SelectedIndex - 1;
				bannerText(wizardTab.SelectedIndex);
				// Unlike Next, the middle branch re-enables Next, because leaving the last page
				// had disabled it.
				if (wizardTab.SelectedIndex == wizardTab.TabCount - 1)
				{
					btnNext.Enabled = false;
					btnFinish.Enabled = true;
					btnBack.Enabled = true;
				}
				else if (wizardTab.SelectedIndex == 0)
				{
					btnFinish.Enabled = false;
					btnBack.Enabled = false;
				}
				else {
					btnFinish.Enabled = false;
					btnBack.Enabled = true;
					btnNext.Enabled = true;
				}
			}
			catch (System.Exception ex)
			{
				mFunctionLibrary.mLog.WriteToLog("WizardBackButton", "btnBack_CLick", ex.Message);
			}
		}
		#endregion

		#region "Finish Button Click"
		/// <summary>
		/// Saves the task as temporary or scheduled, depending on the run-type radio buttons, once
		/// the name passes the character check.
		/// </summary>
		private void btnFinish_Click(object sender, EventArgs e)
		{
			try
			{
				bool charValidationFlag = true;
				// Only characters that are invalid in file names are rejected; an empty or blank
				// name passes this check.
				if (txtTaskName.Text.Trim().IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
				{
					charValidationFlag = false;
				}
				if (charValidationFlag == true)
				{
					// If neither run-type radio button is checked, nothing is saved and no message
					// is shown.
					if (TempRadioButton.Checked == true)
					{
						TempTaskCreation();
					}
					else if (ScheduleRadioButton.Checked == true)
					{
						ScheduleTaskCreation();
					}
				}
				else {
					MessageBox.Show("Connection name contains some special characters. Remove them and click Finish to save the Connection", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
			catch (System.Exception ex)
			{
				mFunctionLibrary.mLog.WriteToLog("WizardFinishButton", "btnFinishClick", ex.Message);
			}
		}
		#endregion
		#region "Cancel Button Click"
		private void btnCancelWizard_Click(object sender, EventArgs e)
		{
			// Answering No leaves the wizard open with its pages unchanged.
			if (MessageBox.Show("Are you sure you want to close this wizard?", "Connection Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
			{
				this.Close();
			}
		}
		#endregion
		#endregion
	}
}
