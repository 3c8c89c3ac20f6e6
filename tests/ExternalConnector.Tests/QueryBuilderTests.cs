using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// The query builder and interfaceclass against the sample database that
    /// scripts/setup-databases.sh loads into MariaDB and PostgreSQL (customers 5 rows, orders 10).
    /// </summary>
    public class QueryBuilderTests : IDisposable
    {
        private const string MariaDb = "Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; PWD=edcpass; Option=3";
        private const string PostgreSql = "Driver=PostgreSQL Unicode;Server=localhost;Database=edcsample;UID=edcuser;PWD=edcpass;";

        private readonly string folder = Path.Combine(Path.GetTempPath(), "edc-query-" + Guid.NewGuid().ToString("N"));
        private readonly string settingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config", "settings.xml");
        private readonly string savedSettings;

        public QueryBuilderTests()
        {
            Directory.CreateDirectory(folder);
            savedSettings = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
        }

        public void Dispose()
        {
            if (savedSettings != null) File.WriteAllText(settingsFile, savedSettings);
            else if (File.Exists(settingsFile)) File.Delete(settingsFile);
            // the form named the one logger's file after the product
            LogManager.GetInstance().ErrorLogPath = null;
            LogManager.GetInstance().ProductName = null;
            Directory.Delete(folder, true);
        }

        [Fact]
        public void QueryWithJoinAndFilterIsBuiltAndCounted()
        {
            string result = BuildQuery(form =>
            {
                Ui.Click(form, "ColumnMappinClick");

                // merge: customers.customer_id = orders.customer_id, the relation the database has
                Ui.Get<ComboBox>(form, "drpLeftTable").SelectedItem = "customers";
                Ui.Get<ComboBox>(form, "drpRightTable").SelectedItem = "orders";
                Ui.Get<ComboBox>(form, "drpLeftColumn").SelectedValue = "customer_id";
                Ui.Get<ComboBox>(form, "drpRightColumn").SelectedValue = "customer_id";
                Ui.AnswerMessageBox("Yes");
                Ui.Click(form, "btnadd_Click");
                Ui.Click(form, "FilterNext");

                // filter: customers in Leeds, a value the column offers
                Ui.Get<ComboBox>(form, "cmbfiltercolumn").SelectedItem = "city";
                ComboBox values = Ui.Get<ComboBox>(form, "cmbfiltervalue");
                Assert.Equal(new[] { "Bradford", "Hull", "Leeds", "York" }, values.Items.Cast<string>());
                values.SelectedItem = "Leeds";
                Ui.Click(form, "cmbfiltervalue_SelectedIndexChanged");
                Ui.Click(form, "button13_Click");

                // columns: customers.name and orders.amount; then aggregate, group and order left as they are
                TreeView columns = Ui.Get<TreeView>(form, "basecolumntree");
                columns.SelectedNode = columns.Nodes[0].Nodes.Cast<TreeNode>().First(n => n.Text == "name");
                Ui.Click(form, "button9_Click");
                columns.SelectedNode = columns.Nodes[1].Nodes.Cast<TreeNode>().First(n => n.Text == "amount");
                Ui.Click(form, "button9_Click");
                Ui.Click(form, "selectedColumnsFill");
                Ui.Click(form, "button12_Click_2");
                Ui.Click(form, "button29_Click");
                Ui.Click(form, "button12_Click_4");

                // summary: generate the query
                Assert.Equal(7, Ui.Get<TabControl>(form, "tabControl1").SelectedIndex);
            });

            Assert.Equal("4 record(s) matches your query", result);
            Assert.Equal(new[] { "customers", "orders" }, MainForm.tables);
            Assert.Equal(new[] { "edcsample.customers.name", "edcsample.orders.amount" }, MainForm.selectedcolumns);
            Assert.Equal(" Where edcsample.customers.city = 'Leeds' ", MainForm.where);
            Assert.Equal("Inner Join edcsample.orders ON   edcsample.orders.customer_id = edcsample.customers.customer_id", MainForm.columnconditionlist.Single().Trim());
            JoinMapping join = MainForm.joinPreviewDetails.Single();
            Assert.Equal(new[] { "customers", "customer_id", "orders", "customer_id", "Inner" }, new[] { join.leftTable, join.leftColumn, join.rightTable, join.rightCOlumn, join.joinType });
            Assert.StartsWith("select", MainForm.FinalQuery);
            string log = File.ReadAllText(Path.Combine(folder, "ErrorLog", "ExternalDataConnectorErrorLog.txt"));
            Assert.Contains("Query Builder Start", log);
            Assert.DoesNotContain("\tMainForm\t", log);
            Assert.DoesNotContain("\tinterfaceclass\t", log);
            Assert.Equal("4", new interfaceclass().Getfinalresult(frmSPDetails.countQuery, MariaDb, 5));
            Assert.Equal(4, new interfaceclass().returnCount(MainForm.FinalQuery, MariaDb, 5));
        }

        [Fact]
        public void TablesWithoutAMergeConditionAreCrossedInTheQueryAndItsCount()
        {
            string result = BuildQuery(form =>
            {
                // no merge condition and no filter
                Ui.Click(form, "ColumnMappinClick");
                Ui.Click(form, "FilterNext");
                Ui.Click(form, "button13_Click");
                TreeView columns = Ui.Get<TreeView>(form, "basecolumntree");
                columns.SelectedNode = columns.Nodes[0].Nodes.Cast<TreeNode>().First(n => n.Text == "name");
                Ui.Click(form, "button9_Click");
                Ui.Click(form, "selectedColumnsFill");
                Ui.Click(form, "button12_Click_2");
                Ui.Click(form, "button29_Click");
                Ui.Click(form, "button12_Click_4");
            });

            // 5 customers by 10 orders
            Assert.Equal("50 record(s) matches your query", result);
        }

        /// <summary>
        /// Opens the query builder on the sample database, adds customers and orders, runs <paramref name="steps"/>
        /// on the pages after, generates the query and hands back the count line of its last page.
        /// </summary>
        private string BuildQuery(Action<MainForm> steps)
        {
            // the data folder the form logs to, as the program's settings name it
            Directory.CreateDirectory(Path.GetDirectoryName(settingsFile));
            File.WriteAllText(settingsFile, "<DocumentElement><AppdataFolder><Location>" + folder + "</Location></AppdataFolder></DocumentElement>");
            MainForm.where = string.Empty;
            MainForm.FinalQuery = string.Empty;
            MainForm.columnconditionlist.Clear();
            MainForm.tables.Clear();
            MainForm.selectedcolumns.Clear();
            string result = null;
            Ui.Run(() =>
            {
                MainForm form = new MainForm(MariaDb, 5, "edcsample", "dbtosp");
                Ui.WhenShown(f => f == form, f =>
                {
                    // tables: both added
                    TreeView source = Ui.Get<TreeView>(form, "sourcetabeltree");
                    Assert.Equal(new[] { "customers", "orders" }, source.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).Intersect(SampleTables));
                    foreach (TreeNode table in source.Nodes[0].Nodes.Cast<TreeNode>().Where(n => SampleTables.Contains(n.Text)).ToList())
                    {
                        source.SelectedNode = table;
                        Ui.Click(form, "button1_Click");
                    }
                    steps(form);
                    Ui.AnswerMessageBox("Yes");
                    Ui.Click(form, "radbtnnext_CheckedChanged");
                });
                Ui.WhenShown(f => f == form && Ui.Get<TabControl>(form, "tabControl1").SelectedIndex == 8, f =>
                {
                    result = Ui.Get<TextBox>(form, "textBoxError").Text;
                    form.Close();
                });
                form.ShowDialog();
            });
            return result;
        }

        [Fact]
        public void MySqlCatalogGivesTablesColumnsAndTheRelationEitherWay()
        {
            interfaceclass source = new interfaceclass();

            DataTable tables = source.GetDBNames(MariaDb, 5);
            DataTable columns = source.GetColumnnames("orders", MariaDb, 4);
            DataTable relation = source.Checkrelation("customers", "orders", MariaDb, 5);
            DataTable reverse = source.Checkrelation("orders", "customers", MariaDb, 5);

            Assert.Equal(new[] { "customers", "orders" }, Column(tables, 0).Intersect(SampleTables));
            Assert.Equal(1, tables.Columns.Count);
            Assert.Equal("Column_Name", columns.Columns[0].ColumnName);
            Assert.Equal(new[] { "order_id", "customer_id", "product", "quantity", "amount", "order_date" }, Column(columns, 0));
            Assert.Equal(new[] { "customer_id", "customer_id" }, relation.Rows.Cast<DataRow>().Single().ItemArray.Select(v => v.ToString()));
            Assert.Equal(1, reverse.Rows.Count);
            Assert.Equal(0, source.Checkrelation("customers", "customers", MariaDb, 5).Rows.Count);
            Assert.Equal("decimal", source.GetType("orders", "amount", MariaDb, 5));
        }

        [Fact]
        public void StandardCatalogGivesSchemaAndTableAndTakesBracketedNames()
        {
            interfaceclass source = new interfaceclass();

            DataTable tables = source.GetDBNames(PostgreSql, 5);
            DataTable library = source.GetLibraryDBNames(PostgreSql, 5);
            DataTable columns = source.GetColumnnames("[[public].[customers]]", PostgreSql, 5);
            DataTable relation = source.Checkrelation("[customers]", "[orders]", PostgreSql, 5);
            List<string> cities = source.ShowValue("city", "[[public].[customers]]", PostgreSql, 5);

            Assert.Equal(new[] { "public.customers", "public.orders" }, tables.Rows.Cast<DataRow>().Where(r => SampleTables.Contains(r[1].ToString())).Select(r => r[0] + "." + r[1]));
            Assert.Equal(new[] { "customers", "orders" }, Column(library, 0).Intersect(SampleTables));
            Assert.Equal(new[] { "customer_id", "name", "city", "credit_limit", "joined_on" }, Column(columns, 0));
            Assert.Equal(new[] { "customer_id", "customer_id" }, relation.Rows.Cast<DataRow>().Single().ItemArray.Select(v => v.ToString()));
            Assert.Equal(new[] { "Bradford", "Hull", "Leeds", "York" }, cities);
        }

        [Theory]
        [InlineData(MariaDb, "near 'selec")]
        [InlineData(PostgreSql, "syntax error at or near \"selec\"")]
        public void QueryIsCheckedAndCounted(string connString, string syntaxError)
        {
            interfaceclass source = new interfaceclass();
            const string query = "select name from customers where city = 'Leeds'";

            Assert.Equal("", source.querysyntax(query, connString, 5));
            Assert.Contains(syntaxError, source.querysyntax("selec name from customers", connString, 5));
            Assert.Contains("nosuch", source.querysyntax("select nosuch from customers", connString, 5));
            Assert.Equal("10", source.Getfinalresult("select count(*) from orders", connString, 5));
            Assert.Equal(2, source.returnCount(query, connString, 4));
            Assert.ThrowsAny<Exception>(() => source.returnCount("select * from nosuch", connString, 4));
        }

        [Fact]
        public void CsvFileStandsForOneTableReadWhole()
        {
            string path = Path.Combine(folder, "people.csv");
            File.WriteAllText(path, "Name,City\r\nAlice,Oslo\r\nBob,Rome\r\nCarl,Oslo\r\n");
            interfaceclass source = new interfaceclass();

            Assert.Equal(new[] { "people" }, Column(source.GetDBNames(path, 2), 0));
            Assert.Equal(new[] { "Name", "City" }, Column(source.GetColumnnames("[people]", path, 2), 0));
            Assert.Equal(new[] { "Oslo", "Rome" }, source.ShowValue("City", "[people]", path, 2));
            Assert.Equal("", source.querysyntax("anything", path, 2));
            Assert.Equal(3, source.returnCount("", path, 2));
        }

        // Other suites' tests may leave tables of their own in the sample database.
        private static readonly string[] SampleTables = { "customers", "orders" };

        private static IEnumerable<string> Column(DataTable table, int index)
        {
            return table.Rows.Cast<DataRow>().Select(r => r[index].ToString());
        }
    }
}
