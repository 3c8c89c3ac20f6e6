namespace TaskRunner
{
    using ExternalConnector;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Odbc;
    using System.Data.OracleClient;
    using System.Data.SqlClient;
    using System.Linq;
    using System.Text;
    using System.Windows.Forms;

    public partial class frmTaskRunner : System.Windows.Forms.Form
    {
        private void PerformSelectedOperation(System.Data.DataTable updateTable, System.Data.DataTable addTable, System.Data.DataTable deleteTable, System.Collections.Generic.List<ColumnMapping> columnMappings, string connectionString, TaskXmlDetails TaskRunnerDetails)
        {
            System.Data.SqlClient.SqlConnection sqlConnection;
            string dbQuery, columnValue;
            System.Text.StringBuilder sbInsertQuery;
            System.Collections.Generic.List<object> parameterValues;
            ColumnMapping columnMapping;
            object refColumnValue;
            string refColumnValue_1;
            object refColumnValue_2;
            System.Data.SqlClient.SqlCommand sqlCommand;
            int rec;
            System.Data.OracleClient.OracleConnection oracleConnection;
            System.Collections.Generic.IEnumerable<string> refColumnDatatypes;
            string refColumnDatatype;
            System.Data.OracleClient.OracleCommand oracleCommand;
            System.Data.Odbc.OdbcConnection odbcConnection;
            System.Data.Odbc.OdbcCommand odbcCommand;
            int progress;
            System.Collections.Generic.IEnumerable<ColumnMapping> searchColumnMapping;
            int totalCount;
            int currentCount;
            if (progBar_Update.InvokeRequired) {
                progBar_Update.Invoke((MethodInvoker)delegate()
                {
                    progBar_Update.Style = ProgressBarStyle.Blocks;
                });
            } else {
                progBar_Update.Style = ProgressBarStyle.Blocks;
            }
            totalCount = updateTable.Rows.Count + deleteTable.Rows.Count + addTable.Rows.Count;
            currentCount = 0;
            totalRecords = 0;
            totalRecordCount = totalCount;
            totalRecords = totalRecordCount;
            SkippedRecords = 0;
            RecordstobeOverwritten = 0;
            RecordstobeModified = 0;
            ModifiedRecords = 0;
            RecordsTobeAdded = 0;
            AddedRecords = 0;
            DeletedRecords = 0;
            OverWrittenRecords = 0;
            RecordstobeModified = updateTable.Rows.Count;
            RecordstobeDeleted = deleteTable.Rows.Count;
            RecordsTobeAdded = addTable.Rows.Count;
            if (updateTable.Rows.Count > 0 && TaskRunnerGlobal.PerformUpdate) {
                try {
                    searchColumnMapping = from mappingColumn in columnMappings
                                          where mappingColumn.refColumn.ToLower() == "true"
                                          select mappingColumn;
                    for (int i = 0; i <= updateTable.Rows.Count - 1; i++) {
                        try {
                            currentCount++;
                            if (progBar_Update.InvokeRequired) {
                                lblProgressBar_Update.Invoke((MethodInvoker)delegate()
                                {
                                    lblProgressBar_Update.Text = "Processing " + currentCount.ToString() + " of " + totalCount.ToString() + "...";
                                });
                            } else {
                                lblProgressBar_Update.Text = "Processing " + currentCount.ToString() + " of " + totalCount.ToString() + "...";
                            }
                            if (TaskRunnerGlobal.DataSourceProvider == 0) {
                                sqlConnection = new System.Data.SqlClient.SqlConnection(connectionString);
                                columnValue = string.Empty;
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                sbInsertQuery.Append(string.Format("UPDATE [{0}] SET ", TaskRunnerDetails.TableName));
                                foreach (ColumnMapping mappingItem in columnMappings) {
                                    columnMapping = mappingItem;
                                    try {
                                        columnValue = updateTable.Rows[i][columnMapping.dbColumn].ToString();
                                        refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                        sbInsertQuery.Append(string.Format(" [{0}] = {1},", columnMapping.dbColumn, Placeholder(parameterValues, refColumnValue, "@")));
                                    } catch (System.Exception ex) {
                                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                    }
                                }
                                refColumnValue_1 = updateTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, updateTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName);
                                dbQuery = sbInsertQuery.ToString().TrimEnd(new char[] { ',' });
                                dbQuery = dbQuery + " " + string.Format(" WHERE [{0}] = {1}", searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, "@"));
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "[");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "]");
                                sqlCommand = new System.Data.SqlClient.SqlCommand(dbQuery, sqlConnection);
                                AddDbParameters(sqlCommand, parameterValues);
                                sqlConnection.Open();
                                try {
                                    rec = sqlCommand.ExecuteNonQuery();
                                    ModifiedRecords += rec;
                                } finally {
                                    sqlConnection.Close();
                                }
                            } else if (TaskRunnerGlobal.DataSourceProvider == 1) {
                                oracleConnection = new System.Data.OracleClient.OracleConnection(connectionString);
                                columnValue = string.Empty;
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                sbInsertQuery.Append(string.Format("UPDATE [{0}] SET ", TaskRunnerDetails.TableName));
                                foreach (ColumnMapping mappingItem in columnMappings) {
                                    columnMapping = mappingItem;
                                    try {
                                        columnValue = updateTable.Rows[i][columnMapping.dbColumn].ToString();
                                        refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                        sbInsertQuery.Append(string.Format(" [{0}] = {1},", columnMapping.dbColumn, Placeholder(parameterValues, refColumnValue, ":")));
                                    } catch (System.Exception ex) {
                                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                    }
                                }
                                refColumnValue_1 = updateTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                refColumnDatatypes = from mapping in columnMappings
                                                     where mapping.refColumn.ToLower() == "true"
                                                     select mapping.dbfldtype;
                                refColumnDatatype = string.Empty;
                                if (refColumnDatatypes.ToList().Count > 0)
                                    refColumnDatatype = refColumnDatatypes.ToList()[0];
                                else
                                    refColumnDatatype = deleteTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName;
                                refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, refColumnDatatype);
                                dbQuery = sbInsertQuery.ToString().TrimEnd(new char[] { ',' });
                                dbQuery = dbQuery + " " + string.Format(" WHERE [{0}] = {1}", searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, ":"));
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "\"");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "\"");
                                if (dbQuery.ToLower().Contains("["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[", "\"");
                                if (dbQuery.ToLower().Contains("]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]", "\"");
                                oracleCommand = new System.Data.OracleClient.OracleCommand(dbQuery, oracleConnection);
                                AddDbParameters(oracleCommand, parameterValues);
                                oracleConnection.Open();
                                try {
                                    rec = oracleCommand.ExecuteNonQuery();
                                    ModifiedRecords += rec;
                                } finally {
                                    oracleConnection.Close();
                                }
                            } else if (TaskRunnerGlobal.DataSourceProvider == 4) {
                                odbcConnection = new System.Data.Odbc.OdbcConnection(connectionString);
                                columnValue = string.Empty;
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                if (connectionString.ToLower().Contains("mysql odbc")) {
                                    sbInsertQuery.Append(string.Format("UPDATE {0}.{1} SET ", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName));
                                    foreach (ColumnMapping mappingItem in columnMappings) {
                                        columnMapping = mappingItem;
                                        try {
                                            columnValue = updateTable.Rows[i][columnMapping.dbColumn].ToString();
                                            refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                            sbInsertQuery.Append(string.Format(" {0}.{1}.{2} = {3},", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName, columnMapping.dbColumn, Placeholder(parameterValues, refColumnValue, "?")));
                                        } catch (System.Exception ex) {
                                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                            ErrorLogger.GetInstance().WriteToLog("TaskRunnerForm", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    refColumnValue_1 = updateTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                    refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, updateTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName);
                                    dbQuery = sbInsertQuery.ToString().TrimEnd(new char[] { ',' });
                                    dbQuery = string.Format("{0} {1}", dbQuery, string.Format(" WHERE {0}.{1}.{2} = {3}", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName, searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, "?")));
                                } else {
                                    sbInsertQuery.Append(string.Format("UPDATE [{0}] SET ", TaskRunnerDetails.TableName));
                                    foreach (ColumnMapping mappingItem in columnMappings) {
                                        columnMapping = mappingItem;
                                        try {
                                            columnValue = updateTable.Rows[i][columnMapping.dbColumn].ToString();
                                            refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                            sbInsertQuery.Append(string.Format(" [{0}] = {1},", columnMapping.dbColumn, Placeholder(parameterValues, refColumnValue, "?")));
                                        } catch (System.Exception ex) {
                                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                            ErrorLogger.GetInstance().WriteToLog("TaskRunnerForm", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    refColumnValue_1 = updateTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                    refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, updateTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName);
                                    dbQuery = sbInsertQuery.ToString().TrimEnd(new char[] { ',' });
                                    dbQuery = dbQuery + " " + string.Format(" WHERE [{0}] = {1}", searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, "?"));
                                    if (dbQuery.ToLower().Contains("[["))
                                        dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "[");
                                    if (dbQuery.ToLower().Contains("]]"))
                                        dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "]");
                                }
                                odbcCommand = new System.Data.Odbc.OdbcCommand(dbQuery, odbcConnection);
                                AddDbParameters(odbcCommand, parameterValues);
                                odbcConnection.Open();
                                try {
                                    rec = odbcCommand.ExecuteNonQuery();
                                    ModifiedRecords += rec;
                                } finally {
                                    odbcConnection.Close();
                                }
                            }
                            progress = totalCount > 1 ? currentCount * 100 / totalCount : 100;
                            if (progress > 100)
                                progress = 100;
                            bgw_Update_Import.ReportProgress(progress);
                        } catch (System.Exception ex) {
                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                        }
                    }
                } catch (System.Exception ex) {
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                }
            }
            if (addTable.Rows.Count > 0 && TaskRunnerGlobal.PerformAdd) {
                try {
                    for (int i = 0; i <= addTable.Rows.Count - 1; i++) {
                        try {
                            currentCount++;
                            if (progBar_Update.InvokeRequired) {
                                lblProgressBar_Update.Invoke((MethodInvoker)delegate()
                                {
                                    lblProgressBar_Update.Text = "Processing " + currentCount.ToString() + " of " + totalCount.ToString() + "...";
                                });
                            } else {
                                lblProgressBar_Update.Text = "Processing " + currentCount.ToString() + " of " + totalCount.ToString() + "...";
                            }
                            if (TaskRunnerGlobal.DataSourceProvider == 0) {
                                sqlConnection = new System.Data.SqlClient.SqlConnection(connectionString);
                                columnValue = string.Empty;
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                sbInsertQuery.Append(string.Format("INSERT INTO [{0}] ", TaskRunnerDetails.TableName));
                                sbInsertQuery.Append("(");
                                foreach (ColumnMapping mappingItem in columnMappings) {
                                    columnMapping = mappingItem;
                                    try {
                                        sbInsertQuery.Append(string.Format("[{0}], ", columnMapping.dbColumn));
                                    } catch (System.Exception ex) {
                                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                    }
                                }
                                sbInsertQuery.Remove(sbInsertQuery.Length - 2, 1);
                                sbInsertQuery.Append(")");
                                sbInsertQuery.Append(" VALUES (");
                                foreach (ColumnMapping mappingItem in columnMappings) {
                                    columnMapping = mappingItem;
                                    try {
                                        columnValue = addTable.Rows[i][columnMapping.dbColumn].ToString();
                                        if (columnValue == "") {
                                            columnValue = null;
                                        }
                                        refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                        sbInsertQuery.Append(string.Format("{0}, ", Placeholder(parameterValues, refColumnValue, "@")));
                                    } catch (System.Exception ex) {
                                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                    }
                                }
                                sbInsertQuery.Remove(sbInsertQuery.Length - 2, 1);
                                dbQuery = sbInsertQuery.Append(");").ToString();
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "[");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "]");
                                sqlCommand = new System.Data.SqlClient.SqlCommand(dbQuery, sqlConnection);
                                AddDbParameters(sqlCommand, parameterValues);
                                sqlConnection.Open();
                                try {
                                    rec = sqlCommand.ExecuteNonQuery();
                                    AddedRecords += rec;
                                } finally {
                                    sqlConnection.Close();
                                }
                            } else if (TaskRunnerGlobal.DataSourceProvider == 1) {
                                oracleConnection = new System.Data.OracleClient.OracleConnection(connectionString);
                                columnValue = string.Empty;
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                sbInsertQuery.Append(string.Format("INSERT INTO [{0}] ", TaskRunnerDetails.TableName));
                                sbInsertQuery.Append("(");
                                foreach (ColumnMapping mappingItem in columnMappings) {
                                    columnMapping = mappingItem;
                                    try {
                                        sbInsertQuery.Append(string.Format("[{0}], ", columnMapping.dbColumn));
                                    } catch (System.Exception ex) {
                                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                    }
                                }
                                sbInsertQuery.Remove(sbInsertQuery.Length - 2, 1);
                                sbInsertQuery.Append(")");
                                sbInsertQuery.Append(" VALUES (");
                                foreach (ColumnMapping mappingItem in columnMappings) {
                                    columnMapping = mappingItem;
                                    try {
                                        columnValue = addTable.Rows[i][columnMapping.dbColumn].ToString();
                                        if (columnValue == "") {
                                            columnValue = null;
                                        }
                                        refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                        sbInsertQuery.Append(string.Format("{0}, ", Placeholder(parameterValues, refColumnValue, ":")));
                                    } catch (System.Exception ex) {
                                        ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                        ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                                    }
                                }
                                sbInsertQuery.Remove(sbInsertQuery.Length - 2, 1);
                                dbQuery = sbInsertQuery.Append(")").ToString();
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "\"");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "\"");
                                if (dbQuery.ToLower().Contains("["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[", "\"");
                                if (dbQuery.ToLower().Contains("]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]", "\"");
                                oracleCommand = new System.Data.OracleClient.OracleCommand(dbQuery, oracleConnection);
                                AddDbParameters(oracleCommand, parameterValues);
                                oracleConnection.Open();
                                try {
                                    rec = oracleCommand.ExecuteNonQuery();
                                    AddedRecords += rec;
                                } finally {
                                    oracleConnection.Close();
                                }
                            } else if (TaskRunnerGlobal.DataSourceProvider == 4) {
                                odbcConnection = new System.Data.Odbc.OdbcConnection(connectionString);
                                columnValue = string.Empty;
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                if (connectionString.ToLower().Contains("mysql odbc")) {
                                    sbInsertQuery.Append(string.Format("INSERT INTO {0}.{1} ", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName));
                                    sbInsertQuery.Append("(");
                                    foreach (ColumnMapping mappingItem in columnMappings) {
                                        columnMapping = mappingItem;
                                        try {
                                            sbInsertQuery.Append(string.Format("{0}.{1}.{2},", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName, columnMapping.dbColumn));
                                        } catch (System.Exception ex) {
                                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                            ErrorLogger.GetInstance().WriteToLog("taskrunnerform", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    sbInsertQuery.Remove(sbInsertQuery.Length - 1, 1);
                                    sbInsertQuery.Append(")");
                                    sbInsertQuery.Append(" VALUES (");
                                    foreach (ColumnMapping mappingItem in columnMappings) {
                                        columnMapping = mappingItem;
                                        try {
                                            columnValue = addTable.Rows[i][columnMapping.dbColumn].ToString();
                                            if (columnValue == "") {
                                                columnValue = null;
                                            }
                                            refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                            sbInsertQuery.Append(string.Format("{0}, ", Placeholder(parameterValues, refColumnValue, "?")));
                                        } catch (System.Exception ex) {
                                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                            ErrorLogger.GetInstance().WriteToLog("TaskRunnerForm", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                } else {
                                    sbInsertQuery.Append(string.Format("INSERT INTO [{0}] ", TaskRunnerDetails.TableName));
                                    sbInsertQuery.Append("(");
                                    foreach (ColumnMapping mappingItem in columnMappings) {
                                        columnMapping = mappingItem;
                                        try {
                                            sbInsertQuery.Append(string.Format("[{0}], ", columnMapping.dbColumn));
                                        } catch (System.Exception ex) {
                                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                            ErrorLogger.GetInstance().WriteToLog("TaskRunnerForm", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                    sbInsertQuery.Remove(sbInsertQuery.Length - 2, 1);
                                    sbInsertQuery.Append(")");
                                    sbInsertQuery.Append(" VALUES (");
                                    foreach (ColumnMapping mappingItem in columnMappings) {
                                        columnMapping = mappingItem;
                                        try {
                                            columnValue = addTable.Rows[i][columnMapping.dbColumn].ToString();
                                            if (columnValue == "") {
                                                columnValue = null;
                                            }
                                            refColumnValue = ConvertValueToDbtype(columnValue, columnMapping.dbfldtype);
                                            sbInsertQuery.Append(string.Format("{0}, ", Placeholder(parameterValues, refColumnValue, "?")));
                                        } catch (System.Exception ex) {
                                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                                            ErrorLogger.GetInstance().WriteToLog("TaskRunnerForm", "PerformSelectedOperation_Update", ex.Message);
                                        }
                                    }
                                }
                                sbInsertQuery.Remove(sbInsertQuery.Length - 2, 1);
                                dbQuery = sbInsertQuery.Append(")").ToString();
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "[");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "]");
                                odbcCommand = new System.Data.Odbc.OdbcCommand(dbQuery, odbcConnection);
                                AddDbParameters(odbcCommand, parameterValues);
                                odbcConnection.Open();
                                try {
                                    rec = odbcCommand.ExecuteNonQuery();
                                    AddedRecords += rec;
                                } finally {
                                    odbcConnection.Close();
                                }
                            }
                            progress = totalCount > 1 ? currentCount * 100 / totalCount : 100;
                            if (progress > 100)
                                progress = 100;
                            bgw_Update_Import.ReportProgress(progress);
                        } catch (System.Exception ex) {
                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                        }
                    }
                } catch (System.Exception ex) {
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                }
            }
            if (deleteTable.Rows.Count > 0 && TaskRunnerGlobal.PerformDelete) {
                try {
                    searchColumnMapping = from mappingColumn in columnMappings
                                          where mappingColumn.refColumn.ToLower() == "true"
                                          select mappingColumn;
                    dbQuery = string.Empty;
                    for (int i = 0; i <= deleteTable.Rows.Count - 1; i++) {
                        try {
                            currentCount++;
                            if (progBar_Update.InvokeRequired) {
                                lblProgressBar_Update.Invoke((MethodInvoker)delegate()
                                {
                                    lblProgressBar_Update.Text = "Processing " + currentCount.ToString() + " of " + totalCount.ToString() + "...";
                                });
                            } else {
                                lblProgressBar_Update.Text = "Processing " + currentCount.ToString() + " of " + totalCount.ToString() + "...";
                            }
                            if (TaskRunnerGlobal.DataSourceProvider == 0) {
                                sqlConnection = new System.Data.SqlClient.SqlConnection(connectionString);
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                sbInsertQuery.Append(string.Format("DELETE FROM [{0}]", TaskRunnerDetails.TableName));
                                refColumnValue_1 = deleteTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, deleteTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName);
                                sbInsertQuery.Append(string.Format(" WHERE [{0}] = {1}", searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, "@")));
                                dbQuery = sbInsertQuery.ToString();
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "[");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "]");
                                sqlCommand = new System.Data.SqlClient.SqlCommand(dbQuery, sqlConnection);
                                AddDbParameters(sqlCommand, parameterValues);
                                sqlConnection.Open();
                                try {
                                    rec = sqlCommand.ExecuteNonQuery();
                                    DeletedRecords += rec;
                                } finally {
                                    sqlConnection.Close();
                                }
                            } else if (TaskRunnerGlobal.DataSourceProvider == 1) {
                                oracleConnection = new System.Data.OracleClient.OracleConnection(connectionString);
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                sbInsertQuery.Append(string.Format("DELETE FROM [{0}]", TaskRunnerDetails.TableName));
                                refColumnValue_1 = deleteTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                refColumnDatatypes = from mapping in columnMappings
                                                     where mapping.refColumn.ToLower() == "true"
                                                     select mapping.dbfldtype;
                                refColumnDatatype = string.Empty;
                                if (refColumnDatatypes.ToList().Count > 0)
                                    refColumnDatatype = refColumnDatatypes.ToList()[0];
                                else
                                    refColumnDatatype = deleteTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName;
                                refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, refColumnDatatype);
                                sbInsertQuery.Append(string.Format(" WHERE [{0}] = {1}", searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, ":")));
                                dbQuery = sbInsertQuery.ToString();
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "\"");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "\"");
                                if (dbQuery.ToLower().Contains("["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[", "\"");
                                if (dbQuery.ToLower().Contains("]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]", "\"");
                                oracleCommand = new System.Data.OracleClient.OracleCommand(dbQuery, oracleConnection);
                                AddDbParameters(oracleCommand, parameterValues);
                                oracleConnection.Open();
                                try {
                                    rec = oracleCommand.ExecuteNonQuery();
                                    DeletedRecords += rec;
                                } finally {
                                    oracleConnection.Close();
                                }
                            } else if (TaskRunnerGlobal.DataSourceProvider == 4) {
                                odbcConnection = new System.Data.Odbc.OdbcConnection(connectionString);
                                sbInsertQuery = new System.Text.StringBuilder();
                                parameterValues = new System.Collections.Generic.List<object>();
                                if (connectionString.ToLower().Contains("mysql odbc")) {
                                    sbInsertQuery.Append(string.Format("DELETE FROM {0}.{1}", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName));
                                    refColumnValue_1 = deleteTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                    refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, deleteTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName);
                                    sbInsertQuery.Append(string.Format(" WHERE {0}.{1}.{2} = {3}", TaskRunnerDetails.DataBaseName, TaskRunnerDetails.TableName, searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, "?")));
                                } else {
                                    sbInsertQuery.Append(string.Format("DELETE FROM [{0}]", TaskRunnerDetails.TableName));
                                    refColumnValue_1 = deleteTable.Rows[i][searchColumnMapping.ToList()[0].dbColumn].ToString();
                                    refColumnValue_2 = ConvertValueToDbtype(refColumnValue_1, deleteTable.Columns[searchColumnMapping.ToList()[0].dbColumn].DataType.FullName);
                                    sbInsertQuery.Append(string.Format(" WHERE [{0}] = {1}", searchColumnMapping.ToList()[0].dbColumn, Placeholder(parameterValues, refColumnValue_2, "?")));
                                }
                                dbQuery = sbInsertQuery.ToString();
                                if (dbQuery.ToLower().Contains("[["))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "[[", "[");
                                if (dbQuery.ToLower().Contains("]]"))
                                    dbQuery = Utility.ReplaceOutsideLiterals(dbQuery, "]]", "]");
                                odbcCommand = new System.Data.Odbc.OdbcCommand(dbQuery, odbcConnection);
                                AddDbParameters(odbcCommand, parameterValues);
                                odbcConnection.Open();
                                try {
                                    rec = odbcCommand.ExecuteNonQuery();
                                    DeletedRecords += rec;
                                } finally {
                                    odbcConnection.Close();
                                }
                            }
                            progress = totalCount > 1 ? currentCount * 100 / totalCount : 100;
                            if (progress > 100)
                                progress = 100;
                            bgw_Update_Import.ReportProgress(progress);
                        } catch (System.Exception ex) {
                            ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                        }
                    }
                } catch (System.Exception ex) {
                    ErrorLogger.GetInstance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogger.GetInstance().WriteToLog("TaskRunner", "PerformSelectedOperation_Update", ex.Message);
                }
            }
        }
    }
}
