/*
 * Declares, as one part of a partial WinForms Form, the controls and components the form holds,
 * along with public auto-properties that carry state into and out of it. The fields cover tab
 * pages, panels, labels, combo boxes, check boxes and radio buttons, grids with many repeated
 * column sets, tree views, tree grids, list views and a BackgroundWorker. The properties hold
 * lists of Exchange Web Services folders and items, plus plain values such as a bool, an int and
 * strings. Nothing here runs logic, so each member only takes a value when other code of the class
 * assigns it.
 */
using AdvancedDataGridView;
using ExchangeMailExtractor;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Pelvera.Windows.Management;

namespace ExternalConnector
{
	public partial class ExchangeConnector : Form
	{
		
		/// <summary>
		/// Public delegate field, not an event, so any holder can overwrite or clear it with a
		/// plain assignment; invoking it while it is still null throws NullReferenceException, so
		/// each call site must allow for the unassigned case.
		/// </summary>
		public ExchangeConnector.UpdateCallback ProcssUpdater;
		
		private Panel pnlViewConnector;
		
		private PictureBox pictureBox1;
		
		private Label label3;
		
		private Label label4;

		/// <summary>
		/// A DataGridViewComboBoxColumn only accepts cell values that appear in its Items or
		/// DataSource; a value outside that list raises the grid's DataError event when the cell is
		/// formatted or committed.
		/// </summary>
		private DataGridViewComboBoxColumn spColumn_typefield;

		private DataGridViewComboBoxColumn exchgColumn_typefield;

		private DataGridViewTextBoxColumn dgvcol_ChooseThisField;

		private WizardTabControl tabControlMain;
		
		private TabPage tabPage3;
		
		private ComboBox cmbImpExchType;

		private Label label13;

		private Label label18;
		
		private TextBox txtConnName;
		
		private Label label17;
		
		private Button tbConnPrev;

		private ComboBox cmbConnectionType;
		
		private Label label8;
		
		private TextBox txtNotes;
		
		private Label label7;
		
		private TabPage tabPage4;
		
		private GroupBox gbDispConn;
		
		private RadioButton radioButton3;

		private RadioButton radioButton4;

		private GroupBox groupSearchType;
		
		private Panel pnlWizButton;
		
		/// <summary>
		/// From here on, several controls are internal rather than private, so any class in the
		/// same assembly can read or set them directly, not only this form.
		/// </summary>
		internal GroupBox gbMailInbox;
		
		/// <summary>
		/// NumericUpDown.Value is a decimal kept between Minimum and Maximum (0 and 100 unless
		/// changed), so using it as a page count needs a cast, and a setting above Maximum is
		/// rejected rather than clamped.
		/// </summary>
		internal NumericUpDown nudMailPageSize;
		
		internal Label label23;
		
		internal Label mailLastLabel;
		
		internal GroupBox gbCsowSite;
		
		internal Label label26;
		
		/// <summary>
		/// DateTimePicker.Value is a full DateTime that includes a time of day, not only a calendar
		/// date.
		/// </summary>
		internal DateTimePicker dTPMailStartDate;
		
		internal GroupBox gbMailArchive;
		
		internal NumericUpDown nudMailPageSizeArch;
		
		internal CheckBox checkNoAttach;
		
		internal CheckBox chkMailReplace;
		
		internal CheckBox checkNoImg;
		
		internal CheckBox checkMailEncrypt;
		
		internal CheckBox checkDisableFola;
		
		internal CheckBox checkNoMeta;

		internal CheckBox checkBoxRenameFile;

		internal Label label14;

		internal Label label34;

		internal GroupBox gbCdocImprtMetaMain;

		internal Button btnAdvMapSearch;
		
		internal RadioButton radioCsearchAll;

		internal RadioButton radioCsearchEach;

		internal ComboBox cmbMailSite;

		internal Label label40;

		internal Label label41;

		internal NumericUpDown nUDCSWimpRollbackDays;

		internal ComboBox cmbSendTo;

		internal GroupBox gbMigration;

		internal NumericUpDown nudMigPageSize;

		internal Label label42;

		internal Label label6;
		
		private DateTimePicker dTPMailEndDate;
		
		private Label lblToDate;

		private ComboBox cmbmigMods;

		private Label label43;

		private GroupBox groupBox1;

		private Label label44;

		private Label label45;

		private Label label46;

		private TextBox textBox1;

		private TextBox textBox2;

		private TextBox textBox3;

		private Label label47;

		/// <summary>
		/// Together with the triple at spColumn_typefield, this begins 25 numbered triples
		/// (spColumn1 to spColumn25), each made of two combo box columns and one text box column.
		/// </summary>
		private DataGridViewComboBoxColumn spColumn1;

		private DataGridViewComboBoxColumn exchgColumn1;

		private DataGridViewTextBoxColumn chooseFieldColumn1;

		private DataGridViewComboBoxColumn spColumn2;

		private DataGridViewComboBoxColumn exchgColumn2;

		private DataGridViewTextBoxColumn chooseFieldColumn2;

		private DataGridViewComboBoxColumn spColumn3;

		private DataGridViewComboBoxColumn exchgColumn3;

		private DataGridViewTextBoxColumn chooseFieldColumn3;

		private DataGridViewComboBoxColumn spColumn4;

		private DataGridViewComboBoxColumn exchgColumn4;

		private DataGridViewTextBoxColumn chooseFieldColumn4;

		private DataGridViewComboBoxColumn spColumn5;

		private DataGridViewComboBoxColumn exchgColumn5;

		private DataGridViewTextBoxColumn chooseFieldColumn5;

		private DataGridViewComboBoxColumn spColumn6;

		private DataGridViewComboBoxColumn exchgColumn6;

		private DataGridViewTextBoxColumn chooseFieldColumn6;

		private DataGridViewComboBoxColumn spColumn7;

		private DataGridViewComboBoxColumn exchgColumn7;

		private DataGridViewTextBoxColumn chooseFieldColumn7;

		private DataGridViewComboBoxColumn spColumn8;

		private DataGridViewComboBoxColumn exchgColumn8;

		private DataGridViewTextBoxColumn chooseFieldColumn8;

		private DataGridViewComboBoxColumn spColumn9;

		private DataGridViewComboBoxColumn exchgColumn9;

		private DataGridViewTextBoxColumn chooseFieldColumn9;

		private DataGridViewComboBoxColumn spColumn10;

		private DataGridViewComboBoxColumn exchgColumn10;

		private DataGridViewTextBoxColumn chooseFieldColumn10;

		private DataGridViewComboBoxColumn spColumn11;

		private DataGridViewComboBoxColumn exchgColumn11;

		private DataGridViewTextBoxColumn chooseFieldColumn11;

		private DataGridViewComboBoxColumn spColumn12;

		private DataGridViewComboBoxColumn exchgColumn12;

		private DataGridViewTextBoxColumn chooseFieldColumn12;

		private DataGridViewComboBoxColumn spColumn13;

		private DataGridViewComboBoxColumn exchgColumn13;

		private DataGridViewTextBoxColumn chooseFieldColumn13;

		private DataGridViewComboBoxColumn spColumn14;

		private DataGridViewComboBoxColumn exchgColumn14;

		private DataGridViewTextBoxColumn chooseFieldColumn14;

		private DataGridViewComboBoxColumn spColumn15;

		private DataGridViewComboBoxColumn exchgColumn15;

		private DataGridViewTextBoxColumn chooseFieldColumn15;

		private DataGridViewComboBoxColumn spColumn16;

		private DataGridViewComboBoxColumn exchgColumn16;

		private DataGridViewTextBoxColumn chooseFieldColumn16;

		private DataGridViewComboBoxColumn spColumn17;

		private DataGridViewComboBoxColumn exchgColumn17;

		private DataGridViewTextBoxColumn chooseFieldColumn17;

		private DataGridViewComboBoxColumn spColumn18;

		private DataGridViewComboBoxColumn exchgColumn18;

		private DataGridViewTextBoxColumn chooseFieldColumn18;

		private DataGridViewComboBoxColumn spColumn19;

		private DataGridViewComboBoxColumn exchgColumn19;

		private DataGridViewTextBoxColumn chooseFieldColumn19;

		private DataGridViewComboBoxColumn spColumn20;

		private DataGridViewComboBoxColumn exchgColumn20;

		private DataGridViewTextBoxColumn chooseFieldColumn20;

		private DataGridViewComboBoxColumn spColumn21;

		private DataGridViewComboBoxColumn exchgColumn21;

		private DataGridViewTextBoxColumn chooseFieldColumn21;

		private DataGridViewComboBoxColumn spColumn22;

		private DataGridViewComboBoxColumn exchgColumn22;

		private DataGridViewTextBoxColumn chooseFieldColumn22;

		private DataGridViewComboBoxColumn spColumn23;

		private DataGridViewComboBoxColumn exchgColumn23;

		private DataGridViewTextBoxColumn chooseFieldColumn23;

		private DataGridViewComboBoxColumn spColumn24;

		private DataGridViewComboBoxColumn exchgColumn24;

		private DataGridViewTextBoxColumn chooseFieldColumn24;

		private DataGridViewComboBoxColumn spColumn25;

		private DataGridViewComboBoxColumn exchgColumn25;

		private DataGridViewTextBoxColumn chooseFieldColumn25;

		/// <summary>
		/// A BackgroundWorker runs DoWork on a thread-pool thread, so controls on this form may be
		/// touched only from ProgressChanged or RunWorkerCompleted, which are raised back on the UI
		/// thread when the worker is started from it; calling RunWorkerAsync while it is busy
		/// throws InvalidOperationException.
		/// </summary>
		private BackgroundWorker ExchangeConnector_Load1;
		
		private TabPage tabPage7;
		
		private Panel pnlSummaryDash;

		private Label toolDash;

		private ComboBox toolSiteConn;

		private Label toolSiteLbl;

		private ComboBox cmbDocLib;

		private Button btnRefreshSites;

		private Label toolDocLbl;

		private TextBox toolDocLib;

		private Label label48;

		private Label label49;

		private Label toolLogLab;

		private TextBox toolLogLbl;

		private Label label50;
		
		private TabPage tabPageStatus;

		private Panel panelStatus;
		
		private Label label1;

		private ComboBox comboBox1;

		private ComboBox comboBox2;

		private Label label2;

		private ComboBox comboBox3;

		private TextBox textBox4;

		private Label label22;

		private RadioButton radioButton1;

		private RadioButton radioButton2;

		private TabPage tabPage1;

		private Panel panelFolderSchemaPath;

		private Label label5;

		private CheckBox checkBox1;

		private Label label9;

		private OneClickDataGrid oneClickDataGrid1;

		/// <summary>
		/// SaveFileDialog.FileName is only meaningful after ShowDialog returns DialogResult.OK; on
		/// cancel it keeps whatever value it had before.
		/// </summary>
		private SaveFileDialog saveFileDialog1;

		private Button btnMigCreateSchema;

		private Button btnMigrate;

		private Button btnSaveMapConfig;

		private Button btnResetExchange;

		private Panel panel12;
		
		/// <summary>
		/// TreeView and ListView nodes and items pick their icons by index or key from an assigned
		/// ImageList, so reordering its images changes which icon each of those entries shows.
		/// </summary>
		private ImageList imageList1;
		
		/// <summary>
		/// A single ToolTip component serves many controls, each registered through SetToolTip with
		/// its own text.
		/// </summary>
		private ToolTip toolTip1;

		private TabPage tabPage2;

		private PictureBox pictureBox2;
		
		private TabPage tabPage5;

		private WizardTabControl tabControlSettings;
		
		private TabPage tabPage6;
		
		private TabPage tabPage8;
		
		private Panel pnlCSProps;

		private CheckBox checkSelAllCS;
		
		private CheckBox chkCSUPBgClose;
		
		private CheckBox chkCSUPBg;
		
		private CheckBox checkCSImpSummary;
		
		private CheckBox checkImpSummary;
		
		private CheckBox checkPdfNaming;
		
		private CheckBox checkMailMeta;

		private CheckBox checkLog;
		
		private CheckBox checkBoxCSOOver;
		
		private CheckBox checkCSMailImprtRollover;
		
		private CheckBox checkMailImprtRollOver;

		private CheckBox checkBox2;

		private CheckBox checkBox3;

		private RadioButton rbtnCSSite;

		private RadioButton rbtnCSOS;
		
		private TabPage tabPage9;
		
		private Panel pnlMailArchive;

		private RadioButton radioButton5;

		private RadioButton radioButton6;

		private RadioButton radioButton7;

		private Label label10;

		private Label label11;
		
		private TabPage tabPage10;

		private Label label12;

		private Label label15;

		private Label label16;

		private Label label19;
		
		private ComboBox cmbCrawlType;

		private Label label20;
		
		private ComboBox CBoxCSDocLibrary;

		private Button btnDiscover;
		
		private TreeGridColumn colFolderPathInExch;
		
		private TreeGridColumn colFolderPathInSP;

		/// <summary>
		/// Check box cells hold bool values (or CheckState when ThreeState is set), and a click is
		/// not committed to the cell value until the cell leaves edit mode or CommitEdit is called,
		/// so CellValueChanged can lag one click behind.
		/// </summary>
		private DataGridViewCheckBoxColumn ChooseColumn;

		private Label label21;

		private Label label24;
		
		/// <summary>
		/// ListView column headers are shown only when the list's View is Details; in the other
		/// views these columns stay hidden.
		/// </summary>
		private ColumnHeader chdrErrorList;

		private ColumnHeader chdrItemList;

		private Label label25;
		
		private Label label27;

		private Panel pnlMigration;
		
		private RadioButton rbtnSite;

		private RadioButton rbtnOneDrive;

		private Label label28;
		
		private Panel oneClickAction;
		
		private Panel pnlDiscoverLoad;
		
		private Button btnCancelSummary;

		private ProgressBar discProgBar;

		private Label discStatusLabel;

		private TreeView trvDiscoveredItems;

		private Button btnEditMapping;

		private Panel panel2;

		private Panel panel3;
		
		private TreeGridView trGridFolderMapping;
		
		private Label label30;

		private ComboBox cmbImpSite;
		
		private TabPage tabPage11;
		
		private ImageList il;
		
		private Panel panelin5;

		private Label imp5StatusLabel1;

		private TextBox txtFilter;

		private Label label29;

		private Button btnCreateOSSchema;

		private ComboBox comboBox4;

		private Label label32;

		private TextBox txtNodes;

		private Label label33;
		
		/// <summary>
		/// ErrorProvider shows an icon next to a control after SetError is called with non-empty
		/// text, and clears it when SetError is called with an empty string.
		/// </summary>
		private ErrorProvider errorProvider1;

		private Label label31;

		private ImageList imageList2;
		
		private Panel panelBtmAction;
		
		private Panel panel1;

		private TreeView trvSPExchangeItems;
		
		private Panel panelNoDuplicateProps;

		private Label label35;

		private TextBox textBox5;

		private Label label36;
		
		private TreeGridColumn colFolderPath;

		private TreeGridColumn colFolderPath2;

		private DataGridViewCheckBoxColumn select;

		private Panel panelSearch;

		/// <summary>
		/// WinForms radio buttons exclude each other only among siblings of the same parent
		/// container, so a pair like this acts as one choice only while both share a parent.
		/// </summary>
		private RadioButton rbtnOr;

		private RadioButton rbtnAnd;

		private Label label37;

		private TabPage tabPage12;
		
		private Panel panelNewClickOnce;

		private Button button1;

		private ComboBox comboBox5;
		
		private Label label38;

		private Button button2;

		private Button button3;

		private Button button4;

		private Button button5;

		private DataGridView dataGridView1;

		private DataGridView dataGridView2;

		private DataGridView dataGridView3;

		private DataGridView dataGridView4;

		private RadioButton radioButtonNTWD;

		/// <summary>
		/// Like the other radio button pairs, these two are exclusive only if they share a
		/// container; checking one in a different parent leaves the other as it was.
		/// </summary>
		private RadioButton radioButtonSPOA;

		private Label label39;

		private RadioButton radioButton8;

		private RadioButton radioButton9;

		private Button button6;

		private Panel pnlExchDashboard;

		private Panel panel4;

		private Panel panel5;

		private Panel panel6;

		private Panel panel7;

		private RadioButton radioButton10;

		private RadioButton radioButton11;

		private Panel panel8;

		/// <summary>
		/// This ListView, with the two column headers declared next, shows those columns only in
		/// Details view.
		/// </summary>
		private ListView listView1;

		private ColumnHeader columnHeader1;

		private ColumnHeader columnHeader2;

		private Panel panel9;

		private Button button7;

		private Button button8;

		private Button button9;

		private Panel panel10;

		private Panel panel11;

		private CheckBox checkBox4;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;

		private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn1;

		private DataGridViewImageColumn dataGridViewImageColumn1;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;

		private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn2;

		private DataGridViewImageColumn dataGridViewImageColumn2;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;

		private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn3;

		private DataGridViewImageColumn dataGridViewImageColumn3;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn11;

		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn12;

		private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn4;

		private DataGridViewImageColumn dataGridViewImageColumn4;

		private TabPage tabPage13;

		private TreeView treeView1;

		private Panel panel13;

		private RadioButton radioButton12;

		private RadioButton radioButton13;

		private Label label51;

		private Button button10;
		
		/// <summary>
		/// A reference-type auto-property with no initializer, so it stays null until assigned;
		/// reading Count or iterating before then throws NullReferenceException.
		/// </summary>
		public List<Microsoft.Exchange.WebServices.Data.Folder> folderColl { get; set; }

		
		/// <summary>
		/// Holds Exchange Web Services items and starts out null like folderColl, so it must be
		/// assigned before it is enumerated.
		/// </summary>
		public List<Microsoft.Exchange.WebServices.Data.Item> itemColl { get; set; }

		
		public GetXmlDetails taskDetails { get; set; }
		
		/// <summary>
		/// Defaults to false until set, so a form opened without an assignment behaves as if it is
		/// not in edit mode.
		/// </summary>
		public bool isEditMode { get; set; }

		
		public string treeSelectedNode { get; set; }
		
		public string logFolder { get; set; }
		
		public PublishAuthTypes authSettings { get; set; }
		
		/// <summary>
		/// Defaults to 0 until assigned, which is also a valid first index, so an unset value
		/// cannot be told apart from a real selection of the first node.
		/// </summary>
		public int nodeIndex { get; set; }
		
		/// <summary>
		/// Starts null rather than as an empty list, so adding to it before assignment throws.
		/// </summary>
		public List<string> folderTypesSelected { get; set; }

		
		public string SearchQueryName { get; set; }
		
		/// <summary>
		/// Starts null until assigned; comparing it with Equals on the instance throws while it is
		/// null, whereas string.Equals or the == operator does not.
		/// </summary>
		public string exchgConnType { get; set; }
	}
}
