/*
 * Adds sender and recipient conditions to the Exchange wizard's item search: From, To or Cc equals
 * one of the chosen directory users or the addresses typed. The conditions are left in
 * dgRowCollection when OK is pressed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class RecipientFilter : Form
    {
        public class RowMapping : HeaderFilter.RowMapping
        {
        }

        public static List<RowMapping> dgRowCollection = new List<RowMapping>();

        public RecipientFilter(List<ADUserDetails> users)
        {
            InitializeComponent();
            dgRowCollection.Clear();
            drpField.SelectedIndex = 0;
            foreach (ADUserDetails user in users ?? new List<ADUserDetails>())
            {
                ListViewItem item = new ListViewItem(user.Name);
                item.SubItems.Add(user.Email);
                lvUsers.Items.Add(item);
            }
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            List<string> addresses = lvUsers.CheckedItems.Cast<ListViewItem>().Select(i => i.SubItems[1].Text).ToList();
            addresses.AddRange(txtAddresses.Text.Split(';').Select(a => a.Trim()).Where(a => a != string.Empty));
            foreach (string address in addresses.Distinct())
            {
                dgRowCollection.Add(new RowMapping { itemFieldValue = drpField.Text, itemoperatorValue = "Equals", advValue = address, exclude = chkExclude.Checked });
            }
            if (dgRowCollection.Count == 0)
            {
                MessageBox.Show("Check the users or enter the addresses to search", "Recipients", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private ComboBox drpField;
        private ListView lvUsers;
        private Label label1;
        private TextBox txtAddresses;
        private CheckBox chkExclude;
        private Button btnOk;
        private Button btnCancel;

        private void InitializeComponent()
        {
            this.drpField = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(12, 12), Size = new Size(120, 21) };
            this.drpField.Items.AddRange(new object[] { "From", "To", "Cc" });
            this.lvUsers = new ListView { View = View.Details, CheckBoxes = true, FullRowSelect = true, Location = new Point(12, 42), Size = new Size(380, 180) };
            this.lvUsers.Columns.Add("Name", 160);
            this.lvUsers.Columns.Add("E-mail", 200);
            this.label1 = new Label { Text = "Other addresses (separated by ;):", Location = new Point(12, 233), AutoSize = true };
            this.txtAddresses = new TextBox { Location = new Point(190, 230), Size = new Size(202, 20) };
            this.chkExclude = new CheckBox { Text = "Exclude the items that match", Location = new Point(12, 260), AutoSize = true };
            this.btnOk = new Button { Text = "&OK", Location = new Point(236, 290), Size = new Size(75, 23) };
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel = new Button { Text = "&Cancel", DialogResult = DialogResult.Cancel, Location = new Point(317, 290), Size = new Size(75, 23) };
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(404, 324);
            this.Controls.AddRange(new Control[] { this.drpField, this.lvUsers, this.label1, this.txtAddresses, this.chkExclude, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Sender and Recipients";
        }
        #endregion
    }
}
