/*
 * Picks recipient mailboxes of the Exchange wizard from the directory's users (ADUserDetails read
 * from Active Directory or Exchange Online). The chosen users are left in the static selectedUsers.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class RecipientPicker : Form
    {
        public class SelectedUsers
        {
            public string name;
            public string email;
        }

        public static List<SelectedUsers> selectedUsers = new List<SelectedUsers>();

        private readonly List<ADUserDetails> users;

        public RecipientPicker(List<ADUserDetails> users, string serverName)
        {
            InitializeComponent();
            this.users = users ?? new List<ADUserDetails>();
            selectedUsers.Clear();
            lblServer.Text = serverName == string.Empty ? "Mailboxes" : "Mailboxes on " + serverName;
            ShowUsers();
        }

        private void ShowUsers()
        {
            string search = txtSearch.Text.Trim();
            lvUsers.Items.Clear();
            foreach (ADUserDetails user in users.Where(u => search == string.Empty
                || u.Name.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0 || u.Email.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0))
            {
                ListViewItem item = new ListViewItem(user.Name);
                item.SubItems.Add(user.Email);
                item.SubItems.Add(user.Department);
                lvUsers.Items.Add(item);
            }
        }

        private void txtSearch_TextChanged(object sender, EventArgs e)
        {
            ShowUsers();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            if (lvUsers.SelectedItems.Count == 0)
            {
                MessageBox.Show("Select atleast one recipient to proceed", "Recipient Picker", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            foreach (ListViewItem item in lvUsers.SelectedItems)
            {
                selectedUsers.Add(new SelectedUsers { name = item.Text, email = item.SubItems[1].Text });
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private Label lblServer;
        private TextBox txtSearch;
        private ListView lvUsers;
        private Button btnOk;
        private Button btnCancel;

        private void InitializeComponent()
        {
            this.lblServer = new Label();
            this.txtSearch = new TextBox();
            this.lvUsers = new ListView();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.lblServer.Location = new Point(12, 15);
            this.lblServer.Size = new Size(250, 18);
            this.txtSearch.Location = new Point(312, 12);
            this.txtSearch.Size = new Size(260, 20);
            this.txtSearch.TextChanged += new EventHandler(this.txtSearch_TextChanged);
            this.lvUsers.View = View.Details;
            this.lvUsers.FullRowSelect = true;
            this.lvUsers.HideSelection = false;
            this.lvUsers.Columns.Add("Name", 170);
            this.lvUsers.Columns.Add("E-mail", 220);
            this.lvUsers.Columns.Add("Department", 150);
            this.lvUsers.Location = new Point(12, 40);
            this.lvUsers.Size = new Size(560, 260);
            this.btnOk.Location = new Point(416, 310);
            this.btnOk.Size = new Size(75, 23);
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(497, 310);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(584, 344);
            this.Controls.AddRange(new Control[] { this.lblServer, this.txtSearch, this.lvUsers, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Select Recipients";
        }
        #endregion
    }
}
