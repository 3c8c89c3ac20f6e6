/*
 * Asks for the Windows account a scheduled task runs under: OK hands back taskUser and taskPass
 * with DialogResult.OK, Cancel with DialogResult.Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class ScheduleTaskCredentials : Form
    {
        public string taskUser = string.Empty;
        public string taskPass = string.Empty;
        private TextBox txtUserName;
        private TextBox txtPassword;
        private Button btnOK;
        private Button btnCancel;

        public ScheduleTaskCredentials()
        {
            Text = "Run the connection as";
            ClientSize = new Size(380, 120);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Controls.Add(new Label { Text = "User name:", Location = new Point(10, 14), Width = 90 });
            txtUserName = new TextBox { Location = new Point(100, 10), Width = 260, Text = Environment.UserDomainName + "\\" + Environment.UserName };
            Controls.Add(new Label { Text = "Password:", Location = new Point(10, 46), Width = 90 });
            txtPassword = new TextBox { Location = new Point(100, 42), Width = 260, PasswordChar = '*' };
            btnOK = new Button { Text = "OK", Location = new Point(200, 80), Width = 75 };
            btnCancel = new Button { Text = "Cancel", Location = new Point(285, 80), Width = 75, DialogResult = DialogResult.Cancel };
            btnOK.Click += btnOK_Click;
            Controls.AddRange(new Control[] { txtUserName, txtPassword, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (txtUserName.Text.Trim() == string.Empty)
            {
                MessageBox.Show("User name cannot be empty", "Schedule", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            taskUser = txtUserName.Text.Trim();
            taskPass = txtPassword.Text;
            DialogResult = DialogResult.OK;
        }
    }
}
