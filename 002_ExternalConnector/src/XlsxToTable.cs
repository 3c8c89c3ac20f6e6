namespace ExternalConnector
{
    using System;
    using System.Data;
    using System.Data.OleDb;

    public class XlsxToTable
    {
        public int columnIndex = 0;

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

        public DataTable ConvertExcelToDataTable(string FilePath)
        {
            DataTable dtexcel = new DataTable();
            try
            {
                string[] excelSheets = GetExcelSheetNames(FilePath);
                string conn = string.Empty;
                if (excelSheets.Length > 0)
                {
                    if (FilePath.Trim().EndsWith(".xlsx"))
                        conn = string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=\"Excel 12.0 Xml;HDR=YES;IMEX=1\";", FilePath);
                    OleDbConnection connection = null;
                    OleDbCommand oconn = null;
                    OleDbDataAdapter sda = null;
                    try
                    {
                        connection = new OleDbConnection(conn);
                        connection.Open();
                        oconn = new OleDbCommand(string.Format("SELECT * FROM [{0}]", excelSheets[0]), connection);
                        oconn.CommandType = CommandType.Text;
                        sda = new OleDbDataAdapter(oconn);
                        sda.Fill(dtexcel);
                        
                    }
                    catch(Exception ex)
                    { Console.WriteLine(ex.ToString());
                      Console.ReadLine();
                    }
                    finally
                    {
                        if (connection != null)
                        {
                            if (connection.State == ConnectionState.Open)
                                connection.Close();
                            connection.Dispose();
                        }
                        if (oconn != null)
                            oconn.Dispose();
                        if (sda != null)
                            sda.Dispose();

                    }
                   
                }
            }
            catch (Exception e)
            {
                LogFile.Current().WriteToLog("XlsxToTable", "GetExcelSheetNames()", e.Message);
                return null;
            }
            return dtexcel;
        }

        private string[] GetExcelSheetNames(string excelFile)
        {
            OleDbConnection objConn = null;
            DataTable dt = null;
            
            try
            {
                String connString = string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=\"Excel 12.0 Xml;HDR=YES;IMEX=1\";", excelFile);
                // Create connection object by using the preceding connection string.
                objConn = new OleDbConnection(connString);
                // Open connection with the database.
                objConn.Open();
                // Get the data table containg the schema.
                dt = objConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, null);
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
