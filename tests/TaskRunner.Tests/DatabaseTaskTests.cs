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
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Towns"));
            // A lookup column on the list Towns and a managed metadata column on the term set Regions.
            File.WriteAllText(Path.Combine(site, "Lists", "Towns", "list.xml"), "<List Title=\"Towns\" BaseTemplate=\"100\" Id=\"{11111111-1111-1111-1111-111111111111}\"><Items>" +
                string.Concat(new[] { "Leeds", "York", "Hull", "Bradford" }.Select((t, i) => "<Item ID=\"" + (i + 1) + "\"><Title>" + t + "</Title></Item>")) + "</Items></List>");
            File.WriteAllText(Path.Combine(site, "taxonomy.xml"), "<TermStores><TermStore Id=\"{aaaaaaaa-0000-0000-0000-000000000001}\" DefaultLanguage=\"1033\"><TermSet Id=\"{bbbbbbbb-0000-0000-0000-000000000001}\" Name=\"Regions\">" +
                "<Term Id=\"{cccccccc-0000-0000-0000-000000000001}\" Name=\"Leeds\"/><Term Id=\"{cccccccc-0000-0000-0000-000000000003}\" Name=\"Hull\"/></TermSet></TermStore></TermStores>");
            File.WriteAllText(Path.Combine(site, "Lists", "Customers", "list.xml"),
                "<List Title=\"Customers\" BaseTemplate=\"100\"><Fields><Field Name=\"CustomerId\" DisplayName=\"CustomerId\" Type=\"Number\"/><Field Name=\"City\" DisplayName=\"City\" Type=\"Text\"/>" +
                "<Field Name=\"CreditLimit\" DisplayName=\"CreditLimit\" Type=\"Number\"/><Field Name=\"Town\" DisplayName=\"Town\" Type=\"Lookup\" List=\"{11111111-1111-1111-1111-111111111111}\" ShowField=\"Title\"/>" +
                "<Field Name=\"Region\" DisplayName=\"Region\" Type=\"TaxonomyFieldType\"><Customization><ArrayOfProperty><Property><Name>SspId</Name><Value>aaaaaaaa-0000-0000-0000-000000000001</Value></Property>" +
                "<Property><Name>TermSetId</Name><Value>bbbbbbbb-0000-0000-0000-000000000001</Value></Property></ArrayOfProperty></Customization></Field></Fields>" +
                "<Items><Item ID=\"1\"><Title>Old name</Title><CustomerId>2</CustomerId><City>Selby</City></Item></Items></List>");
            SaveTask("Customers nightly", new Dictionary<string, object>
            {
                { "TaskType", "dbtosp" }, { "DestinationUrl", "http://sp.runner.test/sites/ops" }, { "DestList", "Customers" },
                { "DataSourceProvider", 5 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DataBaseName", "edcsample" },
                { "DbAuthType", "SqlAuthentication" }, { "DbUserName", "edcuser" }, { "QueryType", "Manual" },
                { "SelectStatement", "SELECT customer_id, name, city, credit_limit FROM customers" }, { "OverWriteConditions", "Update the existing list item" },
            });
            SaveMappings("Customers nightly", "Title (Text)|name (System.String)|false", "CustomerId (Number)|customer_id (System.Int32)|True",
                "City (Text)|city (System.String)|false", "CreditLimit (Number)|credit_limit (System.Decimal)|false", "Town (Lookup)|city (System.String)|false",
                "Region (Managed Metadata)|city (System.String)|false");

            RunRunner("Customers nightly");

            XElement[] items = Items(site, "Customers");
            Assert.Equal(5, items.Length);
            Assert.Equal("Birch & Sons|York", (string)items[0].Element("Title") + "|" + (string)items[0].Element("City"));
            Assert.Equal("Cedar Logistics|12000|3;#Hull|Hull|cccccccc-0000-0000-0000-000000000003", items.Where(i => (string)i.Element("CustomerId") == "3")
                .Select(i => (string)i.Element("Title") + "|" + (string)i.Element("CreditLimit") + "|" + (string)i.Element("Town") + "|" + (string)i.Element("Region")).Single());
            Assert.Equal("4;#Bradford|", items.Where(i => (string)i.Element("CustomerId") == "5").Select(i => (string)i.Element("Town") + "|" + (string)i.Element("Region")).Single());
            Dictionary<string, string> history = History(Runs("Customers nightly").Single());
            Assert.Equal("Copy Complete", history["TaskResult"]);
            Assert.Equal(new[] { "5", "4", "1" }, new[] { history["totalRecords"], history["AddedRecords"], history["ModifiedRecords"] });
        }

        [Fact]
        public void DbToSpLibraryTaskSetsTheMetadataOfTheMatchingDocuments()
        {
            string site = Site("sp.runner.test/sites/docs");
            string library = Path.Combine(site, "Lists", "Contracts");
            Directory.CreateDirectory(Path.Combine(library, "Files"));
            File.WriteAllText(Path.Combine(library, "Files", "alder.txt"), "contract");
            File.WriteAllText(Path.Combine(library, "Files", "cedar.txt"), "contract");
            File.WriteAllText(Path.Combine(library, "list.xml"),
                "<List Title=\"Contracts\" BaseTemplate=\"101\"><Fields><Field Name=\"CustomerId\" DisplayName=\"CustomerId\" Type=\"Number\"/></Fields><Items>" +
                "<Item ID=\"1\"><FSObjType>0</FSObjType><FileDirRef>/sites/docs/Contracts</FileDirRef><FileLeafRef>alder.txt</FileLeafRef><CustomerId>1</CustomerId></Item>" +
                "<Item ID=\"2\"><FSObjType>0</FSObjType><FileDirRef>/sites/docs/Contracts</FileDirRef><FileLeafRef>cedar.txt</FileLeafRef><CustomerId>3</CustomerId></Item></Items></List>");
            SaveTask("Contract owners", new Dictionary<string, object>
            {
                { "TaskType", "dbtosplibrary" }, { "DestinationUrl", "http://sp.runner.test/sites/docs" }, { "DestList", "Contracts" },
                { "DataSourceProvider", 4 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DataBaseName", "edcsample" },
                { "DbAuthType", "SqlAuthentication" }, { "DbUserName", "edcuser" }, { "QueryType", "Manual" },
                { "SelectStatement", "SELECT customer_id, name, city FROM customers" }, { "OverWriteConditions", "Update the existing list item" },
            });
            // An existing column as the key and a new one ("Region (Text)") the run adds to the library.
            SaveMappings("Contract owners", "CustomerId (Number)|customer_id (int)|True", "Title (Text)|name (varchar)|false", "Region (Text)|city (varchar)|false");

            RunRunner("Contract owners");

            XElement list = XDocument.Load(Path.Combine(library, "list.xml")).Root;
            Assert.Contains(list.Element("Fields").Elements("Field"), f => (string)f.Attribute("DisplayName") == "Region" && (string)f.Attribute("Type") == "Text");
            Assert.Equal(new[] { "alder.txt|Alder Trading|Leeds", "cedar.txt|Cedar Logistics|Hull" },
                list.Element("Items").Elements("Item").Select(i => (string)i.Element("FileLeafRef") + "|" + (string)i.Element("Title") + "|" + (string)i.Element("Region")));
            Dictionary<string, string> history = History(Runs("Contract owners").Single());
            Assert.Equal(new[] { "5", "2", "3", "0" }, new[] { history["totalRecords"], history["ModifiedRecords"], history["SkippedRecords"], history["AddedRecords"] });
        }

        [Fact]
        public void SpToDbTaskCopiesTheListAndLaterOnlyWhatChangedSinceTheLastRun()
        {
            string site = Site("sp.runner.test/sites/hr");
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Staff"));
            string listFile = Path.Combine(site, "Lists", "Staff", "list.xml");
            File.WriteAllText(listFile,
                "<List Title=\"Staff\" BaseTemplate=\"100\"><Fields><Field Name=\"EmpCode\" DisplayName=\"EmpCode\" Type=\"Text\"/><Field Name=\"Salary\" DisplayName=\"Salary\" Type=\"Number\"/></Fields><Items>" +
                "<Item ID=\"1\"><Title>Ann C:\\Data\\</Title><EmpCode>E1</EmpCode><Salary>1234.5</Salary><Created>2020-01-01T00:00:00Z</Created><Modified>2020-01-01T00:00:00Z</Modified></Item>" +
                "<Item ID=\"2\"><Title>Bob</Title><EmpCode>E2</EmpCode><Salary>980.25</Salary><Created>2020-01-01T00:00:00Z</Created><Modified>2020-01-01T00:00:00Z</Modified></Item></Items></List>");
            Sql("DROP TABLE IF EXISTS runner_staff", "CREATE TABLE runner_staff (Title VARCHAR(50), EmpCode VARCHAR(10), Salary DECIMAL(10,2))",
                "INSERT INTO runner_staff VALUES ('Zed', 'E9', 10)");
            try
            {
                SaveTask("Staff to MariaDB", new Dictionary<string, object>
                {
                    { "TaskType", "sptodb" }, { "DestinationUrl", "http://sp.runner.test/sites/hr" }, { "DestList", "Staff" },
                    { "DataSourceProvider", 4 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DataBaseName", "edcsample" },
                    { "TableName", "runner_staff" }, { "DbAuthType", "SqlAuthentication" }, { "DbUserName", "edcuser" },
                    { "OverWriteConditions", "Update the existing list item" }, { "PerformAdd", true }, { "PerformUpdate", true }, { "PerformDelete", true },
                });
                SaveMappings("Staff to MariaDB", "Title (Text)|Title (System.String)|false", "EmpCode (Text)|EmpCode (System.String)|True", "Salary (Number)|Salary (System.Decimal)|false");

                RunRunner("Staff to MariaDB");

                // a name with backslashes is stored exactly as the list holds it
                Assert.Equal(new[] { "Ann C:\\Data\\|E1|1234.50", "Bob|E2|980.25" },
                    Query("SELECT Title, EmpCode, Salary FROM runner_staff ORDER BY EmpCode").Rows.Cast<System.Data.DataRow>().Select(r => r[0] + "|" + r[1] + "|" + ((decimal)r[2]).ToString(System.Globalization.CultureInfo.InvariantCulture)));
                Dictionary<string, string> first = History(Runs("Staff to MariaDB").Single());
                Assert.Equal(new[] { "2", "2", "1" }, new[] { first["RecordstobeModified"], first["AddedRecords"], first["DeletedRecords"] });

                // Ann's salary changes after the first run: the second run finds that run's end time and updates her row only.
                System.Threading.Thread.Sleep(1000);
                XDocument list = XDocument.Load(listFile);
                XElement ann = list.Root.Element("Items").Elements("Item").First();
                ann.SetElementValue("Salary", "2000.75");
                ann.SetElementValue("Modified", System.DateTime.UtcNow.AddMinutes(1).ToString("yyyy-MM-ddTHH:mm:ssZ"));
                list.Save(listFile);

                RunRunner("Staff to MariaDB");

                Assert.Equal(new[] { "E1|2000.75", "E2|980.25" },
                    Query("SELECT EmpCode, Salary FROM runner_staff ORDER BY EmpCode").Rows.Cast<System.Data.DataRow>().Select(r => r[0] + "|" + ((decimal)r[1]).ToString(System.Globalization.CultureInfo.InvariantCulture)));
                Dictionary<string, string> second = History(Runs("Staff to MariaDB")[1]);
                Assert.Equal(new[] { "1", "1", "0", "0" }, new[] { second["RecordstobeModified"], second["ModifiedRecords"], second["AddedRecords"], second["DeletedRecords"] });
            }
            finally
            {
                Sql("DROP TABLE IF EXISTS runner_staff");
            }
        }

        [Fact]
        public void AutoSyncDeletesTheListItemsNoRowMatchedPastTheFirstThousand()
        {
            string site = Site("sp.runner.test/sites/ops");
            Directory.CreateDirectory(Path.Combine(site, "Lists", "Customers"));
            File.WriteAllText(Path.Combine(site, "Lists", "Customers", "list.xml"),
                "<List Title=\"Customers\" BaseTemplate=\"100\"><Fields><Field Name=\"CustomerId\" DisplayName=\"CustomerId\" Type=\"Number\"/></Fields><Items>" +
                string.Concat(Enumerable.Range(1, 1003).Select(i => "<Item ID=\"" + i + "\"><Title>stale " + i + "</Title><CustomerId>" + (i + 100) + "</CustomerId></Item>")) + "</Items></List>");
            SaveTask("Customers in sync", new Dictionary<string, object>
            {
                { "TaskType", "dbtosp" }, { "DestinationUrl", "http://sp.runner.test/sites/ops" }, { "DestList", "Customers" },
                { "DataSourceProvider", 5 }, { "OdbcDriver", "MySQL ODBC MariaDB Driver" }, { "DataSource", "localhost" }, { "DataBaseName", "edcsample" },
                { "DbAuthType", "SqlAuthentication" }, { "DbUserName", "edcuser" }, { "AutoSync", true },
                { "SelectStatement", "SELECT customer_id, name FROM customers WHERE customer_id <= 2" }, { "OverWriteConditions", "Update the existing list item" },
            });
            SaveMappings("Customers in sync", "Title (Text)|name (System.String)|false", "CustomerId (Number)|customer_id (System.Int32)|True");

            RunRunner("Customers in sync");

            Assert.Equal(new[] { "Alder Trading", "Birch & Sons" }, Items(site, "Customers").Select(i => (string)i.Element("Title")).OrderBy(t => t));
            Dictionary<string, string> history = History(Runs("Customers in sync").Single());
            Assert.Equal(new[] { "1003", "1003" }, new[] { history["RecordstobeDeleted"], history["DeletedRecords"] });
        }
    }
}
