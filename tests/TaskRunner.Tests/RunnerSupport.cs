using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;
using ExternalConnector;

namespace TaskRunner.Tests
{
    /// <summary>
    /// A data root of its own for each test, as the program finds it: settings.xml in the fixed config
    /// folder (kept and put back), the trial's starter files in the licence folder when absent, the
    /// stand-ins' stores and the stored profiles under temp folders. Tasks are saved into
    /// TaskSettings\&lt;name&gt;\ the way the wizards save them and run with bin/EDCTaskRunner.exe.
    /// </summary>
    public abstract class RunnerTest : IDisposable
    {
        public const string Odbc = "Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; PWD=edcpass; Option=3";
        private static readonly string LicenceFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
        private static readonly string ConfigFolder = Path.Combine(LicenceFolder, "Config");
        protected static readonly string Bin = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(RunnerTest).Assembly.Location), "..", "..", "bin"));
        protected readonly string root = Path.Combine(Path.GetTempPath(), "edc-runner-" + Guid.NewGuid().ToString("N"));
        private byte[] savedSettings;

        protected RunnerTest()
        {
            Directory.CreateDirectory(ConfigFolder);
            foreach (string name in new[] { "Fennodex.cfg", "Fennodex.lic" })
                if (!File.Exists(Path.Combine(LicenceFolder, name)))
                    File.Copy(Path.Combine(Bin, "LicenseTemplate", name), Path.Combine(LicenceFolder, name));
            string settings = Path.Combine(ConfigFolder, "settings.xml");
            if (File.Exists(settings)) savedSettings = File.ReadAllBytes(settings);
            new XDocument(new XElement("Settings", new XElement("AppdataFolder", new XElement("Location", DataRoot)))).Save(settings);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(root, "credentials"));
            new ProfileManager().AddProfile("edcuser", "edcpass");
        }

        public virtual void Dispose()
        {
            string settings = Path.Combine(ConfigFolder, "settings.xml");
            File.Delete(settings);
            if (savedSettings != null) File.WriteAllBytes(settings, savedSettings);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", null);
            Directory.Delete(root, true);
        }

        protected string DataRoot { get { return Path.Combine(root, "data"); } }

        protected string TaskFolder(string task) { return Path.Combine(DataRoot, "TaskSettings", task); }

        /// <summary>The task's &lt;name&gt;.xml as the wizards write it: one TaskProperties row, every column they add.</summary>
        protected void SaveTask(string task, IDictionary<string, object> values)
        {
            string[] columns = { "TaskType", "DestinationUrl", "DestSpAuthenticationType", "DestWndUserName", "FedAuthUrl", "WndCredType", "DataSourceProvider", "OdbcDriver", "DataSource",
                "DbAuthType", "DbUserName", "DataBaseName", "TableName", "SrcSPUrl", "SrcSpAuthType", "SrcWndUserName", "SrcFedAuthUrl", "SrcWndCredType", "DestList", "ListCreated",
                "ListTemplateType", "SrcList", "QueryType", "SelectStatement", "OverWriteConditions", "AutoSync", "RdbDestination", "RdbPublish", "PublishUrl", "PublishListName",
                "PublishFileName", "PublishFileFormat", "PublishWndCredType", "PublishOverwriteConditions", "PublishAuthType", "PublishUsername", "ExportChecked", "ExportPath",
                "CompleteAction", "AdName", "AdUserName", "ItemFilterSettings", "FolderFilterSettings", "SelectedFolderOption", "MailItemSettings", "MultipleList", "TemplateName", "Description" };
            DataTable table = new DataTable("TaskProperties");
            foreach (string column in columns.Concat(values.Keys).Distinct()) table.Columns.Add(column);
            DataRow row = table.NewRow();
            foreach (string column in columns) row[column] = string.Empty;
            row["AutoSync"] = false;
            row["ExportChecked"] = false;
            row["MultipleList"] = false;
            row["RdbDestination"] = true;
            row["RdbPublish"] = false;
            row["ListCreated"] = "false";
            row["DestSpAuthenticationType"] = "WindowsAuthentication";
            row["WndCredType"] = "Default";
            foreach (KeyValuePair<string, object> value in values) row[value.Key] = value.Value;
            table.Rows.Add(row);
            Directory.CreateDirectory(TaskFolder(task));
            table.WriteXml(Path.Combine(TaskFolder(task), task + ".xml"));
        }

        /// <summary>Mappings.xml as the wizards serialize it: list column "Name (Type)", source column, reference flag.</summary>
        protected void SaveMappings(string task, params string[] listDbRef)
        {
            ColumnMappingList mappings = new ColumnMappingList();
            foreach (string entry in listDbRef)
            {
                string[] parts = entry.Split('|');
                mappings.mappingDetails.Add(new ColumnMapping { listColumn = parts[0], dbColumn = parts[1], refColumn = parts[2] });
            }
            Serialize(Path.Combine(TaskFolder(task), "Mappings.xml"), mappings);
        }

        protected static void Serialize<T>(string path, T value)
        {
            using (StreamWriter writer = new StreamWriter(path))
                new XmlSerializer(typeof(T)).Serialize(writer, value);
        }

        /// <summary>Starts bin/EDCTaskRunner.exe with the given arguments, the stand-ins pointed at this test's folders, and waits for it to end.</summary>
        protected int RunRunner(params string[] args)
        {
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(Bin, "EDCTaskRunner.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")));
            start.UseShellExecute = false;
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["SHAREPOINT_STUB_ROOT"] = Path.Combine(root, "sharepoint");
            start.EnvironmentVariables["EXCHANGE_STUB_ROOT"] = Path.Combine(root, "exchange");
            start.EnvironmentVariables["CREDENTIAL_STUB_ROOT"] = Path.Combine(root, "credentials");
            using (Process runner = Process.Start(start))
            {
                if (!runner.WaitForExit(180000))
                {
                    string windows = string.Empty;
                    using (Process xdotool = Process.Start(new ProcessStartInfo("bash", "-c 'for w in $(xdotool search --name .); do xdotool getwindowname $w; done'") { UseShellExecute = false, RedirectStandardOutput = true }))
                        windows = xdotool.StandardOutput.ReadToEnd();
                    runner.Kill();
                    throw new TimeoutException("EDCTaskRunner.exe did not end; its windows: " + windows.Replace("\n", " | "));
                }
                return runner.ExitCode;
            }
        }

        /// <summary>The runs of a task: TaskHistory\&lt;task&gt;\&lt;run&gt;\ folders, oldest first.</summary>
        protected string[] Runs(string task)
        {
            string history = Path.Combine(DataRoot, "TaskHistory", task);
            return Directory.Exists(history) ? Directory.GetDirectories(history).OrderBy(d => d).ToArray() : new string[0];
        }

        /// <summary>The TaskHistory.xml of a run as name/value pairs.</summary>
        protected static Dictionary<string, string> History(string run)
        {
            return XDocument.Load(Path.Combine(run, "TaskHistory.xml")).Descendants("TaskHistory").Single().Elements().ToDictionary(e => e.Name.LocalName, e => e.Value);
        }

        protected static string Log(string run)
        {
            string folder = Path.Combine(run, "ErrorLog");
            return Directory.Exists(folder) ? string.Concat(Directory.GetFiles(folder).Select(File.ReadAllText)) : string.Empty;
        }

        /// <summary>A site of the SharePoint stand-in (its folder), created with web.xml.</summary>
        protected string Site(string hostAndPath)
        {
            string site = Path.Combine(new[] { root, "sharepoint" }.Concat(hostAndPath.Split('/')).ToArray());
            Directory.CreateDirectory(Path.Combine(site, "Lists"));
            File.WriteAllText(Path.Combine(site, "web.xml"), "<Web Title=\"Site\"/>");
            return site;
        }

        protected static XElement[] Items(string site, string list)
        {
            return XDocument.Load(Path.Combine(site, "Lists", list, "list.xml")).Root.Elements("Items").Elements("Item").ToArray();
        }

        protected static void Sql(params string[] statements)
        {
            using (OdbcConnection connection = new OdbcConnection(Odbc))
            {
                connection.Open();
                foreach (string statement in statements)
                    using (OdbcCommand command = new OdbcCommand(statement, connection)) command.ExecuteNonQuery();
            }
        }

        protected static DataTable Query(string select)
        {
            DataTable table = new DataTable();
            using (OdbcDataAdapter adapter = new OdbcDataAdapter(select, Odbc)) adapter.Fill(table);
            return table;
        }
    }
}
