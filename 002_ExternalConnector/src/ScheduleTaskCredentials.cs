/*
 * Asks the account a scheduled connection runs as (the wizards' schedule step): taskUser and
 * taskPass are handed to the Task Scheduler registration.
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

        public ScheduleTaskCredentials()
        {
            InitializeComponent();
            txtUserName.Text = Environment.UserDomainName + "\\" + Environment.UserName;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            if (txtUserName.Text.Trim() == string.Empty)
            {
                errorProvider1.SetError(txtUserName, "User name cannot be empty");
                return;
            }
            taskUser = txtUserName.Text.Trim();
            taskPass = txtPassword.Text;
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private Label label1;
        private Label label2;
        private TextBox txtUserName;
        private TextBox txtPassword;
        private Button btnOk;
        private Button btnCancel;
        private ErrorProvider errorProvider1;

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.label2 = new Label();
            this.txtUserName = new TextBox();
            this.txtPassword = new TextBox();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.errorProvider1 = new ErrorProvider();
            this.label1.AutoSize = true;
            this.label1.Location = new Point(12, 15);
            this.label1.Text = "Run the task as:";
            this.txtUserName.Location = new Point(120, 12);
            this.txtUserName.Size = new Size(240, 20);
            this.label2.AutoSize = true;
            this.label2.Location = new Point(12, 43);
            this.label2.Text = "Password:";
            this.txtPassword.Location = new Point(120, 40);
            this.txtPassword.Size = new Size(240, 20);
            this.txtPassword.UseSystemPasswordChar = true;
            this.btnOk.Location = new Point(204, 72);
            this.btnOk.Size = new Size(75, 23);
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(285, 72);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.errorProvider1.ContainerControl = this;
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 108);
            this.Controls.AddRange(new Control[] { this.label1, this.txtUserName, this.label2, this.txtPassword, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.Text = "Schedule Task Credentials";
        }
        #endregion
    }
}
