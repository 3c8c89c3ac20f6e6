/*
 * Shows the rows a source query returns (the wizard's Preview button): provider index as in the
 * wizards (0 SQL Server, 1 Oracle, 2 CSV, 3 XLSX (the connection string is the file), else ODBC).
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class PreviewDialog : Form
    {
        private DataGridView grdPreview;

        public PreviewDialog(string connString, string selectStatement, int providerIndex)
        {
            Text = "Preview";
            ClientSize = new Size(640, 400);
            grdPreview = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false };
            Controls.Add(grdPreview);
            try
            {
                DataTable rows = new DataTable();
                if (providerIndex == 2) rows = new CsvToTable().csvImport(connString);
                else if (providerIndex == 3) rows = new XlsxToTable().xlsUpdate(connString);
                else if (providerIndex == 0) new SqlDataAdapter(selectStatement, connString).Fill(rows);
                else if (providerIndex == 1) new OracleDataAdapter(selectStatement, connString).Fill(rows);
                else new OdbcDataAdapter(selectStatement, connString).Fill(rows);
                grdPreview.DataSource = rows;
                Text = string.Format("Preview ({0} rows)", rows.Rows.Count);
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("PreviewDialog", "PreviewDialog()", ex.Message);
                Text = "Preview: " + ex.Message;
            }
        }
    }
}
