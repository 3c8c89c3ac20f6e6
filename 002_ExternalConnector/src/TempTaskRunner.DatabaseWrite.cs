using System;
using System.Text;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;
using System.Windows.Forms;
using System.Collections.Generic;

namespace ExternalConnector
{
    public partial class TempTaskRunner : Form
    {
        private void PerformSelectedOperation(DataTable dtDataSource, DataTable dtDataSource1, DataTable deleteTable, List<ColumnMapping> columnsMappingCollection, string connectionstring, GetXmlDetails xmlDetails)
        {
            int cnt1;
            {
                if (progressBar.InvokeRequired)
                {
                    progressBar.Invoke(new MethodInvoker(() =>
                    {
                        progressBar.Style = ProgressBarStyle.Blocks;
                    }));
                }
                else
                {
                    progressBar.Style = ProgressBarStyle.Blocks;
                }
                int totalCount = dtDataSource.Rows.Count + deleteTable.Rows.Count + dtDataSource1.Rows.Count;
                int currentCount = 0;

                totalRecords = 0;
                this.totalCount = totalCount;
                totalRecords = this.totalCount;
                SkippedRecords = 0;
                RecordstobeOverwritten = 0;
                RecordstobeModified = 0;
                ModifiedRecords = 0;
                RecordsTobeAdded = 0;
                AddedRecords = 0;
                DeletedRecords = 0;
                OverWrittenRecords = 0;
                RecordstobeModified = dtDataSource.Rows.Count;
                RecordstobeDeleted = deleteTable.Rows.Count;
                RecordsTobeAdded = dtDataSource1.Rows.Count;
                if (dtDataSource.Rows.Count > 0 && ckRunImport.PerformUpdate)
                {
                    if (progressBar.InvokeRequired)
                    {
                        progressBar.Invoke(new MethodInvoker(() =>
                        {
                            progressBar.Style = ProgressBarStyle.Marquee;
                        }));
                        progressBar.Invoke(new MethodInvoker(() =>
                        {
                            progressBar.MarqueeAnimationSpeed = 30;
                        }));
                        lblStatusText.Invoke(new MethodInvoker(() =>
                        {
                            lblStatusText.Text = "Updating records...";
                        }));
                    }
                    else
                    {
                        progressBar.Style = ProgressBarStyle.Marquee;
                        progressBar.MarqueeAnimationSpeed = 30;
                        lblStatusText.Text = "Updating records...";
                    }
                    try
                    {
                        ModifiedRecords = 0;
                        var result = columnsMappingCollection.Cast<ColumnMapping>().Where(mappingColumn => mappingColumn.refColumn.ToLower() == "true");
                        for (cnt1 = 0; cnt1 <= dtDataSource.Rows.Count - 1; cnt1++)
                        {
                            if (bgWorker.CancellationPending) break;
                            try
                            {
                                currentCount++;
                                if (progressBar.InvokeRequired)
                                {
                                    lblStatusText.Invoke(new MethodInvoker(delegate { lblStatusText.Text = string.Format("Processing {0} of {1}...", currentCount.ToString(), totalCount.ToString()); }));
                                }
                                else
                                {
                                    lblStatusText.Text = string.Format("Processing {0} of {1}...", currentCount.ToString(), totalCount.ToString());
                                }
                                if (ckRunImport.DataSourceProvider == 0)
                                {
                                    SqlConnection idConnection = new SqlConnection(connectionstring);
                                    string fieldVal = string.Empty;
                                    StringBuilder updateQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    updateQuery.Append(string.Format("UPDATE [{0}] SET ", xmlDetails.TableName));
                                    foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                    {
                                        try
                                        {
                                            fieldVal = dtDataSource.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                            object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                            updateQuery.Append(string.Format(" [{0}] = {1},", mappingColumn.dbColumn, Placeholder(values, val, "@")));
                                        }
                                        catch (Exception ex)
                                        {
                                            Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                            Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    string q1 = dtDataSource.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                    object id1 = ConvertValueToDbtype(q1, dtDataSource.Columns[result.ToList()[0].dbColumn].DataType.FullName);
                                    string query = updateQuery.ToString().TrimEnd(',');
                                    query = string.Format("{0} {1}", query, string.Format(" WHERE [{0}] = {1}", result.ToList()[0].dbColumn, Placeholder(values, id1, "@")));
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "[");
                                    }
                                    
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "]");
                                    }
                                    
                                    SqlCommand myCommand1 = new SqlCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        ModifiedRecords = ModifiedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                else if (ckRunImport.DataSourceProvider == 1)
                                {
                                    OracleConnection idConnection = new OracleConnection(connectionstring);
                                    string fieldVal = string.Empty;
                                    StringBuilder updateQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    updateQuery.Append(string.Format("UPDATE [{0}] SET ", xmlDetails.TableName));
                                    foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                    {
                                        try
                                        {
                                            fieldVal = dtDataSource.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                            object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                            updateQuery.Append(string.Format(" [{0}] = {1},", mappingColumn.dbColumn, Placeholder(values, val, ":")));
                                        }
                                        catch (Exception ex)
                                        {
                                            Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                            Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    string q2 = dtDataSource.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                    var q1 = (from mapping in columnsMappingCollection.Cast<ColumnMapping>() where mapping.dbColumn == result.ToList()[0].dbColumn select mapping.dbfldtype);
                                    string t = string.Empty;
                                    if (q1.ToList().Count > 0)
                                    {
                                        t = q1.ToList()[0];
                                    }
                                    else
                                    {
                                        t = deleteTable.Columns[result.ToList()[0].dbColumn].DataType.FullName;
                                    }
                                    object id1 = ConvertValueToDbtype(q2, t);
                                    string query = updateQuery.ToString().TrimEnd(',');
                                    query = string.Format("{0} {1}", query, string.Format(" WHERE [{0}] = {1}", result.ToList()[0].dbColumn, Placeholder(values, id1, ":")));
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "\"");
                                    }

                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "\"");
                                    }
                                    if (query.ToLower().Contains("["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[", "\"");
                                    }
                                    if (query.ToLower().Contains("]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]", "\"");
                                    }
                                    
                                    OracleCommand myCommand1 = new OracleCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        ModifiedRecords = ModifiedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                else if (ckRunImport.DataSourceProvider == 4)
                                {
                                    OdbcConnection idConnection = new OdbcConnection(connectionstring);
                                    string fieldVal = string.Empty;
                                    StringBuilder updateQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    if (connectionstring.ToLower().Contains("mysql odbc"))
                                    {
                                        updateQuery.Append(string.Format("UPDATE {0}.{1} SET ", xmlDetails.DataBaseName, xmlDetails.TableName));
                                        foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                        {
                                            try
                                            {
                                                fieldVal = dtDataSource.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                                object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                                updateQuery.Append(string.Format(" {0}.{1}.{2} = {3},", xmlDetails.DataBaseName, xmlDetails.TableName, mappingColumn.dbColumn, Placeholder(values, val, "?")));
                                            }
                                            catch (Exception ex)
                                            {
                                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                            }
                                        }
                                        string q1 = dtDataSource.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                        object id1 = ConvertValueToDbtype(q1, dtDataSource.Columns[result.ToList()[0].dbColumn].DataType.FullName);
                                        string query = updateQuery.ToString().TrimEnd(',');
                                        query = string.Format("{0} {1}", query, string.Format(" WHERE {0}.{1}.{2} = {3}", xmlDetails.DataBaseName, xmlDetails.TableName, result.ToList()[0].dbColumn, Placeholder(values, id1, "?")));
                                        OdbcCommand myCommand1 = new OdbcCommand(query, idConnection);
                                        AddDbParameters(myCommand1, values);
                                        idConnection.Open();
                                        try
                                        {
                                            int rowsAffected = myCommand1.ExecuteNonQuery();
                                            ModifiedRecords = ModifiedRecords + rowsAffected;
                                        }
                                        finally
                                        {
                                            idConnection.Close();
                                        }
                                    }
                                    else
                                    {
                                        updateQuery.Append(string.Format("UPDATE [{0}] SET ", xmlDetails.TableName));
                                        foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                        {
                                            try
                                            {
                                                fieldVal = dtDataSource.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                                object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                                updateQuery.Append(string.Format(" [{0}] = {1},", mappingColumn.dbColumn, Placeholder(values, val, "?")));
                                            }
                                            catch (Exception ex)
                                            {
                                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                            }
                                        }
                                        string q1 = dtDataSource.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                        object id1 = ConvertValueToDbtype(q1, dtDataSource.Columns[result.ToList()[0].dbColumn].DataType.FullName);
                                        string query = updateQuery.ToString().TrimEnd(',');
                                        query = string.Format("{0} {1}", query, string.Format(" WHERE [{0}] = {1}", result.ToList()[0].dbColumn, Placeholder(values, id1, "?")));
                                        if (query.ToLower().Contains("[["))
                                        {
                                            query = Utility.ReplaceOutsideLiterals(query, "[[", "[");
                                        }
                                        
                                        if (query.ToLower().Contains("]]"))
                                        {
                                            query = Utility.ReplaceOutsideLiterals(query, "]]", "]");
                                        }
                                        
                                        OdbcCommand myCommand1 = new OdbcCommand(query, idConnection);
                                        AddDbParameters(myCommand1, values);
                                        idConnection.Open();
                                        try
                                        {
                                            int rowsAffected = myCommand1.ExecuteNonQuery();
                                            ModifiedRecords = ModifiedRecords + rowsAffected;
                                        }
                                        finally
                                        {
                                            idConnection.Close();
                                        }
                                    }
                                }
                                int progressCount = totalCount > 1 ? (currentCount * 100 / totalCount) : 100;
                                if (progressCount > 100)
                                {
                                    progressCount = 100;

                                }
                                bgWorker.ReportProgress(progressCount);
                            }
                            catch (Exception ex)
                            {
                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.Log.ErrorLogPath = logFolder + @"\ErrorLog";
                        Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                    }
                }
                if (dtDataSource1.Rows.Count > 0 && ckRunImport.PerformAdd)
                {
                    try
                    {
                        AddedRecords = 0;
                        if (progressBar.InvokeRequired)
                        {
                            progressBar.Invoke(new MethodInvoker(() =>
                            {
                                progressBar.Style = ProgressBarStyle.Marquee;
                            }));
                            progressBar.Invoke(new MethodInvoker(() =>
                            {
                                progressBar.MarqueeAnimationSpeed = 30;
                            }));
                            lblStatusText.Invoke(new MethodInvoker(() =>
                            {
                                lblStatusText.Text = "Adding records...";
                            }));
                        }
                        else
                        {
                            progressBar.Style = ProgressBarStyle.Marquee;
                            progressBar.MarqueeAnimationSpeed = 30;
                            lblStatusText.Text = "Adding records...";
                        }
                        for (cnt1 = 0; cnt1 <= dtDataSource1.Rows.Count - 1; cnt1++)
                        {
                            if (bgWorker.CancellationPending) break;
                            try
                            {
                                currentCount++;
                                if (progressBar.InvokeRequired)
                                {
                                    lblStatusText.Invoke(new MethodInvoker(delegate { lblStatusText.Text = string.Format("Processing {0} of {1}...", currentCount.ToString(), totalCount.ToString()); }));
                                }
                                else
                                {
                                    lblStatusText.Text = string.Format("Processing {0} of {1}...", currentCount.ToString(), totalCount.ToString());
                                }
                                if (ckRunImport.DataSourceProvider == 0)
                                {
                                    SqlConnection idConnection = new SqlConnection(connectionstring);
                                    string fieldVal = string.Empty;
                                    StringBuilder insertQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    insertQuery.Append(string.Format("INSERT INTO [{0}] ", xmlDetails.TableName));
                                    insertQuery.Append("(");
                                    foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                    {
                                        try
                                        {
                                            insertQuery.Append(string.Format("[{0}], ", mappingColumn.dbColumn));
                                        }
                                        catch (Exception ex)
                                        {
                                            Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                            Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    insertQuery.Remove(insertQuery.Length - 2, 1);
                                    insertQuery.Append(")");
                                    insertQuery.Append(" VALUES (");
                                    foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                    {
                                        try
                                        {
                                            fieldVal = dtDataSource1.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                            if (fieldVal == "")
                                            {
                                                fieldVal = null;
                                            }
                                            object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                            insertQuery.Append(string.Format("{0}, ", Placeholder(values, val, "@")));
                                        }
                                        catch (Exception ex)
                                        {
                                            Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                            Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    insertQuery.Remove(insertQuery.Length - 2, 1);
                                    string query = insertQuery.Append(");").ToString();
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "[");
                                    }
                                    
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "]");
                                    }
                                    
                                    SqlCommand myCommand1 = new SqlCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        AddedRecords = AddedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                else if (ckRunImport.DataSourceProvider == 1)
                                {
                                    OracleConnection idConnection = new OracleConnection(connectionstring);
                                    string fieldVal = string.Empty;
                                    StringBuilder insertQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    insertQuery.Append(string.Format("INSERT INTO [{0}] ", xmlDetails.TableName));
                                    insertQuery.Append("(");
                                    foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                    {
                                        try
                                        {
                                            insertQuery.Append(string.Format("[{0}], ", mappingColumn.dbColumn));
                                        }
                                        catch (Exception ex)
                                        {
                                            Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                            Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    insertQuery.Remove(insertQuery.Length - 2, 1);
                                    insertQuery.Append(")");
                                    insertQuery.Append(" VALUES (");
                                    foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                    {
                                        try
                                        {
                                            fieldVal = dtDataSource1.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                            if (fieldVal == "")
                                            {
                                                fieldVal = null;
                                            }
                                            object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                            insertQuery.Append(string.Format("{0}, ", Placeholder(values, val, ":")));
                                        }
                                        catch (Exception ex)
                                        {
                                            Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                            Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    insertQuery.Remove(insertQuery.Length - 2, 1);
                                    string query = insertQuery.Append(")").ToString();
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "\"");
                                    }
                                    
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "\"");
                                    }
                                    if (query.ToLower().Contains("["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[", "\"");
                                    }
                                    if (query.ToLower().Contains("]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]", "\"");
                                    }
                                    
                                    OracleCommand myCommand1 = new OracleCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        AddedRecords = AddedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                else if (ckRunImport.DataSourceProvider == 4)
                                {
                                    OdbcConnection idConnection = new OdbcConnection(connectionstring);
                                    string fieldVal = string.Empty;
                                    StringBuilder insertQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    if (connectionstring.ToLower().Contains("mysql odbc"))
                                    {
                                        insertQuery.Append(string.Format("INSERT INTO {0}.{1} ", xmlDetails.DataBaseName, xmlDetails.TableName));
                                        insertQuery.Append("(");
                                        foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                        {
                                            try
                                            {
                                                insertQuery.Append(string.Format("{0}.{1}.{2},", xmlDetails.DataBaseName, xmlDetails.TableName, mappingColumn.dbColumn));
                                            }
                                            catch (Exception ex)
                                            {
                                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder + @"\ErrorLog";
                                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);

                                            }
                                        }
                                        insertQuery.Remove(insertQuery.Length - 1, 1);
                                        insertQuery.Append(")");
                                        insertQuery.Append(" VALUES (");
                                        foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                        {
                                            try
                                            {
                                                fieldVal = dtDataSource1.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                                if (fieldVal == "")
                                                {
                                                    fieldVal = null;
                                                }
                                                object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                                insertQuery.Append(string.Format("{0}, ", Placeholder(values, val, "?")));
                                            }
                                            catch (Exception ex)
                                            {
                                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder + @"\ErrorLog";
                                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);

                                            }
                                        }
                                    }
                                    else
                                    {
                                        insertQuery.Append(string.Format("INSERT INTO [{0}] ", xmlDetails.TableName));
                                        insertQuery.Append("(");
                                        foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                        {
                                            try
                                            {
                                                insertQuery.Append(string.Format("[{0}], ", mappingColumn.dbColumn));
                                            }
                                            catch (Exception ex)
                                            {
                                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder + @"\ErrorLog";
                                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);

                                            }
                                        }
                                        insertQuery.Remove(insertQuery.Length - 2, 1);
                                        insertQuery.Append(")");
                                        insertQuery.Append(" VALUES (");
                                        foreach (ColumnMapping mappingColumn in columnsMappingCollection)
                                        {
                                            try
                                            {
                                                fieldVal = dtDataSource1.Rows[cnt1][mappingColumn.dbColumn].ToString();
                                                if (fieldVal == "")
                                                {
                                                    fieldVal = null;
                                                }
                                                object val = ConvertValueToDbtype(fieldVal, mappingColumn.dbfldtype);
                                                insertQuery.Append(string.Format("{0}, ", Placeholder(values, val, "?")));
                                            }
                                            catch (Exception ex)
                                            {
                                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder + @"\ErrorLog";
                                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);

                                            }
                                        }
                                    }
                                    insertQuery.Remove(insertQuery.Length - 2, 1);
                                    string query = insertQuery.Append(")").ToString();
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "[");
                                    }
                                    
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "]");
                                    }
                                    
                                    OdbcCommand myCommand1 = new OdbcCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        AddedRecords = AddedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                int progressCount = totalCount > 1 ? (currentCount * 100 / totalCount) : 100;
                                if (progressCount > 100)
                                {
                                    progressCount = 100;

                                }
                                bgWorker.ReportProgress(progressCount);
                            }
                            catch (Exception ex)
                            {
                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Add", ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                        Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                    }
                }
                if (deleteTable.Rows.Count > 0 && ckRunImport.PerformDelete)
                {
                    if (progressBar.InvokeRequired)
                    {
                        progressBar.Invoke(new MethodInvoker(() =>
                        {
                            progressBar.Style = ProgressBarStyle.Marquee;
                        }));
                        progressBar.Invoke(new MethodInvoker(() =>
                        {
                            progressBar.MarqueeAnimationSpeed = 30;
                        }));
                        lblStatusText.Invoke(new MethodInvoker(() =>
                        {
                            lblStatusText.Text = "Deleting records...";
                        }));
                    }
                    else
                    {
                        progressBar.Style = ProgressBarStyle.Marquee;
                        progressBar.MarqueeAnimationSpeed = 30;
                        lblStatusText.Text = "Deleting records...";
                    }
                    try
                    {
                        DeletedRecords = 0;
                        var result = columnsMappingCollection.Cast<ColumnMapping>().Where(mappingColumn => mappingColumn.refColumn.ToLower() == "true");
                        string query = string.Empty;
                        for (cnt1 = 0; cnt1 <= deleteTable.Rows.Count - 1; cnt1++)
                        {
                            if (bgWorker.CancellationPending) break;
                            try
                            {
                                currentCount++;
                                if (progressBar.InvokeRequired)
                                {
                                    lblStatusText.Invoke(new MethodInvoker(delegate { lblStatusText.Text = string.Format("Processing {0} of {1}...", currentCount.ToString(), totalCount.ToString()); }));
                                }
                                else
                                {
                                    lblStatusText.Text = string.Format("Processing {0} of {1}...", currentCount.ToString(), totalCount.ToString());
                                }
                                
                              
                                if (ckRunImport.DataSourceProvider == 0)
                                {
                                    SqlConnection idConnection = new SqlConnection(connectionstring);
                                    StringBuilder deleteQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    deleteQuery.Append(string.Format("DELETE FROM [{0}]", xmlDetails.TableName));
                                    string q1 = deleteTable.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                    object id1 = ConvertValueToDbtype(q1, deleteTable.Columns[result.ToList()[0].dbColumn].DataType.FullName);
                                    deleteQuery.Append(string.Format(" WHERE [{0}] = {1}", result.ToList()[0].dbColumn, Placeholder(values, id1, "@")));
                                    query = deleteQuery.ToString();
                                    
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "[");
                                    }
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "]");
                                    }
                                    SqlCommand myCommand1 = new SqlCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        DeletedRecords = DeletedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                else if (ckRunImport.DataSourceProvider == 1)
                                {
                                    OracleConnection idConnection = new OracleConnection(connectionstring);
                                    StringBuilder deleteQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    deleteQuery.Append(string.Format("DELETE FROM [{0}]", xmlDetails.TableName));
                                    string q1 = deleteTable.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                    var q2 = (from mapping in columnsMappingCollection.Cast<ColumnMapping>() where mapping.dbColumn == result.ToList()[0].dbColumn select mapping.dbfldtype);
                                    string t = string.Empty;
                                    if (q2.ToList().Count > 0)
                                    {
                                        t = q2.ToList()[0];
                                    }
                                    else
                                    {
                                        t = deleteTable.Columns[result.ToList()[0].dbColumn].DataType.FullName;
                                    }
                                    object id1 = ConvertValueToDbtype(q1, t);
                                  
                                    deleteQuery.Append(string.Format(" WHERE [{0}] = {1}", result.ToList()[0].dbColumn, Placeholder(values, id1, ":")));
                                    query = deleteQuery.ToString();
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "\"");
                                    }
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "\"");
                                    }

                                    if (query.ToLower().Contains("["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[", "\"");
                                    }
                                    if (query.ToLower().Contains("]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]", "\"");
                                    }
                                    OracleCommand myCommand1 = new OracleCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        DeletedRecords = DeletedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                else if (ckRunImport.DataSourceProvider == 4)
                                {
                                    OdbcConnection idConnection = new OdbcConnection(connectionstring);
                                    StringBuilder deleteQuery = new StringBuilder();
                                    List<object> values = new List<object>();
                                    if (connectionstring.ToLower().Contains("mysql odbc"))
                                    {
                                        deleteQuery.Append(string.Format("DELETE FROM {0}.{1}", xmlDetails.DataBaseName, xmlDetails.TableName));
                                        string q1 = deleteTable.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                        object id1 = ConvertValueToDbtype(q1, deleteTable.Columns[result.ToList()[0].dbColumn].DataType.FullName);
                                        deleteQuery.Append(string.Format(" WHERE {0}.{1}.{2} = {3}", xmlDetails.DataBaseName, xmlDetails.TableName, result.ToList()[0].dbColumn, Placeholder(values, id1, "?")));
                                    }
                                    else
                                    {
                                        deleteQuery.Append(string.Format("DELETE FROM [{0}]", xmlDetails.TableName));
                                        string q1 = deleteTable.Rows[cnt1][result.ToList()[0].dbColumn].ToString();
                                        object id1 = ConvertValueToDbtype(q1, deleteTable.Columns[result.ToList()[0].dbColumn].DataType.FullName);
                                        deleteQuery.Append(string.Format(" WHERE [{0}] = {1}", result.ToList()[0].dbColumn, Placeholder(values, id1, "?")));
                                    }
                                    query = deleteQuery.ToString();
                                    if (query.ToLower().Contains("[["))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "[[", "[");
                                    }
                                    
                                    if (query.ToLower().Contains("]]"))
                                    {
                                        query = Utility.ReplaceOutsideLiterals(query, "]]", "]");
                                    }
                                    
                                    OdbcCommand myCommand1 = new OdbcCommand(query, idConnection);
                                    AddDbParameters(myCommand1, values);
                                    idConnection.Open();
                                    try
                                    {
                                        int rowsAffected = myCommand1.ExecuteNonQuery();
                                        DeletedRecords = DeletedRecords + rowsAffected;
                                    }
                                    finally
                                    {
                                        idConnection.Close();
                                    }
                                }
                                int progressCount = totalCount > 1 ? (currentCount * 100 / totalCount) : 100;
                                if (progressCount > 100)
                                {
                                    progressCount = 100;

                                }
                                bgWorker.ReportProgress(progressCount);
                            }
                            catch (Exception ex)
                            {
                                Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                                Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Delete", ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.Log.ErrorLogPath = logFolder  + @"\ErrorLog";
                        Pelvera.Common.Logger.Log.WriteToLog("TempTaskRunner", "PerformSelectedOperation_Update", ex.Message);
                    }
                }
            }
        }
        
    }
}
