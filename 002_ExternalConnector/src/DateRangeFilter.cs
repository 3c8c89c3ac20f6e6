/*
 * Adds date conditions to the Exchange wizard's item search: for the checked dates (received, sent,
 * created, modified) a period (yesterday, this week ...) or a date, a date limit or a range. The
 * conditions are left in dgRowCollection when OK is pressed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class DateRangeFilter : Form
    {
        public class RowMapping : HeaderFilter.RowMapping
        {
        }

        public static List<RowMapping> dgRowCollection = new List<RowMapping>();

        public DateRangeFilter()
        {
            InitializeComponent();
            dgRowCollection.Clear();
            drpDateRangeConditions.SelectedIndex = 0;
        }

        private void drpDateRangeConditions_SelectedIndexChanged(object sender, EventArgs e)
        {
            dateTimePicker1.Enabled = drpDateRangeConditions.SelectedIndex >= 7;
            dateTimePicker2.Enabled = drpDateRangeConditions.SelectedIndex == 10;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            string condition = drpDateRangeConditions.Text;
            string value = string.Empty;
            if (drpDateRangeConditions.SelectedIndex == 10)
            {
                value = string.Format("{0} to {1}", dateTimePicker1.Value.ToShortDateString(), dateTimePicker2.Value.ToShortDateString());
            }
            else if (drpDateRangeConditions.SelectedIndex >= 7)
            {
                value = dateTimePicker1.Value.ToShortDateString();
            }
            foreach (CheckBox date in new CheckBox[] { chkReceived, chkSent, chkCreated, chkModified })
            {
                if (date.Checked)
                {
                    dgRowCollection.Add(new RowMapping { itemFieldValue = date.Text, itemoperatorValue = condition, advValue = value, exclude = chkExclude.Checked });
                }
            }
            if (dgRowCollection.Count == 0)
            {
                MessageBox.Show("Select the dates to search", "Date Range", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private CheckBox chkReceived;
        private CheckBox chkSent;
        private CheckBox chkCreated;
        private CheckBox chkModified;
        private ComboBox drpDateRangeConditions;
        private DateTimePicker dateTimePicker1;
        private DateTimePicker dateTimePicker2;
        private CheckBox chkExclude;
        private Button btnOk;
        private Button btnCancel;

        private void InitializeComponent()
        {
            this.chkReceived = new CheckBox { Text = "Received", Location = new Point(12, 12), AutoSize = true, Checked = true };
            this.chkSent = new CheckBox { Text = "Sent", Location = new Point(110, 12), AutoSize = true };
            this.chkCreated = new CheckBox { Text = "Created", Location = new Point(200, 12), AutoSize = true };
            this.chkModified = new CheckBox { Text = "Modified", Location = new Point(300, 12), AutoSize = true };
            this.drpDateRangeConditions = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(12, 42), Size = new Size(160, 21) };
            this.drpDateRangeConditions.Items.AddRange(new object[] { "Yesterday", "Today", "In the last 7 days", "Last Week", "This Week", "Last Month", "This Month", "On", "On or after", "On or before", "Between" });
            this.drpDateRangeConditions.SelectedIndexChanged += new EventHandler(this.drpDateRangeConditions_SelectedIndexChanged);
            this.dateTimePicker1 = new DateTimePicker { Format = DateTimePickerFormat.Short, Location = new Point(182, 42), Size = new Size(100, 20) };
            this.dateTimePicker2 = new DateTimePicker { Format = DateTimePickerFormat.Short, Location = new Point(292, 42), Size = new Size(100, 20) };
            this.chkExclude = new CheckBox { Text = "Exclude the items that match", Location = new Point(12, 74), AutoSize = true };
            this.btnOk = new Button { Text = "&OK", Location = new Point(236, 104), Size = new Size(75, 23) };
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel = new Button { Text = "&Cancel", DialogResult = DialogResult.Cancel, Location = new Point(317, 104), Size = new Size(75, 23) };
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(404, 138);
            this.Controls.AddRange(new Control[] { this.chkReceived, this.chkSent, this.chkCreated, this.chkModified, this.drpDateRangeConditions, this.dateTimePicker1, this.dateTimePicker2, this.chkExclude, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Date Range";
        }
        #endregion
    }
}
