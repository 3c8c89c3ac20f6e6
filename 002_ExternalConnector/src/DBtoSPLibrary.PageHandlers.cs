using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.IO;
using System.Net;
using System.Windows.Forms;

namespace ExternalConnector
{
    /// <summary>
    /// The per-page validation and the handlers of the data source, SharePoint and trigger pages.
    /// </summary>
    public partial class DBtoSPLibrary : System.Windows.Forms.Form
    {
        private static CookieCollection claimsCookies;
        private static string cookieString;

        private string WhereQuery { get { return where; } }

        private string GetColumnType(string columnFromList) { return GetSharePointColumnObj(columnFromList); }

        private GetXmlDetails GetDetailsFromStorage(string taskName)
        {
            GetXmlDetails details = ReadTaskDetails(taskName);
            if (radioButtonQueryBuilder.Checked)
            {
                TakeQueryBuilderSelections();
            }
            return details;
        }

        /// <summary>The query builder keeps its result in MainForm's statics: the task is saved from these fields.</summary>
        private void TakeQueryBuilderSelections()
        {
            where = MainForm.@where;
            FinalQuery = MainForm.FinalQuery;
            tables = MainForm.tables;
            selectedcolumns = MainForm.selectedcolumns;
            columnconditionlist = MainForm.columnconditionlist;
            joinPreviewDetails = MainForm.joinPreviewDetails;
        }

        /// <summary>Checks the page being left; fills the summary and the file contents on the way.</summary>
        private bool ValidateTab(int tab)
        {
            bool result = true;
            try
            {
                if (tab == 0)
                {
                    if (comboBoxDatabaseType.SelectedIndex == 2 || comboBoxDatabaseType.SelectedIndex == 3)
                    {
                        string extension = comboBoxDatabaseType.SelectedIndex == 2 ? ".csv" : ".xlsx";
                        if (comboBoxServer.Text.Trim() == "")
                        {
                            MessageBox.Show("Select a file to import list items", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            result = false;
                        }
                        else if (Path.GetExtension(comboBoxServer.Text.Trim()).ToLower() != extension || !System.IO.File.Exists(comboBoxServer.Text.Trim()))
                        {
                            MessageBox.Show("Select a valid " + extension + " file", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            result = false;
                        }
                        else
                        {
                            dataGridViewPreview.DataSource = PullData(comboBoxServer.Text.Trim(), string.Empty, comboBoxDatabaseType.SelectedIndex);
                        }
                    }
                    else if (comboBoxServer.Text.Trim() == "")
                    {
                        MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }
                    else if (radioButtonSqlAuthentication.Checked && cmbDatabaseUserName.Text.Trim() == "")
                    {
                        MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }
                    else if ((radioButtonManualQuery.Checked ? textBoxQuery.Text : txtBuiltQuery.Text).Trim() == "")
                    {
                        MessageBox.Show("Query cannot be empty", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }
                    if (result && radioButtonSqlAuthentication.Checked)
                    {
                        ProfileManager profiles = new ProfileManager();
                        if (!profiles.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                        {
                            profiles.AddProfile(cmbDatabaseUserName.Text.Trim(), textBoxSourcePassword.Text.Trim());
                        }
                    }
                    if (result)
                    {
                        SourceConnectionString();
                        txtConnectionString.Text = comboBoxDatabaseType.SelectedIndex == 2 || comboBoxDatabaseType.SelectedIndex == 3 ? comboBoxServer.Text.Trim() : displayConnString;
                        labelSummaryDataSource.Text = comboBoxDatabaseType.SelectedItem.ToString();
                    }
                }
                else if (tab == 1)
                {
                    if (!isSiteValid)
                    {
                        validateSite();
                    }
                    result = isSiteValid;
                    if (result && isEditMode && comboBoxLibrary.SelectedIndex < 0 && taskDetails != null)
                    {
                        comboBoxLibrary.SelectedItem = taskDetails.DestList;
                    }
                    if (result && comboBoxLibrary.Text.Trim() == string.Empty)
                    {
                        MessageBox.Show("Select a valid list", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }
                }
                else if (tab == 4)
                {
                    int referenceColumns = 0;
                    foreach (DataGridViewRow row in gridColumnMapping.Rows)
                    {
                        if (row.Cells.Count > 2 && row.Cells[2].Value != null && row.Cells[2].Value.ToString().ToLower() == "true")
                        {
                            referenceColumns++;
                        }
                    }
                    string validationMessage = ValidateColumnMappings();
                    if (validationMessage != string.Empty)
                    {
                        MessageBox.Show(validationMessage, "Mappings Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }
                    else if (referenceColumns == 0)
                    {
                        MessageBox.Show("Select at least one reference column", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        result = false;
                    }
                }
                else if (tab == 5)
                {
                    LoadTaskSettings();
                }
            }
            catch (Exception ex)
            {
                LogHelper.log.WriteToLog("WizardNextButton", "ValidateTab()", ex.Message);
                MessageBox.Show(ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                result = false;
            }
            return result;
        }

        /// <summary>Connection string of the chosen SQL Server, Oracle or ODBC source (connString and displayConnString).</summary>
        private string SourceConnectionString()
        {
            if (comboBoxDatabaseType.SelectedIndex == 4)
            {
                return BuildConnectionString(comboBoxOdbcDriver.Text);
            }
            if (comboBoxDatabaseType.SelectedIndex == 1)
            {
                OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                builder.DataSource = comboBoxServer.Text.Trim();
                builder.IntegratedSecurity = radioButtonWindowsAuthentication.Checked;
                if (radioButtonSqlAuthentication.Checked)
                {
                    builder.UserID = cmbDatabaseUserName.Text.Trim();
                    builder.Password = textBoxSourcePassword.Text.Trim();
                }
                connString = builder.ConnectionString;
                displayConnString = string.Format("Data Source={0}; User ID={1};", comboBoxServer.Text.Trim(), cmbDatabaseUserName.Text.Trim());
            }
            else if (radioButtonWindowsAuthentication.Checked)
            {
                connString = displayConnString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", comboBoxServer.Text.Trim(), comboBoxDatabase.Text.Trim());
            }
            else
            {
                connString = new SqlConnectionStringBuilder { DataSource = comboBoxServer.Text.Trim(), InitialCatalog = comboBoxDatabase.Text.Trim(), UserID = cmbDatabaseUserName.Text.Trim(), Password = textBoxSourcePassword.Text.Trim() }.ConnectionString;
                displayConnString = string.Format("Data Source={0}; Initial Catalog={1}; User ID={2};", comboBoxServer.Text.Trim(), comboBoxDatabase.Text.Trim(), cmbDatabaseUserName.Text.Trim());
            }
            return connString;
        }

        private static string[] GetOdbcDriverNames()
        {
            try
            {
                using (Microsoft.Win32.RegistryKey odbcDriverNames = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"))
                {
                    if (odbcDriverNames != null)
                    {
                        return odbcDriverNames.GetValueNames();
                    }
                }
            }
            catch (Exception ex)
            {
                LogHelper.log.WriteToLog("DbToSPLibrary", "GetOdbcDriverNames()", ex.Message);
            }
            return new string[0];
        }

        private void DataSourceType_SelectedIndexChanged(object sender, EventArgs e)
        {
            bool fileSource = comboBoxDatabaseType.SelectedIndex == 2 || comboBoxDatabaseType.SelectedIndex == 3;
            comboBoxOdbcDriver.Items.Clear();
            comboBoxOdbcDriver.Visible = labelOdbcDriver.Visible = comboBoxDatabaseType.SelectedIndex == 4;
            if (comboBoxDatabaseType.SelectedIndex == 4)
            {
                comboBoxOdbcDriver.Items.AddRange(GetOdbcDriverNames());
                if (comboBoxOdbcDriver.Items.Count > 0)
                {
                    comboBoxOdbcDriver.SelectedIndex = 0;
                }
            }
            clickActions();
            if (fileSource)
            {
                groupBoxServer.Visible = false;
                groupBoxDatabase.Visible = false;
                buttonBrowseFile.Visible = true;
                labelServer.Text = "Browse:";
            }
            buttonQueryBuilder.Visible = !fileSource;
            panelQuery.Visible = !fileSource;
        }

        private void OdbcDriver_SelectedIndexChanged(object sender, EventArgs e)
        {
            clickActions();
        }

        private void BrowseFile_Click(object sender, EventArgs e)
        {
            openFileDialog.FileName = "";
            if (comboBoxDatabaseType.SelectedIndex == 2 || comboBoxOdbcDriver.Text.ToLower().Contains("*.csv"))
            {
                openFileDialog.Filter = ".csv files |*.csv";
            }
            else if (comboBoxDatabaseType.SelectedIndex == 3 || comboBoxOdbcDriver.Text.ToLower().Contains("*.xls"))
            {
                openFileDialog.Filter = ".xlsx files |*.xlsx";
            }
            else
            {
                openFileDialog.Filter = "Access Files|*.mdb;*.accdb;*.db;*.dbf";
            }
            if (openFileDialog.ShowDialog() == DialogResult.OK)
            {
                comboBoxServer.Text = openFileDialog.FileName;
            }
        }

        private void DatabaseAuthentication_CheckedChanged(object sender, EventArgs e)
        {
            cmbDatabaseUserName.Enabled = radioButtonSqlAuthentication.Checked;
            textBoxSourcePassword.Enabled = radioButtonSqlAuthentication.Checked;
        }

        private void DatabaseNames_DropDown(object sender, EventArgs e)
        {
            if (comboBoxServer.Text.Trim() == "")
            {
                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (radioButtonSqlAuthentication.Checked && cmbDatabaseUserName.Text.Trim() == "")
            {
                MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            this.Cursor = Cursors.WaitCursor;
            try
            {
                string query = "SELECT name FROM sys.sysdatabases";
                DbConnection connection;
                if (comboBoxDatabaseType.SelectedIndex == 4)
                {
                    connection = new OdbcConnection(SourceConnectionString());
                    if (comboBoxOdbcDriver.Text.ToLower().Contains("mysql odbc"))
                    {
                        query = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA";
                    }
                    else if (comboBoxOdbcDriver.Text.ToLower().Contains("oracle"))
                    {
                        query = "select distinct owner from all_tables order by owner";
                    }
                }
                else if (comboBoxDatabaseType.SelectedIndex == 1)
                {
                    connection = new OracleConnection(SourceConnectionString());
                    query = "select distinct owner from all_tables order by owner";
                }
                else
                {
                    connection = new SqlConnection(SourceConnectionString());
                }
                List<string> names = new List<string>();
                using (connection)
                {
                    connection.Open();
                    DbCommand command = connection.CreateCommand();
                    command.CommandText = query;
                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            names.Add(reader.GetString(0));
                        }
                    }
                }
                comboBoxDatabase.DataSource = names;
                LogHelper.log.WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
            }
            catch (Exception ex)
            {
                LogHelper.log.WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            this.Cursor = Cursors.Default;
        }

        private void QueryType_CheckedChanged(object sender, EventArgs e)
        {
            textBoxQuery.Enabled = radioButtonManualQuery.Checked;
            buttonQueryBuilder.Enabled = radioButtonQueryBuilder.Checked;
        }

        private void QueryBuilder_Click(object sender, EventArgs e)
        {
            using (MainForm builder = new MainForm(SourceConnectionString(), comboBoxDatabaseType.SelectedIndex, comboBoxDatabase.Text.Trim(), "dbtosplibrary"))
            {
                builder.StartPosition = FormStartPosition.CenterScreen;
                builder.ShowDialog(this);
            }
            if (!string.IsNullOrEmpty(MainForm.FinalQuery))
            {
                txtBuiltQuery.Text = MainForm.FinalQuery;
                TakeQueryBuilderSelections();
            }
        }

        private void SiteUrl_TextChanged(object sender, EventArgs e)
        {
            isSiteValid = false;
        }

        private void SiteAuthentication_SelectedIndexChanged(object sender, EventArgs e)
        {
            isSiteValid = false;
            cmbSharePointUserName.Enabled = comboBoxAuthentication.SelectedIndex != 3;
            textBoxSitePassword.Enabled = comboBoxAuthentication.SelectedIndex != 3;
        }

        private void SiteUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cmbSharePointUserName.Text != "")
            {
                textBoxSitePassword.Text = ((NetworkCredential)new ProfileManager().GetNetworkCredential(cmbSharePointUserName.Text)).Password;
            }
        }

        private void DatabaseUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cmbDatabaseUserName.Text != "")
            {
                textBoxSourcePassword.Text = ((NetworkCredential)new ProfileManager().GetNetworkCredential(cmbDatabaseUserName.Text)).Password;
            }
        }

        private void ManageProfiles_Click(object sender, EventArgs e)
        {
            using (ManagedProfiles profilesDialog = new ManagedProfiles())
            {
                profilesDialog.ShowDialog(this);
            }
            string[] profiles = new ProfileManager().GetProfiles();
            cmbSharePointUserName.Items.Clear();
            cmbDatabaseUserName.Items.Clear();
            cmbSharePointUserName.Items.AddRange(profiles);
            cmbDatabaseUserName.Items.AddRange(profiles);
        }

        private void RunMode_CheckedChanged(object sender, EventArgs e)
        {
            groupBoxScheduleSettings.Enabled = radioButtonRunLater.Checked;
        }

        private void ScheduleType_SelectedIndexChanged(object sender, EventArgs e)
        {
            groupBoxDaily.Visible = comboBoxScheduleType.SelectedIndex == 0;
            groupBoxWeekly.Visible = comboBoxScheduleType.SelectedIndex == 1;
            groupBoxMonthly.Visible = comboBoxScheduleType.SelectedIndex == 2;
            groupBoxOnce.Visible = comboBoxScheduleType.SelectedIndex == 3;
            idleSettings.Visible = comboBoxScheduleType.SelectedIndex == 6;
        }

        private void SelectMonths_Click(object sender, EventArgs e)
        {
            using (SelectMonths monthsDialog = new SelectMonths(selectedMonths))
            {
                monthsDialog.StartPosition = FormStartPosition.CenterScreen;
                if (monthsDialog.ShowDialog(this) == DialogResult.OK)
                {
                    selectedMonths = monthsDialog._selectedMonths;
                }
            }
        }
    }
}
