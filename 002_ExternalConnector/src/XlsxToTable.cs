/*
 * Reads an .xlsx workbook into a DataTable using ExcelDataReader. xlsUpdate calls
 * ConvertExcelToDataTable. That method first lists the sheet names through GetExcelSheetNames,
 * then reopens the file, moves a reader to the first listed sheet, and passes it to
 * ExcelSheetReader.Fill. Errors at each level are logged through LogFile and produce a null result
 * instead of an exception.
 */
namespace ExternalConnector
{
    using System;
    using System.Data;
    using System.IO;
    using ExcelDataReader;

    public class XlsxToTable
    {
        public int columnIndex = 0;

        /// <summary>
        /// Returns the converted table, or null if conversion throws; the converted table may
        /// itself be null after a logged failure.
        /// </summary>
        public DataTable xlsUpdate(string xlsxFilePath)
        {
            DataTable xlsxDT = new DataTable();
            try
            {
                xlsxDT = ConvertExcelToDataTable(xlsxFilePath);
            }
            catch(Exception ex)
            {
                LogFile.Current().WriteToLog("XlsxToTable", "GetExcelSheetNames()", ex.Message);
                return null;
            }
            return xlsxDT;
        }    

        /// <summary>
        /// The file is opened twice, once to list sheet names and once to read data.
        /// </summary>
        public DataTable ConvertExcelToDataTable(string FilePath)
        {
            DataTable dtexcel = new DataTable();
            try
            {
                string[] excelSheets = GetExcelSheetNames(FilePath);
                string conn = string.Empty;
                // If no sheet names come back, the new empty table is returned as is.
                if (excelSheets.Length > 0)
                {
                    // The path is used for opening only if, after trimming, it ends in .xlsx
                    // (case-insensitive).
                    if (FilePath.Trim().EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase))
                        conn = FilePath;
                    IExcelDataReader connection = null;
                    try
                    {
                        // The workbook is read with ExcelDataReader (the ACE driver is Windows-only).
                        connection = ExcelReaderFactory.CreateOpenXmlReader(File.OpenRead(conn));
                        // Advances through result sets until the current sheet name matches the
                        // first listed sheet. The loop also stops when NextResult returns false.
                        // With sheets "A" and "B", the reader starts on "A" and the loop exits at
                        // once.
                        while (connection.Name != excelSheets[0] && connection.NextResult()) { }
                        ExcelSheetReader.Fill(dtexcel, connection, true);
                        
                    }
                    catch(Exception ex)
                    {
                        LogFile.Current().WriteToLog("XlsxToTable", "ConvertExcelToDataTable()", ex.Message);
                        return null;
                    }
                    finally
                    {
                        // This finally runs even after the catch returns, so the reader is
                        // disposed on success and on failure.
                        if (connection != null)
                        {
                            connection.Dispose();
                        }

                    }
                   
                }
            }
            catch (Exception e)
            {
                // Reached when code outside the inner try throws, such as reading Length on a null
                // sheet list.
                LogFile.Current().WriteToLog("XlsxToTable", "GetExcelSheetNames()", e.Message);
                return null;
            }
            return dtexcel;
        }

        /// <summary>
        /// Returns sheet names in reader order, or null after logging a failure.
        /// </summary>
        private string[] GetExcelSheetNames(string excelFile)
        {
            IExcelDataReader objConn = null;
            DataTable dt = null;
            
            try
            {
                // Open the workbook with ExcelDataReader (the ACE driver is Windows-only).
                objConn = ExcelReaderFactory.CreateOpenXmlReader(File.OpenRead(excelFile));
                // List its sheets as the driver's schema table did.
                dt = new DataTable();
                dt.Columns.Add("TABLE_NAME");
                // The do-while records the current sheet before advancing, so the first sheet is
                // always added; three sheets give three rows.
                do { dt.Rows.Add(objConn.Name); } while (objConn.NextResult());
                if (dt == null)
                {
                    return null;
                }

                string[] excelSheets = new string[dt.Rows.Count];
                int i = 0;
                foreach (DataRow row in dt.Rows)
                {
                    try
                    {
                        // Each TABLE_NAME value is copied into the array by position, and i tracks
                        // the next slot.
                        excelSheets[i] = row["TABLE_NAME"].ToString();
                        i++;
                    }
                    catch (Exception e)
                    {
                        LogFile.Current().WriteToLog("XlsxToTable", "GetExcelSheetNames()", e.Message);
                        return null;
                    }

                }

                return excelSheets;
            }
            catch (Exception e)
            {
                LogFile.Current().WriteToLog("XlsxToTable", "GetExcelSheetNames()", e.Message);
                return null;
            }
            finally
            {
                // Clean up.
                if(objConn != null)
                {
                    // Runs in finally, so the reader is closed and disposed after either return
                    // path.
                    objConn.Close();
                    objConn.Dispose();

                }
                if (dt != null)
                {
                    
                    dt.Dispose();
                }
                
            }
        }
    }
}
