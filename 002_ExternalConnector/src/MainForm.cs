/*
 * Runs a nine-page wizard that builds a SQL select statement for the connected database. The user
 * picks tables, join conditions, filter values, columns, aggregates, grouping and sort order, and
 * each page's Next handler fills the controls of the page after it. Choices gather in static
 * fields: table names in tables and queryTables, join text fragments in columnconditionlist (kept
 * index-aligned with leftTables and joinDetails), the filter in where, and columns in
 * selectedcolumns and columnListOrderBy. On the summary page a BackgroundWorker runs one of three
 * builders (MySQL, Oracle or provider 1, or the bracketed default). The chosen builder joins these
 * pieces into generatedQuery and a count query, has interfaceclass check the syntax and count the
 * rows, then stores FinalQuery. Because that state is static, a new instance sees the last
 * selections, and RestoreSelections shows them again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Windows.Application;

namespace ExternalConnector
{
    /// <summary>
    /// MainForm is the query builder wizard: it lists the tables and views of the connected database,
    /// lets the user merge them, filter records, select columns, aggregate, group and sort the result,
    /// and shows a summary and the final query with the number of matching records.
    /// </summary>
    public class MainForm : System.Windows.Forms.Form
    {
        #region controls
        /// <summary>
        /// Leftcmb and RightCmb are parallel arrays indexed by join position. createRelation reads
        /// each Leftcmb entry's Name as a table name and its Text as a column name, and removecombo
        /// takes entries 1 up to tables.Count off Filterpanel.
        /// </summary>
        private ComboBox[] Leftcmb;
        private TextBox[] RightCmb;
        private ImageList imageList1;
        private Panel panel1;
        private Panel panel2;
        /// <summary>
        /// Pages are added to this control in a fixed order, so SelectedIndex means 0 table list, 1
        /// merge, 2 filter, 3 columns, 4 aggregate, 5 group by, 6 order by, 7 summary, 8 final
        /// query. The handlers that jump straight to 2, 3 or 7 rely on that order.
        /// </summary>
        private WizardTabControl tabControl1;
        private TabPage tbllist;
        private Button button10;
        private Label label2;
        private Label label4;
        private Label label3;
        private Button button3;
        private Button button2;
        private Button button1;
        private TreeView addedtabletree;
        private TreeView sourcetabeltree;
        private TabPage tblcolumn;
        private Button button5;
        private Button button7;
        private Label label5;
        private Label label6;
        private Label label7;
        private Button button8;
        private Button button9;
        /// <summary>
        /// Keeps a single root whose text switches between "Default: All Columns" and "Columns".
        /// Its children are the selected, already qualified column expressions that
        /// selectedColumnsFill copies into selectedcolumns.
        /// </summary>
        public TreeView addedcolumntree;
        /// <summary>
        /// Holds one top-level node per added table, in the order of the tables list, with that
        /// table's columns as children. FillTreeView(string, int) finds the table node by that
        /// position, so nodes and list must stay in step.
        /// </summary>
        public TreeView basecolumntree;
        private TabPage tblcolumnmapping;
        private Button button4;
        private Button btnadd;
        private Button button12;
        private Label label9;
        private TabPage tblquery;
        private Label label8;
        private Button button14;
        private Button button13;
        /// <summary>
        /// Shows generatedQuery after a build. FinalQuery is then read back from its trimmed text,
        /// so other code gets exactly what this box shows.
        /// </summary>
        private TextBox txtfinalquery;
        private Label lblSqlDesc;
        private Label lblHeadernew;
        private PictureBox pictureBox1;
        private TextBox textBoxError;
        private TabPage tblSummary;
        private Button btnSummaryNext;
        private Button btnSummaryBack;
        private TabPage Filter;
        private Panel panel5;
        private Button btnvalues;
        private Label label12;
        private Button button6;
        private Button button11;
        private Panel Filterpanel;
        private Label label11;
        private Label label10;
        private ComboBox drpRightTable;
        private ComboBox drpLeftTable;
        private ComboBox drpRightColumn;
        private ComboBox drpLeftColumn;
        private Label label16;
        private Label label15;
        private Panel panel4;
        private Label label17;
        private RadioButton rdbRightJoin;
        private RadioButton rdbLeftJoin;
        private RadioButton rdbInnerJoin;
        private ComboBox cmbFilter;
        private Label label18;
        private ComboBox cmbfiltervalue;
        private Label label1;
        private Label label14;
        private Label label13;
        private ComboBox cmbfiltercolumn;
        private ComboBox cmbfiltertable;
        private ToolTip toolTip1;
        /// <summary>
        /// Read-only. It only ever shows the entries of columnconditionlist with their leading
        /// whitespace trimmed, and it is cleared and refilled on each Add rather than edited in
        /// place.
        /// </summary>
        private RichTextBox joinRichTxt;
        /// <summary>
        /// Mirrors the static where clause after each Add or reset of a filter condition.
        /// </summary>
        private RichTextBox txtfilter;
        private Button button15;
        private DataGridView summaryGrid;
        private Panel panel6;
        private RadioButton rdbJoinAnd;
        private Label label19;
        private RadioButton rdbJoinOr;
        /// <summary>
        /// Runs the query builders off the UI thread. This is why those builders send every control
        /// access through Invoke whenever InvokeRequired is true.
        /// </summary>
        private BackgroundWorker textBackgroundWorker;
        private Button button16;
        private Button button17;
        private Button button18;
        private Button button19;
        private Button button20;
        private Panel panel7;
        private Label label20;
        /// <summary>
        /// The marquee bar lives inside panel7. DoWork makes that panel visible, and each builder
        /// hides it again on both its success path and its catch path.
        /// </summary>
        private ProgressBar progressBar1;
        private TabPage sumavg;
        private Button button21;
        private Button button22;
        private Button button23;
        /// <summary>
        /// showcolumn reads the cells of this grid by position: 0 is the column expression, 1 the
        /// aggregate function picked from the combo list, 2 the alias.
        /// </summary>
        private DataGridView grdAggregate;
        private TabPage order;
        private TabPage group;
        /// <summary>
        /// Cells are read by position: 0 is the expression, 1 the Sort Type ("Ascending" or
        /// "Descending"), 2 the Sort Order number that checkSortOrder validates and showcolumn
        /// sorts by.
        /// </summary>
        private DataGridView grdSorting;
        private Button button24;
        private Button button25;
        private Button button26;
        /// <summary>
        /// Cell 0 holds the expression and cell 1 a check box. showcolumn compares the check box
        /// value's text with "True" to decide whether the column goes into Group By.
        /// </summary>
        private DataGridView grdGroupBy;
        private Button button27;
        private Button button28;
        private Button button29;
        private Button button30;
        private Button button31;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewCheckBoxColumn Groups;
        private DataGridViewTextBoxColumn Expression;
        private DataGridViewComboBoxColumn Aggregate;
        private DataGridViewTextBoxColumn Alias;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewComboBoxColumn dataGridViewComboBoxColumn2;
        private DataGridViewTextBoxColumn SortOrderColumn;
        #endregion

        #region variables
        private string _ConnectionString;
        private int _providerIndex;
        private string _connectionType;
        /// <summary>
        /// Static, so the last built query outlives this form. RestoreSelections puts it back into
        /// txtfinalquery when a new MainForm is created.
        /// </summary>
        private static string _FinalQuery;
        private string _DataBaseName;
        /// <summary>
        /// Filled only by the two-column branch of FillTreeView. Tables of the dbo schema are
        /// stored here by bare name; tables of any other schema go to customSchemaTables as
        /// schema.table.
        /// </summary>
        private List<string> _customSchemaTables;
        private List<string> _dboSchemaTables;
        public string ConnectionString { get { return _ConnectionString; } set { _ConnectionString = value; } }
        public int providerIndex { get { return _providerIndex; } set { _providerIndex = value; } }
        public string connectionType { get { return _connectionType; } set { _connectionType = value; } }
        public static string FinalQuery { get { return _FinalQuery; } set { _FinalQuery = value; } }
        public string DataBaseName { get { return _DataBaseName; } set { _DataBaseName = value; } }
        public List<string> customSchemaTables { get { return _customSchemaTables; } set { _customSchemaTables = value; } }
        public List<string> dboSchemaTables { get { return _dboSchemaTables; } set { _dboSchemaTables = value; } }

        /// <summary>
        /// Names of the added tables in the order of the added-tables tree, taken from the node
        /// text and so already wrapped in brackets for some providers. Being static, they survive
        /// into the next MainForm, where RestoreSelections adds them back to the tree.
        /// </summary>
        public static List<string> tables = new List<string>();
        private static List<string> columnlist = new List<string>();
        /// <summary>
        /// Text of the parent table node of the column last dragged or clicked. The drop handler
        /// and button9_Click prefix the column name with it.
        /// </summary>
        private static string sel = "";
        /// <summary>
        /// Qualified column expressions chosen on the column page. When the list is empty, the
        /// builders select every column of the first table.
        /// </summary>
        public static List<string> selectedcolumns = new List<string>();
        /// <summary>
        /// Tables the builders put in the FROM part. Index 0 is also the table used for "select
        /// table.*" when no columns are chosen.
        /// </summary>
        private static List<string> queryTables = new List<string>();
        /// <summary>
        /// One join fragment per entry. Each starts with a line break and, outside MySQL, usually
        /// ends with a comma and a line break; entry k pairs with leftTables[k]. The builders
        /// concatenate the entries in order to form the FROM part.
        /// </summary>
        public static List<string> columnconditionlist = new List<string>();
        /// <summary>
        /// Scratch text for the join fragment being built. createNewRelation only builds a new
        /// fragment while this is empty, and clears it again once the fragment is stored.
        /// </summary>
        private static string firstquery = "";
        private static string nextnext = "";
        /// <summary>
        /// Filter clause built up step by step. It stays empty until the first condition, then
        /// starts with " Where ", and each later condition is appended after the OR or AND chosen
        /// in cmbFilter.
        /// </summary>
        public static string where = "";
        /// <summary>
        /// FROM part assembled by the builders from queryTables and columnconditionlist, rebuilt
        /// from empty on every run.
        /// </summary>
        private static string tableTree = "";
        private static string generatedQuery = "";
        /// <summary>
        /// Shares the FROM and WHERE text of generatedQuery but has no column list, grouping or
        /// ordering, because it only feeds the row count.
        /// </summary>
        private static string countQueryText = "";
        /// <summary>
        /// columnClause, groupByClause and sortOrderClause are set by showcolumn. The last two stay
        /// empty unless at least one aggregate function is chosen.
        /// </summary>
        private static string columnClause = "";
        private static string groupByClause = "";
        private static string sortOrderClause = "";
        /// <summary>
        /// The last filter value, with single quotes doubled, and the column it was picked from, as
        /// set by cmbfiltervalue_SelectedIndexChanged.
        /// </summary>
        private static string value = "";
        private static string columname = "";
        private static List<string> valuelist = new List<string>();
        /// <summary>
        /// A copy of selectedcolumns whose count decides, in every builder, between "select
        /// table.*" and an explicit column list built by showcolumn.
        /// </summary>
        private static List<string> columnListOrderBy = new List<string>();
        private static int joinCount = 0;
        /// <summary>
        /// joinDetails records the left/right table pair behind each stored fragment. A second
        /// condition between the same pair is appended to the existing fragment instead of opening
        /// a new join.
        /// </summary>
        public static JoinMapping joinMapping = new JoinMapping();
        public static List<JoinMapping> joinDetails = new List<JoinMapping>();
        /// <summary>
        /// joinPreviewDetails gains one JoinMapping per Add with two different tables. Each carries
        /// both tables and columns plus the join type and operator, and btJoinPreview_Click passes
        /// the list to the JoinPreview dialog.
        /// </summary>
        public static JoinMapping joinPreview = new JoinMapping();
        public static List<JoinMapping> joinPreviewDetails = new List<JoinMapping>();
        /// <summary>
        /// Left table of each stored fragment, at the same index as in columnconditionlist.
        /// createNewRelation uses it to chain a new join onto a fragment that already names that
        /// table.
        /// </summary>
        public static List<string> leftTables = new List<string>();
        public static Pelvera.Common.Logger.LogManager DBLogger { get { return SPDataCopy.Logger; } }

        /// <summary>
        /// Every database call (table lists, columns, data types, relations, filter values, syntax
        /// check, row count) goes through this one instance.
        /// </summary>
        private interfaceclass _oInterfaceClass = new interfaceclass();
        private System.ComponentModel.IContainer components = null;
        #endregion

        #region default constructor
        /// <summary>
        /// Receives the connection string, a provider index (1 sends tables and queries down the
        /// schema-grouped, double-quote path), a database name (used as the qualifier in MySQL
        /// text) and a task type ("dbtosp" or "dbtosplibrary", compared case-insensitively) that
        /// picks which table list FillTreeView loads.
        /// </summary>
        public MainForm(string connString, int dataproviderIndex, string dbName, string taskType)
        {
            //default initial constructor
            InitializeComponent();
            // Only leftTables is reset here. tables, selectedcolumns, where, columnconditionlist
            // and FinalQuery keep the values of an earlier instance and are shown again by
            // RestoreSelections below.
            leftTables = new List<string>();
            string appDataPath = string.Empty;
            DataBaseName = dbName;
            // The config folder lives under the machine-wide application data folder and is
            // created if missing. settings.xml inside it is only read if it already exists.
            string appDataFile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
            if (!System.IO.Directory.Exists(appDataFile))
            {
                System.IO.Directory.CreateDirectory(appDataFile);
            }

            string appDataXmlFile = string.Format("{0}\\settings.xml", appDataFile);

            // With no settings file, log output goes to a folder under the shared documents
            // folder.
            if (!System.IO.File.Exists(appDataXmlFile))
            {
                appDataPath = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
            }
            else
            {
                XDocument xDoc = XDocument.Load(appDataXmlFile);

                // Every AppdataFolder element is visited, so the Location of the last one wins. An
                // element without Location makes .Value throw; that is logged and the path keeps
                // its previous value.
                IEnumerable<XElement> cdElements = xDoc.Descendants("AppdataFolder");
                foreach (XElement words in cdElements)
                {
                    try
                    {
                        appDataPath = string.Format("{0}", words.Element("Location").Value);
                    }
                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "AppDataFolderRead", ex.Message);
                    }

                }

            }

            // An empty path, whether the settings gave none or every read failed, falls back to
            // ConnectorParent.AppDataPath().
            if (string.IsNullOrEmpty(appDataPath))
            {
                appDataPath = ConnectorParent.AppDataPath();
            }
            // The folder must exist because the ErrorLog path set below sits inside it.
            if (!System.IO.Directory.Exists(appDataPath))
            {
                System.IO.Directory.CreateDirectory(appDataPath);
            }
            // Runs after InitializeComponent because it adds nodes under the root nodes of
            // addedtabletree and addedcolumntree, which are created there.
            RestoreSelections();
            SPDataCopy.LogFileType = Pelvera.Windows.Application.Logging.LogFileType.log;

            SPDataCopy.Logger.ProductLongName = "External Data Connector for SharePoint";
            SPDataCopy.Logger.ProductName = "ExternalDataConnector";
            SPDataCopy.Logger.GatewaySignalName = "External Data Connector Gateway";
            SPDataCopy.Logger.ProductVersion = Product.Version;

            // Error logs go to an ErrorLog folder beneath the resolved path. Logger settings are
            // made before the first WriteToLog call just below.
            SPDataCopy.Logger.ErrorLogPath = appDataPath + "\\" + "ErrorLog";
            SPDataCopy.Logger.WriteToLog("Query Builder Start", "", "");
            // cmbFilter offers "OR" then "AND", so index 0 makes OR the default link between
            // filter conditions.
            cmbFilter.SelectedIndex = 0;
            // Connection settings are stored last. FillTreeView reads them only at Load, which
            // comes after construction.
            ConnectionString = connString;
            providerIndex = dataproviderIndex;
            connectionType = taskType;

        }
        #endregion

        /// <summary>
        /// Loads the table tree when the form first loads. Any failure is only logged, and the tree
        /// then keeps whatever nodes it has.
        /// </summary>
        private void MainForm_Load(object sender, EventArgs e)
        {
            try
            {
                FillTreeView();
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "MainForm_load", ex.Message);
            }
        }

        //fills the left tree with all the tables and views of the database
        private void FillTreeView()
        {
            // Builds the tree of selectable tables from the rows returned by interfaceclass. Its
            // layout depends on the connection: file databases, MySQL and single-column results
            // give a flat list under the root, while Oracle and provider 1 group tables under
            // schema nodes, so table nodes sit at level 1 or level 2.
            try
            {
                // The root node carries Tag "RootDB" and the folder image. Table nodes get image 1
                // and Tag "Tables", and schema nodes carry their schema name as Tag, which is what
                // CheckTreeExist matches on.
                sourcetabeltree.ImageList = imageList1;
                sourcetabeltree.Nodes.Clear();
                sourcetabeltree.Nodes.Add("Tables/Views");
                sourcetabeltree.Nodes[0].ImageIndex = 0;
                sourcetabeltree.Nodes[0].SelectedImageIndex = 0;
                sourcetabeltree.Nodes[0].Tag = "RootDB";

                //GetDBNames returns the tables and views of the connected database
                DataTable DB = new DataTable();
                // Any task type other than these two leaves DB as an empty table with no columns.
                // Only the root node is then added, and the final selection of Nodes[0].Nodes[0]
                // throws into the catch below.
                if (connectionType.ToLower() == "dbtosp")
                {
                    DB = _oInterfaceClass.GetDBNames(ConnectionString, providerIndex);
                }
                else if (connectionType.ToLower() == "dbtosplibrary")
                {
                    DB = _oInterfaceClass.GetLibraryDBNames(ConnectionString, providerIndex);
                }
                //then depending upon the database type appropriate nodes will be filled in left tree
                if (ConnectionString.ToLower().Contains("*.mdb") || ConnectionString.ToLower().Contains("*.accdb") || ConnectionString.ToLower().Contains("*.dbf") || ConnectionString.ToLower().Contains("*.db"))
                {
                    foreach (DataRow rows in DB.Rows)
                    {
                        if (rows["Table_Type"].ToString().ToLower() != "system table")
                        {
                            TreeNode tnode1 = sourcetabeltree.Nodes[0].Nodes.Add(rows["Table_Name"].ToString());
                            tnode1.Tag = "Tables";
                            tnode1.ImageIndex = 1;
                            tnode1.SelectedImageIndex = 1;

                        }
                    }
                }
                else if (ConnectionString.ToLower().Contains("mysql odbc"))
                {
                    // MySQL rows carry the table name in column 0. Exactly one node is added per
                    // row, so Nodes[rows] is the node just added.
                    for (int rows = 0; rows < DB.Rows.Count; rows++)
                    {
                        sourcetabeltree.Nodes[0].Nodes.Add(DB.Rows[rows][0].ToString());
                        sourcetabeltree.Nodes[0].Nodes[rows].Tag = "Tables";
                        sourcetabeltree.Nodes[0].Nodes[rows].ImageIndex = 1;
                        sourcetabeltree.Nodes[0].Nodes[rows].SelectedImageIndex = 1;

                    }
                }
                else if (ConnectionString.ToLower().Contains("oracle"))
                {
                    // Oracle rows carry the schema in column 0 and the table in column 1. A schema
                    // node is created once and reused for later rows, so rows (HR, EMP) and (HR,
                    // DEPT) give one HR node with two table children.
                    for (int rows = 0; rows < DB.Rows.Count; rows++)
                    {
                        CheckTreeExist obj = new CheckTreeExist();
                        obj.schemaName = DB.Rows[rows][0].ToString();
                        IEnumerable<TreeNode> SearchDtls = sourcetabeltree.Nodes[0].Nodes.Cast<TreeNode>().Where(obj.isSchemaAlreadyExist);
                        TreeNode node = null;
                        if (SearchDtls.ToList().Count == 0)
                        {
                            node = sourcetabeltree.Nodes[0].Nodes.Add(obj.schemaName);
                        }
                        else
                        {
                            node = SearchDtls.ToList()[0];

                        }
                        node.Tag = obj.schemaName;
                        node.ImageIndex = 1;
                        node.SelectedImageIndex = 1;
                        TreeNode tnode = node.Nodes.Add(DB.Rows[rows][1].ToString());
                        tnode.Tag = "Tables";
                        tnode.ImageIndex = 1;
                        tnode.SelectedImageIndex = 1;
                    }
                }
                else
                {
                    // Provider 1 skips to the schema-grouped layout in the else branch; every
                    // other provider gets a flat list.
                    if (providerIndex != 1)
                    {
                        //only table name is selected in library table to SP library so only one column will be there all other conditions the
                        //data will be filled with two columns
                        if (DB.Columns.Count == 1)
                        {
                            for (int rows = 0; rows < DB.Rows.Count; rows++)
                            {
                                sourcetabeltree.Nodes[0].Nodes.Add(DB.Rows[rows][0].ToString());
                                sourcetabeltree.Nodes[0].Nodes[rows].Tag = "Tables";
                                sourcetabeltree.Nodes[0].Nodes[rows].ImageIndex = 1;
                                sourcetabeltree.Nodes[0].Nodes[rows].SelectedImageIndex = 1;

                            }
                        }
                        else
                        {
                            //the data will be combination of schema and table name and if both dbo and more than one schema data
                            //exists this will create the combination by [Schemaname].[tablename]
                            dboSchemaTables = new List<string>();
                            // Flat list from schema/table pairs. Tables of the dbo schema appear
                            // by bare name, others as [schema].[table]. One node is added per row,
                            // which keeps Nodes[rows] pointing at the new node.
                            customSchemaTables = new List<string>();
                            for (int rows = 0; rows < DB.Rows.Count; rows++)
                            {
                                //if it contains dbo store it in dboschematable
                                if (DB.Rows[rows][0].ToString().ToLower() == "dbo")
                                {
                                    sourcetabeltree.Nodes[0].Nodes.Add(DB.Rows[rows][1].ToString());
                                    sourcetabeltree.Nodes[0].Nodes[rows].Tag = "Tables";
                                    sourcetabeltree.Nodes[0].Nodes[rows].ImageIndex = 1;
                                    sourcetabeltree.Nodes[0].Nodes[rows].SelectedImageIndex = 1;

                                    dboSchemaTables.Add(DB.Rows[rows][1].ToString());
                                }
                                else
                                {
                                    // For a row (sales, orders) the node text is
                                    // "[sales].[orders]" and customSchemaTables receives
                                    // "sales.orders".
                                    sourcetabeltree.Nodes[0].Nodes.Add(string.Format("[{0}].[{1}]", DB.Rows[rows][0].ToString(), DB.Rows[rows][1].ToString()));
                                    sourcetabeltree.Nodes[0].Nodes[rows].Tag = "Tables";
                                    sourcetabeltree.Nodes[0].Nodes[rows].ImageIndex = 1;
                                    sourcetabeltree.Nodes[0].Nodes[rows].SelectedImageIndex = 1;

                                    customSchemaTables.Add(string.Format("{0}.{1}", DB.Rows[rows][0].ToString(), DB.Rows[rows][1].ToString()));
                                }
                            }
                        }
                    }
                    else
                    {
                        // Same schema grouping as the Oracle branch: one node per schema with its
                        // tables as level-2 children, matched through CheckTreeExistDBO.
                        for (int rows = 0; rows < DB.Rows.Count; rows++)
                        {
                            CheckTreeExistDBO obj = new CheckTreeExistDBO();
                            obj.schemaName = DB.Rows[rows][0].ToString();
                            IEnumerable<TreeNode> SearchDtls = sourcetabeltree.Nodes[0].Nodes.Cast<TreeNode>().Where(obj.isSchemaAlreadyExist);
                            TreeNode node = null;
                            if (SearchDtls.ToList().Count == 0)
                            {
                                node = sourcetabeltree.Nodes[0].Nodes.Add(obj.schemaName);
                            }
                            else
                            {
                                node = SearchDtls.ToList()[0];
                            }
                            node.Tag = obj.schemaName;
                            node.ImageIndex = 1;
                            node.SelectedImageIndex = 1;
                            TreeNode tnode = node.Nodes.Add(DB.Rows[rows][1].ToString());
                            tnode.Tag = "Tables";
                            tnode.ImageIndex = 1;
                            tnode.SelectedImageIndex = 1;

                        }
                    }
                }


                // Preselects the first child of the root so the Add button works without a click
                // first. With no tables this index throws and the catch logs it.
                sourcetabeltree.SelectedNode = sourcetabeltree.Nodes[0].Nodes[0];
                sourcetabeltree.Select();
                sourcetabeltree.ExpandAll();

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "FillTreeView", ex.Message);
            }

        }
        //on mouseDown this will drag and drop the item we wish to copy
        //the root node is excluded
        private void sourcetabletree_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // Starts a drag only for nodes below the root, carrying the node text as string data.
            try
            {
                TreeNode tnode = (TreeNode)e.Item;
                if (tnode.Level > 0)
                {
                    DoDragDrop(tnode.Text, DragDropEffects.Move);
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "sourcetabletree_ItemDrag()", ex.Message);
            }
        }
        //just drag the data and represents the copy
        private void addedtabletree_DragEnter(object sender, DragEventArgs e)
        {
            try
            {

                // Only string payloads are accepted, matching what the item-drag handlers send.
                if (e.Data.GetDataPresent(typeof(string))) e.Effect = DragDropEffects.Move;
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "addedtabletree_DragEnter()", ex.Message);
            }
        }
        //on mouse up this is called
        //it drops the item to the destination
        private void addedtabletree_DragDrop(object sender, DragEventArgs e)
        {
            // The dropped text is added under the root unchanged, with no duplicate check and
            // without the brackets or schema prefix that button1_Click applies.
            try
            {
                //adding the copied data into a desitnation
                addedtabletree.Nodes[0].Nodes.Add((string)e.Data.GetData(typeof(string)));
                addedtabletree.ExpandAll();

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "addedtabletree_DragDrop()", ex.Message);
            }
        }

        /// <summary>
        /// Closes the form. The static selections are left in place for the next instance.
        /// </summary>
        private void CancelWizard(object sender, EventArgs e)
        {
            Close();
        }
        /// <summary>
        /// Next on the table page. It rebuilds tables, queryTables and the column tree from the
        /// added-tables tree, fills both join dropdowns, and moves to the merge page; with a single
        /// table it also runs FilterNext, which moves on once more to the filter page.
        /// </summary>
        private void ColumnMappinClick(object sender, EventArgs e)
        {
            int i;
            try
            {
                //Finds whether the table is added if no error will appear
                tables.Clear();
                // The join dropdowns and their column sources are cleared so columns of tables
                // removed since the last pass are not offered.
                basecolumntree.Nodes.Clear();
                queryTables.Clear();
                drpRightTable.Items.Clear();
                drpLeftTable.Items.Clear();
                drpLeftColumn.DataSource = null;
                drpRightColumn.DataSource = null;

                // Stops on the table page with a warning when no table has been added.
                if (addedtabletree.Nodes[0].Nodes.Count == 0)
                {
                    System.Windows.Forms.MessageBox.Show("Select at least one table to continue this operation", "Select Table", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;

                }
                for (i = 0; i < addedtabletree.Nodes[0].Nodes.Count; i++)
                {
                    try

                    {
                        // Because tables was cleared above, position i in tables, queryTables and
                        // basecolumntree all refer to the same table.
                        tables.Add(addedtabletree.Nodes[0].Nodes[i].Text);
                        basecolumntree.Nodes.Add(tables[i]);
                        // Loads the columns of tables[i] under basecolumntree.Nodes[i], the node
                        // added on the line before.
                        FillTreeView(tables[i], i);    //to fill the columns corresponding to tablename

                        queryTables.Add(tables[i]);
                    }

                    catch (Exception es)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "button3_Click()", es.Message);
                    }

                }
                //dropdown fill
                foreach (string tablename in tables)
                {
                    drpLeftTable.Items.Add(tablename);
                    drpRightTable.Items.Add(tablename);
                    // Setting SelectedIndex raises cmbleftCol_SelectedIndexChanged and
                    // cmbrightCol_SelectedIndexChanged, which load the column lists. Both
                    // dropdowns start on the first table, so the user must change one before Add
                    // accepts a join.
                    drpLeftTable.SelectedIndex = 0;
                    drpRightTable.SelectedIndex = 0;
                }
                if (addedtabletree.Nodes[0].Nodes.Count == 0)
                {
                    tables.Clear();

                }
                // Moves from the table page (0) to the merge page (1).
                tabControl1.SelectedIndex += 1;
                basecolumntree.ExpandAll();
                fillcomboxbox(tables);
                lblHeadernew.Text = "Merge tables/views";
                lblSqlDesc.Text = "Specify conditions to join or merge tables/views";
                // With one table there is nothing to join, so FilterNext moves straight on to the
                // filter page (2).
                if (!(tables.Count > 1))
                {
                    FilterNext(sender, e);
                }
                // Preselects the first column of the first table. If that table has no columns,
                // the index throws and the outer catch logs it.
                basecolumntree.SelectedNode = basecolumntree.Nodes[0].Nodes[0];
                basecolumntree.Select();
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button3_Click()", ex.Message);
            }
        }

        //sql builder opertaions
        //this will remove the selected tables
        private void removebtn_Click(object sender, EventArgs e)
        {
            // Removes the selected table from the added-tables tree and from tables. removecombo
            // then clears all join conditions, the filter and the chosen columns, since any of
            // them may name the removed table.
            try
            {
                joinRichTxt.Text = "";
                if (addedtabletree.SelectedNode == null)
                {
                    // With nothing selected, the first added table is taken; if there is none,
                    // this throws into the catch.
                    addedtabletree.SelectedNode = addedtabletree.Nodes[0].Nodes[0];
                    addedtabletree.Select();
                }

                if (addedtabletree.Nodes[0].Nodes.Count > 0 && addedtabletree.SelectedNode.Level > 0)
                {
                    int i = addedtabletree.SelectedNode.Index;
                    // List.Remove takes out the first entry with this name, the one matching the
                    // node being removed when names are unique.
                    tables.Remove(addedtabletree.SelectedNode.Text);
                    addedtabletree.Nodes.Remove(addedtabletree.SelectedNode);
                    removecombo(i);

                }
                // When the selection ends up on the root, the handler moves it to the next node at
                // that level.
                if (addedtabletree.SelectedNode.Level == 0)
                {
                    addedtabletree.SelectedNode = addedtabletree.SelectedNode.NextNode;
                }

                addedtabletree.Select();

            }

            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button2_Click()", ex.Message);
            }
        }

        //to fill the columns corresponding to tablename
        private void FillTreeView(string Tablename, int i)
        {
            // Adds one child per row of GetColumnnames, taking the column name from the first
            // field, under the table node at position i. Tag "Fields" and image 2 mark column
            // nodes.
            try
            {

                DataTable dbColumns = new DataTable();
                dbColumns = _oInterfaceClass.GetColumnnames(Tablename, ConnectionString, providerIndex);
                for (int j = 0; j < dbColumns.Rows.Count; j++)
                {
                    try
                    {
                        // One node is added per row, so Nodes[j] is always the node just added. A
                        // failing row is logged and skipped.
                        basecolumntree.Nodes[i].Nodes.Add(dbColumns.Rows[j][0].ToString());
                        basecolumntree.Nodes[i].Nodes[j].Tag = "Fields";
                        basecolumntree.Nodes[i].Nodes[j].ImageIndex = 2;
                        basecolumntree.Nodes[i].Nodes[j].SelectedImageIndex = 2;
                    }
                    catch (Exception ex)
                    {

                        SPDataCopy.Logger.WriteToLog("MainForm", "FillTreeView()", ex.Message);
                    }

                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button2_Click()", ex.Message);
            }
        }
        //to get the column names from the tables that are added
        private void basetabeltree_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // Records the parent table of the dragged column in sel before the drag starts, so the
            // drop handler can qualify the column.
            try
            {
                TreeNode tnode = (TreeNode)e.Item;
                if (tnode.Level > 0)
                {
                    sel = tnode.Parent.Text;
                    DoDragDrop(tnode.Text, DragDropEffects.Move);
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "FillTreeView()", ex.Message);
            }
        }
        private void addedcolumntree_DragEnter(object sender, DragEventArgs e)
        {
            try
            {

                if (e.Data.GetDataPresent(typeof(string))) e.Effect = DragDropEffects.Move;
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "addedcolumntree_DragEnter()", ex.Message);
            }
        }
        private void addedcolumntree_DragDrop(object sender, DragEventArgs e)
        {
            // The dropped column is added as "[table].[column]" using sel, without a duplicate
            // check and without the MySQL form that button9_Click uses.
            try
            {
                addedcolumntree.Nodes[0].Nodes.Add("[" + sel + "].[" + (string)e.Data.GetData(typeof(string)) + "]");
                addedcolumntree.ExpandAll();


            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "addedcolumntree_DragDrop()", ex.Message);
            }
        }

        /// <summary>
        /// Reads the parent text of a selected column node into a local. Nothing else in the form
        /// changes.
        /// </summary>
        private void basecolumntree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (e.Node.Parent != null)
                {
                    if (e.Node.Parent.GetType() == typeof(TreeNode))
                    {
                        string d = e.Node.Parent.Text;
                    }
                }
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "basecolumntree_AfterSelect()", ex.Message);
            }
        }

        /// <summary>
        /// Keeps sel in step with a clicked column node so later adds qualify the column with the
        /// right table.
        /// </summary>
        private void basecolumntree_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            try
            {
                if (e.Node.Level > 0)
                {
                    sel = e.Node.Parent.Text;
                }
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "basecolumntree_NodeMouseClick()", ex.Message);
            }
        }
        //if back clicked it will go back to the previous state and finds the table names
        public void Goback(List<string> listtable)
        {
            try
            {
                for (int i = 0; i < listtable.Count; i++)
                {
                    try
                    {
                        basecolumntree.Nodes.Add(listtable[i]);
                        FillTreeView(listtable[i], i);
                        queryTables.Add(listtable[i]);
                    }
                    catch (Exception ex)
                    {

                        SPDataCopy.Logger.WriteToLog("MainForm", "Goback()", ex.Message);
                    }


                }
                basecolumntree.ExpandAll();
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "Goback()", ex.Message);
            }
        }

        /// <summary>
        /// Removes the selected column from the chosen-columns tree. When the root has no children
        /// left, its text returns to "Default: All Columns", the same meaning the summary gives to
        /// an empty column list.
        /// </summary>
        private void button8_Click(object sender, EventArgs e)
        {
            try
            {
                // A selection resting on a table node is moved to the next node, so the source
                // tree does not stay on a table node.
                if (basecolumntree.SelectedNode != null)
                {
                    if (basecolumntree.SelectedNode.Level == 0)
                    {
                        basecolumntree.SelectedNode = basecolumntree.SelectedNode.NextNode;
                    }
                }
                // Only a child below the root can be removed. A null selection throws here and the
                // catch logs it.
                if (addedcolumntree.Nodes[0].Nodes.Count > 0 && addedcolumntree.SelectedNode.Level > 0)
                {

                    addedcolumntree.Nodes.Remove(addedcolumntree.SelectedNode);
                    TreeNode rtnode = addedcolumntree.Nodes[0];
                    if (rtnode.Nodes.Count == 0)
                    {
                        rtnode.Text = "Default: All Columns";
                    }
                    else
                    {
                        rtnode.Text = "Columns";
                    }
                }
                addedcolumntree.Select();
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "button8_Click()", ex.Message);
            }
        }


        //on column table next to fill the columns that are selected in dataGridview-Aggregate
        private void selectedColumnsFill(object sender, EventArgs e)
        {
            // Next on the column page. It copies the chosen columns into selectedcolumns and
            // columnListOrderBy and fills the aggregate and sort grids with one row per column.
            // With no columns it jumps straight to the summary, skipping the aggregate, group and
            // order pages. Either way the summary grid is rebuilt from the current state.
            try
            {
                grdAggregate.Rows.Clear();
                grdSorting.Rows.Clear();
                selectedcolumns.Clear();
                columnListOrderBy.Clear();
                // The empty delegate only waits for the UI thread; the reads below still run on
                // the thread that called this method.
                if (addedcolumntree.InvokeRequired)
                {
                    addedcolumntree.Invoke(new MethodInvoker(delegate { }));
                }

                for (int i = 0; i < addedcolumntree.Nodes[0].Nodes.Count; i++)
                {
                    try
                    {
                        selectedcolumns.Add(addedcolumntree.Nodes[0].Nodes[i].Text);
                    }
                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "button7_Click()", ex.Message);

                    }
                }
                for (int i = 0; i < selectedcolumns.Count; i++)
                {
                    try
                    {
                        columnListOrderBy.Add(selectedcolumns[i]);
                    }
                    catch (Exception ex)
                    {

                        SPDataCopy.Logger.WriteToLog("MainForm", "button7_Click()", ex.Message);
                    }
                }

                if (selectedcolumns.Count > 0)
                {
                    tabControl1.SelectedIndex += 1;
                    // For the columns [A].[x] and [A].[y], each grid gets two rows; the sort
                    // grid's Sort Order cells start at 1 and 2, a set that checkSortOrder accepts.
                    for (int i = 0; i <= selectedcolumns.Count - 1; i++)
                    {
                        //to fill aggregate table
                        grdAggregate.Rows.Add();
                        grdAggregate.Rows[i].Cells[0].Value = selectedcolumns[i];

                        //to fill orderby table
                        grdSorting.Rows.Add();
                        grdSorting.Rows[i].Cells[0].Value = selectedcolumns[i];
                        // Cell 2 is the Sort Order column, filled with the row position plus one.
                        DataGridViewCell cell = grdSorting.Rows[i].Cells[2];
                        cell.Value = i + 1;



                    }

                    lblHeadernew.Text = "Specify aggregate conditions if needed (Optional).";
                    lblSqlDesc.Text = "Specify aggregate conditions for the selected columns. This is an optional step, skip if not required.";
                }
                else
                {
                    //no columns selected, go straight to the summary page
                    tabControl1.SelectedIndex = 7;
                    lblHeadernew.Text = "Summary";
                    lblSqlDesc.Text = "Shows all the conditions which are specified";
                }
                // The summary is filled here rather than on the summary page, so it reflects
                // tables, joins, columns and filter as they stand at this click.
                SummaryGridView(queryTables, columnconditionlist, selectedcolumns, where);

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "selectedColumnsFill()", ex.Message);
            }


        }


        /// <summary>
        /// Removes the Leftcmb and RightCmb entries 1 to tables.Count from Filterpanel, then resets
        /// all join state, the filter and the chosen columns. Each removal has its own try, so one
        /// failed removal does not stop the others.
        /// </summary>
        public void removecombo(int index)
        {
            try
            {
                for (int i = 0; i <= tables.Count; i++)
                {
                    try
                    {
                        if (i != 0)
                        {
                            Filterpanel.Controls.Remove(Leftcmb[i]);
                            Filterpanel.Controls.Remove(RightCmb[i]);


                        }

                    }

                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "button7_Click()", ex.Message);
                    }


                }
                // All join lists are cleared together so columnconditionlist, leftTables and
                // joinDetails stay index-aligned.
                columnconditionlist.Clear();
                joinDetails.Clear();
                joinPreviewDetails.Clear();
                where = "";
                txtfilter.Text = "";
                selectedcolumns.Clear();
                leftTables.Clear();
                // Removing child 0 until none remain empties the chosen-columns tree but keeps its
                // root node.
                TreeNode Node = addedcolumntree.Nodes[0];
                while (Node.Nodes.Count > 0)
                {
                    Node.Nodes[0].Remove();
                }

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button7_Click()", ex.Message);
            }

        }

        public void fillcomboxbox(List<string> tablename)
        {
        }

        //to fill table next
        public DataTable FillTables(string tablename)
        {
            // Returns the columns of one table. If the lookup throws, the error is logged and an
            // empty DataTable is returned.
            DataTable dbColumns = new DataTable();
            try
            {
                dbColumns = _oInterfaceClass.GetColumnnames(tablename, ConnectionString, providerIndex);
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "FillTables()", ex.Message);
            }
            return dbColumns;
        }


        #region CreateRelation
        /// <summary>
        /// This method will create the relation Query
        /// </summary>
        public void createRelation()
        {
            // Builds join text from the Leftcmb entries. Entry 0 gives the base column
            // "[Name].[Text]" and its data type; each later entry that is not "None" and has the
            // same data type becomes " ON base = [Name].[Text]", or an extra AND, in slot i - 1 of
            // columnconditionlist. Placeholders "Item" + i mark the slots in between.
            try
            {
                Object finaldatatype = "";

                for (int i = 0; i < queryTables.Count; i++)
                {
                    try
                    {
                        string endfirst;
                        // Entry 0 set to "None" means no join at all, and the method returns
                        // before touching the list.
                        if (i == 0)
                        {
                            endfirst = Leftcmb[0].Text;
                            if (endfirst == "None")
                            {
                                return;
                            }


                            firstquery = "[" + Leftcmb[0].Name + "].[" + Leftcmb[0].Text + "]";
                            finaldatatype = GetDatatype(Leftcmb[0].Name, endfirst);
                            endfirst = "";
                        }
                        if (i > 0)
                        {

                            // Empty padding and any old placeholder for position i are removed,
                            // and a fresh "Item" + i is appended. For position 1 on an empty list
                            // this leaves ["Item1"].
                            columnconditionlist.Remove("");
                            columnconditionlist.Remove("Item" + i);
                            columnconditionlist.Add("Item" + i);
                            if (Leftcmb[i].Text == "None")
                            {
                                columnconditionlist.Remove("Item" + i);

                            }
                            else
                            {
                                int p = i - 1;
                                columnconditionlist.Remove("Item" + p);

                                var enddata = GetDatatype(Leftcmb[i].Name, Leftcmb[i].Text);
                                // Data types from GetDatatype are compared as text. On a mismatch
                                // the placeholder is dropped and the user is warned, so no
                                // condition is stored for that entry.
                                if (enddata.ToString() != finaldatatype.ToString())
                                {
                                    columnconditionlist.Remove("Item" + i);

                                    System.Windows.Forms.MessageBox.Show("Data type mismatch for the selected column", "JOIN", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }
                                else
                                {

                                    // A slot still holding its placeholder becomes the ON clause.
                                    // For an empty list and entries 0 = Orders.Id and 1 =
                                    // Lines.OrderId, slot 0 becomes " ON [Orders].[Id] =
                                    // [Lines].[OrderId]"; a slot that already has text gets "\r\n
                                    // AND ..." appended instead.
                                    if (columnconditionlist[i - 1] == "Item" + i)
                                    {
                                        nextnext = " ON " + firstquery + " = " + "[" + Leftcmb[i].Name + "]." + "[" + Leftcmb[i].Text + "]";
                                        columnconditionlist[i - 1] = nextnext;
                                        nextnext = "";
                                    }

                                    else
                                    {

                                        nextnext = "\r\n AND " + firstquery + " =  " + "[" + Leftcmb[i].Name + "]." + "[" + Leftcmb[i].Text + "] ";
                                        columnconditionlist[i - 1] = columnconditionlist[i - 1] + nextnext;
                                        nextnext = "";

                                    }

                                    joinCount++;

                                }
                            }

                        }
                    }
                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "createRelation()", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "createrelation()", ex.Message);
            }




        }
        /// <summary>
        /// creates a new relation for the selected column names with option of inner, left and right joins
        /// </summary>
        public void createNewRelation()
        {
            // Turns the two dropdown selections into join text. A pair of tables seen for the
            // first time becomes a new fragment in columnconditionlist, built from a relation
            // already defined in the database or from the chosen columns. A pair already joined
            // has the new condition appended with the selected And/Or. Afterwards every fragment
            // is written into joinRichTxt.
            try
            {
                string dd = string.Empty;
                bool exists = false;
                int index = 0;
                // Only pairs of different tables are recorded for the preview dialog, one entry
                // per Add.
                if (drpLeftTable.Text.Trim() != drpRightTable.Text.Trim())
                {
                    joinPreview = new JoinMapping();
                    joinPreview.leftTable = drpLeftTable.Text.Trim();
                    joinPreview.rightTable = drpRightTable.Text.Trim();
                    joinPreview.leftColumn = drpLeftColumn.Text.Trim();
                    joinPreview.rightCOlumn = drpRightColumn.Text.Trim();
                    // The operator is recorded for the preview here; for the query text it only
                    // matters when the condition extends an existing fragment.
                    if (rdbJoinAnd.Checked)
                    {
                        joinPreview.joinOperator = "And";
                    }
                    else
                    {
                        joinPreview.joinOperator = "Or";
                    }
                    if (rdbInnerJoin.Checked)
                    {
                        joinPreview.joinType = "Inner";
                    }
                    else if (rdbLeftJoin.Checked)
                    {
                        joinPreview.joinType = "Left";
                    }
                    else
                    {
                        joinPreview.joinType = "Right";
                    }
                    joinPreviewDetails.Add(joinPreview);
                }

                //an existing relation between the same tables will be extended
                var joinDetecls = joinDetails.Cast<JoinMapping>().Where(joinmap => joinmap.leftTable == drpLeftTable.Text.Trim() && joinmap.rightTable == drpRightTable.Text.Trim());

                // joinDetails is searched for the same left and right table. index becomes that
                // pair's position in joinDetails and is used below as a position in
                // columnconditionlist.
                if (joinDetecls.ToList().Count > 0)
                {
                    index = joinDetails.IndexOf(joinDetecls.ToList()[0]);
                    exists = true;
                }


                // A new fragment is built when the pair is new, or when no fragment exists yet
                // even though the pair was recorded before.
                if (!exists || columnconditionlist.Count == 0)
                {
                    joinMapping = new JoinMapping();
                    joinMapping.leftTable = drpLeftTable.Text.Trim();
                    joinMapping.rightTable = drpRightTable.Text.Trim();
                    joinDetails.Add(joinMapping);
                    joinRichTxt.Text = "";
                    string join = "";
                    // The join keyword comes from the radio button caption, such as "Inner Join",
                    // and goes into the text as is.
                    if (rdbInnerJoin.Checked)
                    {
                        join = rdbInnerJoin.Text;
                    }
                    else if (rdbLeftJoin.Checked)
                    {
                        join = rdbLeftJoin.Text;
                    }
                    else
                    {
                        join = rdbRightJoin.Text;
                    }
                    // A new fragment is only composed while firstquery is empty. Otherwise the
                    // text already in firstquery is what gets checked and stored below.
                    if (firstquery == "")
                    {
                        //relation already defined between the tables in the database
                        string relationQuery = string.Empty;
                        // The database is asked for an existing relation only for providers other
                        // than 1 on non-Oracle connections. A non-empty answer means the two
                        // tables are already linked.
                        if (providerIndex != 1 && !ConnectionString.ToLower().Contains("oracle"))
                        {
                            relationQuery = getrelation(drpLeftTable.Text, drpRightTable.Text);
                        }
                        if (relationQuery != "")
                        {

                            DialogResult dialogResult = System.Windows.Forms.MessageBox.Show("Table already has a relation. Do you want to include that?", "Relation", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                            if (dialogResult == DialogResult.Yes)
                            {
                                if (ConnectionString.ToLower().Contains("mysql odbc"))
                                {
                                    // MySQL fragments start with the join keyword and no left
                                    // table, because MySQLQueryBuilder always writes the first
                                    // table itself.
                                    firstquery = "\r\n " + join + " " + DataBaseName + "." + drpRightTable.Text.Trim() + " ON  " + relationQuery;
                                }
                                else
                                {
                                    // Other fragments start with the left table. The right table
                                    // is wrapped in brackets again, so a stored name like [Orders]
                                    // becomes [[Orders]], which the builders later collapse. The
                                    // trailing comma separates it from a following fragment.
                                    firstquery = "\r\n " + drpLeftTable.Text.Trim() + " " + join + "  [" + drpRightTable.Text.Trim() + "] ON  " + relationQuery + ",";
                                }

                            }
                            else
                            {
                                if (ConnectionString.ToLower().Contains("mysql odbc"))
                                {
                                    firstquery = "\r\n " + join + " " + DataBaseName + "." + drpRightTable.Text.Trim() + " ON " + DataBaseName + "." + drpLeftTable.Text.Trim() + "." + drpLeftColumn.Text.Trim() + " = " + DataBaseName + "." + drpRightTable.Text.Trim() + "." + drpRightColumn.Text.Trim() + "\r\n";

                                }
                                else
                                {
                                    // With the relation declined, the chosen columns form the ON
                                    // clause, for example "\r\n [A] Inner Join  [[B]] ON
                                    // [[A]].[id] = [[B]].[a_id],\r\n".
                                    firstquery = "\r\n " + drpLeftTable.Text.Trim() + " " + join + "  [" + drpRightTable.Text.Trim() + "] ON [" + drpLeftTable.Text.Trim() + "].[" + drpLeftColumn.Text.Trim() + "] = " + "[" + drpRightTable.Text.Trim() + "].[" + drpRightColumn.Text.Trim() + "],\r\n";

                                }


                            }

                        }
                        else
                        {
                            if (ConnectionString.ToLower().Contains("mysql odbc"))
                            {
                                firstquery = "\r\n " + join + " " + DataBaseName + "." + drpRightTable.Text.Trim() + " ON " + DataBaseName + "." + drpLeftTable.Text.Trim() + "." + drpLeftColumn.Text.Trim() + " = " + DataBaseName + "." + drpRightTable.Text.Trim() + "." + drpRightColumn.Text.Trim() + "\r\n";
                            }
                            else
                            {
                                //the left table is already joined, so chain the new join to it
                                if (leftTables.Contains(drpLeftTable.Text.Trim()))
                                {
                                    // The new fragment continues the one that already names this
                                    // left table. That fragment loses its last comma, and the new
                                    // text starts with the join keyword instead of repeating the
                                    // left table.
                                    int indx = leftTables.IndexOf(drpLeftTable.Text.Trim());
                                    columnconditionlist[indx] = columnconditionlist[indx].Remove(columnconditionlist[indx].LastIndexOf(','), 1);
                                    firstquery = "\r\n " + join + "  [" + drpRightTable.Text.Trim() + "] ON [" + drpLeftTable.Text.Trim() + "].[" + drpLeftColumn.Text.Trim() + "] = " + "[" + drpRightTable.Text.Trim() + "].[" + drpRightColumn.Text.Trim() + "]\r\n";
                                }
                                else
                                {
                                    firstquery = "\r\n " + drpLeftTable.Text.Trim() + " " + join + "  [" + drpRightTable.Text.Trim() + "] ON [" + drpLeftTable.Text.Trim() + "].[" + drpLeftColumn.Text.Trim() + "] = " + "[" + drpRightTable.Text.Trim() + "].[" + drpRightColumn.Text.Trim() + "],\r\n";
                                }
                            }
                        }
                    }

                    // A fragment is stored only when it contains an equals sign. leftTables grows
                    // in the same step so both lists keep matching positions.
                    if (firstquery.Contains("="))
                    {
                        columnconditionlist.Add(firstquery);
                        leftTables.Add(drpLeftTable.Text.Trim());
                        firstquery = "";
                        join = "";

                    }
                }
                else
                {
                    // A further condition for an already joined pair is appended to that pair's
                    // fragment with the selected And or Or.
                    if (columnconditionlist.Count > 0)
                    {
                        string joinOperator = string.Empty;
                        if (rdbJoinAnd.Checked)
                            joinOperator = "And";
                        else
                            joinOperator = "Or";
                        if (ConnectionString.ToLower().Contains("mysql odbc"))
                        {
                            columnconditionlist[index] = columnconditionlist[index] + " " + joinOperator + " " + DataBaseName + "." + drpLeftTable.Text.Trim() + "." + drpLeftColumn.Text.Trim() + " = " + DataBaseName + "." + drpRightTable.Text.Trim() + "." + drpRightColumn.Text.Trim() + "\r\n";
                        }
                        else
                        {
                            // The fragment's ",\r\n" is taken out and put back at the new end, so
                            // it still ends with the separator. "... = [[B]].[id],\r\n" becomes
                            // "... = [[B]].[id]\r\n Or [[A]].[k] = [[B]].[k],\r\n".
                            if (columnconditionlist[index].Contains(",\r\n"))
                            {
                                columnconditionlist[index] = columnconditionlist[index].Replace(",\r\n", "\r\n");
                            }
                            columnconditionlist[index] = columnconditionlist[index] + " " + joinOperator + " [" + drpLeftTable.Text.Trim() + "].[" + drpLeftColumn.Text.Trim() + "] = " + "[" + drpRightTable.Text.Trim() + "].[" + drpRightColumn.Text.Trim() + "],\r\n";
                        }
                    }
                }
                //all condtions will be in the format of join query, each element will be displayed in the richtextbox
                foreach (string content in columnconditionlist)
                {
                    // Every stored fragment is appended in order with its leading line break
                    // trimmed. btnadd_Click cleared the box first, so the display matches the
                    // list.
                    joinRichTxt.AppendText(content.TrimStart());
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "createNewRelation", ex.Message);
            }
        }
        //get the datatype of a column stored in database
        public Object GetDatatype(string tablename, string columnname)
        {
            // Returns the column's data type as reported by interfaceclass, or an empty string
            // when the lookup throws. createRelation compares these values as text.
            Object fdata = "";
            try
            {
                fdata = _oInterfaceClass.GetType(tablename, columnname, ConnectionString, providerIndex);
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "GetDatatype()", ex.Message);
            }
            return fdata;
        }
        //forms the join condition from the relation already defined between the tables
        public string getrelation(string table1, string table2)
        {
            // Builds an equality for each row of Checkrelation, reading field 0 as a column of
            // table2 and field 1 as a column of table1, and joins them with AND. Exceptions are
            // not caught here and reach the caller's handler.
            DataTable relation = new DataTable();
            string relationvalue = "";
            relation = _oInterfaceClass.Checkrelation(table1, table2, ConnectionString, providerIndex);

            for (int i = 0; i < relation.Rows.Count; i++)
            {
                //MySQL takes no [brackets]: its names are written as the MySQL joins write them
                if (ConnectionString.ToLower().Contains("mysql odbc"))
                {
                    // MySQL names are qualified as database.table.column without brackets,
                    // matching the MySQL join fragments.
                    relationvalue = relationvalue + " " + DataBaseName + "." + table2 + "." + relation.Rows[i][0] + " = " + DataBaseName + "." + table1 + "." + relation.Rows[i][1] + " AND ";
                    continue;
                }
                relationvalue = relationvalue + " [" + table2 + "].[" + relation.Rows[i][0] + "] = [" + table1 + "].[" + relation.Rows[i][1] + "] AND ";

            }
            if (relationvalue != "")
            {
                // The text is cut from the last "AND", the separator added after the final row.
                // Two rows give " [B].[x] = [A].[y] AND  [B].[z] = [A].[w] " with one trailing
                // space; no rows return an empty string.
                relationvalue = relationvalue.Remove(relationvalue.LastIndexOf("AND"));
            }
            return relationvalue;
        }

        //adds the join condition
        private void btnadd_Click(object sender, EventArgs e)
        {
            // The wait cursor is reset after the try, so it returns to normal even when building
            // the join throws.
            this.Cursor = Cursors.WaitCursor;
            try
            {
                // Joining a table to itself is refused before any join state changes.
                if (drpLeftTable.Text.Trim() == drpRightTable.Text.Trim())
                {
                    System.Windows.Forms.MessageBox.Show("Left and Right table names cannot be same. Select unique tables", "JOIN", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                else
                {
                    // The display is cleared because createNewRelation appends every fragment
                    // again, not only the new one.
                    joinRichTxt.Text = string.Empty;
                    createNewRelation();
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "btnadd_Click()", ex.Message);
            }
            this.Cursor = Cursors.Default;
        }

        //builds the column list with aggregates and aliases, and the group by and order by clauses
        public string showcolumn(List<string> column)
        {
            // Builds the select column list from grdAggregate, plus the Order By and Group By
            // clauses when any aggregate is used. The three clause fields are reset first so a run
            // without aggregates leaves no stale grouping or ordering.
            columnClause = "";
            sortOrderClause = "";
            groupByClause = "";
            bool aggregateAdded = false;
            List<string> columns = new List<string>();
            try
            {
                foreach (DataGridViewRow row in grdAggregate.Rows)
                {
                    string cellRowValue = string.Empty;
                    // A row with an aggregate becomes "Sum ([A].[x]) As tot," or "Sum ([A].[x]),".
                    // A row with only an alias becomes "[A].[x] As tot,", and a plain row
                    // "[A].[x],".
                    if (row.Cells[1].Value != null && row.Cells[1].Value.ToString() != "")
                    {
                        aggregateAdded = true;
                        cellRowValue = string.Format("{0} ({1})", row.Cells[1].Value, row.Cells[0].Value);
                        if (row.Cells[2].Value != null)
                        {
                            cellRowValue = string.Format("{0} As {1},", cellRowValue, row.Cells[2].Value);

                        }
                        else
                        {
                            cellRowValue = cellRowValue + ",";
                        }

                    }
                    else if (row.Cells[2].Value != null)//as
                    {
                        cellRowValue = string.Format("{0} As {1},", row.Cells[0].Value, row.Cells[2].Value);

                    }
                    else
                    {
                        cellRowValue = row.Cells[0].Value + ",";
                    }
                    columns.Add(cellRowValue);

                }
                // Each part starts on its own line; the trailing comma of the last part is removed
                // at the end of the method.
                foreach (string columnSubstring in columns)
                {
                    columnClause = columnClause + "\r\n" + columnSubstring;
                }

                Dictionary<string, string> dictorder = new Dictionary<string, string>();
                for (int i = 0; i <= grdSorting.Rows.Count - 1; i++)
                {
                    string temp = string.Empty;
                    DataGridViewRow m = grdSorting.Rows[i];
                    // Rows whose Sort Type cell holds any value enter the dictionary, keyed by the
                    // Sort Order text. Two rows with the same Sort Order would make Add throw, but
                    // checkSortOrder rejects duplicates before the summary page is reached.
                    if (m.Cells[1].Value != null)//asc or desc
                    {
                        if (m.Cells[1].Value.ToString() == "Ascending")
                        {
                            temp = m.Cells[0].Value.ToString() + " Asc";
                        }
                        else
                        {
                            temp = m.Cells[0].Value + " Desc";

                        }
                        dictorder.Add(m.Cells[2].Value.ToString(), temp);
                    }

                }

                // Grouping and ordering are only emitted when at least one aggregate was chosen.
                if (aggregateAdded)
                {
                    // Keys are sorted as numbers, so order "10" comes after "2". Rows x Asc with
                    // order 2 and y Desc with order 1 give "[A].[y] Desc" then "[A].[x] Asc".
                    List<string> sortKeys = dictorder.Keys.OrderBy(k => int.Parse(k)).ToList();
                    for (int i = 0; i <= dictorder.Count - 1; i++)
                    {
                        string str = string.Empty;
                        dictorder.TryGetValue(sortKeys[i], out str);
                        sortOrderClause = sortOrderClause + str + ",\r\n";

                    }

                    for (int i = 0; i <= grdGroupBy.Rows.Count - 1; i++)
                    {
                        DataGridViewRow m = grdGroupBy.Rows[i];
                        if (m.Cells[1].Value != null)
                        {
                            // Only rows whose check box value reads "True" are grouped.
                            // groupByColumns checks every row when the group page opens.
                            if (m.Cells[1].Value.ToString() == "True")
                            {
                                groupByClause = groupByClause + m.Cells[0].Value + ",\r\n";
                            }

                        }
                    }

                    if (sortOrderClause != "" && sortOrderClause.Contains(','))
                    {
                        // Drops the comma after the last entry and puts the "Order By" heading on
                        // its own line.
                        sortOrderClause = "\r\n" + "Order By " + "\r\n" + sortOrderClause.Remove(sortOrderClause.LastIndexOf(",")) + "\r\n";
                    }
                    if (groupByClause != "" && groupByClause.Contains(','))
                    {
                        groupByClause = "\r\n" + "\r\n" + "Group By " + "\r\n" + groupByClause.Remove(groupByClause.LastIndexOf(",")) + "\r\n";
                    }

                }

                // For "\r\nSum ([A].[x]) As tot,\r\n[A].[y]," this leaves "\r\nSum ([A].[x]) As
                // tot,\r\n[A].[y]".
                columnClause = columnClause.Remove(columnClause.LastIndexOf(","));

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "showcolumn()", ex.Message);
            }
            return columnClause;
        }

        //back button in column list
        private void button5_Click(object sender, EventArgs e)
        {
            // Back from the column page (3) to the filter page (2).
            lblHeadernew.Text = "Filter Conditions";
            lblSqlDesc.Text = "Specify conditions to filter records";
            tabControl1.SelectedIndex -= 1;
        }
        //back button in merge
        private void button6_Click(object sender, EventArgs e)
        {
            // Back from the merge page (1) to the table page (0).
            lblHeadernew.Text = "Select Tables/Views";
            lblSqlDesc.Text = "Select tables/views from the list of available tables";
            tabControl1.SelectedIndex -= 1;
        }
        //final query back btn
        private void button11_Click(object sender, EventArgs e)
        {
            // Back from the final query (8) to the summary (7). The built query remains in
            // FinalQuery.
            lblHeadernew.Text = "Summary";
            lblSqlDesc.Text = "Shows all the conditions which are specified";
            tabControl1.SelectedIndex -= 1;
        }

        //btn for exit
        private void button14_Click(object sender, EventArgs e)
        {
            Close();
        }

        // next button in merge, fills the filter fields
        private void FilterNext(object sender, EventArgs e)
        {
            // Fills the filter table list from tables and advances one page: from the merge page
            // to the filter page, or, when ColumnMappinClick calls it for a single table, from
            // page 1 to page 2.
            try
            {
                cmbfiltertable.Items.Clear();
                int i = 0;
                while (i < tables.Count)
                {
                    try
                    {
                        cmbfiltertable.Items.Add(tables[i]);
                    }
                    catch (Exception ex)
                    {

                        SPDataCopy.Logger.WriteToLog("MainForm", "button7_Click()", ex.Message);
                    }
                    i++;

                }
                // Selecting the first table raises cmbfiltertable_SelectedIndexChanged. That fills
                // the column list and selects its first column, which in turn loads the value
                // list.
                cmbfiltertable.SelectedIndex = 0;
                tabControl1.SelectedIndex += 1;
                try
                {
                    // The value list is loaded again explicitly. Detaching DataSource first makes
                    // the new list bind even if its content matches.
                    cmbfiltervalue.DataSource = null;
                    List<string> list = Getfiltervalue(cmbfiltertable.Text, cmbfiltercolumn.Text);
                    cmbfiltervalue.DataSource = list;
                    // An empty value list makes this index throw; only the inner catch handles it,
                    // so the page change above still stands.
                    cmbfiltervalue.SelectedIndex = 0;

                }
                catch (Exception ex)
                {

                    SPDataCopy.Logger.WriteToLog("MainForm", "cmbfiltercolumn_SelectedIndexChanged()", ex.Message);
                }
                lblHeadernew.Text = "Filter Conditions";
                lblSqlDesc.Text = "Specify conditions to filter records";
            }

            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "button7_Click()", ex.Message);
            }
        }

        //filtermethod
        private void cmbfiltertable_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Loads the columns of the chosen filter table, taking the column name from the first
            // field of each row, and selects the first one, which loads its values. The text
            // "None" acts as a no-table choice and leaves the column list empty.
            try
            {
                DataTable table = new DataTable();
                cmbfiltercolumn.Items.Clear();
                if (cmbfiltertable.Text == "None")
                {
                    return;
                }
                table = _oInterfaceClass.GetColumnnames(cmbfiltertable.Text, ConnectionString, providerIndex);
                if (table.Rows.Count > 0)
                {
                    foreach (DataRow row in table.Rows)
                    {
                        cmbfiltercolumn.Items.Add(row[0].ToString());
                    }
                }
                // With no columns this index throws and is logged, leaving the value list as it
                // was.
                cmbfiltercolumn.SelectedIndex = 0;
            }

            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "cmbfiltertable_SelectedIndexChanged()", ex.Message);
            }
        }
        /// <summary>
        /// this method appends the selected condition to the where clause
        /// </summary>
        private void cmbfiltervalue_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Runs when the filter Add button is clicked. It appends the chosen table, column and
            // value as an equality to where, starting the clause on the first condition and
            // prefixing later ones with the OR or AND from cmbFilter.
            this.Cursor = Cursors.WaitCursor;
            try
            {
                columname = cmbfiltercolumn.Text.Trim();
                // Single quotes are doubled so the value stays inside its literal: O'Brien becomes
                // 'O''Brien'.
                value = cmbfiltervalue.Text.Trim().Replace("'", "''");
                if (where == "")
                {
                    // With a bracketed table name such as [Orders], the first condition reads "
                    // Where [[Orders]].[City] = 'Paris' ". The builders later collapse the doubled
                    // brackets, while MySQL uses database.table.column instead.
                    if (ConnectionString.ToLower().Contains("mysql odbc"))
                    {
                        where = " Where " + DataBaseName + "." + cmbfiltertable.Text.Trim() + "." + columname + " = '" + value + "' ";
                    }
                    else
                    {
                        where = " Where [" + cmbfiltertable.Text.Trim() + "].[" + columname + "] = '" + value + "' ";
                    }
                }
                else
                {
                    // A second condition with AND gives "... = 'Paris' AND [[Orders]].[Zip] =
                    // '75001'".
                    if (ConnectionString.ToLower().Contains("mysql odbc"))
                    {
                        where = where + cmbFilter.Text + " " + DataBaseName + "." + cmbfiltertable.Text.Trim() + "." + columname + " = '" + value + "'";
                    }
                    else
                    {
                        where = where + cmbFilter.Text + " [" + cmbfiltertable.Text.Trim() + "].[" + columname + "] = '" + value + "'";
                    }

                }
                txtfilter.Text = where;
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "cmbfiltertable_SelectedIndexChanged()", ex.Message);
            }
            this.Cursor = Cursors.Default;

        }

        /// <summary>
        /// returns the values of the selected column which are offered for the filter
        /// </summary>
        public List<string> Getfiltervalue(string tablename, string columnname)
        {
            // The values offered come from interfaceclass.ShowValue for the chosen column. If the
            // call throws, the error is logged and an empty list is returned.
            List<string> list = new List<string>();
            try
            {
                list = _oInterfaceClass.ShowValue(columnname, tablename, ConnectionString, providerIndex);
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "Getfiltervalue()", ex.Message);
            }
            return list;

        }
        private void button6_Click_1(object sender, EventArgs e)
        {
            // Adds an And condition built from the column dropdown text and the last stored
            // columname and value, then jumps to page 2.
            try
            {
                if (where == "")
                {
                    where = " Where [" + cmbfiltercolumn.Text.Trim() + "].[" + columname + "] = '" + value + "' ";
                }
                else
                {
                    where = where + " And [" + cmbfiltercolumn.Text.Trim() + "].[" + columname + "] = '" + value + "'";
                }
                tabControl1.SelectedIndex = 2;
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "button6_Click_1()", ex.Message);
            }

        }

        private void sourcetabletree_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {

        }


        private void cmbfiltercolumn_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Rebinds the value list for the chosen column. DataSource is cleared first so the
            // combo box takes the new list.
            try
            {
                cmbfiltervalue.DataSource = null;
                List<string> list = Getfiltervalue(cmbfiltertable.Text, cmbfiltercolumn.Text);
                cmbfiltervalue.DataSource = list;
            }
            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "cmbfiltercolumn_SelectedIndexChanged()", ex.Message);
            }
        }


        // add selected tables
        private void button1_Click(object sender, EventArgs e)
        {
            // Adds the selected node to the added-tables tree in the form the builders expect.
            // File and MySQL tables are added by name, other providers' tables as "[name]", and,
            // for Oracle or provider 1, a level-2 table as "[schema].[table]". Schema nodes at
            // level 1 add nothing there.
            try
            {
                if (sourcetabeltree.SelectedNode.Level > 0)
                {

                    TreeNode tnode = addedtabletree.Nodes[0];
                    // Duplicates are looked up by node key, which is the key passed to Nodes.Add
                    // below.
                    if (tnode.Nodes.ContainsKey(sourcetabeltree.SelectedNode.Text))
                    {
                        System.Windows.Forms.MessageBox.Show("Table already exists", "Table", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                    }
                    else
                    {
                        if (ConnectionString.ToLower().Contains("*.mdb") || ConnectionString.ToLower().Contains("*.accdb") || ConnectionString.ToLower().Contains("*.dbf") || ConnectionString.ToLower().Contains("*.db"))
                        {
                            tnode.Nodes.Add(sourcetabeltree.SelectedNode.Text, sourcetabeltree.SelectedNode.Text);
                        }
                        else if (ConnectionString.ToLower().Contains("mysql odbc"))
                        {
                            tnode.Nodes.Add(sourcetabeltree.SelectedNode.Text, sourcetabeltree.SelectedNode.Text);
                        }
                        else
                        {
                            if (providerIndex != 1 && !ConnectionString.ToLower().Contains("oracle"))
                            {
                                // A dbo table "Orders" becomes "[Orders]", and a node
                                // "[sales].[orders]" becomes "[[sales].[orders]]". The builders
                                // collapse such doubled brackets before running the query.
                                tnode.Nodes.Add(string.Format("[{0}]", sourcetabeltree.SelectedNode.Text), string.Format("[{0}]", sourcetabeltree.SelectedNode.Text));
                            }
                            else
                            {
                                if (sourcetabeltree.SelectedNode.Level > 1)
                                {
                                    // For schema HR and table EMP this adds "[HR].[EMP]", which
                                    // QueryBuilderOracle later turns into "HR"."EMP".
                                    tnode.Nodes.Add(string.Format("[{0}].[{1}]", sourcetabeltree.SelectedNode.Parent.Text, sourcetabeltree.SelectedNode.Text));
                                }
                            }
                        }
                    }

                    addedtabletree.ExpandAll();
                    // Selects the newest added table so Remove acts on it by default.
                    addedtabletree.SelectedNode = tnode.Nodes[tnode.Nodes.Count - 1];
                }
                // Moves to the next source node so repeated clicks add tables in list order.
                sourcetabeltree.SelectedNode = sourcetabeltree.SelectedNode.NextNode;
                sourcetabeltree.Select();
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button1_Click()", ex.Message);
            }
        }

        private void button9_Click(object sender, EventArgs e)
        {
            // Adds the selected column to the chosen-columns tree, qualified by its table:
            // database.table.column for MySQL, [table].[column] otherwise. A column already
            // present by key is refused.
            try
            {
                TreeNode treenode = addedcolumntree.Nodes[0];
                // The root is renamed at once because at least one column is about to be chosen.
                treenode.Text = "Columns";
                if (basecolumntree.SelectedNode.Level > 0)
                {
                    sel = basecolumntree.SelectedNode.Parent.Text;

                    string temp = string.Empty;

                    if (ConnectionString.ToLower().Contains("mysql odbc"))
                    {
                        temp = DataBaseName + "." + sel + "." + basecolumntree.SelectedNode.Text;
                    }
                    else
                    {
                        // For the table node "[Orders]" and column CustID this gives
                        // "[[Orders]].[CustID]", which the builders collapse to
                        // "[Orders].[CustID]".
                        temp = "[" + sel + "].[" + basecolumntree.SelectedNode.Text + "]";
                    }

                    if (treenode.Nodes.ContainsKey(temp))
                    {
                        System.Windows.Forms.MessageBox.Show("Column already exists", "Columns", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    else
                    {
                        treenode.Nodes.Add(temp, temp);
                    }
                }
                // Moves to the next column so repeated Add clicks take columns in order, and keeps
                // the newest chosen column selected.
                basecolumntree.SelectedNode = basecolumntree.SelectedNode.NextNode;
                if (treenode.Nodes.Count > 0)
                {
                    addedcolumntree.SelectedNode = treenode.Nodes[treenode.Nodes.Count - 1];
                }
                else
                {
                    addedcolumntree.SelectedNode = treenode;
                }
                basecolumntree.Select();
                basecolumntree.ExpandAll();
                addedcolumntree.ExpandAll();
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button9_Click()", ex.Message);
            }
        }

        //summary back btn
        private void button12_Click_1(object sender, EventArgs e)
        {
            // Back from the summary goes to the order page (6) when columns were chosen. Otherwise
            // it goes to the column page (3), mirroring the jump made by selectedColumnsFill.
            if (selectedcolumns.Count > 0)
            {
                tabControl1.SelectedIndex -= 1;
                lblHeadernew.Text = "Specify Order By conditions (Optional).";
                lblSqlDesc.Text = "Specify conditions to order the aggregate result. This is an optional step, skip if not required.";
            }
            else
            {
                tabControl1.SelectedIndex = 3;
                lblHeadernew.Text = "Select Columns";
                lblSqlDesc.Text = "Select columns from the list of available columns";
            }

        }

        //summary next
        private void radbtnnext_CheckedChanged(object sender, EventArgs e)
        {
            // Runs when the summary page's Next button is clicked. After confirmation the worker
            // builds the query; the headers change at once, while the page only advances when the
            // builder finishes.
            if (System.Windows.Forms.MessageBox.Show("Do you want to generate query for the selected conditions?", "Query", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                // A click while a build is still running starts nothing new.
                if (!textBackgroundWorker.IsBusy)
                {
                    textBackgroundWorker.RunWorkerAsync();
                }
                lblHeadernew.Text = "Final Query";
                lblSqlDesc.Text = "Shows the final query to process against database";
            }

        }
        private void SummaryGridView(List<string> joinChecktable, List<string> joinCheck, List<string> columnCheck, string whereClause)
        {
            // Fills the summary grid with four rows: selected tables, selected columns (or "* (All
            // Columns)"), the filter with the word Where removed, and the join fragments with "ON"
            // removed. Every grid change goes through Invoke when it is called off the UI thread.
            try
            {
                DataTable summaryTable = new DataTable();
                summaryTable.Columns.Add("Conditions");
                summaryTable.Columns.Add("Values");
                string LeftTables = string.Empty;
                string selectedColumns = string.Empty;
                string joinCondition = string.Empty;
                DataRow row = summaryTable.NewRow();
                row["Conditions"] = "Selected Tables";
                foreach (string table in joinChecktable)
                {
                    LeftTables = LeftTables + table + "\n";
                }
                row["Values"] = LeftTables.Trim();
                summaryTable.Rows.Add(row);

                row = summaryTable.NewRow();
                row["Conditions"] = "Selected Columns";
                // The test reads the static selectedcolumns, the same list selectedColumnsFill
                // passes in as columnCheck.
                if (selectedcolumns.Count > 0)
                {
                    foreach (string column in columnCheck)
                    {
                        selectedColumns = selectedColumns + column + "\n";
                    }
                    row["Values"] = selectedColumns.Trim();
                }
                else
                {
                    row["Values"] = "* (All Columns)";
                }
                summaryTable.Rows.Add(row);

                row = summaryTable.NewRow();
                row["Conditions"] = "Filter";
                if (whereClause != "")
                {
                    row["Values"] = whereClause.Replace("Where", "");
                }
                else
                {
                    row["Values"] = "No filter specified";
                }
                summaryTable.Rows.Add(row);

                row = summaryTable.NewRow();
                row["Conditions"] = "Join Conditions";
                if (joinCheck.Count > 0)
                {
                    foreach (string join in joinCheck)
                    {
                        // Replace removes every "ON" in the text, not only the keyword between
                        // tables.
                        joinCondition += join.Replace("ON", "");
                    }
                    row["Values"] = joinCondition.Trim();
                }
                else
                {
                    row["Values"] = "No Join conditions specified";
                }
                summaryTable.Rows.Add(row);

                if (summaryGrid.InvokeRequired)
                {
                    summaryGrid.Invoke(new MethodInvoker(() => summaryGrid.DataSource = summaryTable));
                }
                else
                {
                    summaryGrid.DataSource = summaryTable;
                }

                if (summaryGrid.InvokeRequired)
                {
                    summaryGrid.Invoke(new MethodInvoker(() => summaryGrid.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells));
                }
                else
                {
                    summaryGrid.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells;
                }
                if (summaryGrid.InvokeRequired)
                {
                    summaryGrid.Invoke(new MethodInvoker(() => summaryGrid.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill));
                }
                else
                {
                    summaryGrid.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }
                if (summaryGrid.InvokeRequired)
                {
                    summaryGrid.Invoke(new MethodInvoker(() => summaryGrid.Columns[0].DefaultCellStyle.BackColor = Color.LightGray));
                }
                else
                {
                    summaryGrid.Columns[0].DefaultCellStyle.BackColor = Color.LightGray;
                }
                if (summaryGrid.InvokeRequired)
                {
                    summaryGrid.Invoke(new MethodInvoker(() => summaryGrid.DefaultCellStyle.WrapMode = DataGridViewTriState.True));
                }
                else
                {
                    summaryGrid.DefaultCellStyle.WrapMode = DataGridViewTriState.True;
                }

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "SummaryGridVIew()", ex.Message);
            }
        }
        //filter next
        private void button13_Click(object sender, EventArgs e)
        {
            // Forward from the filter page (2) to the column page (3). The filter in where is kept
            // as built.
            lblHeadernew.Text = "Select Columns";
            lblSqlDesc.Text = "Select columns from the list of available columns";
            tabControl1.SelectedIndex += 1;

        }

        //filter back
        private void button11_Click_1(object sender, EventArgs e)
        {
            // With one table the merge page was skipped on the way in, so Back goes two pages, to
            // the table page.
            if (!(tables.Count > 1))
            {

                tabControl1.SelectedIndex -= 2;
                lblHeadernew.Text = "Select Tables/Views";
                lblSqlDesc.Text = "Select tables/views from the list of available tables";
                return;
            }
            lblHeadernew.Text = "Merge Tables/Views";
            lblSqlDesc.Text = "Specify conditions to join or merge tables/views";
            tabControl1.SelectedIndex -= 1;


        }



        private void cmbleftCol_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Binds the left column dropdown to the columns of the chosen left table.
            // GetColumnnames must return a "Column_Name" field, which serves as both display and
            // value. The text "None" means no table and leaves the list as it is.
            try
            {
                DataTable table = new DataTable();
                if (drpLeftTable.Text == "None")
                {
                    return;
                }
                table = _oInterfaceClass.GetColumnnames(drpLeftTable.Text, ConnectionString, providerIndex);
                drpLeftColumn.DataSource = table;
                drpLeftColumn.DisplayMember = "Column_Name";
                drpLeftColumn.ValueMember = "Column_Name";
                drpLeftColumn.SelectedIndex = 0;
            }

            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "cmbfiltertable_SelectedIndexChanged()", ex.Message);
            }
        }

        private void cmbrightCol_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Same binding for the right table. The first column is preselected, and an empty
            // column list makes that index throw into the catch.
            try
            {
                DataTable table = new DataTable();
                if (drpRightTable.Text == "None")
                {
                    return;
                }
                table = _oInterfaceClass.GetColumnnames(drpRightTable.Text, ConnectionString, providerIndex);
                drpRightColumn.DataSource = table;
                drpRightColumn.DisplayMember = "Column_Name";
                drpRightColumn.ValueMember = "Column_Name";
                drpRightColumn.SelectedIndex = 0;
            }

            catch (Exception ex)
            {

                SPDataCopy.Logger.WriteToLog("MainForm", "cmbfiltertable_SelectedIndexChanged()", ex.Message);
            }
        }

        //method to preview the join condition
        private void btJoinPreview_Click(object sender, EventArgs e)
        {
            // Shows every pair recorded in joinPreviewDetails in a modal dialog, which is disposed
            // when it closes.
            using (JoinPreview joinPre = new JoinPreview(joinPreviewDetails))
            {
                joinPre.ShowDialog();
            }
        }
        #endregion

        private void treeView6_AfterSelect(object sender, EventArgs e)
        {
            // These four handlers only give keyboard focus back to their tree.
            this.basecolumntree.Select();
        }

        private void treeView5_AfterSelect(object sender, EventArgs e)
        {
            this.addedcolumntree.Select();
        }
        private void sourcetable_AfterSelect(object sender, EventArgs e)
        {
            this.sourcetabeltree.Select();
        }
        private void addedtabletree_AfterSelect(object sender, EventArgs e)
        {
            this.addedtabletree.Select();
        }

        //restores the tables, columns, filter, query and join conditions kept from a previous run
        private void RestoreSelections()
        {
            // Repopulates the trees and text boxes from the static state left by an earlier
            // instance. It runs from the constructor, after the root nodes exist and before the
            // table list loads.
            TreeNode join = addedtabletree.Nodes[0];
            if (tables.Count > 0)
            {
                foreach (string tname in tables)
                {
                    join.Nodes.Add(tname);
                }
                addedtabletree.ExpandAll();
            }
            TreeNode column = addedcolumntree.Nodes[0];
            if (selectedcolumns.Count > 0)
            {
                foreach (string tname in selectedcolumns)
                {
                    column.Nodes.Add(tname);
                }
                addedcolumntree.ExpandAll();
            }

            txtfilter.Text = where;
            txtfinalquery.Text = FinalQuery;
            if (columnconditionlist.Count > 0)
            {
                foreach (string join1 in columnconditionlist)
                {
                    if (join1 != "")
                    {
                        // Fragments are shown with their leading line break trimmed, as
                        // createNewRelation does, and empty placeholders are skipped.
                        joinRichTxt.Text += join1.TrimStart();
                    }

                }
            }
        }

        //querybuilder for sql
        private void QueryBuilder()
        {
            // Default builder for bracketed providers. It joins queryTables and the join fragments
            // into the FROM part, collapses the doubled brackets that come from wrapping stored
            // names again, adds the column list or table.*, the filter and any grouping or
            // ordering, then checks the syntax, counts the matching rows and moves to the final
            // page.
            try
            {
                tableTree = "";
                // The loop runs one step past the last table. With k fragments, steps 1 to k
                // append fragments 0 to k-1; a step with no fragment appends an empty string.
                for (int i = 0; i <= queryTables.Count; i++)
                {
                    try
                    {
                        // The first table is written alone only when there is no join text.
                        // Otherwise the first fragment already starts with the left table name.
                        if (i == 0 && (queryTables.Count == 1 || columnconditionlist.Count == 0))
                        {
                            tableTree = tableTree + "[" + queryTables[i] + "]  \r\n   ";
                        }
                        if (i > 0)
                        {
                            if (columnconditionlist.Count == 0)
                            {
                                tableTree = tableTree + ", [" + queryTables[i] + "]   \r\n   ";
                            }
                            else
                            {
                                // An empty entry is appended when needed so index i - 1 exists,
                                // and removed again right after. For two tables and one fragment,
                                // step 1 appends fragment 0 and step 2 appends the padding "".
                                int j = i + 1;
                                //when they dont equal the query count will be incremented hence logic is to order the queries in order so it will not be null
                                if (j != columnconditionlist.Count)
                                {
                                    columnconditionlist.Add("");
                                }


                                tableTree = tableTree + columnconditionlist[i - 1];
                                columnconditionlist.Remove("");

                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "button4_Click_1()", ex.Message);
                    }
                }

                if (queryTables.Count > 0)
                {
                    // "[[" becomes "[" and "]]" becomes "]", undoing the second set of brackets
                    // put around names that were already bracketed.
                    if (tableTree.Contains("[["))
                    {
                        tableTree = tableTree.Replace("[[", "[");
                    }
                    if (tableTree.Contains("]]"))
                    {
                        tableTree = tableTree.Replace("]]", "]");
                    }
                    if (where.Contains("[["))
                    {
                        where = where.Replace("[[", "[");
                    }
                    if (where.Contains("]]"))
                    {
                        where = where.Replace("]]", "]");
                    }
                    // The trims run in reverse order of the suffix: the trailing ",\r\n" of the
                    // last fragment loses "\n", then "\r", then ",". "\r\n [A] Inner Join  [B] ON
                    // [A].[x] = [B].[y],\r\n" therefore ends at "[B].[y]".
                    tableTree = tableTree.TrimEnd('\n');
                    tableTree = tableTree.TrimEnd('\r');
                    tableTree = tableTree.TrimEnd(',');

                    // With no chosen columns the statement is "select [table].* from ... where",
                    // with no grouping or ordering. Stale clause text is cleared so it cannot leak
                    // into a later run.
                    if (columnListOrderBy.Count == 0)
                    {
                        sortOrderClause = string.Empty;
                        groupByClause = string.Empty;
                        generatedQuery = "select [" + queryTables[0] + "].* \r\n from " + tableTree + "\r\n" + where;

                    }
                    else
                    {

                        if (groupByClause.Contains("[["))
                        {
                            groupByClause = groupByClause.Replace("[[", "[");
                        }
                        if (groupByClause.Contains("]]"))
                        {
                            groupByClause = groupByClause.Replace("]]", "]");
                        }
                        if (sortOrderClause.Contains("[["))
                        {
                            sortOrderClause = sortOrderClause.Replace("[[", "[");
                        }
                        if (sortOrderClause.Contains("]]"))
                        {
                            sortOrderClause = sortOrderClause.Replace("]]", "]");
                        }
                        tableTree = tableTree.TrimEnd(',');

                        // Operands are evaluated left to right, so showcolumn runs before
                        // groupByClause and sortOrderClause are read, and their new values are
                        // used. The collapsing of those two fields just above acted on their
                        // previous values; the passes over generatedQuery below cover the new
                        // ones.
                        generatedQuery = "select " + showcolumn(columnListOrderBy) + " \r\n from " + tableTree + where + groupByClause + sortOrderClause;
                    }

                    // Two passes are needed for triple brackets. "[[[sales].[orders]]]" becomes
                    // "[[sales].[orders]]" after the first pass and "[sales].[orders]" after the
                    // second.
                    if (generatedQuery.Contains("[["))
                    {
                        generatedQuery = generatedQuery.Replace("[[", "[");
                    }
                    if (generatedQuery.Contains("]]"))
                    {
                        generatedQuery = generatedQuery.Replace("]]", "]");
                    }
                    if (generatedQuery.Contains("[["))
                    {
                        generatedQuery = generatedQuery.Replace("[[", "[");
                    }
                    if (generatedQuery.Contains("]]"))
                    {
                        generatedQuery = generatedQuery.Replace("]]", "]");
                    }

                    // The count query reuses the final FROM and WHERE text, so it counts the same
                    // rows the select returns before any grouping.
                    countQueryText = "select count(*) \r\n from " + tableTree + where;

                    if (countQueryText.Contains("[["))
                    {
                        countQueryText = countQueryText.Replace("[[", "[");
                    }
                    if (countQueryText.Contains("]]"))
                    {
                        countQueryText = countQueryText.Replace("]]", "]");
                    }
                    if (countQueryText.Contains("[["))
                    {
                        countQueryText = countQueryText.Replace("[[", "[");
                    }
                    if (countQueryText.Contains("]]"))
                    {
                        countQueryText = countQueryText.Replace("]]", "]");
                    }

                    // The count query is handed to frmSPDetails through its static countQuery
                    // field.
                    frmSPDetails.countQuery = countQueryText;
                }
                if (txtfinalquery.InvokeRequired)
                {
                    txtfinalquery.Invoke(new MethodInvoker(delegate { txtfinalquery.Text = generatedQuery; }));

                }
                else
                {
                    txtfinalquery.Text = generatedQuery;
                }

                if (textBoxError.InvokeRequired)
                {
                    // querysyntax is treated as returning an empty string for valid text. Any
                    // other result stays in the box as the message shown to the user.
                    textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = _oInterfaceClass.querysyntax(generatedQuery, ConnectionString, providerIndex); }));
                }
                else
                {
                    textBoxError.Text = _oInterfaceClass.querysyntax(generatedQuery, ConnectionString, providerIndex);
                }

                if (textBoxError.Text == "")
                {
                    // Only a query that passed the syntax check is counted. int.Parse needs a
                    // numeric result: "42" shows "42 record(s) matches your query", while a
                    // non-numeric result throws into the outer catch.
                    string result = _oInterfaceClass.Getfinalresult(countQueryText, ConnectionString, providerIndex);

                    if (result != "")
                    {
                        if (textBoxError.InvokeRequired)
                        {
                            textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query"; }));
                        }
                        else
                        {
                            textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query";
                        }
                    }
                }
                if (txtfinalquery.InvokeRequired)
                {
                    // FinalQuery is taken from the text box, trimmed, so it matches what the user
                    // sees.
                    txtfinalquery.Invoke(new MethodInvoker(delegate { FinalQuery = txtfinalquery.Text.Trim(); }));
                }
                else
                {
                    FinalQuery = txtfinalquery.Text.Trim();
                }
                // Moves from the summary (7) to the final query page (8) only after the text and
                // status are in place.
                if (tabControl1.InvokeRequired)
                {
                    tabControl1.Invoke(new MethodInvoker(delegate { tabControl1.SelectedIndex += 1; }));
                }
                else
                {
                    tabControl1.SelectedIndex += 1;
                }
                if (panel7.InvokeRequired)
                {
                    panel7.Invoke(new MethodInvoker(delegate { panel7.Visible = false; }));
                }
                else
                {
                    panel7.Visible = false;
                }

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button4_Click_1()", ex.Message);
                // On failure the loading panel is hidden but the page does not advance, so the
                // user stays on the summary.
                if (panel7.InvokeRequired)
                {
                    panel7.Invoke(new MethodInvoker(delegate { panel7.Visible = false; }));
                }
                else
                {
                    panel7.Visible = false;
                }

            }
        }
        private void MySQLQueryBuilder()
        {
            // MySQL builder. Names are written as database.table without brackets, so no bracket
            // collapsing is done, and the first table is always written because MySQL fragments
            // start with the join keyword.
            try
            {
                tableTree = "";
                for (int i = 0; i <= queryTables.Count; i++)
                {
                    try
                    {
                        if (i == 0)
                        {
                            // For database shop and table orders, the FROM part begins
                            // "shop.orders"; fragments such as "\r\n Inner Join shop.items ON ..."
                            // follow it.
                            tableTree = tableTree + DataBaseName + "." + queryTables[i] + "\r\n";
                        }
                        if (i > 0)
                        {
                            if (columnconditionlist.Count == 0)
                            {
                                tableTree = tableTree + ", " + DataBaseName + "." + queryTables[i] + "   \r\n   ";
                            }
                            else
                            {
                                // The same padding as in QueryBuilder keeps index i - 1 inside the
                                // list for the final loop step.
                                int j = i + 1;
                                //when they dont equal the query count will be incremented hence logic is to order the queries in order so it will not be null
                                if (j != columnconditionlist.Count)
                                {
                                    columnconditionlist.Add("");
                                }


                                tableTree = tableTree + columnconditionlist[i - 1];
                                columnconditionlist.Remove("");

                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "button4_Click_1()", ex.Message);
                    }
                }

                if (queryTables.Count > 0)
                {
                    if (columnListOrderBy.Count == 0)
                    {
                        sortOrderClause = string.Empty;
                        groupByClause = string.Empty;
                        // With no chosen columns the select reads "select shop.orders.* from ...".
                        generatedQuery = "select " + DataBaseName + "." + queryTables[0] + ".* \r\n from " + tableTree + "\r\n" + where;

                    }
                    else
                    {
                        generatedQuery = "select " + showcolumn(columnListOrderBy) + " \r\n from " + tableTree + where + groupByClause + sortOrderClause;
                    }

                    // Counts over the same FROM and WHERE text, without grouping or ordering.
                    countQueryText = "select count(*) \r\n from " + tableTree + where;

                    frmSPDetails.countQuery = countQueryText;
                }
                if (txtfinalquery.InvokeRequired)
                {
                    txtfinalquery.Invoke(new MethodInvoker(delegate { txtfinalquery.Text = generatedQuery; }));

                }
                else
                {
                    txtfinalquery.Text = generatedQuery;
                }

                if (textBoxError.InvokeRequired)
                {
                    textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = _oInterfaceClass.querysyntax(generatedQuery, ConnectionString, providerIndex); }));
                }
                else
                {
                    textBoxError.Text = _oInterfaceClass.querysyntax(generatedQuery, ConnectionString, providerIndex);
                }

                if (textBoxError.Text == "")
                {
                    // As in QueryBuilder, a non-numeric count result throws into the outer catch,
                    // which hides the loading panel.
                    string result = _oInterfaceClass.Getfinalresult(countQueryText, ConnectionString, providerIndex);

                    if (result != "")
                    {
                        if (textBoxError.InvokeRequired)
                        {
                            textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query"; }));
                        }
                        else
                        {
                            textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query";
                        }
                    }

                }
                if (txtfinalquery.InvokeRequired)
                {
                    txtfinalquery.Invoke(new MethodInvoker(delegate { FinalQuery = txtfinalquery.Text.Trim(); }));
                }
                else
                {
                    FinalQuery = txtfinalquery.Text.Trim();
                }
                if (tabControl1.InvokeRequired)
                {
                    tabControl1.Invoke(new MethodInvoker(delegate { tabControl1.SelectedIndex += 1; }));
                }
                else
                {
                    tabControl1.SelectedIndex += 1;
                }
                if (panel7.InvokeRequired)
                {
                    panel7.Invoke(new MethodInvoker(delegate { panel7.Visible = false; }));
                }
                else
                {
                    panel7.Visible = false;
                }

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button4_Click_1()", ex.Message);
                if (panel7.InvokeRequired)
                {
                    panel7.Invoke(new MethodInvoker(delegate { panel7.Visible = false; }));
                }
                else
                {
                    panel7.Visible = false;
                }

            }
        }
        //summary next
        private void textBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // Shows the loading panel, then picks a builder from the connection. A string
            // containing "mysql odbc" is tested first, then Oracle or provider 1, and everything
            // else goes to the bracketed builder.
            MethodInvoker invokeFunctionClassicAspPanel = null;
            if (panel7.InvokeRequired)
            {
                panel7.Invoke(invokeFunctionClassicAspPanel = new MethodInvoker(delegate { panel7.Visible = true; }));
            }
            else
            {
                panel7.Visible = true;
            }
            if (ConnectionString.ToLower().Contains("mysql odbc"))
            {
                MySQLQueryBuilder();
            }
            else if (ConnectionString.ToLower().Contains("oracle") || providerIndex == 1)
            {
                QueryBuilderOracle();
            }
            else
            {
                QueryBuilder();
            }
        }

        //querybuilder for oracle, square brackets are replaced by double quotes
        private void QueryBuilderOracle()
        {
            // Builder for Oracle and provider 1. It assembles the text like QueryBuilder, then
            // turns every square bracket into a double quote: doubled brackets first, then single
            // ones.
            try
            {
                tableTree = "";
                for (int i = 0; i <= queryTables.Count; i++)
                {
                    try
                    {
                        if (i == 0 && (queryTables.Count == 1 || columnconditionlist.Count == 0))
                        {
                            tableTree = tableTree + "[" + queryTables[i] + "]  \r\n   ";
                        }
                        if (i > 0)
                        {
                            if (columnconditionlist.Count == 0)
                            {
                                tableTree = tableTree + ", [" + queryTables[i] + "]   \r\n   ";
                            }
                            else
                            {
                                int j = i + 1;
                                //when they dont equal the query count will be incremented hence logic is to order the queries in order so it will not be null
                                if (j != columnconditionlist.Count)
                                {
                                    columnconditionlist.Add("");
                                }


                                tableTree = tableTree + columnconditionlist[i - 1];
                                columnconditionlist.Remove("");

                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        SPDataCopy.Logger.WriteToLog("MainForm", "button4_Click_1()", ex.Message);
                    }
                }

                if (queryTables.Count > 0)
                {
                    // "[[HR].[EMP]]" becomes "HR].[EMP]" with quotes at both ends after the
                    // doubled pairs are replaced, and single brackets then finish it as
                    // "HR"."EMP".
                    if (tableTree.Contains("[["))
                    {
                        tableTree = tableTree.Replace("[[", "\"");
                    }
                    if (tableTree.Contains("]]"))
                    {
                        tableTree = tableTree.Replace("]]", "\"");
                    }
                    if (where.Contains("[["))
                    {
                        where = where.Replace("[[", "\"");
                    }
                    if (where.Contains("]]"))
                    {
                        where = where.Replace("]]", "\"");
                    }
                    // After the doubled pairs, any single bracket left in the FROM text or filter
                    // is also turned into a double quote.
                    if (tableTree.Contains("["))
                    {
                        tableTree = tableTree.Replace("[", "\"");
                    }
                    if (tableTree.Contains("]"))
                    {
                        tableTree = tableTree.Replace("]", "\"");
                    }
                    if (where.Contains("["))
                    {
                        where = where.Replace("[", "\"");
                    }
                    if (where.Contains("]"))
                    {
                        where = where.Replace("]", "\"");
                    }
                    tableTree = tableTree.TrimEnd('\n');
                    tableTree = tableTree.TrimEnd('\r');
                    tableTree = tableTree.TrimEnd(',');

                    if (columnListOrderBy.Count == 0)
                    {
                        sortOrderClause = string.Empty;
                        groupByClause = string.Empty;
                        // The brackets written here are converted with the rest of generatedQuery
                        // below.
                        generatedQuery = "select [" + queryTables[0] + "].* \r\n from " + tableTree + "\r\n" + where;

                    }
                    else
                    {

                        // As in QueryBuilder, these conversions act on the previous clause values.
                        // showcolumn's fresh clauses are converted through generatedQuery below.
                        if (groupByClause.Contains("[["))
                        {
                            groupByClause = groupByClause.Replace("[[", "\"");
                        }
                        if (groupByClause.Contains("]]"))
                        {
                            groupByClause = groupByClause.Replace("]]", "\"");
                        }
                        if (sortOrderClause.Contains("[["))
                        {
                            sortOrderClause = sortOrderClause.Replace("[[", "\"");
                        }
                        if (sortOrderClause.Contains("]]"))
                        {
                            sortOrderClause = sortOrderClause.Replace("]]", "\"");
                        }
                        if (groupByClause.Contains("["))
                        {
                            groupByClause = groupByClause.Replace("[", "\"");
                        }
                        if (groupByClause.Contains("]"))
                        {
                            groupByClause = groupByClause.Replace("]", "\"");
                        }
                        if (sortOrderClause.Contains("["))
                        {
                            sortOrderClause = sortOrderClause.Replace("[", "\"");
                        }
                        if (sortOrderClause.Contains("]"))
                        {
                            sortOrderClause = sortOrderClause.Replace("]", "\"");
                        }
                        tableTree = tableTree.TrimEnd(',');

                        generatedQuery = "select " + showcolumn(columnListOrderBy) + " \r\n from " + tableTree + where + groupByClause + sortOrderClause;
                    }

                    // Doubled brackets are converted twice and single ones twice, the same
                    // repeated-pass pattern used for collapsing in QueryBuilder.
                    if (generatedQuery.Contains("[["))
                    {
                        generatedQuery = generatedQuery.Replace("[[", "\"");
                    }
                    if (generatedQuery.Contains("]]"))
                    {
                        generatedQuery = generatedQuery.Replace("]]", "\"");
                    }
                    if (generatedQuery.Contains("[["))
                    {
                        generatedQuery = generatedQuery.Replace("[[", "\"");
                    }
                    if (generatedQuery.Contains("]]"))
                    {
                        generatedQuery = generatedQuery.Replace("]]", "\"");
                    }
                    if (generatedQuery.Contains("["))
                    {
                        generatedQuery = generatedQuery.Replace("[", "\"");
                    }
                    if (generatedQuery.Contains("]"))
                    {
                        generatedQuery = generatedQuery.Replace("]", "\"");
                    }
                    if (generatedQuery.Contains("["))
                    {
                        generatedQuery = generatedQuery.Replace("[", "\"");
                    }
                    if (generatedQuery.Contains("]"))
                    {
                        generatedQuery = generatedQuery.Replace("]", "\"");
                    }

                    // The count query goes through the same conversion so it runs with the same
                    // quoting as the select.
                    countQueryText = "select count(*) \r\n from " + tableTree + where;

                    if (countQueryText.Contains("[["))
                    {
                        countQueryText = countQueryText.Replace("[[", "\"");
                    }
                    if (countQueryText.Contains("]]"))
                    {
                        countQueryText = countQueryText.Replace("]]", "\"");
                    }
                    if (countQueryText.Contains("[["))
                    {
                        countQueryText = countQueryText.Replace("[[", "\"");
                    }
                    if (countQueryText.Contains("]]"))
                    {
                        countQueryText = countQueryText.Replace("]]", "\"");
                    }
                    if (countQueryText.Contains("["))
                    {
                        countQueryText = countQueryText.Replace("[", "\"");
                    }
                    if (countQueryText.Contains("]"))
                    {
                        countQueryText = countQueryText.Replace("]", "\"");
                    }
                    if (countQueryText.Contains("["))
                    {
                        countQueryText = countQueryText.Replace("[", "\"");
                    }
                    if (countQueryText.Contains("]"))
                    {
                        countQueryText = countQueryText.Replace("]", "\"");
                    }

                    frmSPDetails.countQuery = countQueryText;
                }
                if (txtfinalquery.InvokeRequired)
                {
                    txtfinalquery.Invoke(new MethodInvoker(delegate { txtfinalquery.Text = generatedQuery; }));

                }
                else
                {
                    txtfinalquery.Text = generatedQuery;
                }

                if (textBoxError.InvokeRequired)
                {
                    textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = _oInterfaceClass.querysyntax(generatedQuery, ConnectionString, providerIndex); }));
                }
                else
                {
                    textBoxError.Text = _oInterfaceClass.querysyntax(generatedQuery, ConnectionString, providerIndex);
                }

                if (textBoxError.Text == "")
                {

                    // Providers other than 1 need a numeric count, as in QueryBuilder.
                    if (providerIndex != 1)
                    {
                        string result = _oInterfaceClass.Getfinalresult(countQueryText, ConnectionString, providerIndex);

                        if (result != "")
                        {
                            if (textBoxError.InvokeRequired)
                            {
                                textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query"; }));
                            }
                            else
                            {
                                textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query";
                            }
                        }
                    }
                    else
                    {
                        // Provider 1 parses the result with TryParse. A number shows the match
                        // count, and anything else is shown as the result text itself, without
                        // throwing.
                        int outp = 0;
                        bool op = false;
                        string result = _oInterfaceClass.Getfinalresult(countQueryText, ConnectionString, providerIndex);
                        op = int.TryParse(result, out outp);
                        if (op)
                        {
                            if (textBoxError.InvokeRequired)
                            {
                                textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query"; }));
                            }
                            else
                            {
                                textBoxError.Text = int.Parse(result) + " " + "record(s) matches your query";
                            }

                        }
                        else
                        {
                            if (textBoxError.InvokeRequired)
                            {
                                textBoxError.Invoke(new MethodInvoker(delegate { textBoxError.Text = result; }));
                            }
                            else
                            {
                                textBoxError.Text = result;
                            }

                        }
                    }
                }
                if (txtfinalquery.InvokeRequired)
                {
                    txtfinalquery.Invoke(new MethodInvoker(delegate { FinalQuery = txtfinalquery.Text.Trim(); }));
                }
                else
                {
                    FinalQuery = txtfinalquery.Text.Trim();
                }
                if (tabControl1.InvokeRequired)
                {
                    tabControl1.Invoke(new MethodInvoker(delegate { tabControl1.SelectedIndex += 1; }));
                }
                else
                {
                    tabControl1.SelectedIndex += 1;
                }
                if (panel7.InvokeRequired)
                {
                    panel7.Invoke(new MethodInvoker(delegate { panel7.Visible = false; }));
                }
                else
                {
                    panel7.Visible = false;
                }

            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("MainForm", "button4_Click_1()", ex.Message);
                if (panel7.InvokeRequired)
                {
                    panel7.Invoke(new MethodInvoker(delegate { panel7.Visible = false; }));
                }
                else
                {
                    panel7.Visible = false;
                }

            }
        }

        private void textBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {

        }

        //cancel buttons of the wizard pages
        private void button17_Click(object sender, EventArgs e)
        {
            // Every Cancel button closes the form without building anything. The static selections
            // stay for the next instance.
            Close();
        }

        private void button16_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void button18_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void button19_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void button20_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void button21_Click(object sender, EventArgs e)
        {
            Close();
        }

        //aggregate next
        private void button12_Click_2(object sender, EventArgs e)
        {
            // Next on the aggregate page. It moves to the group page (5) and fills that grid with
            // every column checked.
            lblHeadernew.Text = "Specify Group By conditions (Optional).";
            lblSqlDesc.Text = "Specify conditions to group the aggregate result by selected columns.";
            tabControl1.SelectedIndex += 1;
            groupByColumns();
        }
        //back button in aggregate table
        private void button10_Click(object sender, EventArgs e)
        {
            // Back from the aggregate page (4) to the column page (3).
            tabControl1.SelectedIndex -= 1;
            lblHeadernew.Text = "Select Columns";
            lblSqlDesc.Text = "Select columns from the list of available columns";
        }
        //sort order back to group by
        private void button25_Click(object sender, EventArgs e)
        {
            // Back from the order page (6) to the group page (5).
            tabControl1.SelectedIndex -= 1;
            lblHeadernew.Text = "Specify Group By conditions (Optional)";
            lblSqlDesc.Text = "Specify conditions to group the aggregate result by selected columns.";
        }

        //sort order to summary
        private void button12_Click_4(object sender, EventArgs e)
        {
            // Next on the order page. The headers change first, but the page only advances to the
            // summary when every Sort Order passes checkSortOrder.
            lblHeadernew.Text = "Summary";
            lblSqlDesc.Text = "Shows all the conditions which are specified";
            checkSortOrder();
        }

        private void button24_Click(object sender, EventArgs e)
        {
            Close();
        }

        //group by back to aggregate
        private void button28_Click(object sender, EventArgs e)
        {
            // Back from the group page (5) to the aggregate page (4).
            tabControl1.SelectedIndex -= 1;
            lblHeadernew.Text = "Specify aggregate conditions (Optional)";
            lblSqlDesc.Text = "Specify aggregate conditions for the selected columns. This is an optional step, skip if not required.";
        }

        //group by next to sort order
        private void button29_Click(object sender, EventArgs e)
        {
            // Forward from the group page (5) to the order page (6). The group check boxes are
            // only read later by showcolumn.
            tabControl1.SelectedIndex += 1;
            lblHeadernew.Text = "Specify Order By conditions (Optional)";
            lblSqlDesc.Text = "Specify conditions to order the aggregate result. This is an optional step, skip if not required.";
        }

        private void button27_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void checkSortOrder()
        {
            // Checks every Sort Order cell: it must hold an integer that no earlier row used and
            // that is no larger than the row count. An empty cell is an error as well. The message
            // of the last failing row is shown.
            List<int> sortOrder = new List<int>();
            string error = string.Empty;
            foreach (DataGridViewRow row in grdSorting.Rows)
            {
                DataGridViewCell c = row.Cells[2];
                if (c.Value != null && c.Value.ToString() != "")
                {
                    int sortValue;
                    if (!int.TryParse(c.Value.ToString(), out sortValue))
                    {
                        error = "Sort Order must be a number";
                    }
                    else if (!sortOrder.Contains(sortValue) && sortValue <= grdSorting.Rows.Count)
                    {
                        sortOrder.Add(sortValue);
                    }
                    else
                    {
                        error = "Sort Order must be unique";
                    }
                }
                else
                {
                    error = "Sort Order must not be empty";
                }
            }
            // Only a clean grid moves on to the summary (7). The summary shows the content built
            // earlier by selectedColumnsFill.
            if (error == string.Empty)
            {
                tabControl1.SelectedIndex += 1;
            }
            else
            {
                MessageBox.Show(error, "Sort Order", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

        }
        //fills the group by grid with the columns of the aggregate grid
        private void groupByColumns()
        {
            // Copies each expression of the aggregate grid into a fresh group row with its box
            // checked, so every column is grouped unless the user unchecks it.
            grdGroupBy.Rows.Clear();
            foreach (DataGridViewRow row in grdAggregate.Rows)
            {
                grdGroupBy.Rows.Add();
                // The grid does not add a new-row line by itself, so the last row is the one just
                // added.
                grdGroupBy.Rows[grdGroupBy.Rows.Count - 1].Cells[0].Value = row.Cells[0].Value;
                grdGroupBy.Rows[grdGroupBy.Rows.Count - 1].Cells[1].Value = true;
            }
        }
        //reset btn for join conditions
        private void button9_Click_1(object sender, EventArgs e)
        {
            // Clears all join state together, so columnconditionlist, joinDetails and leftTables
            // stay index-aligned when new joins are added.
            columnconditionlist.Clear();
            joinDetails.Clear();
            joinPreviewDetails.Clear();
            joinRichTxt.Text = string.Empty;
            leftTables.Clear();
        }

        //reset btn for filter
        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            where = "";
            // Runs when the filter page's Reset button is clicked. The whole where clause is
            // dropped, not just the last condition.
            txtfilter.Text = where;
        }

        private void sourcetabletree_AfterSelect(object sender, TreeViewEventArgs e)
        {

        }

        private void drpLeftColumn_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            // Disposes the components container holding the image list and tooltip; the base class
            // handles the controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and lays out all controls and connects their events. Several buttons run
        /// handlers named after other controls: btnvalues (Add) runs
        /// cmbfiltervalue_SelectedIndexChanged, btnSummaryNext runs radbtnnext_CheckedChanged, and
        /// button31 (Reset) runs textBox1_TextChanged. The image list order 0, 1, 2 is what the
        /// ImageIndex values in FillTreeView refer to.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("Tables/Views");
            System.Windows.Forms.TreeNode treeNode2 = new System.Windows.Forms.TreeNode("Default: All Columns");
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle11 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle12 = new System.Windows.Forms.DataGridViewCellStyle();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.panel1 = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.lblSqlDesc = new System.Windows.Forms.Label();
            this.lblHeadernew = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.tabControl1 = new WizardTabControl();
            this.tbllist = new System.Windows.Forms.TabPage();
            this.button17 = new System.Windows.Forms.Button();
            this.button10 = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.button3 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.addedtabletree = new System.Windows.Forms.TreeView();
            this.sourcetabeltree = new System.Windows.Forms.TreeView();
            this.tblcolumnmapping = new System.Windows.Forms.TabPage();
            this.button16 = new System.Windows.Forms.Button();
            this.Filterpanel = new System.Windows.Forms.Panel();
            this.button30 = new System.Windows.Forms.Button();
            this.panel6 = new System.Windows.Forms.Panel();
            this.rdbJoinOr = new System.Windows.Forms.RadioButton();
            this.rdbJoinAnd = new System.Windows.Forms.RadioButton();
            this.label19 = new System.Windows.Forms.Label();
            this.button15 = new System.Windows.Forms.Button();
            this.joinRichTxt = new System.Windows.Forms.RichTextBox();
            this.label17 = new System.Windows.Forms.Label();
            this.btnadd = new System.Windows.Forms.Button();
            this.panel4 = new System.Windows.Forms.Panel();
            this.rdbRightJoin = new System.Windows.Forms.RadioButton();
            this.rdbLeftJoin = new System.Windows.Forms.RadioButton();
            this.rdbInnerJoin = new System.Windows.Forms.RadioButton();
            this.drpRightColumn = new System.Windows.Forms.ComboBox();
            this.drpLeftColumn = new System.Windows.Forms.ComboBox();
            this.label16 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.drpRightTable = new System.Windows.Forms.ComboBox();
            this.drpLeftTable = new System.Windows.Forms.ComboBox();
            this.button4 = new System.Windows.Forms.Button();
            this.button12 = new System.Windows.Forms.Button();
            this.label9 = new System.Windows.Forms.Label();
            this.Filter = new System.Windows.Forms.TabPage();
            this.button18 = new System.Windows.Forms.Button();
            this.txtfilter = new System.Windows.Forms.RichTextBox();
            this.button6 = new System.Windows.Forms.Button();
            this.button11 = new System.Windows.Forms.Button();
            this.panel5 = new System.Windows.Forms.Panel();
            this.button31 = new System.Windows.Forms.Button();
            this.cmbFilter = new System.Windows.Forms.ComboBox();
            this.label18 = new System.Windows.Forms.Label();
            this.cmbfiltervalue = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.cmbfiltercolumn = new System.Windows.Forms.ComboBox();
            this.cmbfiltertable = new System.Windows.Forms.ComboBox();
            this.btnvalues = new System.Windows.Forms.Button();
            this.label12 = new System.Windows.Forms.Label();
            this.tblcolumn = new System.Windows.Forms.TabPage();
            this.button19 = new System.Windows.Forms.Button();
            this.button5 = new System.Windows.Forms.Button();
            this.button7 = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.button8 = new System.Windows.Forms.Button();
            this.button9 = new System.Windows.Forms.Button();
            this.addedcolumntree = new System.Windows.Forms.TreeView();
            this.basecolumntree = new System.Windows.Forms.TreeView();
            this.sumavg = new System.Windows.Forms.TabPage();
            this.grdAggregate = new System.Windows.Forms.DataGridView();
            this.Expression = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Aggregate = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.Alias = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.button21 = new System.Windows.Forms.Button();
            this.button22 = new System.Windows.Forms.Button();
            this.button23 = new System.Windows.Forms.Button();
            this.group = new System.Windows.Forms.TabPage();
            this.grdGroupBy = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Groups = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.button27 = new System.Windows.Forms.Button();
            this.button28 = new System.Windows.Forms.Button();
            this.button29 = new System.Windows.Forms.Button();
            this.order = new System.Windows.Forms.TabPage();
            this.grdSorting = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewComboBoxColumn2 = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.SortOrderColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.button24 = new System.Windows.Forms.Button();
            this.button25 = new System.Windows.Forms.Button();
            this.button26 = new System.Windows.Forms.Button();
            this.tblSummary = new System.Windows.Forms.TabPage();
            this.panel7 = new System.Windows.Forms.Panel();
            this.label20 = new System.Windows.Forms.Label();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.button20 = new System.Windows.Forms.Button();
            this.btnSummaryNext = new System.Windows.Forms.Button();
            this.btnSummaryBack = new System.Windows.Forms.Button();
            this.summaryGrid = new System.Windows.Forms.DataGridView();
            this.tblquery = new System.Windows.Forms.TabPage();
            this.textBoxError = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.button14 = new System.Windows.Forms.Button();
            this.button13 = new System.Windows.Forms.Button();
            this.txtfinalquery = new System.Windows.Forms.TextBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.textBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.panel2.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tbllist.SuspendLayout();
            this.tblcolumnmapping.SuspendLayout();
            this.Filterpanel.SuspendLayout();
            this.panel6.SuspendLayout();
            this.panel4.SuspendLayout();
            this.Filter.SuspendLayout();
            this.panel5.SuspendLayout();
            this.tblcolumn.SuspendLayout();
            this.sumavg.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdAggregate)).BeginInit();
            this.group.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdGroupBy)).BeginInit();
            this.order.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdSorting)).BeginInit();
            this.tblSummary.SuspendLayout();
            this.panel7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.summaryGrid)).BeginInit();
            this.tblquery.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "Newconnection.png");
            this.imageList1.Images.SetKeyName(1, "table1.png");
            this.imageList1.Images.SetKeyName(2, "tablecolumn.png");
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.pictureBox1);
            this.panel1.Controls.Add(this.lblSqlDesc);
            this.panel1.Controls.Add(this.lblHeadernew);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(669, 77);
            this.panel1.TabIndex = 0;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(602, 12);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(55, 50);
            this.pictureBox1.TabIndex = 5;
            this.pictureBox1.TabStop = false;
            // 
            // lblSqlDesc
            // 
            this.lblSqlDesc.AutoSize = true;
            this.lblSqlDesc.Location = new System.Drawing.Point(18, 42);
            this.lblSqlDesc.Name = "lblSqlDesc";
            this.lblSqlDesc.Size = new System.Drawing.Size(295, 13);
            this.lblSqlDesc.TabIndex = 1;
            this.lblSqlDesc.Text = "Select tables and views from the list of available tables/views";
            // 
            // lblHeadernew
            // 
            this.lblHeadernew.AutoSize = true;
            this.lblHeadernew.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHeadernew.Location = new System.Drawing.Point(18, 9);
            this.lblHeadernew.Name = "lblSqlTitle";
            this.lblHeadernew.Size = new System.Drawing.Size(189, 18);
            this.lblHeadernew.TabIndex = 0;
            this.lblHeadernew.Text = "Select Tables and Views";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.tabControl1);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 77);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(669, 435);
            this.panel2.TabIndex = 1;
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tbllist);
            this.tabControl1.Controls.Add(this.tblcolumnmapping);
            this.tabControl1.Controls.Add(this.Filter);
            this.tabControl1.Controls.Add(this.tblcolumn);
            this.tabControl1.Controls.Add(this.sumavg);
            this.tabControl1.Controls.Add(this.group);
            this.tabControl1.Controls.Add(this.order);
            this.tabControl1.Controls.Add(this.tblSummary);
            this.tabControl1.Controls.Add(this.tblquery);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabControl1.Location = new System.Drawing.Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(669, 435);
            this.tabControl1.TabIndex = 1;
            // 
            // tbllist
            // 
            this.tbllist.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tbllist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tbllist.Controls.Add(this.button17);
            this.tbllist.Controls.Add(this.button10);
            this.tbllist.Controls.Add(this.label2);
            this.tbllist.Controls.Add(this.label4);
            this.tbllist.Controls.Add(this.label3);
            this.tbllist.Controls.Add(this.button3);
            this.tbllist.Controls.Add(this.button2);
            this.tbllist.Controls.Add(this.button1);
            this.tbllist.Controls.Add(this.addedtabletree);
            this.tbllist.Controls.Add(this.sourcetabeltree);
            this.tbllist.Location = new System.Drawing.Point(4, 22);
            this.tbllist.Name = "tbllist";
            this.tbllist.Padding = new System.Windows.Forms.Padding(3);
            this.tbllist.Size = new System.Drawing.Size(661, 409);
            this.tbllist.TabIndex = 0;
            this.tbllist.Text = "TableList";
            // 
            // button17
            // 
            this.button17.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button17.Location = new System.Drawing.Point(573, 374);
            this.button17.Name = "button17";
            this.button17.Size = new System.Drawing.Size(75, 26);
            this.button17.TabIndex = 7;
            this.button17.Text = "&Cancel";
            this.button17.UseVisualStyleBackColor = true;
            this.button17.Click += new System.EventHandler(this.button17_Click);
            // 
            // button10
            // 
            this.button10.Enabled = false;
            this.button10.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button10.Location = new System.Drawing.Point(411, 374);
            this.button10.Name = "button10";
            this.button10.Size = new System.Drawing.Size(75, 26);
            this.button10.TabIndex = 5;
            this.button10.Text = "&Back";
            this.button10.UseVisualStyleBackColor = true;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(13, 9);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(225, 14);
            this.label2.TabIndex = 19;
            this.label2.Text = "Select or Drag the tables and views";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(375, 29);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(141, 15);
            this.label4.TabIndex = 17;
            this.label4.Text = "Added Tables and Views";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(13, 29);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(149, 15);
            this.label3.TabIndex = 16;
            this.label3.Text = "Available tables and views";
            // 
            // button3
            // 
            this.button3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button3.Location = new System.Drawing.Point(492, 374);
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(75, 26);
            this.button3.TabIndex = 6;
            this.button3.Text = "&Next";
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.ColumnMappinClick);
            // 
            // button2
            // 
            this.button2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button2.Location = new System.Drawing.Point(295, 187);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(75, 23);
            this.button2.TabIndex = 3;
            this.button2.Text = "< &Remove";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.removebtn_Click);
            // 
            // button1
            // 
            this.button1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button1.Location = new System.Drawing.Point(295, 158);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(75, 23);
            this.button1.TabIndex = 2;
            this.button1.Text = "&Add >";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // addedtabletree
            // 
            this.addedtabletree.AllowDrop = true;
            this.addedtabletree.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.addedtabletree.ImageIndex = 0;
            this.addedtabletree.ImageList = this.imageList1;
            this.addedtabletree.Location = new System.Drawing.Point(378, 58);
            this.addedtabletree.Name = "addedtabletree";
            treeNode1.ImageIndex = 1;
            treeNode1.Name = "Noderoot";
            treeNode1.Text = "Tables/Views";
            this.addedtabletree.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode1});
            this.addedtabletree.SelectedImageIndex = 0;
            this.addedtabletree.Size = new System.Drawing.Size(270, 305);
            this.addedtabletree.TabIndex = 4;
            this.addedtabletree.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.sourcetabletree_NodeMouseClick);
            // 
            // sourcetabeltree
            // 
            this.sourcetabeltree.AllowDrop = true;
            this.sourcetabeltree.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.sourcetabeltree.Location = new System.Drawing.Point(16, 58);
            this.sourcetabeltree.Name = "sourcetabletree";
            this.sourcetabeltree.Size = new System.Drawing.Size(270, 305);
            this.sourcetabeltree.TabIndex = 1;
            this.sourcetabeltree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.sourcetabletree_AfterSelect);
            // 
            // tblcolumnmapping
            // 
            this.tblcolumnmapping.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tblcolumnmapping.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tblcolumnmapping.Controls.Add(this.button16);
            this.tblcolumnmapping.Controls.Add(this.Filterpanel);
            this.tblcolumnmapping.Controls.Add(this.button4);
            this.tblcolumnmapping.Controls.Add(this.button12);
            this.tblcolumnmapping.Controls.Add(this.label9);
            this.tblcolumnmapping.Location = new System.Drawing.Point(4, 22);
            this.tblcolumnmapping.Name = "tblcolumnmapping";
            this.tblcolumnmapping.Size = new System.Drawing.Size(661, 409);
            this.tblcolumnmapping.TabIndex = 2;
            this.tblcolumnmapping.Text = "ColumnMapping";
            // 
            // button16
            // 
            this.button16.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button16.Location = new System.Drawing.Point(577, 379);
            this.button16.Name = "button16";
            this.button16.Size = new System.Drawing.Size(75, 26);
            this.button16.TabIndex = 15;
            this.button16.Text = "&Cancel";
            this.button16.UseVisualStyleBackColor = true;
            this.button16.Click += new System.EventHandler(this.button16_Click);
            // 
            // Filterpanel
            // 
            this.Filterpanel.Controls.Add(this.button30);
            this.Filterpanel.Controls.Add(this.panel6);
            this.Filterpanel.Controls.Add(this.label19);
            this.Filterpanel.Controls.Add(this.button15);
            this.Filterpanel.Controls.Add(this.joinRichTxt);
            this.Filterpanel.Controls.Add(this.label17);
            this.Filterpanel.Controls.Add(this.btnadd);
            this.Filterpanel.Controls.Add(this.panel4);
            this.Filterpanel.Controls.Add(this.drpRightColumn);
            this.Filterpanel.Controls.Add(this.drpLeftColumn);
            this.Filterpanel.Controls.Add(this.label16);
            this.Filterpanel.Controls.Add(this.label15);
            this.Filterpanel.Controls.Add(this.label11);
            this.Filterpanel.Controls.Add(this.label10);
            this.Filterpanel.Controls.Add(this.drpRightTable);
            this.Filterpanel.Controls.Add(this.drpLeftTable);
            this.Filterpanel.Location = new System.Drawing.Point(7, 36);
            this.Filterpanel.Name = "panel3";
            this.Filterpanel.Size = new System.Drawing.Size(645, 337);
            this.Filterpanel.TabIndex = 30;
            // 
            // button30
            // 
            this.button30.Location = new System.Drawing.Point(457, 230);
            this.button30.Name = "button30";
            this.button30.Size = new System.Drawing.Size(75, 26);
            this.button30.TabIndex = 11;
            this.button30.Text = "&Reset";
            this.button30.UseVisualStyleBackColor = true;
            this.button30.Click += new System.EventHandler(this.button9_Click_1);
            // 
            // panel6
            // 
            this.panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel6.Controls.Add(this.rdbJoinOr);
            this.panel6.Controls.Add(this.rdbJoinAnd);
            this.panel6.Location = new System.Drawing.Point(333, 139);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(199, 78);
            this.panel6.TabIndex = 14;
            // 
            // rdbJoinOr
            // 
            this.rdbJoinOr.AutoSize = true;
            this.rdbJoinOr.Checked = true;
            this.rdbJoinOr.Location = new System.Drawing.Point(13, 30);
            this.rdbJoinOr.Name = "rdbJoinOr";
            this.rdbJoinOr.Size = new System.Drawing.Size(36, 17);
            this.rdbJoinOr.TabIndex = 9;
            this.rdbJoinOr.TabStop = true;
            this.rdbJoinOr.Text = "Or";
            this.toolTip1.SetToolTip(this.rdbJoinOr, "Executes when any one condition gets satisfied");
            this.rdbJoinOr.UseVisualStyleBackColor = true;
            // 
            // rdbJoinAnd
            // 
            this.rdbJoinAnd.AutoSize = true;
            this.rdbJoinAnd.Location = new System.Drawing.Point(13, 7);
            this.rdbJoinAnd.Name = "rdbJoinAnd";
            this.rdbJoinAnd.Size = new System.Drawing.Size(44, 17);
            this.rdbJoinAnd.TabIndex = 8;
            this.rdbJoinAnd.Text = "And";
            this.toolTip1.SetToolTip(this.rdbJoinAnd, "Executes when all the condition gets satisfied");
            this.rdbJoinAnd.UseVisualStyleBackColor = true;
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label19.Location = new System.Drawing.Point(330, 118);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(87, 13);
            this.label19.TabIndex = 13;
            this.label19.Text = "Join Operator:";
            // 
            // button15
            // 
            this.button15.Image = ((System.Drawing.Image)(resources.GetObject("button15.Image")));
            this.button15.Location = new System.Drawing.Point(538, 230);
            this.button15.Name = "button15";
            this.button15.Size = new System.Drawing.Size(33, 26);
            this.button15.TabIndex = 12;
            this.toolTip1.SetToolTip(this.button15, "Join Preview");
            this.button15.UseVisualStyleBackColor = true;
            this.button15.Click += new System.EventHandler(this.btJoinPreview_Click);
            // 
            // joinRichTxt
            // 
            this.joinRichTxt.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.joinRichTxt.Location = new System.Drawing.Point(0, 259);
            this.joinRichTxt.Name = "txtJoinQuery";
            this.joinRichTxt.ReadOnly = true;
            this.joinRichTxt.Size = new System.Drawing.Size(645, 78);
            this.joinRichTxt.TabIndex = 11;
            this.joinRichTxt.Text = "";
            // 
            // label17
            // 
            this.label17.AutoSize = true;
            this.label17.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label17.Location = new System.Drawing.Point(105, 118);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(64, 13);
            this.label17.TabIndex = 10;
            this.label17.Text = "Join Type:";
            // 
            // btnadd
            // 
            this.btnadd.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnadd.Location = new System.Drawing.Point(376, 230);
            this.btnadd.Name = "btnadd";
            this.btnadd.Size = new System.Drawing.Size(75, 26);
            this.btnadd.TabIndex = 10;
            this.btnadd.Text = "&Add";
            this.btnadd.UseVisualStyleBackColor = true;
            this.btnadd.Click += new System.EventHandler(this.btnadd_Click);
            // 
            // panel4
            // 
            this.panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel4.Controls.Add(this.rdbRightJoin);
            this.panel4.Controls.Add(this.rdbLeftJoin);
            this.panel4.Controls.Add(this.rdbInnerJoin);
            this.panel4.Location = new System.Drawing.Point(108, 139);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(199, 78);
            this.panel4.TabIndex = 9;
            // 
            // rdbRightJoin
            // 
            this.rdbRightJoin.AutoSize = true;
            this.rdbRightJoin.Location = new System.Drawing.Point(17, 52);
            this.rdbRightJoin.Name = "rdbRightJoin";
            this.rdbRightJoin.Size = new System.Drawing.Size(72, 17);
            this.rdbRightJoin.TabIndex = 7;
            this.rdbRightJoin.TabStop = true;
            this.rdbRightJoin.Text = "Right Join";
            this.toolTip1.SetToolTip(this.rdbRightJoin, "Include ALL records from the right table and only those records from left table where the joined fields are equal.");
            this.rdbRightJoin.UseVisualStyleBackColor = true;
            // 
            // rdbLeftJoin
            // 
            this.rdbLeftJoin.AutoSize = true;
            this.rdbLeftJoin.Location = new System.Drawing.Point(17, 29);
            this.rdbLeftJoin.Name = "rdbLeftJoin";
            this.rdbLeftJoin.Size = new System.Drawing.Size(65, 17);
            this.rdbLeftJoin.TabIndex = 6;
            this.rdbLeftJoin.TabStop = true;
            this.rdbLeftJoin.Text = "Left Join";
            this.toolTip1.SetToolTip(this.rdbLeftJoin, "Include ALL records from the left table and only those records from right table where the joined fields are equal");
            this.rdbLeftJoin.UseVisualStyleBackColor = true;
            // 
            // rdbInnerJoin
            // 
            this.rdbInnerJoin.AutoSize = true;
            this.rdbInnerJoin.Checked = true;
            this.rdbInnerJoin.Location = new System.Drawing.Point(17, 6);
            this.rdbInnerJoin.Name = "rdbInnerJoin";
            this.rdbInnerJoin.Size = new System.Drawing.Size(71, 17);
            this.rdbInnerJoin.TabIndex = 5;
            this.rdbInnerJoin.TabStop = true;
            this.rdbInnerJoin.Text = "Inner Join";
            this.toolTip1.SetToolTip(this.rdbInnerJoin, "Only include rows where the joined fields from both the tables are equal");
            this.rdbInnerJoin.UseVisualStyleBackColor = true;
            // 
            // drpRightColumn
            // 
            this.drpRightColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpRightColumn.FormattingEnabled = true;
            this.drpRightColumn.Location = new System.Drawing.Point(333, 86);
            this.drpRightColumn.Name = "drpRightColumn";
            this.drpRightColumn.Size = new System.Drawing.Size(199, 21);
            this.drpRightColumn.TabIndex = 4;
            // 
            // drpLeftColumn
            // 
            this.drpLeftColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpLeftColumn.FormattingEnabled = true;
            this.drpLeftColumn.Location = new System.Drawing.Point(108, 86);
            this.drpLeftColumn.Name = "drpLeftColumn";
            this.drpLeftColumn.Size = new System.Drawing.Size(199, 21);
            this.drpLeftColumn.TabIndex = 3;
            this.drpLeftColumn.SelectedIndexChanged += new System.EventHandler(this.drpLeftColumn_SelectedIndexChanged);
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label16.Location = new System.Drawing.Point(330, 61);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(120, 13);
            this.label16.TabIndex = 6;
            this.label16.Text = "Right Column Name:";
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label15.Location = new System.Drawing.Point(105, 61);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(112, 13);
            this.label15.TabIndex = 5;
            this.label15.Text = "Left Column Name:";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label11.Location = new System.Drawing.Point(330, 9);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(141, 13);
            this.label11.TabIndex = 4;
            this.label11.Text = "Right Table/View Name:";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label10.Location = new System.Drawing.Point(105, 9);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(133, 13);
            this.label10.TabIndex = 3;
            this.label10.Text = "Left Table/View Name:";
            // 
            // drpRightTable
            // 
            this.drpRightTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpRightTable.FormattingEnabled = true;
            this.drpRightTable.Location = new System.Drawing.Point(333, 30);
            this.drpRightTable.Name = "drpRightTable";
            this.drpRightTable.Size = new System.Drawing.Size(199, 21);
            this.drpRightTable.TabIndex = 2;
            this.drpRightTable.SelectedIndexChanged += new System.EventHandler(this.cmbrightCol_SelectedIndexChanged);
            // 
            // drpLeftTable
            // 
            this.drpLeftTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpLeftTable.FormattingEnabled = true;
            this.drpLeftTable.Location = new System.Drawing.Point(108, 30);
            this.drpLeftTable.Name = "drpLeftTable";
            this.drpLeftTable.Size = new System.Drawing.Size(199, 21);
            this.drpLeftTable.TabIndex = 1;
            this.drpLeftTable.SelectedIndexChanged += new System.EventHandler(this.cmbleftCol_SelectedIndexChanged);
            // 
            // button4
            // 
            this.button4.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button4.Location = new System.Drawing.Point(496, 379);
            this.button4.Name = "button4";
            this.button4.Size = new System.Drawing.Size(75, 26);
            this.button4.TabIndex = 14;
            this.button4.Text = "&Next";
            this.button4.UseVisualStyleBackColor = true;
            this.button4.Click += new System.EventHandler(this.FilterNext);
            // 
            // button12
            // 
            this.button12.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button12.Location = new System.Drawing.Point(415, 379);
            this.button12.Name = "button12";
            this.button12.Size = new System.Drawing.Size(75, 26);
            this.button12.TabIndex = 13;
            this.button12.Text = "&Back";
            this.button12.UseVisualStyleBackColor = true;
            this.button12.Click += new System.EventHandler(this.button6_Click);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label9.Location = new System.Drawing.Point(4, 9);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(266, 14);
            this.label9.TabIndex = 7;
            this.label9.Text = "Select conditions to merge tables / views:";
            // 
            // Filter
            // 
            this.Filter.BackColor = System.Drawing.Color.WhiteSmoke;
            this.Filter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Filter.Controls.Add(this.button18);
            this.Filter.Controls.Add(this.txtfilter);
            this.Filter.Controls.Add(this.button6);
            this.Filter.Controls.Add(this.button11);
            this.Filter.Controls.Add(this.panel5);
            this.Filter.Location = new System.Drawing.Point(4, 22);
            this.Filter.Name = "Filter";
            this.Filter.Size = new System.Drawing.Size(661, 409);
            this.Filter.TabIndex = 5;
            this.Filter.Text = "Filter";
            // 
            // button18
            // 
            this.button18.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button18.Location = new System.Drawing.Point(577, 378);
            this.button18.Name = "button18";
            this.button18.Size = new System.Drawing.Size(75, 26);
            this.button18.TabIndex = 10;
            this.button18.Text = "&Cancel";
            this.button18.UseVisualStyleBackColor = true;
            this.button18.Click += new System.EventHandler(this.button18_Click);
            // 
            // txtfilter
            // 
            this.txtfilter.Location = new System.Drawing.Point(7, 283);
            this.txtfilter.Name = "txtFilterText";
            this.txtfilter.ReadOnly = true;
            this.txtfilter.Size = new System.Drawing.Size(645, 79);
            this.txtfilter.TabIndex = 7;
            this.txtfilter.Text = "";
            // 
            // button6
            // 
            this.button6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button6.Location = new System.Drawing.Point(415, 378);
            this.button6.Name = "button6";
            this.button6.Size = new System.Drawing.Size(75, 26);
            this.button6.TabIndex = 8;
            this.button6.Text = "&Back";
            this.button6.UseVisualStyleBackColor = true;
            this.button6.Click += new System.EventHandler(this.button11_Click_1);
            // 
            // button11
            // 
            this.button11.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button11.Location = new System.Drawing.Point(496, 378);
            this.button11.Name = "button11";
            this.button11.Size = new System.Drawing.Size(75, 26);
            this.button11.TabIndex = 9;
            this.button11.Text = "&Next";
            this.button11.UseVisualStyleBackColor = true;
            this.button11.Click += new System.EventHandler(this.button13_Click);
            // 
            // panel5
            // 
            this.panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel5.Controls.Add(this.button31);
            this.panel5.Controls.Add(this.cmbFilter);
            this.panel5.Controls.Add(this.label18);
            this.panel5.Controls.Add(this.cmbfiltervalue);
            this.panel5.Controls.Add(this.label1);
            this.panel5.Controls.Add(this.label14);
            this.panel5.Controls.Add(this.label13);
            this.panel5.Controls.Add(this.cmbfiltercolumn);
            this.panel5.Controls.Add(this.cmbfiltertable);
            this.panel5.Controls.Add(this.btnvalues);
            this.panel5.Controls.Add(this.label12);
            this.panel5.Location = new System.Drawing.Point(7, 22);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(645, 255);
            this.panel5.TabIndex = 4;
            // 
            // button31
            // 
            this.button31.Location = new System.Drawing.Point(462, 223);
            this.button31.Name = "button31";
            this.button31.Size = new System.Drawing.Size(75, 26);
            this.button31.TabIndex = 6;
            this.button31.Text = "&Reset";
            this.button31.UseVisualStyleBackColor = true;
            this.button31.Click += new System.EventHandler(this.textBox1_TextChanged);
            // 
            // cmbFilter
            // 
            this.cmbFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbFilter.FormattingEnabled = true;
            this.cmbFilter.Items.AddRange(new object[] {
            "OR",
            "AND"});
            this.cmbFilter.Location = new System.Drawing.Point(115, 196);
            this.cmbFilter.Name = "drpWhereFilter";
            this.cmbFilter.Size = new System.Drawing.Size(121, 21);
            this.cmbFilter.TabIndex = 4;
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label18.Location = new System.Drawing.Point(112, 179);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(76, 13);
            this.label18.TabIndex = 35;
            this.label18.Text = "Filter Operator:";
            // 
            // cmbfiltervalue
            // 
            this.cmbfiltervalue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbfiltervalue.DropDownWidth = 350;
            this.cmbfiltervalue.FormattingEnabled = true;
            this.cmbfiltervalue.Location = new System.Drawing.Point(115, 147);
            this.cmbfiltervalue.Name = "drpValues";
            this.cmbfiltervalue.Size = new System.Drawing.Size(423, 21);
            this.cmbfiltervalue.TabIndex = 3;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(112, 130);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(76, 13);
            this.label1.TabIndex = 33;
            this.label1.Text = "Select Value : ";
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label14.Location = new System.Drawing.Point(112, 82);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(84, 13);
            this.label14.TabIndex = 32;
            this.label14.Text = "Select Column : ";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label13.Location = new System.Drawing.Point(112, 38);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(104, 13);
            this.label13.TabIndex = 31;
            this.label13.Text = "Select Table/View : ";
            // 
            // cmbfiltercolumn
            // 
            this.cmbfiltercolumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbfiltercolumn.FormattingEnabled = true;
            this.cmbfiltercolumn.Location = new System.Drawing.Point(115, 100);
            this.cmbfiltercolumn.Name = "cmbfiltercolumn";
            this.cmbfiltercolumn.Size = new System.Drawing.Size(423, 21);
            this.cmbfiltercolumn.TabIndex = 2;
            this.cmbfiltercolumn.SelectedIndexChanged += new System.EventHandler(this.cmbfiltercolumn_SelectedIndexChanged);
            // 
            // cmbfiltertable
            // 
            this.cmbfiltertable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbfiltertable.FormattingEnabled = true;
            this.cmbfiltertable.Location = new System.Drawing.Point(115, 56);
            this.cmbfiltertable.Name = "cmbfiltertable";
            this.cmbfiltertable.Size = new System.Drawing.Size(423, 21);
            this.cmbfiltertable.TabIndex = 1;
            this.cmbfiltertable.SelectedIndexChanged += new System.EventHandler(this.cmbfiltertable_SelectedIndexChanged);
            // 
            // btnvalues
            // 
            this.btnvalues.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnvalues.Location = new System.Drawing.Point(381, 223);
            this.btnvalues.Name = "btnvalues";
            this.btnvalues.Size = new System.Drawing.Size(75, 26);
            this.btnvalues.TabIndex = 5;
            this.btnvalues.Text = "&Add";
            this.btnvalues.UseVisualStyleBackColor = true;
            this.btnvalues.Click += new System.EventHandler(this.cmbfiltervalue_SelectedIndexChanged);
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label12.Location = new System.Drawing.Point(14, 7);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(101, 14);
            this.label12.TabIndex = 11;
            this.label12.Text = "Filter Condition";
            // 
            // tblcolumn
            // 
            this.tblcolumn.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tblcolumn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tblcolumn.Controls.Add(this.button19);
            this.tblcolumn.Controls.Add(this.button5);
            this.tblcolumn.Controls.Add(this.button7);
            this.tblcolumn.Controls.Add(this.label5);
            this.tblcolumn.Controls.Add(this.label6);
            this.tblcolumn.Controls.Add(this.label7);
            this.tblcolumn.Controls.Add(this.button8);
            this.tblcolumn.Controls.Add(this.button9);
            this.tblcolumn.Controls.Add(this.addedcolumntree);
            this.tblcolumn.Controls.Add(this.basecolumntree);
            this.tblcolumn.Location = new System.Drawing.Point(4, 22);
            this.tblcolumn.Name = "tblcolumn";
            this.tblcolumn.Padding = new System.Windows.Forms.Padding(3);
            this.tblcolumn.Size = new System.Drawing.Size(661, 409);
            this.tblcolumn.TabIndex = 1;
            this.tblcolumn.Text = "ColumnList";
            // 
            // button19
            // 
            this.button19.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button19.Location = new System.Drawing.Point(577, 379);
            this.button19.Name = "button19";
            this.button19.Size = new System.Drawing.Size(75, 26);
            this.button19.TabIndex = 7;
            this.button19.Text = "&Cancel";
            this.button19.UseVisualStyleBackColor = true;
            this.button19.Click += new System.EventHandler(this.button19_Click);
            // 
            // button5
            // 
            this.button5.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button5.Location = new System.Drawing.Point(415, 379);
            this.button5.Name = "button5";
            this.button5.Size = new System.Drawing.Size(75, 26);
            this.button5.TabIndex = 5;
            this.button5.Text = "&Back";
            this.button5.UseVisualStyleBackColor = true;
            this.button5.Click += new System.EventHandler(this.button5_Click);
            // 
            // button7
            // 
            this.button7.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button7.Location = new System.Drawing.Point(496, 379);
            this.button7.Name = "button7";
            this.button7.Size = new System.Drawing.Size(75, 26);
            this.button7.TabIndex = 6;
            this.button7.Text = "&Next";
            this.button7.UseVisualStyleBackColor = true;
            this.button7.Click += new System.EventHandler(this.selectedColumnsFill);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(379, 34);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(94, 15);
            this.label5.TabIndex = 24;
            this.label5.Text = "Added Columns";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new System.Drawing.Point(13, 34);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(108, 15);
            this.label6.TabIndex = 23;
            this.label6.Text = "Available Columns";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label7.Location = new System.Drawing.Point(13, 9);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(173, 14);
            this.label7.TabIndex = 22;
            this.label7.Text = "Drag or Select the columns";
            // 
            // button8
            // 
            this.button8.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button8.Location = new System.Drawing.Point(297, 188);
            this.button8.Name = "button8";
            this.button8.Size = new System.Drawing.Size(75, 23);
            this.button8.TabIndex = 3;
            this.button8.Text = "< &Remove";
            this.button8.UseVisualStyleBackColor = true;
            this.button8.Click += new System.EventHandler(this.button8_Click);
            // 
            // button9
            // 
            this.button9.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button9.Location = new System.Drawing.Point(297, 159);
            this.button9.Name = "button9";
            this.button9.Size = new System.Drawing.Size(75, 23);
            this.button9.TabIndex = 2;
            this.button9.Text = "&Add >";
            this.button9.UseVisualStyleBackColor = true;
            this.button9.Click += new System.EventHandler(this.button9_Click);
            // 
            // addedcolumntree
            // 
            this.addedcolumntree.AllowDrop = true;
            this.addedcolumntree.ImageIndex = 0;
            this.addedcolumntree.ImageList = this.imageList1;
            this.addedcolumntree.Location = new System.Drawing.Point(382, 58);
            this.addedcolumntree.Name = "addedcolumntree";
            treeNode2.ImageKey = "tablecolumn.png";
            treeNode2.Name = "Node0";
            treeNode2.SelectedImageIndex = 1;
            treeNode2.Text = "Default: All Columns";
            this.addedcolumntree.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode2});
            this.addedcolumntree.SelectedImageIndex = 0;
            this.addedcolumntree.Size = new System.Drawing.Size(270, 305);
            this.addedcolumntree.TabIndex = 4;
            this.addedcolumntree.DragDrop += new System.Windows.Forms.DragEventHandler(this.addedcolumntree_DragDrop);
            this.addedcolumntree.DragEnter += new System.Windows.Forms.DragEventHandler(this.addedcolumntree_DragEnter);
            // 
            // basecolumntree
            // 
            this.basecolumntree.AllowDrop = true;
            this.basecolumntree.ImageIndex = 0;
            this.basecolumntree.ImageList = this.imageList1;
            this.basecolumntree.Location = new System.Drawing.Point(16, 58);
            this.basecolumntree.Name = "basecolumntree";
            this.basecolumntree.SelectedImageIndex = 0;
            this.basecolumntree.Size = new System.Drawing.Size(270, 305);
            this.basecolumntree.TabIndex = 1;
            this.basecolumntree.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.basetabeltree_ItemDrag);
            // 
            // sumavg
            // 
            this.sumavg.BackColor = System.Drawing.Color.WhiteSmoke;
            this.sumavg.Controls.Add(this.grdAggregate);
            this.sumavg.Controls.Add(this.button21);
            this.sumavg.Controls.Add(this.button22);
            this.sumavg.Controls.Add(this.button23);
            this.sumavg.Location = new System.Drawing.Point(4, 22);
            this.sumavg.Name = "sumavg";
            this.sumavg.Size = new System.Drawing.Size(661, 409);
            this.sumavg.TabIndex = 6;
            this.sumavg.Text = "sumavg";
            // 
            // grdAggregate
            // 
            this.grdAggregate.AllowUserToAddRows = false;
            this.grdAggregate.AllowUserToDeleteRows = false;
            this.grdAggregate.AllowUserToResizeRows = false;
            this.grdAggregate.BackgroundColor = System.Drawing.SystemColors.ButtonFace;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.grdAggregate.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.grdAggregate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdAggregate.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Expression,
            this.Aggregate,
            this.Alias});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.grdAggregate.DefaultCellStyle = dataGridViewCellStyle2;
            this.grdAggregate.Location = new System.Drawing.Point(17, 16);
            this.grdAggregate.Name = "grdAggregate";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.grdAggregate.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.grdAggregate.RowHeadersVisible = false;
            this.grdAggregate.Size = new System.Drawing.Size(636, 357);
            this.grdAggregate.TabIndex = 1;
            // 
            // Expression
            // 
            this.Expression.HeaderText = "Expression";
            this.Expression.Name = "Expression";
            this.Expression.ReadOnly = true;
            this.Expression.Width = 400;
            // 
            // Aggregate
            // 
            this.Aggregate.HeaderText = "Aggregate";
            this.Aggregate.Items.AddRange(new object[] {
            "",
            "Avg",
            "Count",
            "Max",
            "Min",
            "Sum",
            "Var"});
            this.Aggregate.Name = "Aggregate";
            // 
            // Alias
            // 
            this.Alias.HeaderText = "Alias";
            this.Alias.Name = "Alias";
            // 
            // button21
            // 
            this.button21.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button21.Location = new System.Drawing.Point(578, 380);
            this.button21.Name = "button21";
            this.button21.Size = new System.Drawing.Size(75, 26);
            this.button21.TabIndex = 4;
            this.button21.Text = "&Cancel";
            this.button21.UseVisualStyleBackColor = true;
            this.button21.Click += new System.EventHandler(this.button21_Click);
            // 
            // button22
            // 
            this.button22.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button22.Location = new System.Drawing.Point(416, 380);
            this.button22.Name = "button22";
            this.button22.Size = new System.Drawing.Size(75, 26);
            this.button22.TabIndex = 2;
            this.button22.Text = "&Back";
            this.button22.UseVisualStyleBackColor = true;
            this.button22.Click += new System.EventHandler(this.button10_Click);
            // 
            // button23
            // 
            this.button23.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button23.Location = new System.Drawing.Point(497, 380);
            this.button23.Name = "button23";
            this.button23.Size = new System.Drawing.Size(75, 26);
            this.button23.TabIndex = 3;
            this.button23.Text = "&Next";
            this.button23.UseVisualStyleBackColor = true;
            this.button23.Click += new System.EventHandler(this.button12_Click_2);
            // 
            // group
            // 
            this.group.BackColor = System.Drawing.Color.WhiteSmoke;
            this.group.Controls.Add(this.grdGroupBy);
            this.group.Controls.Add(this.button27);
            this.group.Controls.Add(this.button28);
            this.group.Controls.Add(this.button29);
            this.group.Location = new System.Drawing.Point(4, 22);
            this.group.Name = "group";
            this.group.Size = new System.Drawing.Size(661, 409);
            this.group.TabIndex = 8;
            this.group.Text = "Group By";
            // 
            // grdGroupBy
            // 
            this.grdGroupBy.AllowUserToAddRows = false;
            this.grdGroupBy.AllowUserToDeleteRows = false;
            this.grdGroupBy.AllowUserToResizeRows = false;
            this.grdGroupBy.BackgroundColor = System.Drawing.SystemColors.ButtonFace;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.grdGroupBy.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.grdGroupBy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdGroupBy.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn2,
            this.Groups});
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.grdGroupBy.DefaultCellStyle = dataGridViewCellStyle5;
            this.grdGroupBy.Location = new System.Drawing.Point(17, 16);
            this.grdGroupBy.Name = "grdGroupBy";
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.grdGroupBy.RowHeadersDefaultCellStyle = dataGridViewCellStyle6;
            this.grdGroupBy.RowHeadersVisible = false;
            this.grdGroupBy.Size = new System.Drawing.Size(636, 357);
            this.grdGroupBy.TabIndex = 1;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.HeaderText = "Expression";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.Width = 525;
            // 
            // Groups
            // 
            this.Groups.HeaderText = "Group By";
            this.Groups.Name = "Groups";
            // 
            // button27
            // 
            this.button27.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button27.Location = new System.Drawing.Point(578, 379);
            this.button27.Name = "button27";
            this.button27.Size = new System.Drawing.Size(75, 26);
            this.button27.TabIndex = 4;
            this.button27.Text = "&Cancel";
            this.button27.UseVisualStyleBackColor = true;
            this.button27.Click += new System.EventHandler(this.button27_Click);
            // 
            // button28
            // 
            this.button28.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button28.Location = new System.Drawing.Point(416, 379);
            this.button28.Name = "button28";
            this.button28.Size = new System.Drawing.Size(75, 26);
            this.button28.TabIndex = 2;
            this.button28.Text = "&Back";
            this.button28.UseVisualStyleBackColor = true;
            this.button28.Click += new System.EventHandler(this.button28_Click);
            // 
            // button29
            // 
            this.button29.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button29.Location = new System.Drawing.Point(497, 379);
            this.button29.Name = "button29";
            this.button29.Size = new System.Drawing.Size(75, 26);
            this.button29.TabIndex = 3;
            this.button29.Text = "&Next";
            this.button29.UseVisualStyleBackColor = true;
            this.button29.Click += new System.EventHandler(this.button29_Click);
            // 
            // order
            // 
            this.order.BackColor = System.Drawing.Color.WhiteSmoke;
            this.order.Controls.Add(this.grdSorting);
            this.order.Controls.Add(this.button24);
            this.order.Controls.Add(this.button25);
            this.order.Controls.Add(this.button26);
            this.order.Location = new System.Drawing.Point(4, 22);
            this.order.Name = "order";
            this.order.Size = new System.Drawing.Size(661, 409);
            this.order.TabIndex = 7;
            this.order.Text = "Order By";
            // 
            // grdSorting
            // 
            this.grdSorting.AllowUserToAddRows = false;
            this.grdSorting.AllowUserToDeleteRows = false;
            this.grdSorting.AllowUserToResizeRows = false;
            this.grdSorting.BackgroundColor = System.Drawing.SystemColors.ButtonFace;
            dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.grdSorting.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle7;
            this.grdSorting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdSorting.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewComboBoxColumn2,
            this.SortOrderColumn});
            dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.grdSorting.DefaultCellStyle = dataGridViewCellStyle8;
            this.grdSorting.Location = new System.Drawing.Point(8, 16);
            this.grdSorting.Name = "grdSorting";
            dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.grdSorting.RowHeadersDefaultCellStyle = dataGridViewCellStyle9;
            this.grdSorting.RowHeadersVisible = false;
            this.grdSorting.Size = new System.Drawing.Size(650, 357);
            this.grdSorting.TabIndex = 1;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.HeaderText = "Expression";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.Width = 375;
            // 
            // dataGridViewComboBoxColumn2
            // 
            this.dataGridViewComboBoxColumn2.HeaderText = "Sort Type";
            this.dataGridViewComboBoxColumn2.Items.AddRange(new object[] {
            "",
            "Ascending",
            "Descending"});
            this.dataGridViewComboBoxColumn2.Name = "dataGridViewComboBoxColumn2";
            // 
            // SortOrderColumn
            // 
            this.SortOrderColumn.HeaderText = "Sort Order";
            this.SortOrderColumn.Name = "SortOrder";
            // 
            // button24
            // 
            this.button24.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button24.Location = new System.Drawing.Point(583, 379);
            this.button24.Name = "button24";
            this.button24.Size = new System.Drawing.Size(75, 26);
            this.button24.TabIndex = 4;
            this.button24.Text = "&Cancel";
            this.button24.UseVisualStyleBackColor = true;
            this.button24.Click += new System.EventHandler(this.button24_Click);
            // 
            // button25
            // 
            this.button25.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button25.Location = new System.Drawing.Point(421, 379);
            this.button25.Name = "button25";
            this.button25.Size = new System.Drawing.Size(75, 26);
            this.button25.TabIndex = 2;
            this.button25.Text = "&Back";
            this.button25.UseVisualStyleBackColor = true;
            this.button25.Click += new System.EventHandler(this.button25_Click);
            // 
            // button26
            // 
            this.button26.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button26.Location = new System.Drawing.Point(502, 379);
            this.button26.Name = "button26";
            this.button26.Size = new System.Drawing.Size(75, 26);
            this.button26.TabIndex = 3;
            this.button26.Text = "&Next";
            this.button26.UseVisualStyleBackColor = true;
            this.button26.Click += new System.EventHandler(this.button12_Click_4);
            // 
            // tblSummary
            // 
            this.tblSummary.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tblSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tblSummary.Controls.Add(this.panel7);
            this.tblSummary.Controls.Add(this.button20);
            this.tblSummary.Controls.Add(this.btnSummaryNext);
            this.tblSummary.Controls.Add(this.btnSummaryBack);
            this.tblSummary.Controls.Add(this.summaryGrid);
            this.tblSummary.Location = new System.Drawing.Point(4, 22);
            this.tblSummary.Name = "tblSummary";
            this.tblSummary.Size = new System.Drawing.Size(661, 409);
            this.tblSummary.TabIndex = 4;
            this.tblSummary.Text = "Summary";
            // 
            // panel7
            // 
            this.panel7.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.panel7.Controls.Add(this.label20);
            this.panel7.Controls.Add(this.progressBar1);
            this.panel7.Location = new System.Drawing.Point(199, 140);
            this.panel7.Name = "panel7";
            this.panel7.Size = new System.Drawing.Size(237, 51);
            this.panel7.TabIndex = 34;
            this.panel7.Visible = false;
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label20.Location = new System.Drawing.Point(8, 8);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(60, 13);
            this.label20.TabIndex = 3;
            this.label20.Text = "loading...";
            // 
            // progressBar1
            // 
            this.progressBar1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.progressBar1.Location = new System.Drawing.Point(0, 28);
            this.progressBar1.MarqueeAnimationSpeed = 30;
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(237, 23);
            this.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.progressBar1.TabIndex = 2;
            // 
            // button20
            // 
            this.button20.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button20.Location = new System.Drawing.Point(581, 379);
            this.button20.Name = "button20";
            this.button20.Size = new System.Drawing.Size(75, 26);
            this.button20.TabIndex = 4;
            this.button20.Text = "&Cancel";
            this.button20.UseVisualStyleBackColor = true;
            this.button20.Click += new System.EventHandler(this.button20_Click);
            // 
            // btnSummaryNext
            // 
            this.btnSummaryNext.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSummaryNext.Location = new System.Drawing.Point(500, 379);
            this.btnSummaryNext.Name = "btnSummaryNext";
            this.btnSummaryNext.Size = new System.Drawing.Size(75, 26);
            this.btnSummaryNext.TabIndex = 3;
            this.btnSummaryNext.Text = "&Next";
            this.btnSummaryNext.UseVisualStyleBackColor = true;
            this.btnSummaryNext.Click += new System.EventHandler(this.radbtnnext_CheckedChanged);
            // 
            // btnSummaryBack
            // 
            this.btnSummaryBack.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSummaryBack.Location = new System.Drawing.Point(419, 379);
            this.btnSummaryBack.Name = "btnSummaryBack";
            this.btnSummaryBack.Size = new System.Drawing.Size(75, 26);
            this.btnSummaryBack.TabIndex = 2;
            this.btnSummaryBack.Text = "&Back";
            this.btnSummaryBack.UseVisualStyleBackColor = true;
            this.btnSummaryBack.Click += new System.EventHandler(this.button12_Click_1);
            // 
            // summaryGrid
            // 
            this.summaryGrid.AllowUserToAddRows = false;
            this.summaryGrid.AllowUserToDeleteRows = false;
            this.summaryGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.summaryGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.summaryGrid.BackgroundColor = System.Drawing.SystemColors.ButtonFace;
            dataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.summaryGrid.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle10;
            this.summaryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.summaryGrid.DefaultCellStyle = dataGridViewCellStyle11;
            this.summaryGrid.Location = new System.Drawing.Point(7, 16);
            this.summaryGrid.Name = "grdSummary";
            this.summaryGrid.ReadOnly = true;
            dataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle12.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.summaryGrid.RowHeadersDefaultCellStyle = dataGridViewCellStyle12;
            this.summaryGrid.RowHeadersVisible = false;
            this.summaryGrid.Size = new System.Drawing.Size(649, 357);
            this.summaryGrid.TabIndex = 1;
            // 
            // tblquery
            // 
            this.tblquery.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tblquery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tblquery.Controls.Add(this.textBoxError);
            this.tblquery.Controls.Add(this.label8);
            this.tblquery.Controls.Add(this.button14);
            this.tblquery.Controls.Add(this.button13);
            this.tblquery.Controls.Add(this.txtfinalquery);
            this.tblquery.Location = new System.Drawing.Point(4, 22);
            this.tblquery.Name = "tblquery";
            this.tblquery.Size = new System.Drawing.Size(661, 409);
            this.tblquery.TabIndex = 3;
            this.tblquery.Text = "Final Query";
            // 
            // textBoxError
            // 
            this.textBoxError.BackColor = System.Drawing.SystemColors.Window;
            this.textBoxError.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBoxError.Location = new System.Drawing.Point(7, 261);
            this.textBoxError.Multiline = true;
            this.textBoxError.Name = "txtError";
            this.textBoxError.ReadOnly = true;
            this.textBoxError.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.textBoxError.Size = new System.Drawing.Size(645, 62);
            this.textBoxError.TabIndex = 2;
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label8.Location = new System.Drawing.Point(4, 9);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(108, 13);
            this.label8.TabIndex = 32;
            this.label8.Text = "Query Statement:";
            // 
            // button14
            // 
            this.button14.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button14.Location = new System.Drawing.Point(577, 378);
            this.button14.Name = "button14";
            this.button14.Size = new System.Drawing.Size(75, 26);
            this.button14.TabIndex = 4;
            this.button14.Text = "&Close";
            this.button14.UseVisualStyleBackColor = true;
            this.button14.Click += new System.EventHandler(this.button14_Click);
            // 
            // button13
            // 
            this.button13.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.button13.Location = new System.Drawing.Point(496, 378);
            this.button13.Name = "button13";
            this.button13.Size = new System.Drawing.Size(75, 26);
            this.button13.TabIndex = 3;
            this.button13.Text = "&Back";
            this.button13.UseVisualStyleBackColor = true;
            this.button13.Click += new System.EventHandler(this.button11_Click);
            // 
            // txtfinalquery
            // 
            this.txtfinalquery.BackColor = System.Drawing.SystemColors.Window;
            this.txtfinalquery.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtfinalquery.Location = new System.Drawing.Point(7, 34);
            this.txtfinalquery.Multiline = true;
            this.txtfinalquery.Name = "txtfinalquery";
            this.txtfinalquery.ReadOnly = true;
            this.txtfinalquery.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtfinalquery.Size = new System.Drawing.Size(645, 210);
            this.txtfinalquery.TabIndex = 1;
            // 
            // textBackgroundWorker
            // 
            this.textBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.textBackgroundWorker_DoWork);
            this.textBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.textBackgroundWorker_RunWorkerCompleted);
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(669, 512);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MainForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Query Builder";
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.panel2.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tbllist.ResumeLayout(false);
            this.tbllist.PerformLayout();
            this.tblcolumnmapping.ResumeLayout(false);
            this.tblcolumnmapping.PerformLayout();
            this.Filterpanel.ResumeLayout(false);
            this.Filterpanel.PerformLayout();
            this.panel6.ResumeLayout(false);
            this.panel6.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.Filter.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.tblcolumn.ResumeLayout(false);
            this.tblcolumn.PerformLayout();
            this.sumavg.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdAggregate)).EndInit();
            this.group.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdGroupBy)).EndInit();
            this.order.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdSorting)).EndInit();
            this.tblSummary.ResumeLayout(false);
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.summaryGrid)).EndInit();
            this.tblquery.ResumeLayout(false);
            this.tblquery.PerformLayout();
            this.ResumeLayout(false);

        }

        //finds an oracle schema node already added to the tree
        private sealed class CheckTreeExist
        {
            /// <summary>
            /// The schema to look for, set before the instance is used as a Where predicate.
            /// </summary>
            public string schemaName;
            /// <summary>
            /// Matches a root child whose Tag equals the schema name. FillTreeView tags every
            /// schema node with its name, so a second row of the same schema finds the node made
            /// for the first row.
            /// </summary>
            public bool isSchemaAlreadyExist(TreeNode existing)
            {
                return existing.Tag.ToString() == schemaName;
            }
        }

        //finds a schema node already added to the tree
        private sealed class CheckTreeExistDBO
        {
            /// <summary>
            /// The schema to look for, set for each row in the provider 1 branch of FillTreeView.
            /// </summary>
            public string schemaName;
            /// <summary>
            /// Same Tag comparison as CheckTreeExist. Each root child in that branch carries its
            /// schema name as Tag, so Tag is never null there.
            /// </summary>
            public bool isSchemaAlreadyExist(TreeNode existing)
            {
                return existing.Tag.ToString() == schemaName;
            }
        }
    }
}
