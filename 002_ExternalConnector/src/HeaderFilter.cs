/*
 * Collects header filter criteria for message items in a fixed-size dialog and turns them into
 * RowMapping rows in the static dgRowCollection. Each criterion is a checkbox that enables its
 * drop-down, except the size group, which is driven by its own drop-down. When OK is pressed,
 * AddFilter validates the size text boxes and appends one row per active criterion. The dialog
 * then closes with DialogResult.OK, so the caller can read dgRowCollection after ShowDialog
 * returns.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Pelvera.Common.Logger;

namespace ExternalConnector
{
    public class HeaderFilter : Form
    {
        /// <summary>
        /// Static, so every instance and the caller share one list, which keeps its contents after
        /// the form closes. It is cleared both when a dialog is constructed and when OK is pressed,
        /// so each result holds only the rows from the last OK.
        /// </summary>
        public static List<RowMapping> dgRowCollection = new List<RowMapping>();

        public HeaderFilter()
        {
            InitializeComponent();
            dgRowCollection.Clear();
            // Index 0 of drpMoreSize is "doesn't matter". Setting it here raises
            // drpMoreSize_SelectedIndexChanged when the index moves from -1, which disables both
            // size boxes.
            drpMoreSize.SelectedIndex = 0;
            drpImportance.SelectedIndex = 0;
            drpHasAttachments.SelectedIndex = 0;
            drpReadUnread.SelectedIndex = 0;
            drpCategories.SelectedIndex = 0;
        }

        #region Button Events

        private void btnAdvancedAdd_Click(object sender, EventArgs e)
        {
            dgRowCollection.Clear();
            AddFilter(false);
            // AddFilter sets errors only when a size operator is chosen. If txtFromSize or
            // txtToSize still has an error, the dialog stays open with the rows already built, so
            // the user can correct the value and press OK again.
            if (drpMoreSize.SelectedIndex > 0 && (errorProvider1.GetError(txtFromSize) != String.Empty || errorProvider1.GetError(txtToSize) != String.Empty))
            {
                return;
            }
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Builds rows in a fixed order: categories, read state, attachments, importance, size. The
        /// exclude argument is copied onto every row it creates. Any exception is logged and
        /// swallowed, so rows added before the failure stay in the list.
        /// </summary>
        private void AddFilter(bool exclude)
        {
            try
            {
                bool valid1 = true;
                bool valid2 = true;

                // A non-between operator leaves valid2 true, so only the From box decides. An
                // empty box fails int.TryParse and gets the error too.
                if (drpMoreSize.SelectedIndex > 0)
                {
                    if (drpMoreSize.Text.Trim() == "between")
                    {
                        int from = 0, To = 0;
                        valid1 = int.TryParse(txtFromSize.Text.Trim(), out from);
                        valid2 = int.TryParse(txtToSize.Text.Trim(), out To);

                        // Only the first failing box is flagged: if both are invalid, only
                        // txtFromSize shows an error. errorProvider1.Clear removes the errors from
                        // both boxes at once.
                        if (!valid1)
                        {
                            errorProvider1.SetError(txtFromSize, "Entered value is not valid");
                        }
                        else if (!valid2)
                        {
                            errorProvider1.SetError(txtToSize, "Entered value is not valid");
                        }
                        else
                        {
                            errorProvider1.Clear();
                        }
                    }
                    else
                    {
                        int from = 0;
                        valid1 = true;

                        valid1 = int.TryParse(txtFromSize.Text.Trim(), out from);

                        if (!valid1)
                        {
                            errorProvider1.SetError(txtFromSize, "Entered value is not valid");
                        }
                        else
                        {
                            errorProvider1.Clear();
                        }
                    }
                }

                RowMapping drRow;
                // A criterion counts only when its checkbox is ticked and its drop-down text is
                // non-blank. The stored value is the visible text, such as "unread", and not the
                // index.
                if (drpCategories.Text.Trim() != String.Empty && chkCategories.Checked)
                {
                    drRow = new RowMapping();
                    drRow.itemFieldValue = "Categories";
                    drRow.itemoperatorValue = "Equals";
                    drRow.exclude = exclude;
                    drRow.advValue = drpCategories.Text.Trim();
                    dgRowCollection.Add(drRow);
                }

                if (drpReadUnread.Text.Trim() != String.Empty && chkOnlyItemsThatAre.Checked)
                {
                    drRow = new RowMapping();
                    drRow.itemFieldValue = "Read Or Unread";
                    drRow.itemoperatorValue = "Equals";
                    drRow.exclude = exclude;
                    drRow.advValue = drpReadUnread.Text.Trim();
                    dgRowCollection.Add(drRow);
                }

                if (drpHasAttachments.Text.Trim() != String.Empty && chkItemsWith.Checked)
                {
                    drRow = new RowMapping();
                    drRow.itemFieldValue = "HasAttachments";
                    drRow.itemoperatorValue = "Equals";
                    drRow.exclude = exclude;
                    drRow.advValue = drpHasAttachments.Text.Trim();
                    dgRowCollection.Add(drRow);
                }

                if (drpImportance.Text.Trim() != String.Empty && chkImportance.Checked)
                {
                    drRow = new RowMapping();
                    drRow.itemFieldValue = "Importance";
                    drRow.itemoperatorValue = "Equals";
                    drRow.exclude = exclude;
                    drRow.advValue = drpImportance.Text.Trim();
                    dgRowCollection.Add(drRow);
                }

                // This is the same test as SelectedIndex > 0 above, because item 0 is "doesn't
                // matter". A size row is added only when parsing succeeded.
                if (drpMoreSize.Text.Trim().ToLower() != "doesn't matter")
                {
                    if (valid1 && valid2)
                    {
                        if (drpMoreSize.Text.Trim() == "between" && txtFromSize.Text.Trim() != String.Empty && txtToSize.Text.Trim() != String.Empty)
                        {
                            drRow = new RowMapping();
                            drRow.itemFieldValue = "Size";
                            drRow.itemoperatorValue = drpMoreSize.Text.Trim();
                            drRow.exclude = exclude;
                            // For example, From "10" and To "200" give advValue "10 to 200", with
                            // itemoperatorValue "between". The numbers are stored as trimmed text
                            // and are not compared, so From may exceed To.
                            drRow.advValue = String.Format("{0} to {1}", txtFromSize.Text.Trim(), txtToSize.Text.Trim());
                            dgRowCollection.Add(drRow);
                        }
                        else if (txtFromSize.Text.Trim() != String.Empty && drpMoreSize.Text.Trim() != "between")
                        {
                            drRow = new RowMapping();
                            drRow.itemFieldValue = "Size";
                            drRow.itemoperatorValue = drpMoreSize.Text.Trim();
                            drRow.exclude = exclude;
                            drRow.advValue = txtFromSize.Text.Trim();
                            dgRowCollection.Add(drRow);
                        }
                    }
                }
            }
            catch (Exception excp)
            {
                LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "button1_Click()", excp.Message);
            }
        }

        private void btnIncludeItemsThatMatch_Click(object sender, EventArgs e)
        {
            // Unlike the OK handler, this does not clear dgRowCollection first, so its rows,
            // marked exclude true, are appended to the existing ones.
            AddFilter(true);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        #endregion

        #region Check Changed Events

        /// <summary>
        /// The designer creates each drop-down disabled, which matches the unchecked box. The
        /// checkbox handlers keep that pairing in step as each box is toggled.
        /// </summary>
        private void chkCategories_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if(chkCategories.Checked)
                {
                    drpCategories.Enabled = true;
                }
                else
                {
                    drpCategories.Enabled = false;
                }
            }
            catch (Exception excp)
            {
                LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkCategories_CheckedChanged()", excp.Message);
            }
        }

        private void chkOnlyItemsThatAre_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkOnlyItemsThatAre.Checked)
                {
                    drpReadUnread.Enabled = true;
                }
                else
                {
                    drpReadUnread.Enabled = false;
                }
            }
            catch (Exception excp)
            {
                LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkOnlyItemsThatAre_CheckedChanged()", excp.Message);
            }
        }

        private void chkItemsWith_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkItemsWith.Checked)
                {
                    drpHasAttachments.Enabled = true;
                }
                else
                {
                    drpHasAttachments.Enabled = false;
                }
            }
            catch (Exception excp)
            {
                LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkItemsWith_CheckedChanged()", excp.Message);
            }
        }

        private void chkImportance_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkImportance.Checked)
                {
                    drpImportance.Enabled = true;
                }
                else
                {
                    drpImportance.Enabled = false;
                }
            }
            catch (Exception excp)
            {
                LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkImportance_CheckedChanged()", excp.Message);
            }
        }

        #endregion

        #region Combo Change Events

        private void drpMoreSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Every control is disabled first, and then the branch below re-enables the ones
                // that fit the chosen operator.
                label4.Enabled = false;
                txtFromSize.Enabled = false;
                txtToSize.Enabled = false;

                if (drpMoreSize.SelectedIndex == 0)
                {
                    label4.Enabled = false;
                    txtFromSize.Enabled = false;
                    txtToSize.Enabled = false;
                }
                else if (drpMoreSize.SelectedIndex == 2)
                {
                    label4.Enabled = true;
                    txtFromSize.Enabled = true;
                    txtToSize.Enabled = true;
                }
                else
                {
                    // All remaining single-value operators, such as "less than", use only the From
                    // box.
                    label4.Enabled = false;
                    txtFromSize.Enabled = true;
                    txtToSize.Enabled = false;
                }
            }
            catch (Exception excp)
            {
                LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "drpMoreSize_SelectedIndexChanged()", excp.Message);
            }
        }

        #endregion

        private void drpCategories_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // drpCategories is not a DropDownList, so the user can type a category name. Any
                // key press closes an open list, and the typed text becomes the row value.
                if ((sender as ComboBox).DroppedDown)  (sender as ComboBox).DroppedDown = false;
            }
            catch
            {

            }
        }

        /// <summary>
        /// One filter row: itemFieldValue names the header field, itemoperatorValue the comparison,
        /// advValue the value text and exclude the include/exclude mode from AddFilter.
        /// </summary>
        public class RowMapping
        {
            private string _itemFieldValue;

            public string itemFieldValue
            {
                get { return _itemFieldValue; }
                set { _itemFieldValue = value; }
            }

            private string _itemoperatorValue;

            public string itemoperatorValue
            {
                get { return _itemoperatorValue; }
                set { _itemoperatorValue = value; }
            }

            private string _advValue;

            public string advValue
            {
                get { return _advValue; }
                set { _advValue = value; }
            }

            private bool _exclude;

            public bool exclude
            {
                get { return _exclude; }
                set { _exclude = value; }
            }
        }

    #region Windows Form Designer generated code
        private Panel panel2;
        private Panel panel1;
        private GroupBox groupBox1;
        private Button btnClose;
        private Button btnAdvancedAdd;
        private CheckBox chkCategories;
        private GroupBox groupBox2;
        private TextBox txtToSize;
        private Label label4;
        private TextBox txtFromSize;
        private ComboBox drpMoreSize;
        private ComboBox drpImportance;
        private CheckBox chkImportance;
        private ComboBox drpHasAttachments;
        private CheckBox chkItemsWith;
        private ComboBox drpReadUnread;
        private CheckBox chkOnlyItemsThatAre;
        private ComboBox drpCategories;
        private ErrorProvider errorProvider1;
        private ImageList imageList1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;

        protected override void Dispose(bool disposing)
        {
            // The components container owns errorProvider1 and imageList1, so disposing it
            // releases them along with the form.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Item order in these lists matters. drpMoreSize indexes 0 and 2 are tested by position in
        /// the handlers. btnClose sets DialogResult.Cancel, so closing with it never reports OK.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HeaderFilter));
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnAdvancedAdd = new System.Windows.Forms.Button();
            this.chkCategories = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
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
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.panel1);
            this.panel2.Controls.Add(this.chkCategories);
            this.panel2.Controls.Add(this.groupBox2);
            this.panel2.Controls.Add(this.drpImportance);
            this.panel2.Controls.Add(this.chkImportance);
            this.panel2.Controls.Add(this.drpHasAttachments);
            this.panel2.Controls.Add(this.chkItemsWith);
            this.panel2.Controls.Add(this.drpReadUnread);
            this.panel2.Controls.Add(this.chkOnlyItemsThatAre);
            this.panel2.Controls.Add(this.drpCategories);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(598, 246);
            this.panel2.TabIndex = 4;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.groupBox1);
            this.panel1.Controls.Add(this.btnClose);
            this.panel1.Controls.Add(this.btnAdvancedAdd);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 208);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(598, 38);
            this.panel1.TabIndex = 80;
            // 
            // groupBox1
            // 
            this.groupBox1.BackColor = System.Drawing.Color.DarkGray;
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(598, 1);
            this.groupBox1.TabIndex = 80;
            this.groupBox1.TabStop = false;
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(510, 8);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 79;
            this.btnClose.Text = "&Cancel";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnAdvancedAdd
            // 
            this.btnAdvancedAdd.Location = new System.Drawing.Point(429, 8);
            this.btnAdvancedAdd.Name = "btnAdvancedAdd";
            this.btnAdvancedAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdvancedAdd.TabIndex = 77;
            this.btnAdvancedAdd.Text = "&OK";
            this.btnAdvancedAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnAdvancedAdd.UseVisualStyleBackColor = true;
            this.btnAdvancedAdd.Click += new System.EventHandler(this.btnAdvancedAdd_Click);
            // 
            // chkCategories
            // 
            this.chkCategories.AutoSize = true;
            this.chkCategories.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkCategories.Location = new System.Drawing.Point(12, 12);
            this.chkCategories.Name = "chkCategories";
            this.chkCategories.Size = new System.Drawing.Size(90, 17);
            this.chkCategories.TabIndex = 10;
            this.chkCategories.Text = "Categories:";
            this.chkCategories.UseVisualStyleBackColor = true;
            this.chkCategories.CheckedChanged += new System.EventHandler(this.chkCategories_CheckedChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.txtToSize);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.txtFromSize);
            this.groupBox2.Controls.Add(this.drpMoreSize);
            this.groupBox2.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox2.Location = new System.Drawing.Point(12, 126);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(574, 75);
            this.groupBox2.TabIndex = 17;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Item Size(Kilobytes)";
            // 
            // txtToSize
            // 
            this.txtToSize.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtToSize.Location = new System.Drawing.Point(439, 31);
            this.txtToSize.Name = "txtToSize";
            this.txtToSize.Size = new System.Drawing.Size(100, 21);
            this.txtToSize.TabIndex = 12;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(405, 33);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(25, 13);
            this.label4.TabIndex = 2;
            this.label4.Text = "and";
            // 
            // txtFromSize
            // 
            this.txtFromSize.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtFromSize.Location = new System.Drawing.Point(299, 31);
            this.txtFromSize.Name = "txtFromSize";
            this.txtFromSize.Size = new System.Drawing.Size(100, 21);
            this.txtFromSize.TabIndex = 11;
            // 
            // drpMoreSize
            // 
            this.drpMoreSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpMoreSize.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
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
            this.drpMoreSize.TabIndex = 10;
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
            this.drpImportance.Location = new System.Drawing.Point(168, 91);
            this.drpImportance.Name = "drpImportance";
            this.drpImportance.Size = new System.Drawing.Size(418, 21);
            this.drpImportance.TabIndex = 18;
            // 
            // chkImportance
            // 
            this.chkImportance.AutoSize = true;
            this.chkImportance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkImportance.Location = new System.Drawing.Point(12, 93);
            this.chkImportance.Name = "chkImportance";
            this.chkImportance.Size = new System.Drawing.Size(147, 17);
            this.chkImportance.TabIndex = 16;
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
            this.drpHasAttachments.Location = new System.Drawing.Point(169, 64);
            this.drpHasAttachments.Name = "drpHasAttachments";
            this.drpHasAttachments.Size = new System.Drawing.Size(417, 21);
            this.drpHasAttachments.TabIndex = 15;
            // 
            // chkItemsWith
            // 
            this.chkItemsWith.AutoSize = true;
            this.chkItemsWith.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkItemsWith.Location = new System.Drawing.Point(12, 66);
            this.chkItemsWith.Name = "chkItemsWith";
            this.chkItemsWith.Size = new System.Drawing.Size(116, 17);
            this.chkItemsWith.TabIndex = 14;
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
            this.drpReadUnread.Location = new System.Drawing.Point(169, 37);
            this.drpReadUnread.Name = "drpReadUnread";
            this.drpReadUnread.Size = new System.Drawing.Size(417, 21);
            this.drpReadUnread.TabIndex = 13;
            // 
            // chkOnlyItemsThatAre
            // 
            this.chkOnlyItemsThatAre.AutoSize = true;
            this.chkOnlyItemsThatAre.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkOnlyItemsThatAre.Location = new System.Drawing.Point(12, 39);
            this.chkOnlyItemsThatAre.Name = "chkOnlyItemsThatAre";
            this.chkOnlyItemsThatAre.Size = new System.Drawing.Size(138, 17);
            this.chkOnlyItemsThatAre.TabIndex = 12;
            this.chkOnlyItemsThatAre.Text = "Only items that are:";
            this.chkOnlyItemsThatAre.UseVisualStyleBackColor = true;
            this.chkOnlyItemsThatAre.CheckedChanged += new System.EventHandler(this.chkOnlyItemsThatAre_CheckedChanged);
            // 
            // drpCategories
            // 
            this.drpCategories.Enabled = false;
            this.drpCategories.FormattingEnabled = true;
            this.drpCategories.Items.AddRange(new object[] {
            "Blue Category",
            "Green Category",
            "Orange Category",
            "Purple Category",
            "Red Category",
            "Yellow Category"});
            this.drpCategories.Location = new System.Drawing.Point(169, 10);
            this.drpCategories.Name = "drpCategories";
            this.drpCategories.Size = new System.Drawing.Size(418, 21);
            this.drpCategories.TabIndex = 11;
            this.drpCategories.KeyDown += new System.Windows.Forms.KeyEventHandler(this.drpCategories_KeyDown);
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "112_Minus_Orange_16x16_72.png");
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.HeaderText = "Field";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.Width = 119;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.HeaderText = "Condition";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.Width = 119;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.HeaderText = "Value";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.Width = 119;
            // 
            // HeaderFilter
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(598, 246);
            this.Controls.Add(this.panel2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "HeaderFilter";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Header Filter";
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Filled at the start of InitializeComponent and passed to the ErrorProvider and ImageList
        /// constructors, which register with it for disposal.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        #endregion
    }
}
