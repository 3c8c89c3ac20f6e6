/*
 * Adds subject and body conditions to the Exchange wizard's item search: items whose subject or
 * body contains any of the words (one condition) or all of them (one condition per word). The
 * conditions are left in dgRowCollection when OK is pressed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class ContentFilter : Form
    {
        public class RowMapping : HeaderFilter.RowMapping
        {
        }

        public static List<RowMapping> dgRowCollection = new List<RowMapping>();

        public ContentFilter()
        {
            InitializeComponent();
            dgRowCollection.Clear();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            List<string> words = txtWords.Text.Split(';').Select(w => w.Trim()).Where(w => w != string.Empty).ToList();
            List<string> values = rdbAnyWords.Checked ? new List<string> { string.Join(" | ", words) } : words;
            foreach (CheckBox field in new CheckBox[] { chkSubject, chkBody })
            {
                if (field.Checked && words.Count > 0)
                {
                    foreach (string value in values)
                    {
                        dgRowCollection.Add(new RowMapping { itemFieldValue = field.Text, itemoperatorValue = "Contains", advValue = value, exclude = chkExclude.Checked });
                    }
                }
            }
            if (dgRowCollection.Count == 0)
            {
                MessageBox.Show("Select subject or body and enter the words to search", "Content", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Windows Form Designer generated code
        private CheckBox chkSubject;
        private CheckBox chkBody;
        private Label label1;
        private TextBox txtWords;
        private RadioButton rdbAnyWords;
        private RadioButton rdbAllWords;
        private CheckBox chkExclude;
        private Button btnOk;
        private Button btnCancel;

        private void InitializeComponent()
        {
            this.chkSubject = new CheckBox { Text = "Subject", Location = new Point(12, 12), AutoSize = true, Checked = true };
            this.chkBody = new CheckBox { Text = "Body", Location = new Point(110, 12), AutoSize = true };
            this.label1 = new Label { Text = "Words (separated by ;):", Location = new Point(12, 45), AutoSize = true };
            this.txtWords = new TextBox { Location = new Point(150, 42), Size = new Size(242, 20) };
            this.rdbAnyWords = new RadioButton { Text = "Any of the words", Location = new Point(12, 72), AutoSize = true, Checked = true };
            this.rdbAllWords = new RadioButton { Text = "All of the words", Location = new Point(150, 72), AutoSize = true };
            this.chkExclude = new CheckBox { Text = "Exclude the items that match", Location = new Point(12, 100), AutoSize = true };
            this.btnOk = new Button { Text = "&OK", Location = new Point(236, 130), Size = new Size(75, 23) };
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel = new Button { Text = "&Cancel", DialogResult = DialogResult.Cancel, Location = new Point(317, 130), Size = new Size(75, 23) };
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(404, 164);
            this.Controls.AddRange(new Control[] { this.chkSubject, this.chkBody, this.label1, this.txtWords, this.rdbAnyWords, this.rdbAllWords, this.chkExclude, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Subject and Body";
        }
        #endregion
    }
}
