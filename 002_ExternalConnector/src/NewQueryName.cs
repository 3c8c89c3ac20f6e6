/*
 * Asks the name under which the item search criteria of the Exchange wizard are saved as a filter
 * template (FilterTemplates\<name>\ItemConditions.xml).
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class NewQueryName : Form
    {
        public NewQueryName()
        {
            InitializeComponent();
        }

        /// <summary>The name entered, empty when the dialog is cancelled.</summary>
        public string SearchQueryName { get; private set; } = string.Empty;

        private void btnOk_Click(object sender, EventArgs e)
        {
            string name = txtQueryName.Text.Trim();
            if (name == string.Empty || name.IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
            {
                errorProvider1.SetError(txtQueryName, "Enter a name without special characters");
                return;
            }
            SearchQueryName = name;
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private Label label1;
        private TextBox txtQueryName;
        private Button btnOk;
        private Button btnCancel;
        private ErrorProvider errorProvider1;

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.txtQueryName = new TextBox();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.errorProvider1 = new ErrorProvider();
            this.label1.AutoSize = true;
            this.label1.Location = new Point(12, 15);
            this.label1.Text = "Search query name:";
            this.txtQueryName.Location = new Point(130, 12);
            this.txtQueryName.Size = new Size(230, 20);
            this.btnOk.Location = new Point(204, 44);
            this.btnOk.Size = new Size(75, 23);
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(285, 44);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.errorProvider1.ContainerControl = this;
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 80);
            this.Controls.AddRange(new Control[] { this.label1, this.txtQueryName, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Save Search Query";
        }
        #endregion
    }
}
