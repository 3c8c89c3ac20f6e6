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
            if (ti0Mn.InvokeRequired)
            {
                ti0Mn.Invoke(new MethodInvoker(() => { grdViewInvoked = ti0Mn; }));
            }
            else
            {
                grdViewInvoked = ti0Mn;
            }
            if (hv.InvokeRequired)
            {
                hv.Invoke(new MethodInvoker(() => { tableName = hv.Text.Trim(); }));
            }
            else
            {
                tableName = hv.Text.Trim();
            }
            if (txtSharePointPassword.InvokeRequired)
            {
                txtSharePointPassword.Invoke(new MethodInvoker(() => { password = txtSharePointPassword.Text.Trim(); }));
            }
            else
            {
                password = txtSharePointPassword.Text.Trim();
            }
            jt(url, authType, userName, lstName, grdViewInvoked, tableName, password);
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
            ia.FileName = "";
            if (LdOQr.Text.ToLower().Contains(".xlsx"))
            {
                ia.Filter = ".xlsx files |*.xlsx";
            }
            if (LdOQr.Text.ToLower().Contains(".csv"))
            {
                ia.Filter = ".csv files |*.csv";
            }
            if (LdOQr.SelectedIndex == 4 && (fx.Text.ToLower().Contains("*.xlsx") || fx.Text.ToLower().Contains("*.xls")))
            {
                ia.Filter = ".xlsx files |*.xlsx";
            }
            if (LdOQr.SelectedIndex == 4 && (fx.Text.ToLower().Contains("*.mdb") || fx.Text.ToLower().Contains("*.accdb") || fx.Text.ToLower().Contains("*.db") || fx.Text.ToLower().Contains("*.dbf")))
            {
                ie.Filter = "Access Files|*.mdb;*.accdb;*.db;*.dbf";
            }
            if (LdOQr.SelectedIndex == 4 && fx.Text.ToLower().Contains("*.csv"))
            {
                ia.Filter = ".csv files |*.csv";
            }

            if (bV2XuZ.Text == "Save As" && (LdOQr.SelectedIndex != 4 || !fx.Text.ToLower().Contains("*.mdb") && !fx.Text.ToLower().Contains("*.accdb") && !fx.Text.ToLower().Contains("*.db") && !fx.Text.ToLower().Contains("*.dbf")))
            {
                var result = ia.ShowDialog();
                if (result == DialogResult.OK)
                {
                    fz.Text = ia.FileName;
                }
            }
            else if (LdOQr.SelectedIndex == 4 && (fx.Text.ToLower().Contains("*.mdb") || fx.Text.ToLower().Contains("*.accdb") || fx.Text.ToLower().Contains("*.db") || fx.Text.ToLower().Contains("*.dbf")))
            {
                var result = ie.ShowDialog();
                if (result == DialogResult.OK)
                {
                    fz.Text = ie.FileName;
                }
            }
        }

        private void Connect_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            jp();
            this.Cursor = Cursors.Default;
        }

        private void Tables_DropDown(object sender, EventArgs e)
        {
            if (LdOQr.SelectedIndex != 1)
            {
                hv.Items.Clear();
                hv.Text = "";
                if (W90IGZ.Text == "")
                {
                    MessageBox.Show("Select a database before proceeding this operation", "Select Table", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                if (fz.Text == "")
                {
                    MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                if (SGg0YZ.Checked)
                {
                    if (su3w1.Text == "")
                    {
                        MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }
                try
                {
                    string connString = string.Empty;
                    if (LdOQr.SelectedIndex == 0)
                    {
                        if (hu.Checked)
                        {
                            connString = "Data Source=" +
                                          fz.Text.Trim() +
                                          "; Initial Catalog=" +
                                          W90IGZ.Text.Trim() + "; Integrated Security=True;";
                        }
                        else if (SGg0YZ.Checked)
                        {
                            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder();
                            builder.DataSource = fz.Text.Trim();
                            builder.InitialCatalog = W90IGZ.Text.Trim();
                            builder.UserID = su3w1.Text.Trim();
                            builder.Password = hr.Text.Trim();
                            connString = builder.ConnectionString;
                            ProfileManager prof = new ProfileManager();
                            var addedProfiles = prof.GetProfiles();
                            if (!prof.IsProfileExists(su3w1.Text.Trim()))
                            {
                                try
                                {
                                    prof.AddProfile(su3w1.Text.Trim(), hr.Text.Trim());
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", su3w1.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                    }
                    else if (LdOQr.SelectedIndex == 1)
                    {

                        if (hu.Checked)
                            connString = "Data Source=" +
                                         fz.Text.Trim() + "; Integrated Security=yes;";
                        else if (SGg0YZ.Checked)
                        {
                            connString = new OracleConnectionStringBuilder { DataSource = fz.Text.Trim(), UserID = su3w1.Text.Trim(), Password = hr.Text.Trim() }.ConnectionString;
                            ProfileManager prof = new ProfileManager();
                            var addedProfiles = prof.GetProfiles();
                            if (!prof.IsProfileExists(su3w1.Text.Trim()))
                            {
                                try
                                {
                                    prof.AddProfile(su3w1.Text.Trim(), hr.Text.Trim());
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", su3w1.Text.Trim() + " added to credential manager");
                                }
                                catch (Exception ex)
                                {
                                    ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }
                    }
                    else if (LdOQr.SelectedIndex == 4)
                    {
                        connString = jr(fx.Text);
                        ProfileManager prof = new ProfileManager();
                        var addedProfiles = prof.GetProfiles();
                        if (!prof.IsProfileExists(su3w1.Text.Trim()))
                        {
                            try
                            {
                                prof.AddProfile(su3w1.Text.Trim(), hr.Text.Trim());
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", su3w1.Text.Trim() + " added to credential manager");
                            }
                            catch (Exception ex)
                            {
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                            }
                        }
                    }
                    try
                    {
                        if (LdOQr.SelectedIndex == 0 || LdOQr.SelectedIndex == 1)
                        {
                            if (LdOQr.SelectedIndex == 0)
                            {
                                using (SqlConnection conn = new SqlConnection(connString))
                                {
                                    conn.Open();
                                    string query = string.Format("use [{0}] SELECT TABLE_SCHEMA,TABLE_NAME FROM information_schema.TABLES order by TABLE_SCHEMA", W90IGZ.Text.Trim().Replace("]", "]]"));
                                    SqlCommand cmd = new SqlCommand(query, conn);
                                    SqlDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        if (reader.GetString(0).ToLower() == "dbo")
                                        {
                                            hv.Items.Add(reader.GetString(1));
                                        }
                                        else
                                        {
                                            hv.Items.Add(string.Format("[{0}].[{1}]", reader.GetString(0), reader.GetString(1)));

                                        }

                                    }
                                }
                            }
                            else
                            {
                                using (OracleConnection conn = new OracleConnection(connString))
                                {
                                    conn.Open();
                                    string query = string.Format("use [{0}] SELECT TABLE_SCHEMA,TABLE_NAME FROM information_schema.TABLES order by TABLE_SCHEMA", W90IGZ.Text.Trim().Replace("]", "]]"));
                                    OracleCommand cmd = new OracleCommand(query, conn);
                                    OracleDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        if (reader.GetString(0).ToLower() == "dbo")
                                        {
                                            hv.Items.Add(reader.GetString(1));
                                        }
                                        else
                                        {
                                            hv.Items.Add(string.Format("[{0}].[{1}]", reader.GetString(0), reader.GetString(1)));

                                        }
                                    }
                                }
                            }
                        }
                        else
                            if (LdOQr.SelectedIndex == 4)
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
                                            hv.Items.Add(r.GetString(0));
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
                                                    hv.Items.Add(row["TABLE_NAME"].ToString());
                                                }
                                            }
                                        }
                                        else
                                        {
                                            string sql = string.Format("use [{0}] SELECT TABLE_SCHEMA,TABLE_NAME FROM information_schema.TABLES order by TABLE_SCHEMA", W90IGZ.Text.Trim().Replace("]", "]]"));
                                            OdbcCommand cmd = new OdbcCommand(sql, conn);
                                            OdbcDataReader r = cmd.ExecuteReader();
                                            while (r.Read())
                                            {
                                                if (r.GetString(0).ToLower() == "dbo")
                                                {
                                                    hv.Items.Add(r.GetString(1));
                                                }
                                                else
                                                {
                                                    hv.Items.Add(string.Format("[{0}].[{1}]", r.GetString(0), r.GetString(1)));

                                                }
                                            }
                                        }
                                }
                            }
                        if (hv.Items.Count != 0)
                        {
                            hv.SelectedIndex = 0;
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
            W90IGZ.Text = "";
            hv.Items.Clear();
            hv.Text = "";
            if (fz.Text == "")
            {
                MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Cursor = Cursors.Default;
                return;
            }
            if (SGg0YZ.Checked)
            {
                if (su3w1.Text == "")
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
                if (LdOQr.SelectedIndex == 0)
                {
                    if (hu.Checked)
                    {
                        connString = "Data Source=" +
                                      fz.Text.Trim() +
                                      "; Initial Catalog=" +
                                      W90IGZ.Text.Trim() + "; Integrated Security=True;";
                    }
                    else if (SGg0YZ.Checked)
                    {
                        SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder();
                        builder.DataSource = fz.Text.Trim();
                        builder.InitialCatalog = W90IGZ.Text.Trim();
                        builder.UserID = su3w1.Text.Trim();
                        builder.Password = hr.Text.Trim();
                        connString = builder.ConnectionString;
                        ProfileManager prof = new ProfileManager();
                        var addedProfiles = prof.GetProfiles();
                        if (!prof.IsProfileExists(su3w1.Text.Trim()))
                        {
                            try
                            {
                                prof.AddProfile(su3w1.Text.Trim(), hr.Text.Trim());
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", su3w1.Text.Trim() + " added to credential manager");
                            }
                            catch (Exception ex)
                            {
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                            }
                        }
                    }
                }
                else if (LdOQr.SelectedIndex == 1)
                {
                    if (hu.Checked)
                    {
                        OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                        builder.DataSource = fz.Text.Trim();
                        builder.IntegratedSecurity = true;
                        connString = builder.ConnectionString;
                    }
                    else if (SGg0YZ.Checked)
                    {
                        OracleConnectionStringBuilder builder = new OracleConnectionStringBuilder();
                        builder.DataSource = fz.Text.Trim();
                        builder.IntegratedSecurity = false;
                        builder.UserID = su3w1.Text.Trim();
                        builder.Password = hr.Text.Trim();
                        connString = builder.ConnectionString;
                        ProfileManager prof = new ProfileManager();
                        var addedProfiles = prof.GetProfiles();
                        if (!prof.IsProfileExists(su3w1.Text.Trim()))
                        {
                            try
                            {
                                prof.AddProfile(su3w1.Text.Trim(), hr.Text.Trim());
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", su3w1.Text.Trim() + " added to credential manager");
                            }
                            catch (Exception ex)
                            {
                                ManagingLogs.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                            }
                        }
                    }
                }
                else if (LdOQr.SelectedIndex == 4)
                {
                    connString = jr(fx.Text);
                }

                try
                {
                    if ((LdOQr.SelectedIndex == 0 || LdOQr.SelectedIndex == 1))
                    {
                        if ((LdOQr.SelectedIndex == 0))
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
                    else if ((LdOQr.SelectedIndex == 4))
                    {
                        using (OdbcConnection conn = new OdbcConnection(connString))
                        {
                            conn.Open();
                            if (fx.Text.ToLower().Contains("mysql odbc"))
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
                                if (fx.Text.ToLower().Contains("oracle"))
                                {
                                    string query = "select distinct owner from all_tables order by owner";
                                    OdbcCommand cmd = new OdbcCommand(query, conn);
                                    OdbcDataReader reader = cmd.ExecuteReader();
                                    while (reader.Read())
                                    {
                                        names.Add(reader.GetString(0));
                                    }
                                }
                                else if (fx.Text.ToLower().Contains("*.mdb") || fx.Text.ToLower().Contains("*.accdb") || fx.Text.ToLower().Contains("*.dbf") || fx.Text.ToLower().Contains("*.db"))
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
                    W90IGZ.DataSource = names;
                    if (!isEditMode)
                        W90IGZ.SelectedIndex = 0;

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
            if (SGg0YZ.Checked)
            {
                su3w1.Enabled = true;
                hr.Enabled = true;
            }
            else
            {
                su3w1.Enabled = false;
                hr.Enabled = false;
            }
        }

        private void AuthenticationModeOther_CheckedChanged(object sender, EventArgs e)
        {
            if (SGg0YZ.Checked)
            {
                su3w1.Enabled = true;
                hr.Enabled = true;
            }
            else
            {
                su3w1.Enabled = false;
                hr.Enabled = false;
            }
        }

        private void DatabaseUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ProfileManager pman = new ProfileManager();
            if (su3w1.Text != "" && su3w1.Text != null)
            {
                NetworkCredential cred = (NetworkCredential)pman.GetNetworkCredential(su3w1.Text);
                su3w1.Text = cred.UserName;
                hr.Text = cred.Password;
            }
        }

        private void ManageDatabaseProfiles_Click(object sender, EventArgs e)
        {
            ManagedProfiles mp = new ManagedProfiles();
            mp.ShowDialog();
            cmbSharePointUserName.Items.Clear();
            su3w1.Items.Clear();
            ProfileManager prof = new ProfileManager();
            string[] aa = prof.GetProfiles();
            cmbSharePointUserName.Items.AddRange(aa);
            su3w1.Items.AddRange(aa);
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
            su3w1.Items.Clear();
            ProfileManager prof = new ProfileManager();
            string[] aa = prof.GetProfiles();
            cmbSharePointUserName.Items.AddRange(aa);
            su3w1.Items.AddRange(aa);
            Refresh();

        }
    }
}
