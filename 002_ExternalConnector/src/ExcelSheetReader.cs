/*
 * Fills a DataTable from the current sheet of an ExcelDataReader reader (CSV or XLSX), as the
 * Jet/ACE drivers did: with a header row the first row names the columns (an empty or repeated
 * name becomes F1, F2, ...), each further row is one data row, and a column whose values are all
 * of one type takes that type (text otherwise).
 */
using System;
using System.Collections.Generic;
using System.Data;
using ExcelDataReader;

namespace ExternalConnector
{
    internal static class ExcelSheetReader
    {
        public static void Fill(DataTable table, IExcelDataReader reader, bool firstRowIsHeader)
        {
            List<string> names = null;
            List<object[]> rows = new List<object[]>();
            while (reader.Read())
            {
                object[] values = new object[reader.FieldCount];
                for (int i = 0; i < values.Length; i++)
                {
                    values[i] = reader.GetValue(i) ?? DBNull.Value;
                }
                if (names == null)
                {
                    names = new List<string>();
                    for (int i = 0; i < values.Length; i++)
                    {
                        string name = firstRowIsHeader ? Convert.ToString(values[i]).Trim() : "";
                        names.Add(name == "" || names.Contains(name) ? "F" + (i + 1) : name);
                    }
                    if (firstRowIsHeader)
                    {
                        continue;
                    }
                }
                rows.Add(values);
            }
            if (names == null)
            {
                return;
            }
            for (int i = 0; i < names.Count; i++)
            {
                Type type = null;
                foreach (object[] row in rows)
                {
                    if (i < row.Length && row[i] != DBNull.Value)
                    {
                        type = type == null || type == row[i].GetType() ? row[i].GetType() : typeof(string);
                    }
                }
                table.Columns.Add(names[i], type ?? typeof(string));
            }
            foreach (object[] row in rows)
            {
                DataRow dataRow = table.NewRow();
                for (int i = 0; i < names.Count && i < row.Length; i++)
                {
                    dataRow[i] = table.Columns[i].DataType == typeof(string) && row[i] != DBNull.Value ? Convert.ToString(row[i]) : row[i];
                }
                table.Rows.Add(dataRow);
            }
        }
    }
}
