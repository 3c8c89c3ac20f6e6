/*
 * The data-source calls of the query builder (MainForm), the wizards' query check (frmSPDetails,
 * Bidirectional) and the runners' row count (TempTaskRunner, 001 frmTaskRunner). Every method takes
 * the connection string and the provider index of the wizards' source list: 0 SQL Server (SqlClient),
 * 1 Oracle (OracleClient), 2 CSV file, 3 XLSX file (the connection string is the file's path),
 * 4 and 5 ODBC. Over ODBC the SQL follows the connection string as the query builder does:
 * "mysql odbc" MySQL, an Access/dBase driver ("*.mdb", "*.accdb", "*.dbf", "*.db") the ODBC
 * catalog, "oracle" the Oracle views, any other the SQL standard's INFORMATION_SCHEMA.
 * Tables are named as the query builder shows them: plain, [table], [[schema].[table]] or
 * [owner].[table].
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Data.SqlClient;

namespace ExternalConnector
{
    public class interfaceclass
    {
        private enum Dialect { SqlServer, Oracle, MySql, Access, Standard, File }

        #region public methods

        /// <summary>
        /// tables and views of the database: [schema, table] (Oracle [owner, table]); MySQL the table
        /// names only; Access the ODBC catalog (Table_Name, Table_Type); a file its own name
        /// </summary>
        public DataTable GetDBNames(string connString, int providerIndex)
        {
            return ListTables(connString, providerIndex, true);
        }

        /// <summary>
        /// the table names only, as the library wizard lists them (Oracle still [owner, table])
        /// </summary>
        public DataTable GetLibraryDBNames(string connString, int providerIndex)
        {
            return ListTables(connString, providerIndex, false);
        }

        /// <summary>
        /// the columns of a table in their order, first column "Column_Name"
        /// </summary>
        public DataTable GetColumnnames(string tableName, string connString, int providerIndex)
        {
            DataTable columns = new DataTable();
            try
            {
                Dialect dialect = DialectOf(connString, providerIndex);
                if (dialect == Dialect.File)
                {
                    columns.Columns.Add("Column_Name");
                    foreach (DataColumn column in ReadFile(connString, providerIndex).Columns)
                    {
                        columns.Rows.Add(column.ColumnName);
                    }
                    return columns;
                }
                using (DbConnection conn = Connect(connString, providerIndex))
                {
                    if (dialect == Dialect.Access)
                    {
                        columns.Columns.Add("Column_Name");
                        DataView catalog = CatalogColumns(conn, tableName).DefaultView;
                        catalog.Sort = "ORDINAL_POSITION";
                        foreach (DataRowView row in catalog)
                        {
                            columns.Rows.Add(row["COLUMN_NAME"]);
                        }
                        return columns;
                    }
                    columns = Fill(conn, ColumnQuery(dialect, tableName, "COLUMN_NAME", false), TableParameters(dialect, tableName));
                    columns.Columns[0].ColumnName = "Column_Name";
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("interfaceclass", "GetColumnnames()", ex.Message);
            }
            return columns;
        }

        /// <summary>
        /// the data type of a column as the database names it
        /// </summary>
        public object GetType(string tableName, string columnName, string connString, int providerIndex)
        {
            Dialect dialect = DialectOf(connString, providerIndex);
            if (dialect == Dialect.File)
            {
                return ReadFile(connString, providerIndex).Columns[columnName].DataType.Name;
            }
            using (DbConnection conn = Connect(connString, providerIndex))
            {
                if (dialect == Dialect.Access)
                {
                    foreach (DataRow row in CatalogColumns(conn, tableName).Rows)
                    {
                        if (row["COLUMN_NAME"].ToString() == columnName) return row["TYPE_NAME"];
                    }
                    return "";
                }
                List<string> values = new List<string>(TableParameters(dialect, tableName));
                values.Insert(0, columnName);
                DataTable type = Fill(conn, ColumnQuery(dialect, tableName, "DATA_TYPE", true), values.ToArray());
                return type.Rows.Count > 0 ? type.Rows[0][0] : "";
            }
        }

        /// <summary>
        /// the foreign keys between two tables, either way: one row per column pair, [column of
        /// table2, column of table1]
        /// </summary>
        public DataTable Checkrelation(string table1, string table2, string connString, int providerIndex)
        {
            DataTable relation = new DataTable();
            relation.Columns.Add("Column2");
            relation.Columns.Add("Column1");
            try
            {
                string sql = null;
                switch (DialectOf(connString, providerIndex))
                {
                    case Dialect.MySql:
                        sql = "SELECT COLUMN_NAME, REFERENCED_COLUMN_NAME FROM information_schema.KEY_COLUMN_USAGE " +
                              "WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = {0} AND REFERENCED_TABLE_NAME = {1} ORDER BY ORDINAL_POSITION";
                        break;
                    case Dialect.SqlServer:
                    case Dialect.Standard:
                        sql = "SELECT fk.COLUMN_NAME AS FK_COLUMN, pk.COLUMN_NAME AS PK_COLUMN FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS rc " +
                              "JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE fk ON fk.CONSTRAINT_SCHEMA = rc.CONSTRAINT_SCHEMA AND fk.CONSTRAINT_NAME = rc.CONSTRAINT_NAME " +
                              "JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE pk ON pk.CONSTRAINT_SCHEMA = rc.UNIQUE_CONSTRAINT_SCHEMA AND pk.CONSTRAINT_NAME = rc.UNIQUE_CONSTRAINT_NAME " +
                              "AND pk.ORDINAL_POSITION = fk.ORDINAL_POSITION WHERE fk.TABLE_NAME = {0} AND pk.TABLE_NAME = {1} ORDER BY fk.ORDINAL_POSITION";
                        break;
                }
                //the query builder asks no relation of Oracle; the ODBC catalog and the files have none
                if (sql == null) return relation;
                string name1 = SplitName(table1)[1];
                string name2 = SplitName(table2)[1];
                using (DbConnection conn = Connect(connString, providerIndex))
                {
                    foreach (DataRow row in Fill(conn, sql, name2, name1).Rows)
                    {
                        relation.Rows.Add(row[0], row[1]);
                    }
                    foreach (DataRow row in Fill(conn, sql, name1, name2).Rows)
                    {
                        relation.Rows.Add(row[1], row[0]);
                    }
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("interfaceclass", "Checkrelation()", ex.Message);
            }
            return relation;
        }

        /// <summary>
        /// the distinct values of a column, offered for the filter
        /// </summary>
        public List<string> ShowValue(string columnName, string tableName, string connString, int providerIndex)
        {
            List<string> list = new List<string>();
            try
            {
                Dialect dialect = DialectOf(connString, providerIndex);
                DataTable values;
                if (dialect == Dialect.File)
                {
                    values = ReadFile(connString, providerIndex).DefaultView.ToTable(true, columnName);
                }
                else
                {
                    string[] name = SplitName(tableName);
                    string table = name[0] == null ? Quote(dialect, name[1]) : Quote(dialect, name[0]) + "." + Quote(dialect, name[1]);
                    string column = Quote(dialect, columnName);
                    using (DbConnection conn = Connect(connString, providerIndex))
                    {
                        values = Fill(conn, "SELECT DISTINCT " + column + " FROM " + table + " ORDER BY " + column);
                    }
                }
                foreach (DataRow row in values.Rows)
                {
                    if (row[0] != DBNull.Value) list.Add(row[0].ToString());
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("interfaceclass", "ShowValue()", ex.Message);
            }
            return list;
        }

        /// <summary>
        /// "" when the database accepts the query, else its error message. SQL Server and Oracle
        /// only compile it; over ODBC it is run and its rows are left unread. A file is read whole,
        /// whatever the query says (as PullData does), so there is nothing to check.
        /// </summary>
        public string querysyntax(string query, string connString, int providerIndex)
        {
            if (DialectOf(connString, providerIndex) == Dialect.File) return "";
            try
            {
                using (DbConnection conn = Connect(connString, providerIndex))
                {
                    DbCommand cmd = Command(conn, query);
                    using (cmd.ExecuteReader(providerIndex < 2 ? CommandBehavior.SchemaOnly : CommandBehavior.Default))
                    {
                    }
                }
                return "";
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// the value of a count query as text (a file: its number of rows); the error message when
        /// the query fails
        /// </summary>
        public string Getfinalresult(string countQuery, string connString, int providerIndex)
        {
            try
            {
                if (DialectOf(connString, providerIndex) == Dialect.File)
                {
                    return ReadFile(connString, providerIndex).Rows.Count.ToString();
                }
                using (DbConnection conn = Connect(connString, providerIndex))
                {
                    return Convert.ToString(Command(conn, countQuery).ExecuteScalar());
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("interfaceclass", "Getfinalresult()", ex.Message);
                return ex.Message;
            }
        }

        /// <summary>
        /// the number of rows a select statement returns (a file: its number of rows); a failing
        /// statement throws
        /// </summary>
        public int returnCount(string selectStatement, string connString, int providerIndex)
        {
            if (DialectOf(connString, providerIndex) == Dialect.File)
            {
                return ReadFile(connString, providerIndex).Rows.Count;
            }
            int count = 0;
            using (DbConnection conn = Connect(connString, providerIndex))
            using (DbDataReader reader = Command(conn, selectStatement).ExecuteReader())
            {
                while (reader.Read()) count++;
            }
            return count;
        }
        #endregion

        #region private methods

        private static Dialect DialectOf(string connString, int providerIndex)
        {
            string conn = connString.ToLower();
            if (providerIndex == 0) return Dialect.SqlServer;
            if (providerIndex == 1) return Dialect.Oracle;
            if (providerIndex == 2 || providerIndex == 3) return Dialect.File;
            if (conn.Contains("mysql odbc")) return Dialect.MySql;
            if (conn.Contains("*.mdb") || conn.Contains("*.accdb") || conn.Contains("*.dbf") || conn.Contains("*.db")) return Dialect.Access;
            if (conn.Contains("oracle")) return Dialect.Oracle;
            return Dialect.Standard;
        }

        private static DbConnection Connect(string connString, int providerIndex)
        {
            DbConnection conn;
            if (providerIndex == 0) conn = new SqlConnection(connString);
            else if (providerIndex == 1) conn = new OracleConnection(connString);
            else conn = new OdbcConnection(connString);
            conn.Open();
            return conn;
        }

        private static DataTable ReadFile(string path, int providerIndex)
        {
            return providerIndex == 2 ? new CsvToTable().csvImport(path) : new XlsxToTable().xlsUpdate(path);
        }

        private static DataTable ListTables(string connString, int providerIndex, bool withSchema)
        {
            DataTable tables = new DataTable();
            try
            {
                Dialect dialect = DialectOf(connString, providerIndex);
                if (dialect == Dialect.File)
                {
                    tables.Columns.Add("TABLE_NAME");
                    tables.Rows.Add(System.IO.Path.GetFileNameWithoutExtension(connString));
                    return tables;
                }
                using (DbConnection conn = Connect(connString, providerIndex))
                {
                    switch (dialect)
                    {
                        case Dialect.Access:
                            tables = ((OdbcConnection)conn).GetSchema(OdbcMetaDataCollectionNames.Tables);
                            break;
                        case Dialect.MySql:
                            tables = Fill(conn, "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() ORDER BY TABLE_NAME");
                            break;
                        case Dialect.Oracle:
                            tables = Fill(conn, "select owner,table_name from all_tables order by owner");
                            break;
                        default:
                            tables = Fill(conn, "SELECT " + (withSchema ? "TABLE_SCHEMA, " : "") + "TABLE_NAME FROM INFORMATION_SCHEMA.TABLES " +
                                "WHERE TABLE_SCHEMA NOT IN ('information_schema', 'pg_catalog') ORDER BY TABLE_SCHEMA, TABLE_NAME");
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                SPDataCopy.Logger.WriteToLog("interfaceclass", withSchema ? "GetDBNames()" : "GetLibraryDBNames()", ex.Message);
            }
            return tables;
        }

        //a query on the catalog's columns of a table; its parameters, in the order ODBC's ? marks
        //need: the column when oneColumn, the table, the table's schema if it has one (MySQL: the
        //connection's database)
        private static string ColumnQuery(Dialect dialect, string tableName, string select, bool oneColumn)
        {
            int p = oneColumn ? 1 : 0;
            string column = oneColumn ? "COLUMN_NAME = {0} AND " : "";
            bool schema = SplitName(tableName)[0] != null;
            if (dialect == Dialect.MySql)
            {
                return "SELECT " + select + " FROM information_schema.COLUMNS WHERE " + column + "TABLE_SCHEMA = DATABASE() AND TABLE_NAME = {" + p + "} ORDER BY ORDINAL_POSITION";
            }
            if (dialect == Dialect.Oracle)
            {
                return "select " + select + " from all_tab_columns where " + column + "table_name = {" + p + "}" + (schema ? " and owner = {" + (p + 1) + "}" : "") + " order by column_id";
            }
            return "SELECT " + select + " FROM INFORMATION_SCHEMA.COLUMNS WHERE " + column + "TABLE_NAME = {" + p + "}" + (schema ? " AND TABLE_SCHEMA = {" + (p + 1) + "}" : "") + " ORDER BY ORDINAL_POSITION";
        }

        private static string[] TableParameters(Dialect dialect, string tableName)
        {
            string[] name = SplitName(tableName);
            return name[0] == null || dialect == Dialect.MySql ? new[] { name[1] } : new[] { name[1], name[0] };
        }

        private static DataTable CatalogColumns(DbConnection conn, string tableName)
        {
            return ((OdbcConnection)conn).GetSchema(OdbcMetaDataCollectionNames.Columns, new string[] { null, null, SplitName(tableName)[1], null });
        }

        //[schema or null, table] from a table name as the query builder shows it
        private static string[] SplitName(string tableName)
        {
            string[] parts = tableName.Replace("[", "").Replace("]", "").Split('.');
            return parts.Length > 1 ? new[] { parts[parts.Length - 2], parts[parts.Length - 1] } : new[] { null, parts[0] };
        }

        private static string Quote(Dialect dialect, string name)
        {
            switch (dialect)
            {
                case Dialect.SqlServer:
                case Dialect.Access:
                    return "[" + name.Replace("]", "]]") + "]";
                case Dialect.MySql:
                    return "`" + name.Replace("`", "``") + "`";
                default:
                    return "\"" + name.Replace("\"", "\"\"") + "\"";
            }
        }

        private static DbCommand Command(DbConnection conn, string sql)
        {
            DbCommand cmd = conn.CreateCommand();
            cmd.CommandText = sql;
            cmd.CommandTimeout = 0;
            return cmd;
        }

        //runs a query whose {0}, {1} ... stand for the values, passed as parameters
        private static DataTable Fill(DbConnection conn, string sql, params string[] values)
        {
            string[] markers = new string[values.Length];
            for (int i = 0; i < values.Length; i++)
            {
                markers[i] = conn is SqlConnection ? "@p" + i : conn is OracleConnection ? ":p" + i : "?";
            }
            DbCommand cmd = Command(conn, string.Format(sql, markers));
            for (int i = 0; i < values.Length; i++)
            {
                DbParameter parameter = cmd.CreateParameter();
                parameter.ParameterName = conn is SqlConnection ? "@p" + i : "p" + i;
                parameter.Value = values[i];
                cmd.Parameters.Add(parameter);
            }
            DataTable table = new DataTable();
            using (DbDataReader reader = cmd.ExecuteReader())
            {
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    table.Columns.Add(reader.GetName(i), reader.GetFieldType(i));
                }
                object[] row = new object[reader.FieldCount];
                while (reader.Read())
                {
                    reader.GetValues(row);
                    table.Rows.Add(row);
                }
            }
            return table;
        }
        #endregion
    }
}
