/*
 * Maps the item properties of one Exchange folder to the columns of one SharePoint list (the
 * Exchange wizard's multi-list tab): each row pairs a list column with a property and marks the
 * reference columns that identify an item. ColumnMappings holds the rows when OK is pressed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class FolderColumnMapping : Form
    {
        public FolderColumnMapping(List<string> folderColumns, List<string> listColumns)
        {
            InitializeComponent();
            colListColumn.Items.AddRange(listColumns.ToArray());
            colFolderColumn.Items.AddRange(folderColumns.ToArray());
            dgvMapping.Columns.AddRange(new DataGridViewColumn[] { colListColumn, colFolderColumn, colReference });
        }

        /// <summary>The mapped rows: listColumn, dbColumn (the item property) and refColumn ("True"/"False").</summary>
        public List<ColumnMapping> ColumnMappings { get; private set; } = new List<ColumnMapping>();

        private void btnOk_Click(object sender, EventArgs e)
        {
            dgvMapping.EndEdit();
            ColumnMappings = new List<ColumnMapping>();
            foreach (DataGridViewRow row in dgvMapping.Rows)
            {
                if (row.IsNewRow || row.Cells[0].Value == null || row.Cells[1].Value == null) continue;
                ColumnMapping mapping = new ColumnMapping();
                mapping.listColumn = row.Cells[0].Value.ToString();
                mapping.dbColumn = row.Cells[1].Value.ToString();
                mapping.refColumn = (row.Cells[2].Value is bool && (bool)row.Cells[2].Value).ToString();
                ColumnMappings.Add(mapping);
            }
            if (ColumnMappings.Count == 0)
            {
                MessageBox.Show("Map at least one column", "Folder Mapping", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private OneClickDataGrid dgvMapping;
        private DataGridViewComboBoxColumn colListColumn;
        private DataGridViewComboBoxColumn colFolderColumn;
        private DataGridViewCheckBoxColumn colReference;
        private Button btnOk;
        private Button btnCancel;

        private void InitializeComponent()
        {
            this.dgvMapping = new OneClickDataGrid();
            this.colListColumn = new DataGridViewComboBoxColumn();
            this.colFolderColumn = new DataGridViewComboBoxColumn();
            this.colReference = new DataGridViewCheckBoxColumn();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.colListColumn.HeaderText = "SharePoint List Columns";
            this.colListColumn.Width = 220;
            this.colFolderColumn.HeaderText = "Mail Item Properties";
            this.colFolderColumn.Width = 220;
            this.colReference.HeaderText = "Reference column";
            this.colReference.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.dgvMapping.Location = new Point(12, 12);
            this.dgvMapping.Size = new Size(560, 260);
            this.dgvMapping.RowHeadersVisible = false;
            this.btnOk.Location = new Point(416, 282);
            this.btnOk.Size = new Size(75, 23);
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(497, 282);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(584, 316);
            this.Controls.AddRange(new Control[] { this.dgvMapping, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.Text = "Folder Column Mapping";
        }
        #endregion
    }
}
