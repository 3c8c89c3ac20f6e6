/*
 * Shows the joins the query builder (MainForm) holds: one row per join with its left table and
 * column, join type, right table and column and the operator that adds it to a join already there.
 * Opened by the preview button of the merge page.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class JoinPreview : Form
    {
        #region Controls

        private DataGridView grdJoins;
        private Button btnClose;

        #endregion

        public JoinPreview(List<JoinMapping> joins)
        {
            InitializeComponent();
            foreach (JoinMapping join in joins)
            {
                this.grdJoins.Rows.Add(join.leftTable, join.leftColumn, join.joinType, join.rightTable, join.rightCOlumn, join.joinOperator);
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        #region Designer

        private void InitializeComponent()
        {
            this.grdJoins = new DataGridView();
            this.btnClose = new Button();
            ((System.ComponentModel.ISupportInitialize)(this.grdJoins)).BeginInit();
            this.SuspendLayout();
            // 
            // grdJoins
            // 
            this.grdJoins.AllowUserToAddRows = false;
            this.grdJoins.AllowUserToDeleteRows = false;
            this.grdJoins.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.grdJoins.BackgroundColor = Color.White;
            this.grdJoins.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdJoins.Columns.Add("leftTable", "Left table");
            this.grdJoins.Columns.Add("leftColumn", "Left column");
            this.grdJoins.Columns.Add("joinType", "Join");
            this.grdJoins.Columns.Add("rightTable", "Right table");
            this.grdJoins.Columns.Add("rightColumn", "Right column");
            this.grdJoins.Columns.Add("joinOperator", "Operator");
            this.grdJoins.Location = new Point(12, 12);
            this.grdJoins.Name = "grdJoins";
            this.grdJoins.ReadOnly = true;
            this.grdJoins.RowHeadersVisible = false;
            this.grdJoins.Size = new Size(560, 200);
            this.grdJoins.TabIndex = 0;
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = DialogResult.Cancel;
            this.btnClose.Location = new Point(497, 222);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new Size(75, 23);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "&Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            // 
            // JoinPreview
            // 
            this.AcceptButton = this.btnClose;
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(584, 257);
            this.Controls.Add(this.grdJoins);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "JoinPreview";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Join Preview";
            ((System.ComponentModel.ISupportInitialize)(this.grdJoins)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
