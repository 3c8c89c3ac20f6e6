/*
 * Loads a delimited text file into a DataTable with ExcelDataReader's CSV reader, and treats the
 * first row as column headers. csvImport is the public entry point and passes the work to
 * GetDataTableFromCsv. On any failure GetDataTableFromCsv logs through ErrorLogger and returns
 * null, so callers get either a filled table or null instead of an exception.
 */
using System;
using System.Linq;
using System.IO;
using ExcelDataReader;
using System.Data;



namespace ExternalConnector
{
    public class CsvToTable    
    {
        #region public methods

        /// <summary>
        /// import CSV File with Headers; null when the file cannot be read
        /// </summary>
        /// <param name="csv_file_path">target CSV File</param>
        public DataTable csvImport(string csv_file_path)
        {
            DataTable csvRead = new DataTable();
            try
            {
                // The header flag is always true here. If the read fails, the helper has already
                // logged the error and returns null, which replaces the empty table created above.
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
                // The flag becomes "Yes" or "No" here and is turned back into a bool at the Fill
                // call, so Fill gets the original value.
                string header = isFirstRowHeader ? "Yes" : "No";

                string pathOnly = Path.GetDirectoryName(path);
                string fileName = Path.GetFileName(path);

                // A name such as "data].csv" throws here, and the catch below logs the message and
                // returns null.
                if (fileName != null && fileName.Contains("]"))
                {
                    throw new ArgumentException("The file name contains an invalid character.");
                }

                // The file is read with ExcelDataReader (the Jet text driver is Windows-only).
                using (FileStream stream = File.OpenRead(path))
                using (IExcelDataReader reader = ExcelReaderFactory.CreateCsvReader(stream))
                {
                    // Locale is set before any rows are added; the DataTable uses it for string
                    // comparison when sorting and filtering.
                    data.Locale = System.Globalization.CultureInfo.CurrentCulture;
                    ExcelSheetReader.Fill(data, reader, header == "Yes");
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("CsvToTable", "GetDataTableFromCsv()", ex.Message);
                return null;
            }
            return data;


        }
        #endregion
    }


}
