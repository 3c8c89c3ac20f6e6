/*
 * Keeps the saved item search criteria of the Exchange wizard (filter templates): each template is
 * <data folder>\FilterTemplates\<name>\ItemConditions.xml, the ItemMappingList the wizard writes
 * when it saves criteria as a template and reads back from its template list. Templates are made,
 * filled with the date, content, recipient and header conditions, saved and deleted here.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Xml.Serialization;
using Pelvera.Common.Logger;

namespace ExternalConnector
{
    public class FilterTemplate : Form
    {
        private readonly bool recipientConditions;
        private readonly List<ADUserDetails> users;
        private readonly string templatesFolder;

        public FilterTemplate(bool recipientConditions, List<ADUserDetails> users)
        {
            InitializeComponent();
            this.recipientConditions = recipientConditions;
            this.users = users ?? new List<ADUserDetails>();
            btnRecipients.Enabled = recipientConditions;
            templatesFolder = Path.Combine(DataFolder(), "FilterTemplates");
            LoadTemplates();
        }

        /// <summary>The data folder settings.xml names (AppdataFolder/Location).</summary>
        private static string DataFolder()
        {
            string settingsFile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}\\settings.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
            if (File.Exists(settingsFile))
            {
                foreach (XElement location in XDocument.Load(settingsFile).Descendants("AppdataFolder").Elements("Location"))
                {
                    return location.Value;
                }
            }
            return string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x");
        }

        private void LoadTemplates()
        {
            lstTemplates.Items.Clear();
            if (Directory.Exists(templatesFolder))
            {
                lstTemplates.Items.AddRange(Directory.GetDirectories(templatesFolder).Select(d => (object)Path.GetFileName(d)).OrderBy(n => n).ToArray());
            }
        }

        private string ConditionsFile(string template)
        {
            return Path.Combine(Path.Combine(templatesFolder, template), "ItemConditions.xml");
        }

        private void lstTemplates_SelectedIndexChanged(object sender, EventArgs e)
        {
            dgvConditions.Rows.Clear();
            if (lstTemplates.SelectedItem == null || !File.Exists(ConditionsFile(lstTemplates.SelectedItem.ToString()))) return;
            try
            {
                foreach (XElement condition in XDocument.Load(ConditionsFile(lstTemplates.SelectedItem.ToString())).Descendants("Join"))
                {
                    dgvConditions.Rows.Add((string)condition.Element("property"), (string)condition.Element("condition"), (string)condition.Element("value"), bool.Parse((string)condition.Element("exclude")));
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("FilterTemplate", "lstTemplates_SelectedIndexChanged", ex.Message);
            }
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            using (NewQueryName queryName = new NewQueryName())
            {
                if (queryName.ShowDialog() != DialogResult.OK) return;
                Directory.CreateDirectory(Path.Combine(templatesFolder, queryName.SearchQueryName));
                LoadTemplates();
                lstTemplates.SelectedItem = queryName.SearchQueryName;
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lstTemplates.SelectedItem == null) return;
            if (MessageBox.Show("Delete the template " + lstTemplates.SelectedItem + "?", "Filter Templates", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                Directory.Delete(Path.Combine(templatesFolder, lstTemplates.SelectedItem.ToString()), true);
                dgvConditions.Rows.Clear();
                LoadTemplates();
            }
        }

        private void AddConditions(IEnumerable<HeaderFilter.RowMapping> rows)
        {
            foreach (HeaderFilter.RowMapping row in rows)
            {
                dgvConditions.Rows.Add(row.itemFieldValue, row.itemoperatorValue, row.advValue, row.exclude);
            }
        }

        private void btnDateRange_Click(object sender, EventArgs e)
        {
            if (new DateRangeFilter().ShowDialog() == DialogResult.OK) AddConditions(DateRangeFilter.dgRowCollection);
        }

        private void btnContent_Click(object sender, EventArgs e)
        {
            if (new ContentFilter().ShowDialog() == DialogResult.OK) AddConditions(ContentFilter.dgRowCollection);
        }

        private void btnRecipients_Click(object sender, EventArgs e)
        {
            if (new RecipientFilter(recipientConditions ? users : null).ShowDialog() == DialogResult.OK) AddConditions(RecipientFilter.dgRowCollection);
        }

        private void btnHeader_Click(object sender, EventArgs e)
        {
            if (new HeaderFilter().ShowDialog() == DialogResult.OK) AddConditions(HeaderFilter.dgRowCollection);
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in dgvConditions.SelectedRows.Cast<DataGridViewRow>().ToList())
            {
                dgvConditions.Rows.Remove(row);
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            if (lstTemplates.SelectedItem == null)
            {
                MessageBox.Show("Select or create a template to save the conditions in", "Filter Templates", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            ItemMappingList conditions = new ItemMappingList();
            foreach (DataGridViewRow row in dgvConditions.Rows)
            {
                conditions.mappingDetails.Add(new ExchangeItemMapping { property = Convert.ToString(row.Cells[0].Value), condition = Convert.ToString(row.Cells[1].Value), value = Convert.ToString(row.Cells[2].Value), exclude = Convert.ToBoolean(row.Cells[3].Value) });
            }
            using (StreamWriter writer = new StreamWriter(ConditionsFile(lstTemplates.SelectedItem.ToString())))
            {
                new XmlSerializer(typeof(ItemMappingList)).Serialize(writer, conditions);
            }
        }

        #region Windows Form Designer generated code
        private ListBox lstTemplates;
        private DataGridView dgvConditions;
        private Button btnNew;
        private Button btnDelete;
        private Button btnDateRange;
        private Button btnContent;
        private Button btnRecipients;
        private Button btnHeader;
        private Button btnRemove;
        private Button btnSave;
        private Button btnClose;

        private void InitializeComponent()
        {
            this.lstTemplates = new ListBox { Location = new Point(12, 12), Size = new Size(160, 264) };
            this.lstTemplates.SelectedIndexChanged += new EventHandler(this.lstTemplates_SelectedIndexChanged);
            this.dgvConditions = new DataGridView { Location = new Point(182, 12), Size = new Size(470, 230), AllowUserToAddRows = false, RowHeadersVisible = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect };
            this.dgvConditions.Columns.Add("colProperty", "Property");
            this.dgvConditions.Columns.Add("colCondition", "Condition");
            this.dgvConditions.Columns.Add("colValue", "Value");
            this.dgvConditions.Columns.Add(new DataGridViewCheckBoxColumn { HeaderText = "Exclude", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
            this.btnNew = new Button { Text = "&New...", Location = new Point(12, 286), Size = new Size(75, 23) };
            this.btnNew.Click += new EventHandler(this.btnNew_Click);
            this.btnDelete = new Button { Text = "&Delete", Location = new Point(97, 286), Size = new Size(75, 23) };
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            this.btnDateRange = new Button { Text = "Date...", Location = new Point(182, 252), Size = new Size(85, 23) };
            this.btnDateRange.Click += new EventHandler(this.btnDateRange_Click);
            this.btnContent = new Button { Text = "Content...", Location = new Point(273, 252), Size = new Size(85, 23) };
            this.btnContent.Click += new EventHandler(this.btnContent_Click);
            this.btnRecipients = new Button { Text = "Recipients...", Location = new Point(364, 252), Size = new Size(85, 23) };
            this.btnRecipients.Click += new EventHandler(this.btnRecipients_Click);
            this.btnHeader = new Button { Text = "Other...", Location = new Point(455, 252), Size = new Size(85, 23) };
            this.btnHeader.Click += new EventHandler(this.btnHeader_Click);
            this.btnRemove = new Button { Text = "&Remove", Location = new Point(567, 252), Size = new Size(85, 23) };
            this.btnRemove.Click += new EventHandler(this.btnRemove_Click);
            this.btnSave = new Button { Text = "&Save", Location = new Point(496, 286), Size = new Size(75, 23) };
            this.btnSave.Click += new EventHandler(this.btnSave_Click);
            this.btnClose = new Button { Text = "&Close", DialogResult = DialogResult.Cancel, Location = new Point(577, 286), Size = new Size(75, 23) };
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(664, 320);
            this.Controls.AddRange(new Control[] { this.lstTemplates, this.dgvConditions, this.btnNew, this.btnDelete, this.btnDateRange, this.btnContent, this.btnRecipients, this.btnHeader, this.btnRemove, this.btnSave, this.btnClose });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.Text = "Filter Templates";
        }
        #endregion
    }
}
