using System;
using System.Linq;
using System.IO;
using System.Data.OleDb;
using System.Data;



namespace ExternalConnector
{
    public class CsvToTable    
    {
        #region public methods

        /// <summary>
        /// import CSV File with Headers
        /// </summary>
        /// <param name="csv_file_path">target CSV File</param>
        public DataTable csvImport(string csv_file_path)
        {
            DataTable csvRead = new DataTable();
            try
            {
                csvRead = GetDataTableFromCsv(csv_file_path,true);
            }
            catch (System.Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("CsvToTable", "csvImport()", ex.Message);
            }
            return csvRead;
        }
        #endregion
        #region private methods

        
        /// <summary>
        /// Datatable from CSV.
        /// </summary>
        private DataTable GetDataTableFromCsv(string path, bool isFirstRowHeader)
        {
            DataTable data = new DataTable();
            try
            {
                string header = isFirstRowHeader ? "Yes" : "No";

                string pathOnly = Path.GetDirectoryName(path);
                string fileName = Path.GetFileName(path);

                if (fileName != null && fileName.Contains("]"))
                {
                    throw new ArgumentException("The file name contains an invalid character.");
                }

                string sql = @"SELECT * FROM [" + fileName + "]";

                OleDbConnectionStringBuilder connectionString = new OleDbConnectionStringBuilder();
                connectionString.Provider = "Microsoft.Jet.OLEDB.4.0";
                connectionString.DataSource = pathOnly;
                connectionString["Extended Properties"] = "Text;HDR=" + header;

                using (OleDbConnection connection = new OleDbConnection(connectionString.ConnectionString))
                using (OleDbCommand command = new OleDbCommand(sql, connection))
                using (OleDbDataAdapter adapter = new OleDbDataAdapter(command))
                {
                    data.Locale = System.Globalization.CultureInfo.CurrentCulture;
                    adapter.Fill(data);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("CsvToTable", "GetDataTableFromCsv()", ex.Message);
            }
            return data;


        }
        #endregion
    }


}
