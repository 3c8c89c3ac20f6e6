using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// Export and publish after a run (PublishFile): MariaDB rows and SharePoint list items written
    /// by the 004 report writers, copied to the export path or uploaded to a library of the
    /// SharePoint stand-in; and PublishUrl, the dialog that collects the publish credentials.
    /// </summary>
    public class PublishTests : IDisposable
    {
        private const string MariaDb = "Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; PWD=edcpass; Option=3";
        private const string Site = "http://sp.example.local/sites/pub";

        private readonly string folder = Path.Combine(Path.GetTempPath(), "edc-publish-" + Guid.NewGuid().ToString("N"));
        private readonly string settingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config", "settings.xml");
        private readonly string savedSettings;
        private readonly string siteDir;

        public PublishTests()
        {
            siteDir = Path.Combine(folder, "sp", "sp.example.local", "sites", "pub");
            Directory.CreateDirectory(Path.Combine(siteDir, "Lists", "Reports"));
            File.WriteAllText(Path.Combine(siteDir, "web.xml"), "<Web Title=\"Publishing\"/>");
            File.WriteAllText(Path.Combine(siteDir, "Lists", "Reports", "list.xml"), "<List Title=\"Reports\" BaseTemplate=\"101\"/>");
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", Path.Combine(folder, "sp"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(folder, "credentials"));
            // the data folder whose Export folder takes the report files, as the program's settings name it
            savedSettings = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
            Directory.CreateDirectory(Path.GetDirectoryName(settingsFile));
            File.WriteAllText(settingsFile, "<DocumentElement><AppdataFolder><Location>" + folder + "</Location></AppdataFolder></DocumentElement>");
            // publish reads its rows through a frmSPDetails, whose constructor checks the trial: the
            // trial's files as an installer lays them down, and the engine's expired flag clear
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
            {
                string file = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(settingsFile)), name);
                if (!File.Exists(file)) File.Copy(Path.Combine(Path.GetDirectoryName(typeof(PublishTests).Assembly.Location), "LicenseTemplate", name), file);
            }
            typeof(Licensing.LicenseManager).Assembly.GetType("Licensing.LicenseUtilities").GetField("IsLicenseValid").SetValue(null, false);
            LogManager.GetInstance().ErrorLogPath = Path.Combine(folder, "ErrorLog");
            LogManager.GetInstance().ProductName = "ExternalDataConnector";
        }

        public void Dispose()
        {
            if (savedSettings != null) File.WriteAllText(settingsFile, savedSettings);
            else if (File.Exists(settingsFile)) File.Delete(settingsFile);
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", null);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", null);
            LogManager.GetInstance().ErrorLogPath = null;
            LogManager.GetInstance().ProductName = null;
            Directory.Delete(folder, true);
        }

        private static PublishAuthTypes StoredWindowsCredentials()
        {
            return new PublishAuthTypes { AuthType = 0, UserName = @"EXAMPLE\ann", PassWord = "StoredCredentials", PublishWndCredType = "Default" };
        }

        private string[] LibraryFiles()
        {
            string files = Path.Combine(siteDir, "Lists", "Reports", "Files");
            return Directory.Exists(files) ? Directory.GetFiles(files).Select(Path.GetFileName).OrderBy(n => n).ToArray() : new string[0];
        }

        private int LibraryItemId(string fileName)
        {
            XDocument list = XDocument.Load(Path.Combine(siteDir, "Lists", "Reports", "list.xml"));
            return (int)list.Descendants("Item").Single(i => (string)i.Element("FileLeafRef") == fileName).Attribute("ID");
        }

        /// <summary>The CSV report's column header and data rows (below the report's title block).</summary>
        private static string[] CsvTable(string path)
        {
            return File.ReadAllLines(path).SkipWhile(l => !l.StartsWith("\"")).ToArray();
        }

        [Fact]
        public void MariaDbQueryIsExportedToEachFormat()
        {
            string select = "select customer_id, name, city from customers order by customer_id";
            string export = Path.Combine(folder, "out");
            Directory.CreateDirectory(export);
            // format index as the runners pass it: 0 CSV, 1 XLSX, 2 HTML; ODBC source (5)
            new PublishFile().publish("", MariaDb, select, 5, 0, "", "", "", "", null, true, Path.Combine(export, "customers.csv"), false);
            new PublishFile().publish("", MariaDb, select, 5, 1, "", "", "", "", null, true, Path.Combine(export, "customers.xlsx"), false);
            new PublishFile().publish("", MariaDb, select, 5, 2, "", "", "", "", null, true, Path.Combine(export, "customers.html"), false);

            string[] csv = CsvTable(Path.Combine(export, "customers.csv"));
            Assert.Equal(6, csv.Length);
            Assert.Contains("city", csv[0]);
            Assert.Contains("Leeds", string.Join("\n", csv));
            DataTable xlsx = new XlsxToTable().xlsUpdate(Path.Combine(export, "customers.xlsx"));
            // below the title block: the column header row, then the rows
            string[] sheet = xlsx.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray)).SkipWhile(r => !r.Contains("city")).ToArray();
            Assert.Equal("customer_id|name|city", sheet[0]);
            Assert.Equal(6, sheet.Length);
            Assert.Contains("Leeds", File.ReadAllText(Path.Combine(export, "customers.html")));
            // the report files made under the data folder's Export are gone once copied
            Assert.Empty(Directory.GetFiles(Path.Combine(folder, "Export")));

            // an export path that exists already is kept; the new file gets a time-stamped name beside it
            new PublishFile().publish("", MariaDb, select, 5, 0, "", "", "", "", null, true, Path.Combine(export, "customers.csv"), false);
            Assert.Equal(2, Directory.GetFiles(export, "customers*.csv").Length);
        }

        [Fact]
        public void ExportIsUploadedToTheLibraryInEachMode()
        {
            PublishAuthTypes auth = StoredWindowsCredentials();
            string all = "select name from customers";
            string leeds = "select name from customers where city = 'Leeds'";
            new PublishFile().publish("", MariaDb, all, 5, 0, Site, "Reports", "customers", "Overwrite", auth, false, "", true);
            Assert.Equal(new[] { "customers.csv" }, LibraryFiles());
            int first = LibraryItemId("customers.csv");
            Assert.Equal(6, CsvTable(Path.Combine(siteDir, "Lists", "Reports", "Files", "customers.csv")).Length);

            // Overwrite: the item is deleted and the file added again
            new PublishFile().publish("", MariaDb, leeds, 5, 0, Site, "Reports", "customers", "Overwrite", auth, false, "", true);
            Assert.Equal(new[] { "customers.csv" }, LibraryFiles());
            Assert.NotEqual(first, LibraryItemId("customers.csv"));
            string[] overwritten = CsvTable(Path.Combine(siteDir, "Lists", "Reports", "Files", "customers.csv"));
            Assert.True(overwritten.Length < 6);

            // Add as a new version: the same item gets the new file
            int second = LibraryItemId("customers.csv");
            new PublishFile().publish("", MariaDb, all, 5, 0, Site, "Reports", "customers", "Add as a new version", auth, false, "", true);
            Assert.Equal(new[] { "customers.csv" }, LibraryFiles());
            Assert.Equal(second, LibraryItemId("customers.csv"));
            Assert.Equal(6, CsvTable(Path.Combine(siteDir, "Lists", "Reports", "Files", "customers.csv")).Length);

            // Add as new list item: a second file with a time-stamped name
            new PublishFile().publish("", MariaDb, all, 5, 1, Site, "Reports", "customers", "Add as new list item", auth, false, "", true);
            new PublishFile().publish("", MariaDb, all, 5, 0, Site, "Reports", "customers", "Add as new list item", auth, false, "", true);
            string[] files = LibraryFiles();
            Assert.Equal(3, files.Length);
            Assert.Contains("customers.xlsx", files);
            Assert.Matches(@"^customers_\d{4}-\d\d-\d\d-\d\d-\d\d-\d\d\.csv$", files.Single(f => f != "customers.csv" && f != "customers.xlsx"));
            Assert.Empty(Directory.GetFiles(Path.Combine(folder, "Export")));
        }

        [Fact]
        public void FileNameWithAnAmpersandIsFoundAndOverwrittenInTheLibrary()
        {
            PublishAuthTypes auth = StoredWindowsCredentials();
            new PublishFile().publish("", MariaDb, "select name from customers", 5, 0, Site, "Reports", "R&D", "Overwrite", auth, false, "", true);
            new PublishFile().publish("", MariaDb, "select name from customers", 5, 0, Site, "Reports", "R&D", "Overwrite", auth, false, "", true);
            Assert.Equal(new[] { "R&D.csv" }, LibraryFiles());
        }

        [Fact]
        public void ListItemsAreExportedThroughListPublish()
        {
            // a list of 1,001 items: read in pages of 1,000
            string listDir = Path.Combine(siteDir, "Lists", "Employees");
            Directory.CreateDirectory(listDir);
            StringBuilder items = new StringBuilder();
            for (int i = 1; i <= 1001; i++)
            {
                items.AppendFormat("<Item ID=\"{0}\"><Title>Person {0}</Title><Dept>{1}</Dept></Item>", i, i % 2 == 0 ? "HR" : "IT");
            }
            File.WriteAllText(Path.Combine(listDir, "list.xml"), "<List Title=\"Employees\" BaseTemplate=\"100\"><Fields>"
                + "<Field Name=\"Dept\" DisplayName=\"Department\" Type=\"Choice\"><CHOICES><CHOICE>HR</CHOICE><CHOICE>IT</CHOICE></CHOICES></Field>"
                + "</Fields><Items>" + items + "</Items></List>");
            string export = Path.Combine(folder, "employees.csv");
            // as the SharePoint-to-data-source runner calls it for a CSV destination
            new PublishFile().listPublish(Site, "WindowsAuthentication", "Employees", @"EXAMPLE\ann", "Default", 0, string.Empty, string.Empty, string.Empty, string.Empty, null, null, true, export, false);

            string[] csv = CsvTable(export);
            Assert.Equal(1002, csv.Length);
            Assert.Contains("Title", csv[0]);
            Assert.Contains("Department", csv[0]);
            Assert.DoesNotContain("URL Path", csv[0]);
            Assert.Contains(csv, l => l.Contains("Person 1001") && l.Contains("IT"));
            Assert.Contains(csv, l => l.Contains("Person 2") && l.Contains("HR"));
        }

        [Fact]
        public void UnreachableLibraryIsLoggedAndHandedBackAndItsUploadFileRemoved()
        {
            // the caller (the task runner) is told, so it logs no "Schedule task completed"
            Assert.ThrowsAny<Exception>(() => new PublishFile().publish("", MariaDb, "select name from customers", 5, 0, "http://nowhere.example.local/sites/pub", "Reports", "customers", "Overwrite", StoredWindowsCredentials(), false, "", true));

            string log = File.ReadAllText(Path.Combine(folder, "ErrorLog", "ExternalDataConnectorErrorLog.txt"));
            Assert.Contains("PublishFile()", log);
            Assert.Contains("nowhere.example.local", log);
            Assert.Empty(LibraryFiles());
            // the file made only for the upload does not stay in the Export folder
            Assert.Empty(Directory.GetFiles(Path.Combine(folder, "Export"), "exportcsv_*.csv"));
        }

        [Fact]
        public void PublishUrlHandsBackTheCredentialsEnteredAndShowsThemWhenEditing()
        {
            PublishAuthTypes result = null;
            Ui.Run(() =>
            {
                PublishUrl dialog = new PublishUrl(false, "", "");
                Ui.WhenShown(f => f == dialog, f =>
                {
                    ComboBox authType = Ui.Get<ComboBox>(dialog, "drpAuthType");
                    // federated sign-in (index 3) takes no user name or password
                    authType.SelectedIndex = 3;
                    Assert.False(Ui.Get<ComboBox>(dialog, "drpUserName").Enabled);
                    authType.SelectedIndex = 2;
                    Ui.Get<ComboBox>(dialog, "drpUserName").Text = "ann@example.onmicrosoft.com";
                    Ui.Get<TextBox>(dialog, "txtPassword").Text = "s3cret!";
                    Ui.Get<Button>(dialog, "btnOK").PerformClick();
                });
                dialog.ShowDialog();
                result = dialog.authSettings;
            });
            Assert.Equal(2, result.AuthType);
            Assert.Equal("ann@example.onmicrosoft.com", result.UserName);
            Assert.Equal("s3cret!", result.PassWord);
            Assert.Equal("Entered", result.PublishWndCredType);
            Assert.True(new ProfileManager().IsProfileExists("ann@example.onmicrosoft.com"));

            // editing the task: the saved choice and the stored profile are shown; Cancel hands back nothing
            string task = Path.Combine(folder, "task.xml");
            File.WriteAllText(task, "<DocumentElement><TaskProperties><PublishAuthType>2</PublishAuthType><PublishUsername>ann@example.onmicrosoft.com</PublishUsername></TaskProperties></DocumentElement>");
            Ui.Run(() =>
            {
                PublishUrl dialog = new PublishUrl(true, "task", task);
                Assert.Equal(2, Ui.Get<ComboBox>(dialog, "drpAuthType").SelectedIndex);
                Assert.Equal("ann@example.onmicrosoft.com", Ui.Get<ComboBox>(dialog, "drpUserName").Text);
                Assert.Equal("s3cret!", Ui.Get<TextBox>(dialog, "txtPassword").Text);
                Ui.WhenShown(f => f == dialog, f => Ui.Get<Button>(dialog, "btnCancel").PerformClick());
                dialog.ShowDialog();
                result = dialog.authSettings;
            });
            Assert.Null(result);
        }
    }
}
