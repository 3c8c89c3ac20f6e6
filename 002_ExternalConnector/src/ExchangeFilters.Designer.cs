namespace ExternalConnector
{
    partial class ExchangeFilters
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.TabPage advanced;
        private System.Windows.Forms.TabPage from;
        private System.Windows.Forms.TabPage to;
        private System.Windows.Forms.TabPage cc;
        private System.Windows.Forms.TabPage morechoices;
        private System.Windows.Forms.ListView lstFolderSearch;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnFolderAdd;
        private System.Windows.Forms.Button btnFolderRemove;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.DataGridViewComboBoxColumn grdNarrowSearchProperty;
        private System.Windows.Forms.DataGridViewComboBoxColumn grdNarrowSearchOperator;
        private System.Windows.Forms.DataGridViewTextBoxColumn grdNarrowSearchValue;
        private System.Windows.Forms.ColumnHeader grdSearchFolderConditionLogical;
        private System.Windows.Forms.ColumnHeader grdSearchFolderConditionProperty;
        private System.Windows.Forms.ColumnHeader grdSearchFolderConditionOperator;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.ListView lvBasic;
        private System.Windows.Forms.ColumnHeader grdBasicColumnProperty;
        private System.Windows.Forms.ColumnHeader grdBasicColumnCondition;
        private System.Windows.Forms.ColumnHeader grdBasicColumnValue;
        private System.Windows.Forms.ColumnHeader ColumnHeader2;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox txtFolderSearchValue;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel pnlFolderCount;
        private System.Windows.Forms.RadioButton rdbintfolderltequals;
        private System.Windows.Forms.RadioButton rdbintfolderlessthan;
        private System.Windows.Forms.RadioButton rdbintfoldergtequals;
        private System.Windows.Forms.RadioButton rdbintFOldergreaterthan;
        private System.Windows.Forms.RadioButton rdbintfoldernotequals;
        private System.Windows.Forms.RadioButton rdbintFolderEquals;
        private System.Windows.Forms.Panel pnlFolderString;
        private System.Windows.Forms.RadioButton rdbstringFolderNotEquals;
        private System.Windows.Forms.RadioButton rdbstringFolderContains;
        private System.Windows.Forms.RadioButton rdbStringFolderEquals;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.RadioButton rdbItemCount;
        private System.Windows.Forms.RadioButton rdbFolderCOunt;
        private System.Windows.Forms.RadioButton rdbDisplayName;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TabControl tabControl2;
        private System.Windows.Forms.TabPage subject;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.Button button4;
        private System.Windows.Forms.Label lblNoneWords;
        private System.Windows.Forms.Label lblExactWords;
        private System.Windows.Forms.Label lblAnyWords;
        private System.Windows.Forms.Label lblAllWords;
        private System.Windows.Forms.TextBox txtNoneWords;
        private System.Windows.Forms.TextBox txtExactWords;
        private System.Windows.Forms.TextBox txtAnyWords;
        private System.Windows.Forms.TextBox txtAllWords;
        private System.Windows.Forms.TabPage body;
        private System.Windows.Forms.Button btnBodyAdd;
        private System.Windows.Forms.Button btnBodyRemove;
        private System.Windows.Forms.Label lblBodyNone;
        private System.Windows.Forms.Label lblExactBody;
        private System.Windows.Forms.Label lblBodyAny;
        private System.Windows.Forms.Label lblBodyAll;
        private System.Windows.Forms.TextBox txtBodyNone;
        private System.Windows.Forms.TextBox txtBodyExact;
        private System.Windows.Forms.TextBox txtBodyAny;
        private System.Windows.Forms.TextBox txtBodyAll;
        private System.Windows.Forms.Button btnAdvancedRemove;
        private System.Windows.Forms.DateTimePicker dateTimePicker2;
        private System.Windows.Forms.Button btnAdvancedAdd;
        private System.Windows.Forms.Label lblDateTimeTo;
        private System.Windows.Forms.DateTimePicker dateTimePicker1;
        private System.Windows.Forms.Label lblValue;
        private System.Windows.Forms.Label lblCondition;
        private System.Windows.Forms.Label lblFld;
        private System.Windows.Forms.ComboBox drpDateRangeConditions;
        private System.Windows.Forms.Panel pnlItemModified;
        private System.Windows.Forms.CheckBox chkItemModified;
        private System.Windows.Forms.CheckBox chkItemCreated;
        private System.Windows.Forms.CheckBox chkItemSent;
        private System.Windows.Forms.CheckBox chkItemReceived;
        private System.Windows.Forms.Button btnAddDateRabgeExclude;
        private System.Windows.Forms.Button button5;
        private System.Windows.Forms.ListView lstRecipientUsers;
        private System.Windows.Forms.ColumnHeader grdAuditFolderPermissionsUserColumn;
        private System.Windows.Forms.ColumnHeader grdAuditFolderPermissionsRolesColumn;
        private System.Windows.Forms.ColumnHeader ColumnHeader1;
        private System.Windows.Forms.Button button6;
        private System.Windows.Forms.Button btnAddFromExclude;
        private System.Windows.Forms.Button btnRemoveCc;
        private System.Windows.Forms.Button btnAddCC;
        private System.Windows.Forms.Button btnAddCcExclude;
        private System.Windows.Forms.Button btnToCcAdd;
        private System.Windows.Forms.Button btnToCcRemove;
        private System.Windows.Forms.ListView lvToCcUsers;
        private System.Windows.Forms.ColumnHeader ColumnHeader4;
        private System.Windows.Forms.ColumnHeader ColumnHeader5;
        private System.Windows.Forms.ColumnHeader ColumnHeader6;
        private System.Windows.Forms.ListView lvCcOnly;
        private System.Windows.Forms.ColumnHeader ColumnHeader7;
        private System.Windows.Forms.ColumnHeader ColumnHeader8;
        private System.Windows.Forms.ColumnHeader ColumnHeader9;
        private System.Windows.Forms.Button btnAddHeadersExclude;
        private System.Windows.Forms.CheckBox chkCategories;
        private System.Windows.Forms.Button btnAddHeaders;
        private System.Windows.Forms.Button btnRemoveHeaders;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.TextBox txtToSize;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txtFromSize;
        private System.Windows.Forms.ComboBox drpMoreSize;
        private System.Windows.Forms.ComboBox drpImportance;
        private System.Windows.Forms.CheckBox chkImportance;
        private System.Windows.Forms.ComboBox drpHasAttachments;
        private System.Windows.Forms.CheckBox chkItemsWith;
        private System.Windows.Forms.ComboBox drpReadUnread;
        private System.Windows.Forms.CheckBox chkOnlyItemsThatAre;
        private System.Windows.Forms.ComboBox drpCategories;
        private System.Windows.Forms.Button btnAddToExclude;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExchangeFilters));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lstFolderSearch = new System.Windows.Forms.ListView();
            this.grdSearchFolderConditionLogical = new System.Windows.Forms.ColumnHeader();
            this.grdSearchFolderConditionProperty = new System.Windows.Forms.ColumnHeader();
            this.grdSearchFolderConditionOperator = new System.Windows.Forms.ColumnHeader();
            this.btnFolderAdd = new System.Windows.Forms.Button();
            this.btnFolderRemove = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.txtFolderSearchValue = new System.Windows.Forms.TextBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.pnlFolderCount = new System.Windows.Forms.Panel();
            this.rdbintfolderltequals = new System.Windows.Forms.RadioButton();
            this.rdbintfolderlessthan = new System.Windows.Forms.RadioButton();
            this.rdbintfoldergtequals = new System.Windows.Forms.RadioButton();
            this.rdbintFOldergreaterthan = new System.Windows.Forms.RadioButton();
            this.rdbintfoldernotequals = new System.Windows.Forms.RadioButton();
            this.rdbintFolderEquals = new System.Windows.Forms.RadioButton();
            this.pnlFolderString = new System.Windows.Forms.Panel();
            this.rdbstringFolderNotEquals = new System.Windows.Forms.RadioButton();
            this.rdbstringFolderContains = new System.Windows.Forms.RadioButton();
            this.rdbStringFolderEquals = new System.Windows.Forms.RadioButton();
            this.panel2 = new System.Windows.Forms.Panel();
            this.rdbItemCount = new System.Windows.Forms.RadioButton();
            this.rdbFolderCOunt = new System.Windows.Forms.RadioButton();
            this.rdbDisplayName = new System.Windows.Forms.RadioButton();
            this.label3 = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.tabControl2 = new System.Windows.Forms.TabControl();
            this.advanced = new System.Windows.Forms.TabPage();
            this.drpDateRangeConditions = new System.Windows.Forms.ComboBox();
            this.btnAddDateRabgeExclude = new System.Windows.Forms.Button();
            this.pnlItemModified = new System.Windows.Forms.Panel();
            this.chkItemModified = new System.Windows.Forms.CheckBox();
            this.chkItemCreated = new System.Windows.Forms.CheckBox();
            this.chkItemSent = new System.Windows.Forms.CheckBox();
            this.chkItemReceived = new System.Windows.Forms.CheckBox();
            this.btnAdvancedRemove = new System.Windows.Forms.Button();
            this.dateTimePicker2 = new System.Windows.Forms.DateTimePicker();
            this.btnAdvancedAdd = new System.Windows.Forms.Button();
            this.lblDateTimeTo = new System.Windows.Forms.Label();
            this.dateTimePicker1 = new System.Windows.Forms.DateTimePicker();
            this.lblValue = new System.Windows.Forms.Label();
            this.lblCondition = new System.Windows.Forms.Label();
            this.lblFld = new System.Windows.Forms.Label();
            this.subject = new System.Windows.Forms.TabPage();
            this.button3 = new System.Windows.Forms.Button();
            this.button4 = new System.Windows.Forms.Button();
            this.lblNoneWords = new System.Windows.Forms.Label();
            this.lblExactWords = new System.Windows.Forms.Label();
            this.lblAnyWords = new System.Windows.Forms.Label();
            this.lblAllWords = new System.Windows.Forms.Label();
            this.txtNoneWords = new System.Windows.Forms.TextBox();
            this.txtExactWords = new System.Windows.Forms.TextBox();
            this.txtAnyWords = new System.Windows.Forms.TextBox();
            this.txtAllWords = new System.Windows.Forms.TextBox();
            this.body = new System.Windows.Forms.TabPage();
            this.btnBodyAdd = new System.Windows.Forms.Button();
            this.btnBodyRemove = new System.Windows.Forms.Button();
            this.lblBodyNone = new System.Windows.Forms.Label();
            this.lblExactBody = new System.Windows.Forms.Label();
            this.lblBodyAny = new System.Windows.Forms.Label();
            this.lblBodyAll = new System.Windows.Forms.Label();
            this.txtBodyNone = new System.Windows.Forms.TextBox();
            this.txtBodyExact = new System.Windows.Forms.TextBox();
            this.txtBodyAny = new System.Windows.Forms.TextBox();
            this.txtBodyAll = new System.Windows.Forms.TextBox();
            this.from = new System.Windows.Forms.TabPage();
            this.btnAddFromExclude = new System.Windows.Forms.Button();
            this.lstRecipientUsers = new System.Windows.Forms.ListView();
            this.grdAuditFolderPermissionsUserColumn = new System.Windows.Forms.ColumnHeader();
            this.grdAuditFolderPermissionsRolesColumn = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.button5 = new System.Windows.Forms.Button();
            this.button6 = new System.Windows.Forms.Button();
            this.to = new System.Windows.Forms.TabPage();
            this.btnAddToExclude = new System.Windows.Forms.Button();
            this.btnToCcAdd = new System.Windows.Forms.Button();
            this.btnToCcRemove = new System.Windows.Forms.Button();
            this.lvToCcUsers = new System.Windows.Forms.ListView();
            this.ColumnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.cc = new System.Windows.Forms.TabPage();
            this.btnAddCcExclude = new System.Windows.Forms.Button();
            this.btnAddCC = new System.Windows.Forms.Button();
            this.btnRemoveCc = new System.Windows.Forms.Button();
            this.lvCcOnly = new System.Windows.Forms.ListView();
            this.ColumnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.morechoices = new System.Windows.Forms.TabPage();
            this.btnAddHeadersExclude = new System.Windows.Forms.Button();
            this.chkCategories = new System.Windows.Forms.CheckBox();
            this.btnAddHeaders = new System.Windows.Forms.Button();
            this.btnRemoveHeaders = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.txtToSize = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.txtFromSize = new System.Windows.Forms.TextBox();
            this.drpMoreSize = new System.Windows.Forms.ComboBox();
            this.drpImportance = new System.Windows.Forms.ComboBox();
            this.chkImportance = new System.Windows.Forms.CheckBox();
            this.drpHasAttachments = new System.Windows.Forms.ComboBox();
            this.chkItemsWith = new System.Windows.Forms.CheckBox();
            this.drpReadUnread = new System.Windows.Forms.ComboBox();
            this.chkOnlyItemsThatAre = new System.Windows.Forms.CheckBox();
            this.drpCategories = new System.Windows.Forms.ComboBox();
            this.lvBasic = new System.Windows.Forms.ListView();
            this.grdBasicColumnProperty = new System.Windows.Forms.ColumnHeader();
            this.grdBasicColumnCondition = new System.Windows.Forms.ColumnHeader();
            this.grdBasicColumnValue = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label8 = new System.Windows.Forms.Label();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.grdNarrowSearchProperty = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.grdNarrowSearchOperator = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.grdNarrowSearchValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panel4.SuspendLayout();
            this.pnlFolderCount.SuspendLayout();
            this.pnlFolderString.SuspendLayout();
            this.panel2.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tabControl2.SuspendLayout();
            this.advanced.SuspendLayout();
            this.pnlItemModified.SuspendLayout();
            this.subject.SuspendLayout();
            this.body.SuspendLayout();
            this.from.SuspendLayout();
            this.to.SuspendLayout();
            this.cc.SuspendLayout();
            this.morechoices.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Location = new System.Drawing.Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(643, 485);
            this.tabControl1.TabIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tabPage1.Controls.Add(this.groupBox1);
            this.tabPage1.Controls.Add(this.btnFolderAdd);
            this.tabPage1.Controls.Add(this.btnFolderRemove);
            this.tabPage1.Controls.Add(this.label1);
            this.tabPage1.Controls.Add(this.label2);
            this.tabPage1.Controls.Add(this.txtFolderSearchValue);
            this.tabPage1.Controls.Add(this.panel4);
            this.tabPage1.Controls.Add(this.panel2);
            this.tabPage1.Controls.Add(this.label3);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(635, 459);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Folder Conditions";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.lstFolderSearch);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.groupBox1.Location = new System.Drawing.Point(3, 297);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(629, 159);
            this.groupBox1.TabIndex = 18;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Find folders which match these:";
            // 
            // lstFolderSearch
            // 
            this.lstFolderSearch.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.grdSearchFolderConditionLogical,
            this.grdSearchFolderConditionProperty,
            this.grdSearchFolderConditionOperator});
            this.lstFolderSearch.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstFolderSearch.Location = new System.Drawing.Point(3, 16);
            this.lstFolderSearch.MultiSelect = false;
            this.lstFolderSearch.Name = "lstFolderSearch";
            this.lstFolderSearch.Size = new System.Drawing.Size(623, 140);
            this.lstFolderSearch.TabIndex = 7;
            this.lstFolderSearch.UseCompatibleStateImageBehavior = false;
            this.lstFolderSearch.View = System.Windows.Forms.View.Details;
            // 
            // grdSearchFolderConditionLogical
            // 
            this.grdSearchFolderConditionLogical.Text = "Property";
            this.grdSearchFolderConditionLogical.Width = 195;
            // 
            // grdSearchFolderConditionProperty
            // 
            this.grdSearchFolderConditionProperty.Text = "Condition";
            this.grdSearchFolderConditionProperty.Width = 209;
            // 
            // grdSearchFolderConditionOperator
            // 
            this.grdSearchFolderConditionOperator.Text = "Value";
            this.grdSearchFolderConditionOperator.Width = 228;
            // 
            // btnFolderAdd
            // 
            this.btnFolderAdd.Location = new System.Drawing.Point(412, 232);
            this.btnFolderAdd.Name = "btnFolderAdd";
            this.btnFolderAdd.Size = new System.Drawing.Size(75, 23);
            this.btnFolderAdd.TabIndex = 17;
            this.btnFolderAdd.Text = "Add";
            this.btnFolderAdd.UseVisualStyleBackColor = true;
            this.btnFolderAdd.Click += new System.EventHandler(this.btnFolderAdd_Click);
            // 
            // btnFolderRemove
            // 
            this.btnFolderRemove.Location = new System.Drawing.Point(493, 232);
            this.btnFolderRemove.Name = "btnFolderRemove";
            this.btnFolderRemove.Size = new System.Drawing.Size(75, 23);
            this.btnFolderRemove.TabIndex = 16;
            this.btnFolderRemove.Text = "Remove";
            this.btnFolderRemove.UseVisualStyleBackColor = true;
            this.btnFolderRemove.Click += new System.EventHandler(this.btnFolderRemove_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(408, 88);
            this.label1.Name = "label22";
            this.label1.Size = new System.Drawing.Size(41, 13);
            this.label1.TabIndex = 15;
            this.label1.Text = "Value:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(230, 53);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(63, 13);
            this.label2.TabIndex = 14;
            this.label2.Text = "Condition:";
            // 
            // txtFolderSearchValue
            // 
            this.txtFolderSearchValue.Location = new System.Drawing.Point(411, 104);
            this.txtFolderSearchValue.Name = "txtFolderSearchValue";
            this.txtFolderSearchValue.Size = new System.Drawing.Size(156, 20);
            this.txtFolderSearchValue.TabIndex = 13;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.pnlFolderCount);
            this.panel4.Controls.Add(this.pnlFolderString);
            this.panel4.Location = new System.Drawing.Point(233, 69);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(155, 114);
            this.panel4.TabIndex = 12;
            // 
            // pnlFolderCount
            // 
            this.pnlFolderCount.Controls.Add(this.rdbintfolderltequals);
            this.pnlFolderCount.Controls.Add(this.rdbintfolderlessthan);
            this.pnlFolderCount.Controls.Add(this.rdbintfoldergtequals);
            this.pnlFolderCount.Controls.Add(this.rdbintFOldergreaterthan);
            this.pnlFolderCount.Controls.Add(this.rdbintfoldernotequals);
            this.pnlFolderCount.Controls.Add(this.rdbintFolderEquals);
            this.pnlFolderCount.Location = new System.Drawing.Point(3, 92);
            this.pnlFolderCount.Name = "pnlFolderCount";
            this.pnlFolderCount.Size = new System.Drawing.Size(144, 48);
            this.pnlFolderCount.TabIndex = 7;
            this.pnlFolderCount.Visible = false;
            // 
            // rdbintfolderltequals
            // 
            this.rdbintfolderltequals.AutoSize = true;
            this.rdbintfolderltequals.Location = new System.Drawing.Point(3, 118);
            this.rdbintfolderltequals.Name = "rdbintfolderltequals";
            this.rdbintfolderltequals.Size = new System.Drawing.Size(117, 17);
            this.rdbintfolderltequals.TabIndex = 11;
            this.rdbintfolderltequals.Text = "Less than or equals";
            this.rdbintfolderltequals.UseVisualStyleBackColor = true;
            // 
            // rdbintfolderlessthan
            // 
            this.rdbintfolderlessthan.AutoSize = true;
            this.rdbintfolderlessthan.Location = new System.Drawing.Point(3, 95);
            this.rdbintfolderlessthan.Name = "rdbintfolderlessthan";
            this.rdbintfolderlessthan.Size = new System.Drawing.Size(71, 17);
            this.rdbintfolderlessthan.TabIndex = 10;
            this.rdbintfolderlessthan.Text = "Less than";
            this.rdbintfolderlessthan.UseVisualStyleBackColor = true;
            // 
            // rdbintfoldergtequals
            // 
            this.rdbintfoldergtequals.AutoSize = true;
            this.rdbintfoldergtequals.Location = new System.Drawing.Point(3, 72);
            this.rdbintfoldergtequals.Name = "rdbintfoldergtequals";
            this.rdbintfoldergtequals.Size = new System.Drawing.Size(130, 17);
            this.rdbintfoldergtequals.TabIndex = 9;
            this.rdbintfoldergtequals.Text = "Greater than or equals";
            this.rdbintfoldergtequals.UseVisualStyleBackColor = true;
            // 
            // rdbintFOldergreaterthan
            // 
            this.rdbintFOldergreaterthan.AutoSize = true;
            this.rdbintFOldergreaterthan.Location = new System.Drawing.Point(3, 49);
            this.rdbintFOldergreaterthan.Name = "rdbintFOldergreaterthan";
            this.rdbintFOldergreaterthan.Size = new System.Drawing.Size(84, 17);
            this.rdbintFOldergreaterthan.TabIndex = 8;
            this.rdbintFOldergreaterthan.Text = "Greater than";
            this.rdbintFOldergreaterthan.UseVisualStyleBackColor = true;
            // 
            // rdbintfoldernotequals
            // 
            this.rdbintfoldernotequals.AutoSize = true;
            this.rdbintfoldernotequals.Location = new System.Drawing.Point(3, 26);
            this.rdbintfoldernotequals.Name = "rdbintfoldernotequals";
            this.rdbintfoldernotequals.Size = new System.Drawing.Size(77, 17);
            this.rdbintfoldernotequals.TabIndex = 7;
            this.rdbintfoldernotequals.Text = "Not Equals";
            this.rdbintfoldernotequals.UseVisualStyleBackColor = true;
            // 
            // rdbintFolderEquals
            // 
            this.rdbintFolderEquals.AutoSize = true;
            this.rdbintFolderEquals.Checked = true;
            this.rdbintFolderEquals.Location = new System.Drawing.Point(3, 3);
            this.rdbintFolderEquals.Name = "rdbintFolderEquals";
            this.rdbintFolderEquals.Size = new System.Drawing.Size(57, 17);
            this.rdbintFolderEquals.TabIndex = 6;
            this.rdbintFolderEquals.TabStop = true;
            this.rdbintFolderEquals.Text = "Equals";
            this.rdbintFolderEquals.UseVisualStyleBackColor = true;
            // 
            // pnlFolderString
            // 
            this.pnlFolderString.Controls.Add(this.rdbstringFolderNotEquals);
            this.pnlFolderString.Controls.Add(this.rdbstringFolderContains);
            this.pnlFolderString.Controls.Add(this.rdbStringFolderEquals);
            this.pnlFolderString.Location = new System.Drawing.Point(3, 32);
            this.pnlFolderString.Name = "pnlFolderString";
            this.pnlFolderString.Size = new System.Drawing.Size(144, 23);
            this.pnlFolderString.TabIndex = 6;
            // 
            // rdbstringFolderNotEquals
            // 
            this.rdbstringFolderNotEquals.AutoSize = true;
            this.rdbstringFolderNotEquals.Location = new System.Drawing.Point(3, 26);
            this.rdbstringFolderNotEquals.Name = "rdbstringFolderNotEquals";
            this.rdbstringFolderNotEquals.Size = new System.Drawing.Size(77, 17);
            this.rdbstringFolderNotEquals.TabIndex = 5;
            this.rdbstringFolderNotEquals.Text = "Not Equals";
            this.rdbstringFolderNotEquals.UseVisualStyleBackColor = true;
            // 
            // rdbstringFolderContains
            // 
            this.rdbstringFolderContains.AutoSize = true;
            this.rdbstringFolderContains.Location = new System.Drawing.Point(3, 49);
            this.rdbstringFolderContains.Name = "rdbstringFolderContains";
            this.rdbstringFolderContains.Size = new System.Drawing.Size(66, 17);
            this.rdbstringFolderContains.TabIndex = 4;
            this.rdbstringFolderContains.Text = "Contains";
            this.rdbstringFolderContains.UseVisualStyleBackColor = true;
            // 
            // rdbStringFolderEquals
            // 
            this.rdbStringFolderEquals.AutoSize = true;
            this.rdbStringFolderEquals.Checked = true;
            this.rdbStringFolderEquals.Location = new System.Drawing.Point(3, 3);
            this.rdbStringFolderEquals.Name = "rdbStringFolderEquals";
            this.rdbStringFolderEquals.Size = new System.Drawing.Size(57, 17);
            this.rdbStringFolderEquals.TabIndex = 3;
            this.rdbStringFolderEquals.TabStop = true;
            this.rdbStringFolderEquals.Text = "Equals";
            this.rdbStringFolderEquals.UseVisualStyleBackColor = true;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.rdbItemCount);
            this.panel2.Controls.Add(this.rdbFolderCOunt);
            this.panel2.Controls.Add(this.rdbDisplayName);
            this.panel2.Location = new System.Drawing.Point(101, 69);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(110, 79);
            this.panel2.TabIndex = 11;
            // 
            // rdbItemCount
            // 
            this.rdbItemCount.AutoSize = true;
            this.rdbItemCount.Location = new System.Drawing.Point(3, 50);
            this.rdbItemCount.Name = "rdbItemCount";
            this.rdbItemCount.Size = new System.Drawing.Size(76, 17);
            this.rdbItemCount.TabIndex = 2;
            this.rdbItemCount.Text = "Item Count";
            this.rdbItemCount.UseVisualStyleBackColor = true;
            this.rdbItemCount.CheckedChanged += new System.EventHandler(this.rdbItemCount_CheckedChanged);
            // 
            // rdbFolderCOunt
            // 
            this.rdbFolderCOunt.AutoSize = true;
            this.rdbFolderCOunt.Location = new System.Drawing.Point(3, 27);
            this.rdbFolderCOunt.Name = "rdbFolderCOunt";
            this.rdbFolderCOunt.Size = new System.Drawing.Size(85, 17);
            this.rdbFolderCOunt.TabIndex = 1;
            this.rdbFolderCOunt.Text = "Folder Count";
            this.rdbFolderCOunt.UseVisualStyleBackColor = true;
            this.rdbFolderCOunt.CheckedChanged += new System.EventHandler(this.rdbFolderCOunt_CheckedChanged);
            // 
            // rdbDisplayName
            // 
            this.rdbDisplayName.AutoSize = true;
            this.rdbDisplayName.Checked = true;
            this.rdbDisplayName.Location = new System.Drawing.Point(3, 4);
            this.rdbDisplayName.Name = "rdbDisplayName";
            this.rdbDisplayName.Size = new System.Drawing.Size(90, 17);
            this.rdbDisplayName.TabIndex = 0;
            this.rdbDisplayName.TabStop = true;
            this.rdbDisplayName.Text = "Display Name";
            this.rdbDisplayName.UseVisualStyleBackColor = true;
            this.rdbDisplayName.CheckedChanged += new System.EventHandler(this.rdbDisplayName_CheckedChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(98, 53);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(60, 13);
            this.label3.TabIndex = 10;
            this.label3.Text = "Property:";
            // 
            // tabPage2
            // 
            this.tabPage2.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tabPage2.Controls.Add(this.tabControl2);
            this.tabPage2.Controls.Add(this.lvBasic);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(635, 459);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Item Conditions";
            // 
            // tabControl2
            // 
            this.tabControl2.Controls.Add(this.advanced);
            this.tabControl2.Controls.Add(this.subject);
            this.tabControl2.Controls.Add(this.body);
            this.tabControl2.Controls.Add(this.from);
            this.tabControl2.Controls.Add(this.to);
            this.tabControl2.Controls.Add(this.cc);
            this.tabControl2.Controls.Add(this.morechoices);
            this.tabControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl2.Location = new System.Drawing.Point(3, 3);
            this.tabControl2.Name = "tabControl2";
            this.tabControl2.SelectedIndex = 0;
            this.tabControl2.Size = new System.Drawing.Size(629, 277);
            this.tabControl2.TabIndex = 3;
            // 
            // advanced
            // 
            this.advanced.BackColor = System.Drawing.Color.WhiteSmoke;
            this.advanced.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.advanced.Controls.Add(this.drpDateRangeConditions);
            this.advanced.Controls.Add(this.btnAddDateRabgeExclude);
            this.advanced.Controls.Add(this.pnlItemModified);
            this.advanced.Controls.Add(this.btnAdvancedRemove);
            this.advanced.Controls.Add(this.dateTimePicker2);
            this.advanced.Controls.Add(this.btnAdvancedAdd);
            this.advanced.Controls.Add(this.lblDateTimeTo);
            this.advanced.Controls.Add(this.dateTimePicker1);
            this.advanced.Controls.Add(this.lblValue);
            this.advanced.Controls.Add(this.lblCondition);
            this.advanced.Controls.Add(this.lblFld);
            this.advanced.Location = new System.Drawing.Point(4, 22);
            this.advanced.Name = "advanced";
            this.advanced.Padding = new System.Windows.Forms.Padding(3);
            this.advanced.Size = new System.Drawing.Size(621, 251);
            this.advanced.TabIndex = 1;
            this.advanced.Text = "Date Range";
            // 
            // drpDateRangeConditions
            // 
            this.drpDateRangeConditions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpDateRangeConditions.FormattingEnabled = true;
            this.drpDateRangeConditions.Items.AddRange(new object[] {
            "Yesterday",
            "Today",
            "In the last 7 days",
            "Last Week",
            "This Week",
            "Last Month",
            "This Month",
            "On",
            "On or after",
            "On or before",
            "Between"});
            this.drpDateRangeConditions.Location = new System.Drawing.Point(157, 74);
            this.drpDateRangeConditions.Name = "drpDateRangeConditions";
            this.drpDateRangeConditions.Size = new System.Drawing.Size(184, 21);
            this.drpDateRangeConditions.TabIndex = 41;
            this.drpDateRangeConditions.SelectedIndexChanged += new System.EventHandler(this.drpDateRangeConditions_SelectedIndexChanged);
            // 
            // btnAddDateRabgeExclude
            // 
            this.btnAddDateRabgeExclude.Location = new System.Drawing.Point(461, 184);
            this.btnAddDateRabgeExclude.Name = "btnAddDateRabgeExclude";
            this.btnAddDateRabgeExclude.Size = new System.Drawing.Size(130, 23);
            this.btnAddDateRabgeExclude.TabIndex = 38;
            this.btnAddDateRabgeExclude.Text = "Add to Exclude filter";
            this.btnAddDateRabgeExclude.UseVisualStyleBackColor = true;
            this.btnAddDateRabgeExclude.Click += new System.EventHandler(this.btnAddDateRabgeExclude_Click);
            // 
            // pnlItemModified
            // 
            this.pnlItemModified.Controls.Add(this.chkItemModified);
            this.pnlItemModified.Controls.Add(this.chkItemCreated);
            this.pnlItemModified.Controls.Add(this.chkItemSent);
            this.pnlItemModified.Controls.Add(this.chkItemReceived);
            this.pnlItemModified.Location = new System.Drawing.Point(32, 38);
            this.pnlItemModified.Name = "pnlItemModified";
            this.pnlItemModified.Size = new System.Drawing.Size(105, 84);
            this.pnlItemModified.TabIndex = 39;
            // 
            // chkItemModified
            // 
            this.chkItemModified.AutoSize = true;
            this.chkItemModified.Location = new System.Drawing.Point(4, 60);
            this.chkItemModified.Name = "chkItemModified";
            this.chkItemModified.Size = new System.Drawing.Size(66, 17);
            this.chkItemModified.TabIndex = 38;
            this.chkItemModified.Text = "Modified";
            this.chkItemModified.UseVisualStyleBackColor = true;
            // 
            // chkItemCreated
            // 
            this.chkItemCreated.AutoSize = true;
            this.chkItemCreated.Location = new System.Drawing.Point(4, 40);
            this.chkItemCreated.Name = "chkItemCreated";
            this.chkItemCreated.Size = new System.Drawing.Size(63, 17);
            this.chkItemCreated.TabIndex = 37;
            this.chkItemCreated.Text = "Created";
            this.chkItemCreated.UseVisualStyleBackColor = true;
            // 
            // chkItemSent
            // 
            this.chkItemSent.AutoSize = true;
            this.chkItemSent.Location = new System.Drawing.Point(4, 21);
            this.chkItemSent.Name = "chkItemSent";
            this.chkItemSent.Size = new System.Drawing.Size(48, 17);
            this.chkItemSent.TabIndex = 36;
            this.chkItemSent.Text = "Sent";
            this.chkItemSent.UseVisualStyleBackColor = true;
            // 
            // chkItemReceived
            // 
            this.chkItemReceived.AutoSize = true;
            this.chkItemReceived.Location = new System.Drawing.Point(4, 4);
            this.chkItemReceived.Name = "chkItemReceived";
            this.chkItemReceived.Size = new System.Drawing.Size(72, 17);
            this.chkItemReceived.TabIndex = 35;
            this.chkItemReceived.Text = "Received";
            this.chkItemReceived.UseVisualStyleBackColor = true;
            // 
            // btnAdvancedRemove
            // 
            this.btnAdvancedRemove.Location = new System.Drawing.Point(380, 184);
            this.btnAdvancedRemove.Name = "btnAdvancedRemove";
            this.btnAdvancedRemove.Size = new System.Drawing.Size(75, 23);
            this.btnAdvancedRemove.TabIndex = 33;
            this.btnAdvancedRemove.Text = "&Remove";
            this.btnAdvancedRemove.UseVisualStyleBackColor = true;
            this.btnAdvancedRemove.Click += new System.EventHandler(this.btnAdvancedRemove_Click);
            // 
            // dateTimePicker2
            // 
            this.dateTimePicker2.Enabled = false;
            this.dateTimePicker2.Location = new System.Drawing.Point(363, 96);
            this.dateTimePicker2.Name = "dateTimePicker2";
            this.dateTimePicker2.Size = new System.Drawing.Size(226, 20);
            this.dateTimePicker2.TabIndex = 31;
            // 
            // btnAdvancedAdd
            // 
            this.btnAdvancedAdd.Location = new System.Drawing.Point(299, 184);
            this.btnAdvancedAdd.Name = "btnAdvancedAdd";
            this.btnAdvancedAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdvancedAdd.TabIndex = 32;
            this.btnAdvancedAdd.Text = "&Add";
            this.btnAdvancedAdd.UseVisualStyleBackColor = true;
            this.btnAdvancedAdd.Click += new System.EventHandler(this.btnAdvancedAdd_Click);
            // 
            // lblDateTimeTo
            // 
            this.lblDateTimeTo.AutoSize = true;
            this.lblDateTimeTo.Enabled = false;
            this.lblDateTimeTo.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDateTimeTo.Location = new System.Drawing.Point(358, 80);
            this.lblDateTimeTo.Name = "lblDateTimeTo";
            this.lblDateTimeTo.Size = new System.Drawing.Size(24, 13);
            this.lblDateTimeTo.TabIndex = 37;
            this.lblDateTimeTo.Text = "To:";
            // 
            // dateTimePicker1
            // 
            this.dateTimePicker1.Enabled = false;
            this.dateTimePicker1.Location = new System.Drawing.Point(363, 57);
            this.dateTimePicker1.Name = "dateTimePicker1";
            this.dateTimePicker1.Size = new System.Drawing.Size(226, 20);
            this.dateTimePicker1.TabIndex = 30;
            // 
            // lblValue
            // 
            this.lblValue.AutoSize = true;
            this.lblValue.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblValue.Location = new System.Drawing.Point(358, 38);
            this.lblValue.Name = "lblValue";
            this.lblValue.Size = new System.Drawing.Size(41, 13);
            this.lblValue.TabIndex = 36;
            this.lblValue.Text = "Value:";
            // 
            // lblCondition
            // 
            this.lblCondition.AutoSize = true;
            this.lblCondition.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCondition.Location = new System.Drawing.Point(154, 58);
            this.lblCondition.Name = "lblCondition";
            this.lblCondition.Size = new System.Drawing.Size(63, 13);
            this.lblCondition.TabIndex = 35;
            this.lblCondition.Text = "Condition:";
            // 
            // lblFld
            // 
            this.lblFld.AutoSize = true;
            this.lblFld.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFld.Location = new System.Drawing.Point(29, 21);
            this.lblFld.Name = "lblFld";
            this.lblFld.Size = new System.Drawing.Size(36, 13);
            this.lblFld.TabIndex = 34;
            this.lblFld.Text = "Field:";
            // 
            // subject
            // 
            this.subject.BackColor = System.Drawing.Color.WhiteSmoke;
            this.subject.Controls.Add(this.button3);
            this.subject.Controls.Add(this.button4);
            this.subject.Controls.Add(this.lblNoneWords);
            this.subject.Controls.Add(this.lblExactWords);
            this.subject.Controls.Add(this.lblAnyWords);
            this.subject.Controls.Add(this.lblAllWords);
            this.subject.Controls.Add(this.txtNoneWords);
            this.subject.Controls.Add(this.txtExactWords);
            this.subject.Controls.Add(this.txtAnyWords);
            this.subject.Controls.Add(this.txtAllWords);
            this.subject.Location = new System.Drawing.Point(4, 22);
            this.subject.Name = "subject";
            this.subject.Size = new System.Drawing.Size(621, 251);
            this.subject.TabIndex = 4;
            this.subject.Text = "Subject";
            // 
            // button3
            // 
            this.button3.Location = new System.Drawing.Point(402, 199);
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(75, 23);
            this.button3.TabIndex = 10;
            this.button3.Text = "&Add";
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.button3_Click);
            // 
            // button4
            // 
            this.button4.Location = new System.Drawing.Point(483, 199);
            this.button4.Name = "button4";
            this.button4.Size = new System.Drawing.Size(75, 23);
            this.button4.TabIndex = 11;
            this.button4.Text = "&Remove";
            this.button4.UseVisualStyleBackColor = true;
            this.button4.Click += new System.EventHandler(this.button4_Click);
            // 
            // lblNoneWords
            // 
            this.lblNoneWords.AutoSize = true;
            this.lblNoneWords.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblNoneWords.Location = new System.Drawing.Point(318, 109);
            this.lblNoneWords.Name = "lblNoneWords";
            this.lblNoneWords.Size = new System.Drawing.Size(124, 13);
            this.lblNoneWords.TabIndex = 8;
            this.lblNoneWords.Text = "None of these words:";
            // 
            // lblExactWords
            // 
            this.lblExactWords.AutoSize = true;
            this.lblExactWords.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblExactWords.Location = new System.Drawing.Point(112, 109);
            this.lblExactWords.Name = "lblExactWords";
            this.lblExactWords.Size = new System.Drawing.Size(107, 13);
            this.lblExactWords.TabIndex = 7;
            this.lblExactWords.Text = "The Exact phrase:";
            // 
            // lblAnyWords
            // 
            this.lblAnyWords.AutoSize = true;
            this.lblAnyWords.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAnyWords.Location = new System.Drawing.Point(318, 54);
            this.lblAnyWords.Name = "lblAnyWords";
            this.lblAnyWords.Size = new System.Drawing.Size(118, 13);
            this.lblAnyWords.TabIndex = 6;
            this.lblAnyWords.Text = "Any of these words:";
            // 
            // lblAllWords
            // 
            this.lblAllWords.AutoSize = true;
            this.lblAllWords.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAllWords.Location = new System.Drawing.Point(112, 54);
            this.lblAllWords.Name = "lblAllWords";
            this.lblAllWords.Size = new System.Drawing.Size(110, 13);
            this.lblAllWords.TabIndex = 5;
            this.lblAllWords.Text = "All of these words:";
            // 
            // txtNoneWords
            // 
            this.txtNoneWords.Location = new System.Drawing.Point(322, 124);
            this.txtNoneWords.Name = "txtNoneWords";
            this.txtNoneWords.Size = new System.Drawing.Size(155, 20);
            this.txtNoneWords.TabIndex = 4;
            // 
            // txtExactWords
            // 
            this.txtExactWords.Location = new System.Drawing.Point(115, 124);
            this.txtExactWords.Name = "txtExactWords";
            this.txtExactWords.Size = new System.Drawing.Size(155, 20);
            this.txtExactWords.TabIndex = 3;
            // 
            // txtAnyWords
            // 
            this.txtAnyWords.Location = new System.Drawing.Point(321, 70);
            this.txtAnyWords.Name = "txtAnyWords";
            this.txtAnyWords.Size = new System.Drawing.Size(155, 20);
            this.txtAnyWords.TabIndex = 2;
            // 
            // txtAllWords
            // 
            this.txtAllWords.Location = new System.Drawing.Point(115, 70);
            this.txtAllWords.Name = "txtAllWords";
            this.txtAllWords.Size = new System.Drawing.Size(155, 20);
            this.txtAllWords.TabIndex = 1;
            // 
            // body
            // 
            this.body.BackColor = System.Drawing.Color.WhiteSmoke;
            this.body.Controls.Add(this.btnBodyAdd);
            this.body.Controls.Add(this.btnBodyRemove);
            this.body.Controls.Add(this.lblBodyNone);
            this.body.Controls.Add(this.lblExactBody);
            this.body.Controls.Add(this.lblBodyAny);
            this.body.Controls.Add(this.lblBodyAll);
            this.body.Controls.Add(this.txtBodyNone);
            this.body.Controls.Add(this.txtBodyExact);
            this.body.Controls.Add(this.txtBodyAny);
            this.body.Controls.Add(this.txtBodyAll);
            this.body.Location = new System.Drawing.Point(4, 22);
            this.body.Name = "body";
            this.body.Size = new System.Drawing.Size(621, 251);
            this.body.TabIndex = 5;
            this.body.Text = "Body";
            // 
            // btnBodyAdd
            // 
            this.btnBodyAdd.Location = new System.Drawing.Point(402, 199);
            this.btnBodyAdd.Name = "btnBodyAdd";
            this.btnBodyAdd.Size = new System.Drawing.Size(75, 23);
            this.btnBodyAdd.TabIndex = 20;
            this.btnBodyAdd.Text = "&Add";
            this.btnBodyAdd.UseVisualStyleBackColor = true;
            this.btnBodyAdd.Click += new System.EventHandler(this.btnBodyAdd_Click);
            // 
            // btnBodyRemove
            // 
            this.btnBodyRemove.Location = new System.Drawing.Point(483, 199);
            this.btnBodyRemove.Name = "btnBodyRemove";
            this.btnBodyRemove.Size = new System.Drawing.Size(75, 23);
            this.btnBodyRemove.TabIndex = 21;
            this.btnBodyRemove.Text = "&Remove";
            this.btnBodyRemove.UseVisualStyleBackColor = true;
            this.btnBodyRemove.Click += new System.EventHandler(this.btnBodyRemove_Click);
            // 
            // lblBodyNone
            // 
            this.lblBodyNone.AutoSize = true;
            this.lblBodyNone.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBodyNone.Location = new System.Drawing.Point(318, 109);
            this.lblBodyNone.Name = "lblBodyNone";
            this.lblBodyNone.Size = new System.Drawing.Size(124, 13);
            this.lblBodyNone.TabIndex = 19;
            this.lblBodyNone.Text = "None of these words:";
            // 
            // lblExactBody
            // 
            this.lblExactBody.AutoSize = true;
            this.lblExactBody.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblExactBody.Location = new System.Drawing.Point(112, 109);
            this.lblExactBody.Name = "lblExactBody";
            this.lblExactBody.Size = new System.Drawing.Size(107, 13);
            this.lblExactBody.TabIndex = 18;
            this.lblExactBody.Text = "The Exact phrase:";
            // 
            // lblBodyAny
            // 
            this.lblBodyAny.AutoSize = true;
            this.lblBodyAny.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBodyAny.Location = new System.Drawing.Point(318, 54);
            this.lblBodyAny.Name = "lblBodyAny";
            this.lblBodyAny.Size = new System.Drawing.Size(118, 13);
            this.lblBodyAny.TabIndex = 17;
            this.lblBodyAny.Text = "Any of these words:";
            // 
            // lblBodyAll
            // 
            this.lblBodyAll.AutoSize = true;
            this.lblBodyAll.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBodyAll.Location = new System.Drawing.Point(112, 54);
            this.lblBodyAll.Name = "lblBodyAll";
            this.lblBodyAll.Size = new System.Drawing.Size(110, 13);
            this.lblBodyAll.TabIndex = 16;
            this.lblBodyAll.Text = "All of these words:";
            // 
            // txtBodyNone
            // 
            this.txtBodyNone.Location = new System.Drawing.Point(322, 124);
            this.txtBodyNone.Name = "txtBodyNone";
            this.txtBodyNone.Size = new System.Drawing.Size(155, 20);
            this.txtBodyNone.TabIndex = 15;
            // 
            // txtBodyExact
            // 
            this.txtBodyExact.Location = new System.Drawing.Point(115, 124);
            this.txtBodyExact.Name = "txtBodyExact";
            this.txtBodyExact.Size = new System.Drawing.Size(155, 20);
            this.txtBodyExact.TabIndex = 14;
            // 
            // txtBodyAny
            // 
            this.txtBodyAny.Location = new System.Drawing.Point(321, 70);
            this.txtBodyAny.Name = "txtBodyAny";
            this.txtBodyAny.Size = new System.Drawing.Size(155, 20);
            this.txtBodyAny.TabIndex = 13;
            // 
            // txtBodyAll
            // 
            this.txtBodyAll.Location = new System.Drawing.Point(115, 70);
            this.txtBodyAll.Name = "txtBodyAll";
            this.txtBodyAll.Size = new System.Drawing.Size(155, 20);
            this.txtBodyAll.TabIndex = 12;
            // 
            // from
            // 
            this.from.BackColor = System.Drawing.Color.WhiteSmoke;
            this.from.Controls.Add(this.btnAddFromExclude);
            this.from.Controls.Add(this.lstRecipientUsers);
            this.from.Controls.Add(this.button5);
            this.from.Controls.Add(this.button6);
            this.from.Location = new System.Drawing.Point(4, 22);
            this.from.Name = "from";
            this.from.Size = new System.Drawing.Size(621, 251);
            this.from.TabIndex = 3;
            this.from.Text = "From";
            // 
            // btnAddFromExclude
            // 
            this.btnAddFromExclude.Location = new System.Drawing.Point(481, 207);
            this.btnAddFromExclude.Name = "btnAddFromExclude";
            this.btnAddFromExclude.Size = new System.Drawing.Size(130, 23);
            this.btnAddFromExclude.TabIndex = 28;
            this.btnAddFromExclude.Text = "Add to Exclude filter";
            this.btnAddFromExclude.UseVisualStyleBackColor = true;
            this.btnAddFromExclude.Click += new System.EventHandler(this.btnAddFromExclude_Click);
            // 
            // lstRecipientUsers
            // 
            this.lstRecipientUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.grdAuditFolderPermissionsUserColumn,
            this.grdAuditFolderPermissionsRolesColumn,
            this.ColumnHeader1});
            this.lstRecipientUsers.Dock = System.Windows.Forms.DockStyle.Top;
            this.lstRecipientUsers.Location = new System.Drawing.Point(0, 0);
            this.lstRecipientUsers.Name = "lstRecipientUsers";
            this.lstRecipientUsers.Size = new System.Drawing.Size(621, 201);
            this.lstRecipientUsers.SmallImageList = this.imageList1;
            this.lstRecipientUsers.TabIndex = 20;
            this.lstRecipientUsers.UseCompatibleStateImageBehavior = false;
            this.lstRecipientUsers.View = System.Windows.Forms.View.Details;
            // 
            // grdAuditFolderPermissionsUserColumn
            // 
            this.grdAuditFolderPermissionsUserColumn.Text = "Name";
            this.grdAuditFolderPermissionsUserColumn.Width = 272;
            // 
            // grdAuditFolderPermissionsRolesColumn
            // 
            this.grdAuditFolderPermissionsRolesColumn.Text = "Email";
            this.grdAuditFolderPermissionsRolesColumn.Width = 165;
            // 
            // ColumnHeader1
            // 
            this.ColumnHeader1.Text = "Department";
            this.ColumnHeader1.Width = 174;
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "user-mgt.png");
            // 
            // button5
            // 
            this.button5.Location = new System.Drawing.Point(319, 207);
            this.button5.Name = "button5";
            this.button5.Size = new System.Drawing.Size(75, 23);
            this.button5.TabIndex = 8;
            this.button5.Text = "&Add";
            this.button5.UseVisualStyleBackColor = true;
            this.button5.Click += new System.EventHandler(this.button5_Click);
            // 
            // button6
            // 
            this.button6.Location = new System.Drawing.Point(400, 207);
            this.button6.Name = "button6";
            this.button6.Size = new System.Drawing.Size(75, 23);
            this.button6.TabIndex = 9;
            this.button6.Text = "&Remove";
            this.button6.UseVisualStyleBackColor = true;
            this.button6.Click += new System.EventHandler(this.button6_Click);
            // 
            // to
            // 
            this.to.BackColor = System.Drawing.Color.WhiteSmoke;
            this.to.Controls.Add(this.btnAddToExclude);
            this.to.Controls.Add(this.btnToCcAdd);
            this.to.Controls.Add(this.btnToCcRemove);
            this.to.Controls.Add(this.lvToCcUsers);
            this.to.Location = new System.Drawing.Point(4, 22);
            this.to.Name = "to";
            this.to.Size = new System.Drawing.Size(621, 251);
            this.to.TabIndex = 6;
            this.to.Text = "To";
            // 
            // btnAddToExclude
            // 
            this.btnAddToExclude.Location = new System.Drawing.Point(481, 207);
            this.btnAddToExclude.Name = "btnAddToExclude";
            this.btnAddToExclude.Size = new System.Drawing.Size(130, 23);
            this.btnAddToExclude.TabIndex = 37;
            this.btnAddToExclude.Text = "Add to Exclude filter";
            this.btnAddToExclude.UseVisualStyleBackColor = true;
            this.btnAddToExclude.Click += new System.EventHandler(this.btnAddToExclude_Click);
            // 
            // btnToCcAdd
            // 
            this.btnToCcAdd.Location = new System.Drawing.Point(319, 207);
            this.btnToCcAdd.Name = "btnToCcAdd";
            this.btnToCcAdd.Size = new System.Drawing.Size(75, 23);
            this.btnToCcAdd.TabIndex = 35;
            this.btnToCcAdd.Text = "&Add";
            this.btnToCcAdd.UseVisualStyleBackColor = true;
            this.btnToCcAdd.Click += new System.EventHandler(this.btnToCcAdd_Click);
            // 
            // btnToCcRemove
            // 
            this.btnToCcRemove.Location = new System.Drawing.Point(400, 207);
            this.btnToCcRemove.Name = "btnToCcRemove";
            this.btnToCcRemove.Size = new System.Drawing.Size(75, 23);
            this.btnToCcRemove.TabIndex = 36;
            this.btnToCcRemove.Text = "&Remove";
            this.btnToCcRemove.UseVisualStyleBackColor = true;
            this.btnToCcRemove.Click += new System.EventHandler(this.btnToCcRemove_Click);
            // 
            // lvToCcUsers
            // 
            this.lvToCcUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.ColumnHeader4,
            this.ColumnHeader5,
            this.ColumnHeader6});
            this.lvToCcUsers.Dock = System.Windows.Forms.DockStyle.Top;
            this.lvToCcUsers.Location = new System.Drawing.Point(0, 0);
            this.lvToCcUsers.Name = "lvToCcUsers";
            this.lvToCcUsers.Size = new System.Drawing.Size(621, 201);
            this.lvToCcUsers.SmallImageList = this.imageList1;
            this.lvToCcUsers.TabIndex = 21;
            this.lvToCcUsers.UseCompatibleStateImageBehavior = false;
            this.lvToCcUsers.View = System.Windows.Forms.View.Details;
            // 
            // ColumnHeader4
            // 
            this.ColumnHeader4.Text = "Name";
            this.ColumnHeader4.Width = 272;
            // 
            // ColumnHeader5
            // 
            this.ColumnHeader5.Text = "Email";
            this.ColumnHeader5.Width = 165;
            // 
            // ColumnHeader6
            // 
            this.ColumnHeader6.Text = "Department";
            this.ColumnHeader6.Width = 174;
            // 
            // cc
            // 
            this.cc.BackColor = System.Drawing.Color.WhiteSmoke;
            this.cc.Controls.Add(this.btnAddCcExclude);
            this.cc.Controls.Add(this.btnAddCC);
            this.cc.Controls.Add(this.btnRemoveCc);
            this.cc.Controls.Add(this.lvCcOnly);
            this.cc.Location = new System.Drawing.Point(4, 22);
            this.cc.Name = "cc";
            this.cc.Size = new System.Drawing.Size(621, 251);
            this.cc.TabIndex = 7;
            this.cc.Text = "Cc";
            // 
            // btnAddCcExclude
            // 
            this.btnAddCcExclude.Location = new System.Drawing.Point(481, 207);
            this.btnAddCcExclude.Name = "btnAddCcExclude";
            this.btnAddCcExclude.Size = new System.Drawing.Size(130, 23);
            this.btnAddCcExclude.TabIndex = 40;
            this.btnAddCcExclude.Text = "Add to Exclude filter";
            this.btnAddCcExclude.UseVisualStyleBackColor = true;
            this.btnAddCcExclude.Click += new System.EventHandler(this.btnAddCcExclude_Click);
            // 
            // btnAddCC
            // 
            this.btnAddCC.Location = new System.Drawing.Point(319, 207);
            this.btnAddCC.Name = "btnAddCC";
            this.btnAddCC.Size = new System.Drawing.Size(75, 23);
            this.btnAddCC.TabIndex = 38;
            this.btnAddCC.Text = "&Add";
            this.btnAddCC.UseVisualStyleBackColor = true;
            this.btnAddCC.Click += new System.EventHandler(this.btnAddCC_Click);
            // 
            // btnRemoveCc
            // 
            this.btnRemoveCc.Location = new System.Drawing.Point(400, 207);
            this.btnRemoveCc.Name = "btnRemoveCc";
            this.btnRemoveCc.Size = new System.Drawing.Size(75, 23);
            this.btnRemoveCc.TabIndex = 39;
            this.btnRemoveCc.Text = "&Remove";
            this.btnRemoveCc.UseVisualStyleBackColor = true;
            this.btnRemoveCc.Click += new System.EventHandler(this.btnRemoveCc_Click);
            // 
            // lvCcOnly
            // 
            this.lvCcOnly.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.ColumnHeader7,
            this.ColumnHeader8,
            this.ColumnHeader9});
            this.lvCcOnly.Dock = System.Windows.Forms.DockStyle.Top;
            this.lvCcOnly.Location = new System.Drawing.Point(0, 0);
            this.lvCcOnly.Name = "lvCcOnly";
            this.lvCcOnly.Size = new System.Drawing.Size(621, 201);
            this.lvCcOnly.SmallImageList = this.imageList1;
            this.lvCcOnly.TabIndex = 22;
            this.lvCcOnly.UseCompatibleStateImageBehavior = false;
            this.lvCcOnly.View = System.Windows.Forms.View.Details;
            // 
            // ColumnHeader7
            // 
            this.ColumnHeader7.Text = "Name";
            this.ColumnHeader7.Width = 272;
            // 
            // ColumnHeader8
            // 
            this.ColumnHeader8.Text = "Email";
            this.ColumnHeader8.Width = 165;
            // 
            // ColumnHeader9
            // 
            this.ColumnHeader9.Text = "Department";
            this.ColumnHeader9.Width = 174;
            // 
            // morechoices
            // 
            this.morechoices.BackColor = System.Drawing.Color.WhiteSmoke;
            this.morechoices.Controls.Add(this.btnAddHeadersExclude);
            this.morechoices.Controls.Add(this.chkCategories);
            this.morechoices.Controls.Add(this.btnAddHeaders);
            this.morechoices.Controls.Add(this.btnRemoveHeaders);
            this.morechoices.Controls.Add(this.groupBox3);
            this.morechoices.Controls.Add(this.drpImportance);
            this.morechoices.Controls.Add(this.chkImportance);
            this.morechoices.Controls.Add(this.drpHasAttachments);
            this.morechoices.Controls.Add(this.chkItemsWith);
            this.morechoices.Controls.Add(this.drpReadUnread);
            this.morechoices.Controls.Add(this.chkOnlyItemsThatAre);
            this.morechoices.Controls.Add(this.drpCategories);
            this.morechoices.Location = new System.Drawing.Point(4, 22);
            this.morechoices.Name = "morechoices";
            this.morechoices.Size = new System.Drawing.Size(621, 251);
            this.morechoices.TabIndex = 2;
            this.morechoices.Text = "Headers";
            // 
            // btnAddHeadersExclude
            // 
            this.btnAddHeadersExclude.Location = new System.Drawing.Point(385, 208);
            this.btnAddHeadersExclude.Name = "btnAddHeadersExclude";
            this.btnAddHeadersExclude.Size = new System.Drawing.Size(130, 23);
            this.btnAddHeadersExclude.TabIndex = 27;
            this.btnAddHeadersExclude.Text = "Add to Exclude filter";
            this.btnAddHeadersExclude.UseVisualStyleBackColor = true;
            this.btnAddHeadersExclude.Click += new System.EventHandler(this.btnAddHeadersExclude_Click);
            // 
            // chkCategories
            // 
            this.chkCategories.AutoSize = true;
            this.chkCategories.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkCategories.Location = new System.Drawing.Point(21, 16);
            this.chkCategories.Name = "chkCategories";
            this.chkCategories.Size = new System.Drawing.Size(90, 17);
            this.chkCategories.TabIndex = 1;
            this.chkCategories.Text = "Categories:";
            this.chkCategories.UseVisualStyleBackColor = true;
            this.chkCategories.CheckedChanged += new System.EventHandler(this.chkCategories_CheckedChanged);
            // 
            // btnAddHeaders
            // 
            this.btnAddHeaders.Location = new System.Drawing.Point(304, 208);
            this.btnAddHeaders.Name = "btnAddHeaders";
            this.btnAddHeaders.Size = new System.Drawing.Size(75, 23);
            this.btnAddHeaders.TabIndex = 12;
            this.btnAddHeaders.Text = "&Add";
            this.btnAddHeaders.UseVisualStyleBackColor = true;
            this.btnAddHeaders.Click += new System.EventHandler(this.btnAddHeaders_Click);
            // 
            // btnRemoveHeaders
            // 
            this.btnRemoveHeaders.Location = new System.Drawing.Point(521, 208);
            this.btnRemoveHeaders.Name = "btnRemoveHeaders";
            this.btnRemoveHeaders.Size = new System.Drawing.Size(75, 23);
            this.btnRemoveHeaders.TabIndex = 13;
            this.btnRemoveHeaders.Text = "&Remove";
            this.btnRemoveHeaders.UseVisualStyleBackColor = true;
            this.btnRemoveHeaders.Click += new System.EventHandler(this.btnRemoveHeaders_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.txtToSize);
            this.groupBox3.Controls.Add(this.label4);
            this.groupBox3.Controls.Add(this.txtFromSize);
            this.groupBox3.Controls.Add(this.drpMoreSize);
            this.groupBox3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox3.Location = new System.Drawing.Point(21, 130);
            this.groupBox3.Name = "groupBox2";
            this.groupBox3.Size = new System.Drawing.Size(574, 61);
            this.groupBox3.TabIndex = 8;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Size(Kilobytes)";
            // 
            // txtToSize
            // 
            this.txtToSize.Location = new System.Drawing.Point(439, 31);
            this.txtToSize.Name = "txtToSize";
            this.txtToSize.Size = new System.Drawing.Size(100, 21);
            this.txtToSize.TabIndex = 11;
            this.txtToSize.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtToSize_KeyPress);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(405, 33);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(25, 13);
            this.label4.TabIndex = 2;
            this.label4.Text = "and";
            // 
            // txtFromSize
            // 
            this.txtFromSize.Location = new System.Drawing.Point(299, 31);
            this.txtFromSize.Name = "txtFromSize";
            this.txtFromSize.Size = new System.Drawing.Size(100, 21);
            this.txtFromSize.TabIndex = 10;
            this.txtFromSize.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtFromSize_KeyPress);
            // 
            // drpMoreSize
            // 
            this.drpMoreSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpMoreSize.FormattingEnabled = true;
            this.drpMoreSize.Items.AddRange(new object[] {
            "doesn\'t matter",
            "equals (approximately)",
            "between",
            "less than",
            "less than or equal to",
            "greater than",
            "greater than or equal to"});
            this.drpMoreSize.Location = new System.Drawing.Point(36, 30);
            this.drpMoreSize.Name = "drpMoreSize";
            this.drpMoreSize.Size = new System.Drawing.Size(243, 21);
            this.drpMoreSize.TabIndex = 9;
            this.drpMoreSize.SelectedIndexChanged += new System.EventHandler(this.drpMoreSize_SelectedIndexChanged);
            // 
            // drpImportance
            // 
            this.drpImportance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpImportance.Enabled = false;
            this.drpImportance.FormattingEnabled = true;
            this.drpImportance.Items.AddRange(new object[] {
            "normal",
            "high",
            "low"});
            this.drpImportance.Location = new System.Drawing.Point(177, 95);
            this.drpImportance.Name = "drpImportance";
            this.drpImportance.Size = new System.Drawing.Size(418, 21);
            this.drpImportance.TabIndex = 8;
            // 
            // chkImportance
            // 
            this.chkImportance.AutoSize = true;
            this.chkImportance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkImportance.Location = new System.Drawing.Point(21, 97);
            this.chkImportance.Name = "chkImportance";
            this.chkImportance.Size = new System.Drawing.Size(147, 17);
            this.chkImportance.TabIndex = 7;
            this.chkImportance.Text = "Whose importance is:";
            this.chkImportance.UseVisualStyleBackColor = true;
            this.chkImportance.CheckedChanged += new System.EventHandler(this.chkImportance_CheckedChanged);
            // 
            // drpHasAttachments
            // 
            this.drpHasAttachments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpHasAttachments.Enabled = false;
            this.drpHasAttachments.FormattingEnabled = true;
            this.drpHasAttachments.Items.AddRange(new object[] {
            "one or more attachments",
            "no attachments"});
            this.drpHasAttachments.Location = new System.Drawing.Point(178, 68);
            this.drpHasAttachments.Name = "drpHasAttachments";
            this.drpHasAttachments.Size = new System.Drawing.Size(417, 21);
            this.drpHasAttachments.TabIndex = 6;
            // 
            // chkItemsWith
            // 
            this.chkItemsWith.AutoSize = true;
            this.chkItemsWith.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkItemsWith.Location = new System.Drawing.Point(21, 70);
            this.chkItemsWith.Name = "chkItemsWith";
            this.chkItemsWith.Size = new System.Drawing.Size(116, 17);
            this.chkItemsWith.TabIndex = 5;
            this.chkItemsWith.Text = "Only items with:";
            this.chkItemsWith.UseVisualStyleBackColor = true;
            this.chkItemsWith.CheckedChanged += new System.EventHandler(this.chkItemsWith_CheckedChanged);
            // 
            // drpReadUnread
            // 
            this.drpReadUnread.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpReadUnread.Enabled = false;
            this.drpReadUnread.FormattingEnabled = true;
            this.drpReadUnread.Items.AddRange(new object[] {
            "read",
            "unread"});
            this.drpReadUnread.Location = new System.Drawing.Point(178, 41);
            this.drpReadUnread.Name = "drpReadUnread";
            this.drpReadUnread.Size = new System.Drawing.Size(417, 21);
            this.drpReadUnread.TabIndex = 4;
            // 
            // chkOnlyItemsThatAre
            // 
            this.chkOnlyItemsThatAre.AutoSize = true;
            this.chkOnlyItemsThatAre.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkOnlyItemsThatAre.Location = new System.Drawing.Point(21, 43);
            this.chkOnlyItemsThatAre.Name = "chkOnlyItemsThatAre";
            this.chkOnlyItemsThatAre.Size = new System.Drawing.Size(138, 17);
            this.chkOnlyItemsThatAre.TabIndex = 3;
            this.chkOnlyItemsThatAre.Text = "Only items that are:";
            this.chkOnlyItemsThatAre.UseVisualStyleBackColor = true;
            this.chkOnlyItemsThatAre.CheckedChanged += new System.EventHandler(this.chkOnlyItemsThatAre_CheckedChanged);
            // 
            // drpCategories
            // 
            this.drpCategories.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpCategories.Enabled = false;
            this.drpCategories.FormattingEnabled = true;
            this.drpCategories.Items.AddRange(new object[] {
            "Blue Category",
            "Green Category",
            "Orange Category",
            "Purple Category",
            "Red Category",
            "Yellow Category"});
            this.drpCategories.Location = new System.Drawing.Point(178, 14);
            this.drpCategories.Name = "drpCategories";
            this.drpCategories.Size = new System.Drawing.Size(418, 21);
            this.drpCategories.TabIndex = 2;
            // 
            // lvBasic
            // 
            this.lvBasic.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.grdBasicColumnProperty,
            this.grdBasicColumnCondition,
            this.grdBasicColumnValue,
            this.ColumnHeader2});
            this.lvBasic.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.lvBasic.Location = new System.Drawing.Point(3, 280);
            this.lvBasic.Name = "lvBasic";
            this.lvBasic.Size = new System.Drawing.Size(629, 176);
            this.lvBasic.TabIndex = 1;
            this.lvBasic.UseCompatibleStateImageBehavior = false;
            this.lvBasic.View = System.Windows.Forms.View.Details;
            // 
            // grdBasicColumnProperty
            // 
            this.grdBasicColumnProperty.Text = "Field";
            this.grdBasicColumnProperty.Width = 192;
            // 
            // grdBasicColumnCondition
            // 
            this.grdBasicColumnCondition.Text = "Condition";
            this.grdBasicColumnCondition.Width = 117;
            // 
            // grdBasicColumnValue
            // 
            this.grdBasicColumnValue.Text = "Value";
            this.grdBasicColumnValue.Width = 167;
            // 
            // ColumnHeader2
            // 
            this.ColumnHeader2.Text = "Exclude";
            this.ColumnHeader2.Width = 118;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.label8);
            this.panel1.Controls.Add(this.btnSave);
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 447);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(643, 38);
            this.panel1.TabIndex = 2;
            // 
            // label8
            // 
            this.label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label8.Dock = System.Windows.Forms.DockStyle.Top;
            this.label8.Location = new System.Drawing.Point(0, 0);
            this.label8.Name = "label1";
            this.label8.Size = new System.Drawing.Size(643, 2);
            this.label8.TabIndex = 2;
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(480, 8);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 1;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_CLick);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(561, 8);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 0;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // grdNarrowSearchProperty
            // 
            this.grdNarrowSearchProperty.HeaderText = "Property";
            this.grdNarrowSearchProperty.Items.AddRange(new object[] {
            "Display name",
            "Item Count",
            "Child folder count"});
            this.grdNarrowSearchProperty.Name = "grdNarrowSearchProperty";
            this.grdNarrowSearchProperty.Width = 150;
            // 
            // grdNarrowSearchOperator
            // 
            this.grdNarrowSearchOperator.HeaderText = "Operator";
            this.grdNarrowSearchOperator.Items.AddRange(new object[] {
            "Contains",
            "=",
            ">",
            ">=",
            "<",
            "<=",
            "!=",
            "!"});
            this.grdNarrowSearchOperator.Name = "grdNarrowSearchOperator";
            this.grdNarrowSearchOperator.Width = 150;
            // 
            // grdNarrowSearchValue
            // 
            this.grdNarrowSearchValue.HeaderText = "Value";
            this.grdNarrowSearchValue.Name = "grdNarrowSearchValue";
            this.grdNarrowSearchValue.Width = 200;
            // 
            // ExchangeFilters
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(643, 485);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.tabControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExchangeFilters";
            this.ShowInTaskbar = false;
            this.Text = "Exchange Filters";
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.pnlFolderCount.ResumeLayout(false);
            this.pnlFolderCount.PerformLayout();
            this.pnlFolderString.ResumeLayout(false);
            this.pnlFolderString.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            this.tabControl2.ResumeLayout(false);
            this.advanced.ResumeLayout(false);
            this.advanced.PerformLayout();
            this.pnlItemModified.ResumeLayout(false);
            this.pnlItemModified.PerformLayout();
            this.subject.ResumeLayout(false);
            this.subject.PerformLayout();
            this.body.ResumeLayout(false);
            this.body.PerformLayout();
            this.from.ResumeLayout(false);
            this.to.ResumeLayout(false);
            this.cc.ResumeLayout(false);
            this.morechoices.ResumeLayout(false);
            this.morechoices.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
