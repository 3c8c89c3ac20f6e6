/*
 * Asks for the account a scheduled connection runs as (the scheduler starts the task runner under
 * it). The wizards open it before saving a schedule and read taskUser and taskPass when it closes
 * with OK; Cancel saves nothing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class ScheduleTaskCredentials : Form
    {
        private TextBox txtUserName;
        private TextBox txtPassword;
        private Button btnOk;
        private Button btnCancel;

        public string taskUser;
        public string taskPass;

        public ScheduleTaskCredentials()
        {
            Text = "Run the scheduled connection as";
            ClientSize = new Size(360, 130);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Controls.Add(new Label { Text = "User name:", Location = new Point(15, 20), AutoSize = true });
            txtUserName = new TextBox { Location = new Point(110, 17), Width = 230, Text = Environment.UserDomainName + "\\" + Environment.UserName };
            Controls.Add(new Label { Text = "Password:", Location = new Point(15, 55), AutoSize = true });
            txtPassword = new TextBox { Location = new Point(110, 52), Width = 230, PasswordChar = '*' };
            btnOk = new Button { Text = "OK", Location = new Point(184, 90), Size = new Size(75, 25) };
            btnOk.Click += btnOk_Click;
            btnCancel = new Button { Text = "Cancel", Location = new Point(265, 90), Size = new Size(75, 25), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { txtUserName, txtPassword, btnOk, btnCancel });
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            taskUser = txtUserName.Text.Trim();
            taskPass = txtPassword.Text;
            DialogResult = DialogResult.OK;
        }
    }
}
