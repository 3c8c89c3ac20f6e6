using System;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    public class FileSourceTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "edc-files-" + Guid.NewGuid().ToString("N"));

        public FileSourceTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            LogManager.GetInstance().ErrorLogPath = null;
            Directory.Delete(folder, true);
        }

        [Fact]
        public void CsvFileIsReadWithItsHeaderRow()
        {
            string path = Path.Combine(folder, "people.csv");
            File.WriteAllText(path, "Name,City\r\nAlice,Oslo\r\nBob,\"Rome, Italy\"\r\n");

            DataTable table = new CsvToTable().csvImport(path);

            Assert.Equal(new[] { "Name", "City" }, new[] { table.Columns[0].ColumnName, table.Columns[1].ColumnName });
            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("Bob", table.Rows[1]["Name"]);
            Assert.Equal("Rome, Italy", table.Rows[1]["City"]);
        }

        [Theory]
        [InlineData("orders.xlsx")]
        [InlineData("ORDERS.XLSX")]
        public void XlsxFileIsReadFromItsFirstSheet(string fileName)
        {
            string path = Path.Combine(folder, fileName);
            WriteWorkbook(path,
                "<row r=\"1\"><c r=\"A1\" t=\"inlineStr\"><is><t>Item</t></is></c><c r=\"B1\" t=\"inlineStr\"><is><t>Amount</t></is></c></row>" +
                "<row r=\"2\"><c r=\"A2\" t=\"inlineStr\"><is><t>Pen</t></is></c><c r=\"B2\"><v>12.5</v></c></row>" +
                "<row r=\"3\"><c r=\"A3\" t=\"inlineStr\"><is><t>Ink</t></is></c><c r=\"B3\"><v>3</v></c></row>",
                "<row r=\"1\"><c r=\"A1\" t=\"inlineStr\"><is><t>Other</t></is></c></row>");

            DataTable table = new XlsxToTable().xlsUpdate(path);

            Assert.Equal(new[] { "Item", "Amount" }, new[] { table.Columns[0].ColumnName, table.Columns[1].ColumnName });
            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("Pen", table.Rows[0]["Item"]);
            Assert.Equal(12.5, table.Rows[0]["Amount"]);
        }

        [Fact]
        public void EmptyPathIsRefusedAndLogged()
        {
            LogManager.GetInstance().ErrorLogPath = Path.Combine(folder, "ErrorLog");

            DataTable csv = new CsvToTable().csvImport("");
            DataTable xlsx = new XlsxToTable().xlsUpdate("");

            Assert.Null(csv);
            Assert.Null(xlsx);
            // the log file is named after the product an earlier caller set, if any
            string log = File.ReadAllText(Directory.GetFiles(Path.Combine(folder, "ErrorLog")).Single());
            Assert.Contains("CsvToTable\tGetDataTableFromCsv()", log);
            Assert.Contains("XlsxToTable\tGetExcelSheetNames()", log);
        }

        /// <summary>Writes a workbook with the given sheets (rows as SpreadsheetML), first sheet "Orders".</summary>
        private static void WriteWorkbook(string path, params string[] sheets)
        {
            const string main = "http://schemas.openxmlformats.org/spreadsheetml/2006/main";
            const string rel = "http://schemas.openxmlformats.org/officeDocument/2006/relationships";
            StringBuilder types = new StringBuilder(), list = new StringBuilder(), rels = new StringBuilder();
            using (ZipArchive zip = ZipFile.Open(path, ZipArchiveMode.Create))
            {
                for (int i = 1; i <= sheets.Length; i++)
                {
                    types.AppendFormat("<Override PartName=\"/xl/worksheets/sheet{0}.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml\"/>", i);
                    list.AppendFormat("<sheet name=\"{0}\" sheetId=\"{1}\" r:id=\"rId{1}\"/>", i == 1 ? "Orders" : "Sheet" + i, i);
                    rels.AppendFormat("<Relationship Id=\"rId{0}\" Type=\"{1}/worksheet\" Target=\"worksheets/sheet{0}.xml\"/>", i, rel);
                    Add(zip, "xl/worksheets/sheet" + i + ".xml", "<worksheet xmlns=\"" + main + "\"><sheetData>" + sheets[i - 1] + "</sheetData></worksheet>");
                }
                Add(zip, "[Content_Types].xml", "<Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\"><Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/><Default Extension=\"xml\" ContentType=\"application/xml\"/><Override PartName=\"/xl/workbook.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml\"/>" + types + "</Types>");
                Add(zip, "_rels/.rels", "<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"rId1\" Type=\"" + rel + "/officeDocument\" Target=\"xl/workbook.xml\"/></Relationships>");
                Add(zip, "xl/workbook.xml", "<workbook xmlns=\"" + main + "\" xmlns:r=\"" + rel + "\"><sheets>" + list + "</sheets></workbook>");
                Add(zip, "xl/_rels/workbook.xml.rels", "<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\">" + rels + "</Relationships>");
            }
        }

        private static void Add(ZipArchive zip, string name, string text)
        {
            using (StreamWriter writer = new StreamWriter(zip.CreateEntry(name).Open()))
            {
                writer.Write(text);
            }
        }
    }
}
