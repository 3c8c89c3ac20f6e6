using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;

namespace ExternalConnector
{
    public partial class SPToDataSource : Form
    {
        private void TransferListToDatabase()
        {
            string url = string.Empty;
            string authType = string.Empty;
            string userName = string.Empty;
            string lstName = string.Empty;
            OneClickDataGrid grdViewInvoked = null;
            string tableName = string.Empty;
            string password = string.Empty;
            if (txtSharePointSiteUrl.InvokeRequired)
            {
                txtSharePointSiteUrl.Invoke(new MethodInvoker(() => { url = txtSharePointSiteUrl.Text.Trim(); }));
            }
            else
            {
                url = txtSharePointSiteUrl.Text.Trim();
            }
            if (cmbSharePointAuthentication.InvokeRequired)
            {
                cmbSharePointAuthentication.Invoke(new MethodInvoker(() => { authType = cmbSharePointAuthentication.Text.Trim(); }));
            }
            else
            {
                authType = cmbSharePointAuthentication.Text.Trim();
            }
            if (cmbSharePointUserName.InvokeRequired)
            {
                cmbSharePointUserName.Invoke(new MethodInvoker(() => { userName = cmbSharePointUserName.Text.Trim(); }));
            }
            else
            {
                userName = cmbSharePointUserName.Text.Trim();
            }
            if (cmbSharePointList.InvokeRequired)
            {
                cmbSharePointList.Invoke(new MethodInvoker(() => { lstName = cmbSharePointList.Text.Trim(); }));
            }
            else
            {
                lstName = cmbSharePointList.Text.Trim();
            }
            if (dgvDataMappings.InvokeRequired)
            {
                dgvDataMappings.Invoke(new MethodInvoker(() => { grdViewInvoked = dgvDataMappings; }));
            }
            else
            {
                grdViewInvoked = dgvDataMappings;
            }
            if (cmbTableName.InvokeRequired)
            {
                cmbTableName.Invoke(new MethodInvoker(() => { tableName = cmbTableName.Text.Trim(); }));
            }
            else
            {
                tableName = cmbTableName.Text.Trim();
            }
            if (txtSharePointPassword.InvokeRequired)
            {
                txtSharePointPassword.Invoke(new MethodInvoker(() => { password = txtSharePointPassword.Text.Trim(); }));
            }
            else
            {
                password = txtSharePointPassword.Text.Trim();
            }
            CopyListToDataSource(url, authType, userName, lstName, grdViewInvoked, tableName, password);
            if (progressPanel.InvokeRequired)
            {
                progressPanel.Invoke(new MethodInvoker(() => { progressPanel.Visible = false; }));
            }
            else
            {
                progressPanel.Visible = false;
            }
        }

        private void BrowseFileLocation_Click(object sender, EventArgs e)
        {
            saveFileDialog.FileName = "";
            if (cmbDatabaseType.Text.ToLower().Contains(".xlsx"))
            {
                saveFileDialog.Filter = ".xlsx files |*.xlsx";
            }
            if (cmbDatabaseType.Text.ToLower().Contains(".csv"))
            {
                saveFileDialog.Filter = ".csv files |*.csv";
            }
            if (cmbDatabaseType.SelectedIndex == 4 && (cmbOdbcDriver.Text.ToLower().Contains("*.xlsx") || cmbOdbcDriver.Text.ToLower().Contains("*.xls")))
            {
                saveFileDialog.Filter = ".xlsx files |*.xlsx";
            }
            if (cmbDatabaseType.SelectedIndex == 4 && (cmbOdbcDriver.Text.ToLower().Contains("*.mdb") || cmbOdbcDriver.Text.ToLower().Contains("*.accdb") || cmbOdbcDriver.Text.ToLower().Contains("*.db") || cmbOdbcDriver.Text.ToLower().Contains("*.dbf")))
            {
                openFileDialog.Filter = "Access Files|*.mdb;*.accdb;*.db;*.dbf";
            }
            if (cmbDatabaseType.SelectedIndex == 4 && cmbOdbcDriver.Text.ToLower().Contains("*.csv"))
            {
                saveFileDialog.Filter = ".csv files |*.csv";
            }

            if (btnBrowseFile.Text == "Save As" && (cmbDatabaseType.SelectedIndex != 4 || !cmbOdbcDriver.Text.ToLower().Contains("*.mdb") && !cmbOdbcDriver.Text.ToLower().Contains("*.accdb") && !cmbOdbcDriver.Text.ToLower().Contains("*.db") && !cmbOdbcDriver.Text.ToLower().Contains("*.dbf")))
            {
                var result = saveFileDialog.ShowDialog();
                if (result == DialogResult.OK)
                {
                    txtDataSource.Text = saveFileDialog.FileName;
                }
            }
            else if (cmbDatabaseType.SelectedIndex == 4 && (cmbOdbcDriver.Text.ToLower().Contains("*.mdb") || cmbOdbcDriver.Text.ToLower().Contains("*.accdb") || cmbOdbcDriver.Text.ToLower().Contains("*.db") || cmbOdbcDriver.Text.ToLower().Contains("*.dbf")))
            {
                var result = openFileDialog.ShowDialog();
                if (result == DialogResult.OK)
                {
                    txtDataSource.Text = openFileDialog.FileName;
                }
            }
        }

        private void Connect_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            fldValidation_SrcContextLoad();
            this.Cursor = Cursors.Default;
        }

        private void Tables_DropDown(object sender, EventArgs e)
        {
            if (cmbDatabaseType.SelectedIndex != 1)
            {
                cmbTableName.Items.Clear();
                cmbTableName.Text = "";
                if (cmbDatabaseName.Text == "")
                {
                    MessageBox.Show("Select a database before proceeding this operation", "Select Table", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                if (txtDataSource.Text == "")
                {
                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                if (rdbSqlAuthentication.Checked)
                {
                    if (cmbDatabaseUserName.Text == "")
                    {
                        MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }
                try
                {
                    string connString = string.Empty;
                    if (cmbDatabaseType.SelectedIndex == 0)
                    {
                        if (rdbWindowsAuthentication.Checked)
                        {
                            connString = "Data Source=" +
                                          txtDataSource.Text.Trim() +
                                          "; Initial Catalog=" +
                                          cmbDatabaseName.Text.Trim() + "; Integrated Security=True;";
                        }
                        else if (rdbSqlAuthentication.Checked)
                        {
                            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder();
                            builder.DataSource = txtDataSource.Text.Trim();
                            builder.InitialCatalog = cmbDatabaseName.Text.Trim();
                            builder.UserID = cmbDatabaseUserName.Text.Trim();
                            builder.Password = txtDatabasePassword.Text.Trim();
                            connString = builder.ConnectionString;
                            ProfileManager prof = new ProfileManager();
                            var addedProfiles = prof.GetProfiles();
                            if (!prof.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    prof.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                    }
                    else if (cmbDatabaseType.SelectedIndex == 1)
                    {

                        if (rdbWindowsAuthentication.Checked)
                            connString = "Data Source=" +
                                         txtDataSource.Text.Trim() + "; Integrated Security=yes;";
                        else if (rdbSqlAuthentication.Checked)
                        {
                            connString = new OracleConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), UserID = cmbDatabaseUserName.Text.Trim(), Password = txtDatabasePassword.Text.Trim() }.ConnectionString;
                            ProfileManager prof = new ProfileManager();
                            var addedProfiles = prof.GetProfiles();
                            if (!prof.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    prof.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                    }
                    else if (cmbDatabaseType.SelectedIndex == 4)
                    {
                        connString = getConnectionString(cmbOdbcDriver.Text);
                        ProfileManager prof = new ProfileManager();
                        var addedProfiles = prof.GetProfiles();
                        if (!prof.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                        {
                            try
                            {
                                prof.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                            }
                            catch (Exception ex)
                            {
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                            }
                        }
                    }
                    try
                    {
                        if (cmbDatabaseType.SelectedIndex == 0 || cmbDatabaseType.SelectedIndex == 1)
                        {
                            if (cmbDatabaseType.SelectedIndex == 0)
                            {
                                using (SqlConnection conn = new SqlConnection(connString))
                                {
                                    conn.Open();
                                    string query = string.Format("use [{0}] SELECT TABLE_SCHEMA,TABLE_NAME FROM information_schema.TABLES order by TABLE_SCHEMA", cmbDatabaseName.Text.Trim().Replace("]", "]]"));
                                    SqlCommand cmd = new SqlCommand(query, conn);
                                    SqlDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        if (reader.GetString(0).ToLower() == "dbo")
                                        {
                                            cmbTableName.Items.Add(reader.GetString(1));
                                        }
                                        else
                                        {
                                            cmbTableName.Items.Add(string.Format("[{0}].[{1}]", reader.GetString(0), reader.GetString(1)));

                                        }

                                    }
                                }
                            }
                            else
                            {
                                using (OracleConnection conn = new OracleConnection(connString))
                                {
                                    conn.Open();
                                    string query = string.Format("use [{0}] SELECT TABLE_SCHEMA,TABLE_NAME FROM information_schema.TABLES order by TABLE_SCHEMA", cmbDatabaseName.Text.Trim().Replace("]", "]]"));
                                    OracleCommand cmd = new OracleCommand(query, conn);
                                    OracleDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        if (reader.GetString(0).ToLower() == "dbo")
                                        {
                                            cmbTableName.Items.Add(reader.GetString(1));
                                        }
                                        else
                                        {
                                            cmbTableName.Items.Add(string.Format("[{0}].[{1}]", reader.GetString(0), reader.GetString(1)));

                                        }
                                    }
                                }
                            }
                        }
                        else
                            if (cmbDatabaseType.SelectedIndex == 4)
                            {
                                using (OdbcConnection conn = new OdbcConnection(connString))
                                {
                                    conn.Open();
                                    if (connString.ToLower().Contains("mysql odbc"))
                                    {
                                        OdbcCommand cmd = new OdbcCommand();
                                        cmd.CommandText = "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA=?";
                                        cmd.Parameters.AddWithValue("@schema", conn.Database);
                                        cmd.CommandType = CommandType.Text;
                                        cmd.Connection = conn;
                                        cmd.CommandTimeout = 0;
                                        OdbcDataReader r = cmd.ExecuteReader();
                                        while (r.Read())
                                        {
                                            cmbTableName.Items.Add(r.GetString(0));
                                        }
                                    }
                                    else
                                        if (connString.ToLower().Contains("*.mdb") || connString.ToLower().Contains("*.accdb") || connString.ToLower().Contains("*.dbf") || connString.ToLower().Contains("*.db"))
                                        {
                                            DataTable schema = conn.GetSchema("Tables");
                                            foreach (DataRow row in schema.Rows)
                                            {
                                                if (row["TABLE_TYPE"].ToString() == "TABLE")
                                                {
                                                    cmbTableName.Items.Add(row["TABLE_NAME"].ToString());
                                                }
                                            }
                                        }
                                        else
                                        {
                                            string sql = string.Format("use [{0}] SELECT TABLE_SCHEMA,TABLE_NAME FROM information_schema.TABLES order by TABLE_SCHEMA", cmbDatabaseName.Text.Trim().Replace("]", "]]"));
                                            OdbcCommand cmd = new OdbcCommand(sql, conn);
                                            OdbcDataReader r = cmd.ExecuteReader();
                                            while (r.Read())
                                            {
                                                if (r.GetString(0).ToLower() == "dbo")
                                                {
                                                    cmbTableName.Items.Add(r.GetString(1));
                                                }
                                                else
                                                {
                                                    cmbTableName.Items.Add(string.Format("[{0}].[{1}]", r.GetString(0), r.GetString(1)));

                                                }
                                            }
                                        }
                                }
                            }
                        if (cmbTableName.Items.Count != 0)
                        {
                            cmbTableName.SelectedIndex = 0;
                        }

                        ManagingLogs.GetInstance().WriteToLog("TablesNamesAdd", "drpTables_Add", "Tables names added");
                    }
                    catch (Exception ex)
                    {
                        ManagingLogs.GetInstance().WriteToLog("TablesNamesAdd", "drpTables_Add", ex.Message);
                        MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        private void DatabaseNames_DropDown(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            cmbDatabaseName.Text = "";
            cmbTableName.Items.Clear();
            cmbTableName.Text = "";
            if (txtDataSource.Text == "")
            {
                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Cursor = Cursors.Default;
                return;
            }
            if (rdbSqlAuthentication.Checked)
            {
                if (cmbDatabaseUserName.Text == "")
                {
                    MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    this.Cursor = Cursors.Default;
                    return;
                }
            }
            try
            {
                List<string> names = new List<string>();
                string connString = string.Empty;
                if (cmbDatabaseType.SelectedIndex == 0)
                {
                    if (rdbWindowsAuthentication.Checked)
                    {
                        connString = "Data Source=" +
                                      txtDataSource.Text.Trim() +
                                      "; Initial Catalog=" +
                                      cmbDatabaseName.Text.Trim() + "; Integrated Security=True;";
                    }
                    else if (rdbSqlAuthentication.Checked)
                    {
                        SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder();
                        builder.DataSource = txtDataSource.Text.Trim();
                        builder.InitialCatalog = cmbDatabaseName.Text.Trim();
                        builder.UserID = cmbDatabaseUserName.Text.Trim();
                        builder.Password = txtDatabasePassword.Text.Trim();
                        connString = builder.ConnectionString;
                        ProfileManager prof = new ProfileManager();
                        var addedProfiles = prof.GetProfiles();
                        if (!prof.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                        {
                            try
                            {
                                prof.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                            }
                            catch (Exception ex)
                            {
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                            }
                        }
                    }
                }
                else if (cmbDatabaseType.SelectedIndex == 1)
                {
                    if (rdbWindowsAuthentication.Checked)
                    {
                        OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                        builder.DataSource = txtDataSource.Text.Trim();
                        builder.IntegratedSecurity = true;
                        connString = builder.ConnectionString;
                    }
                    else if (rdbSqlAuthentication.Checked)
                    {
                        OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                        builder.DataSource = txtDataSource.Text.Trim();
                        builder.IntegratedSecurity = false;
                        builder.UserID = cmbDatabaseUserName.Text.Trim();
                        builder.Password = txtDatabasePassword.Text.Trim();
                        connString = builder.ConnectionString;
                        ProfileManager prof = new ProfileManager();
                        var addedProfiles = prof.GetProfiles();
                        if (!prof.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                        {
                            try
                            {
                                prof.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                            }
                            catch (Exception ex)
                            {
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                            }
                        }
                    }
                }
                else if (cmbDatabaseType.SelectedIndex == 4)
                {
                    connString = getConnectionString(cmbOdbcDriver.Text);
                }

                try
                {
                    if ((cmbDatabaseType.SelectedIndex == 0 || cmbDatabaseType.SelectedIndex == 1))
                    {
                        if ((cmbDatabaseType.SelectedIndex == 0))
                        {
                            using (SqlConnection conn = new SqlConnection(connString))
                            {
                                conn.Open();
                                string query = "SELECT name FROM sys.sysdatabases";
                                SqlCommand cmd = new SqlCommand(query, conn);
                                SqlDataReader reader = cmd.ExecuteReader();
                                while (reader.Read())
                                {
                                    names.Add(reader.GetString(0));
                                }
                            }
                        }
                        else
                        {
                            using (OracleConnection conn = new OracleConnection(connString))
                            {
                                conn.Open();
                                string query = "select distinct owner from all_tables order by owner";
                                OracleCommand cmd = new OracleCommand(query, conn);
                                OracleDataReader reader = cmd.ExecuteReader();
                                while (reader.Read())
                                {
                                    names.Add(reader.GetString(0));
                                }
                            }
                        }
                    }
                    else if ((cmbDatabaseType.SelectedIndex == 4))
                    {
                        using (OdbcConnection conn = new OdbcConnection(connString))
                        {
                            conn.Open();
                            if (cmbOdbcDriver.Text.ToLower().Contains("mysql odbc"))
                            {
                                string query = "SELECT SCHEMA_NAME,DEFAULT_CHARACTER_SET_NAME,DEFAULT_COLLATION_NAME FROM information_schema.SCHEMATA";
                                OdbcCommand cmd = new OdbcCommand(query, conn);
                                OdbcDataReader reader = cmd.ExecuteReader();
                                while (reader.Read())
                                {
                                    names.Add(reader.GetString(0));
                                }
                            }
                            else
                            {
                                if (cmbOdbcDriver.Text.ToLower().Contains("oracle"))
                                {
                                    string query = "select distinct owner from all_tables order by owner";
                                    OdbcCommand cmd = new OdbcCommand(query, conn);
                                    OdbcDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        names.Add(reader.GetString(0));
                                    }
                                }
                                else if (cmbOdbcDriver.Text.ToLower().Contains("*.mdb") || cmbOdbcDriver.Text.ToLower().Contains("*.accdb") || cmbOdbcDriver.Text.ToLower().Contains("*.dbf") || cmbOdbcDriver.Text.ToLower().Contains("*.db"))
                                {
                                    names.Add(conn.Database);
                                }
                                else
                                {
                                    string query = "SELECT name FROM sys.sysdatabases";
                                    OdbcCommand cmd = new OdbcCommand(query, conn);
                                    OdbcDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        names.Add(reader.GetString(0));
                                    }
                                }
                            }
                        }

                    }
                    cmbDatabaseName.DataSource = names;
                    if (!isEditMode)
                        cmbDatabaseName.SelectedIndex = 0;

                    ManagingLogs.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                }
                catch (Exception ex)
                {
                    ManagingLogs.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                    MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                ManagingLogs.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
            }
            this.Cursor = Cursors.Default;
        }

        private void AuthenticationMode_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbSqlAuthentication.Checked)
            {
                cmbDatabaseUserName.Enabled = true;
                txtDatabasePassword.Enabled = true;
            }
            else
            {
                cmbDatabaseUserName.Enabled = false;
                txtDatabasePassword.Enabled = false;
            }
        }

        private void AuthenticationModeOther_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbSqlAuthentication.Checked)
            {
                cmbDatabaseUserName.Enabled = true;
                txtDatabasePassword.Enabled = true;
            }
            else
            {
                cmbDatabaseUserName.Enabled = false;
                txtDatabasePassword.Enabled = false;
            }
        }

        private void DatabaseUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ProfileManager pman = new ProfileManager();
            if (cmbDatabaseUserName.Text != "" && cmbDatabaseUserName.Text != null)
            {
                NetworkCredential cred = (NetworkCredential)pman.GetNetworkCredential(cmbDatabaseUserName.Text);
                cmbDatabaseUserName.Text = cred.UserName;
                txtDatabasePassword.Text = cred.Password;
            }
        }

        private void ManageDatabaseProfiles_Click(object sender, EventArgs e)
        {
            ManagedProfiles mp = new ManagedProfiles();
            mp.ShowDialog();
            cmbSharePointUserName.Items.Clear();
            cmbDatabaseUserName.Items.Clear();
            ProfileManager prof = new ProfileManager();
            string[] profiles = prof.GetProfiles();
            cmbSharePointUserName.Items.AddRange(profiles);
            cmbDatabaseUserName.Items.AddRange(profiles);
        }

        private bool ValidateServerCertificate(Object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        private void SiteUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ProfileManager pman = new ProfileManager();
            if (cmbSharePointUserName.Text != "" && cmbSharePointUserName.Text != null)
            {
                NetworkCredential cred = (NetworkCredential)pman.GetNetworkCredential(cmbSharePointUserName.Text);
                cmbSharePointUserName.Text = cred.UserName;
                txtSharePointPassword.Text = cred.Password;
            }
        }

        private void ManageSiteProfiles_Click(object sender, EventArgs e)
        {
            ManagedProfiles mp = new ManagedProfiles();
            mp.ShowDialog();
            cmbSharePointUserName.Items.Clear();
            cmbDatabaseUserName.Items.Clear();
            ProfileManager prof = new ProfileManager();
            string[] profiles = prof.GetProfiles();
            cmbSharePointUserName.Items.AddRange(profiles);
            cmbDatabaseUserName.Items.AddRange(profiles);
            Refresh();

        }
    }
}
