using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace TaskRunner.Tests
{
    /// <summary>Scheduled database tasks run by EDCTaskRunner.exe: MariaDB rows into a SharePoint list and library, a list into a MariaDB table.</summary>
    public class DatabaseTaskTests : RunnerTest
    {
        [Fact]
        public void DbToSpTaskAddsTheQueryRowsToTheList()
        {
            string site = Site("sp.runner.test/sites/ops");
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Customers"));
            File.WriteAllText(Path.Combine(site, "Lists", "Customers", "list.xml"),
                "<List Title=\"Customers\" BaseTemplate=\"100\"><Fields><Field Name=\"CustomerId\" DisplayName=\"CustomerId\" Type=\"Number\"/><Field Name=\"City\" DisplayName=\"City\" Type=\"Text\"/>" +
                "<Field Name=\"CreditLimit\" DisplayName=\"CreditLimit\" Type=\"Number\"/></Fields><Items><Item ID=\"1\"><Title>Old name</Title><CustomerId>2</CustomerId><City>Selby</City></Item></Items></List>");
            SaveTask("Customers nightly", new Dictionary<string, object>
            {
                { "TaskType", "dbtosp" }, { "DestinationUrl", "http://sp.runner.test/sites/ops" }, { "DestList", "Customers" },
                { "DataSourceProvider", 5 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DataBaseName", "edcsample" },
                { "DbAuthType", "SqlAuthentication" }, { "DbUserName", "edcuser" }, { "QueryType", "Manual" },
                { "SelectStatement", "SELECT customer_id, name, city, credit_limit FROM customers" }, { "OverWriteConditions", "Update the existing list item" },
            });
            SaveMappings("Customers nightly", "Title (Text)|name (System.String)|false", "CustomerId (Number)|customer_id (System.Int32)|True",
                "City (Text)|city (System.String)|false", "CreditLimit (Number)|credit_limit (System.Decimal)|false");

            RunRunner("Customers nightly");

            XElement[] items = Items(site, "Customers");
            Assert.Equal(5, items.Length);
            Assert.Equal("Birch & Sons|York", (string)items[0].Element("Title") + "|" + (string)items[0].Element("City"));
            Assert.Equal("Cedar Logistics|12000", items.Where(i => (string)i.Element("CustomerId") == "3").Select(i => (string)i.Element("Title") + "|" + (string)i.Element("CreditLimit")).Single());
            Dictionary<string, string> history = History(Runs("Customers nightly").Single());
            Assert.Equal("Copy Complete", history["TaskResult"]);
            Assert.Equal(new[] { "5", "4", "1" }, new[] { history["totalRecords"], history["AddedRecords"], history["ModifiedRecords"] });
        }
    }
}
