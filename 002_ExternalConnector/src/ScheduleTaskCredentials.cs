/*
 * Asks for the Windows account a scheduled connection runs as. The wizards show it with ShowDialog
 * before they save a scheduled task and read taskUser and taskPass when it returns OK.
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
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new Size(360, 110);
            Controls.Add(new Label { Text = "User name:", AutoSize = true, Location = new Point(12, 15) });
            Controls.Add(new Label { Text = "Password:", AutoSize = true, Location = new Point(12, 43) });
            txtUserName = new TextBox { Location = new Point(100, 12), Width = 245, Text = Environment.UserDomainName + "\\" + Environment.UserName };
            txtPassword = new TextBox { Location = new Point(100, 40), Width = 245, PasswordChar = '*' };
            btnOk = new Button { Text = "OK", Location = new Point(189, 75), Width = 75 };
            btnCancel = new Button { Text = "Cancel", Location = new Point(270, 75), Width = 75, DialogResult = DialogResult.Cancel };
            btnOk.Click += btnOk_Click;
            Controls.AddRange(new Control[] { txtUserName, txtPassword, btnOk, btnCancel });
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            if (txtUserName.Text.Trim() == string.Empty)
            {
                MessageBox.Show("Enter a valid user name", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            taskUser = txtUserName.Text.Trim();
            taskPass = txtPassword.Text;
            DialogResult = DialogResult.OK;
        }
    }
}
