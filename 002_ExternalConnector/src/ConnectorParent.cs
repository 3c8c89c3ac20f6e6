/*
 * The main window (Program.Main): the WinForms shell of the jobs 006's WPF MainWindow and
 * ConnectionHistory hold. At start it reads the data folder from settings.xml, sets up the logger,
 * evaluates the licence (an expired trial closes the window) and lists the saved connections:
 * scheduled ones from TaskSettings, run-now ones from RunnowTasks. Selecting one builds its seven
 * detail lists (shown below the list and handed to View settings). The menus and the toolbar open
 * TaskOptions and the wizards (New, Edit), CopyTask, Delete, Run now, TaskSettings, TaskHistory,
 * ManagedProfiles, the error log and the About/licence dialog, then reload the list.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Schedule;
using Pelvera.Common.Logger;
using ConnectionDetailsView = ExternalConnector.TaskSettings.ConnectionDetailsView;
using SourceDetailsView = ExternalConnector.TaskSettings.SourceDetailsView;
using DestinationDetailsView = ExternalConnector.TaskSettings.DestinationDetailsView;
using MappingDetailsView = ExternalConnector.TaskSettings.MappingDetailsView;
using PublishDetailsView = ExternalConnector.TaskSettings.PublishDetailsView;
using ExportDetailsView = ExternalConnector.TaskSettings.ExportDetailsView;
using ScheduleDetailsView = ExternalConnector.TaskSettings.ScheduleDetailsView;

namespace ExternalConnector
{
    public partial class ConnectorParent : Form
    {
        private List<ConnectionDetailsView> TaskProperty = new List<ConnectionDetailsView>();
        private List<SourceDetailsView> SourceProperty = new List<SourceDetailsView>();
        private List<DestinationDetailsView> DestProperty = new List<DestinationDetailsView>();
        private List<MappingDetailsView> ColumnMappingProperty = new List<MappingDetailsView>();
        private List<PublishDetailsView> PublishProperty = new List<PublishDetailsView>();
        private List<ExportDetailsView> ExportProperty = new List<ExportDetailsView>();
        private List<ScheduleDetailsView> ScheduleProperty = new List<ScheduleDetailsView>();
        private GetXmlDetails GetXmlValues = new GetXmlDetails();

        public ConnectorParent()
        {
            InitializeComponent();
        }

        /// <summary>The data root: the last AppdataFolder/Location of settings.xml, else CommonDocuments\ExternalDataConnector2x.</summary>
        public static string AppDataPath()
        {
            string AppDataPath = string.Empty;
            string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
            if (!Directory.Exists(XmlPath))
            {
                Directory.CreateDirectory(XmlPath);
            }
            string XmlFile = string.Format("{0}\\settings.xml", XmlPath);
            if (!File.Exists(XmlFile))
            {
                AppDataPath = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion);
            }
            else
            {
                foreach (XElement x in XDocument.Load(XmlFile).Descendants("AppdataFolder"))
                {
                    try
                    {
                        AppDataPath = x.Element("Location").Value;
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetInstance().WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                    }
                }
            }
            if (string.IsNullOrEmpty(AppDataPath))
            {
                AppDataPath = string.Format("{0}\\{1}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Product.ProductName + Product.ShortVersion);
            }
            return AppDataPath;
        }

        private void ConnectorParent_Load(object sender, EventArgs e)
        {
            try
            {
                string AppDataPath = ConnectorParent.AppDataPath();
                if (!Directory.Exists(AppDataPath))
                {
                    Directory.CreateDirectory(AppDataPath);
                }
                LogManager.SetLogFileType(LogFileType.TextFile);
                LogManager.GetInstance().ProductLongName = "External Data Connector for SharePoint";
                LogManager.GetInstance().ProductName = Product.ProductName;
                LogManager.GetInstance().GatewaySignalName = "External Data Connector Gateway";
                LogManager.GetInstance().ProductVersion = Product.Version;
                LogManager.GetInstance().ErrorLogPath = AppDataPath + "\\ErrorLog";
                LogManager.GetInstance().WriteToLog("MainWindow", "form_load", "ErrorLog");
                if (InitializeLicense(true))
                {
                    LoadScheduledTasks();
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("MainWindow", "MainWindow_Load", ex.Message);
            }
        }

        /// <summary>
        /// The licence check of the start and of About: the 003 engine's evaluation, its dialog for
        /// any licence but Std, and the window closed when the trial has expired or no licence is found.
        /// </summary>
        private bool InitializeLicense(bool isStart)
        {
            string AppDataDirectory = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion);
            Licensing.LicenseManager l = new Licensing.LicenseManager();
            l.SetLicensePath(AppDataDirectory);
            l.ProductTitle = Product.FullName;
            l.ProductIdentifier = "EDC";
            l.ProductVersionKey = Product.Version;
            l.SetAppTitle(Product.CopyRight);
            Int32 ProductEvalType = (int)l.Evaluate("EDC", Product.Version, 1);
            Product.EvalType = (Product.EvalTypeEnum)ProductEvalType;
            Product.isEvalPeriodExpired = l.IsLicenseValid;
            Product.isEvalPeriodStarted = l.IsExpiringSoon;
            if (Product.EvalType != Product.EvalTypeEnum.Std)
            {
                l.ShowLicenseDialog(null, isStart, null, Application.StartupPath,
                                    AppDataDirectory, AppDataPath(), Product.ProductName + Product.ShortVersion, false, AppDataFolderChange, LicenseActivated, ProductUpgrade);
            }
            LogManager.GetInstance().WriteToLog("MainWindow", "form_load", "Initialized");
            if (Product.isEvalPeriodExpired || Product.EvalType == Product.EvalTypeEnum.Unlicensed)
            {
                this.Close();
                return false;
            }
            return true;
        }

        private static void ProductUpgrade(bool a)
        {
            try
            {
                System.Diagnostics.Process.Start("http://www.vendor.example");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "OnProductUpgrade", MessageBoxButtons.OK);
            }
        }

        private static void LicenseActivated(Licensing.LicenseManager.ActivationResult a, bool b)
        {
            try
            {
                Product.EvalTypeEnum evalType = (Product.EvalTypeEnum)a;
                if (evalType == Product.EvalTypeEnum.Eval || evalType == Product.EvalTypeEnum.Std)
                {
                    LogManager.GetInstance().WriteToLog("MainWindow", "OnLicenseActivated", "New document limit was set");
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("MainWindow", "OnLicenseActivated", ex.Message);
            }
        }

        /// <summary>The licence dialog's new data folder: the old one copied there and settings.xml rewritten, on Yes.</summary>
        private static void AppDataFolderChange(string oldPath, string Newpath)
        {
            try
            {
                if (MessageBox.Show("Do you want to copy all the application and configuration setings to the new folder location?", "Application Data",
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    string XmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", Product.ProductName, Product.ShortVersion, "Config");
                    if (!Directory.Exists(XmlPath))
                    {
                        Directory.CreateDirectory(XmlPath);
                    }
                    Copy(oldPath, Newpath);
                    DataTable dt = new DataTable("AppdataFolder");
                    dt.Columns.Add("Location");
                    DataRow dr = dt.NewRow();
                    dr["Location"] = Newpath;
                    dt.Rows.Add(dr);
                    dt.WriteXml(string.Format("{0}\\settings.xml", XmlPath));
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("MainWindow", "OnAppDataFolderChange", ex.Message);
            }
        }

        public static void Copy(string sourceDirectory, string targetDirectory)
        {
            try
            {
                CopyAll(new DirectoryInfo(sourceDirectory), new DirectoryInfo(targetDirectory));
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("mainwindowxaml", "copy", ex.Message);
            }
        }

        public static void CopyAll(DirectoryInfo source, DirectoryInfo target)
        {
            try
            {
                if (!Directory.Exists(target.FullName))
                {
                    Directory.CreateDirectory(target.FullName);
                }
                foreach (FileInfo fi in source.GetFiles())
                {
                    fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
                }
                foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    try
                    {
                        CopyAll(diSourceSubDir, target.CreateSubdirectory(diSourceSubDir.Name));
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetInstance().WriteToLog("mainwindowxaml", "copyall_foreach", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("mainwindowxaml", "copyall", ex.Message);
            }
        }

        /// <summary>Lists each folder of TaskSettings (scheduled), then of RunnowTasks (run now), read through FillDetails.</summary>
        public void LoadScheduledTasks()
        {
            try
            {
                lvConnections.Items.Clear();
                lvDetails.Items.Clear();
                foreach (string scheduleType in new[] { "schedule", "interactive" })
                {
                    string rootPath = string.Format(@"{0}\{1}", AppDataPath(), scheduleType == "schedule" ? "TaskSettings" : "RunnowTasks");
                    if (!Directory.Exists(rootPath))
                        Directory.CreateDirectory(rootPath);
                    foreach (string dirPath in Directory.GetDirectories(rootPath))
                    {
                        try
                        {
                            string taskName = Path.GetFileName(dirPath);
                            GetXmlValues = this.FillDetails(taskName, scheduleType);
                            string taskSrc = GetXmlValues.DataSource;
                            string taskDestination = GetXmlValues.DestinationUrl;
                            if (GetXmlValues.TaskType.ToLower() == "sptodb")
                            {
                                taskSrc = GetXmlValues.DestinationUrl;
                                taskDestination = GetXmlValues.DataSource;
                            }
                            else if (GetXmlValues.TaskType.ToLower() != "dbtosp" && GetXmlValues.TaskType.ToLower() != "dbtosplibrary"
                                     && GetXmlValues.DataBaseName.ToLower() == "exchange online")
                            {
                                taskSrc = "Office 365 for Exchange";
                            }
                            ListViewItem item = new ListViewItem(new[] { taskName, GetTaskType(GetXmlValues.TaskType), GetXmlValues.TaskDescription, taskSrc, taskDestination });
                            item.Tag = scheduleType;
                            lvConnections.Items.Add(item);
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("MainWindow", "loadscheduledtasks", ex.Message);
                        }
                    }
                }
                if (lvConnections.Items.Count > 0)
                    lvConnections.Items[0].Selected = true;
                else
                    newToolStripMenuItem_Click(this, EventArgs.Empty);
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "LoadScheduledtasks", ex.Message);
            }
        }

        /// <summary>The task's TaskProperties (TaskSettings\name\name.xml or RunnowTasks\name\name.xml); a missing element ends the reading there.</summary>
        public GetXmlDetails FillDetails(string selectedNodeText, string scheduleType)
        {
            GetXmlValues = new GetXmlDetails();
            try
            {
                string dirName = string.Format(@"{0}\{1}\{2}\{3}{4}", AppDataPath(), scheduleType == "schedule" ? "TaskSettings" : "RunnowTasks", selectedNodeText, selectedNodeText, ".xml");
                foreach (var tPropvalue in XDocument.Load(dirName).Descendants("TaskProperties"))
                {
                    try
                    {
                        try
                        {
                            GetXmlValues.TaskDescription = tPropvalue.Element("Description").Value;
                        }
                        catch { }
                        GetXmlValues.TaskType = tPropvalue.Element("TaskType").Value;
                        GetXmlValues.DataBaseName = tPropvalue.Element("DataBaseName").Value;
                        GetXmlValues.DataSource = tPropvalue.Element("DataSource").Value;
                        GetXmlValues.OdbcDriver = tPropvalue.Element("OdbcDriver").Value;
                        GetXmlValues.DataSourceProvider = int.Parse(tPropvalue.Element("DataSourceProvider").Value);
                        GetXmlValues.DbAuthType = tPropvalue.Element("DbAuthType").Value;
                        GetXmlValues.DbUserName = tPropvalue.Element("DbUserName").Value;
                        GetXmlValues.DestinationUrl = tPropvalue.Element("DestinationUrl").Value;
                        GetXmlValues.DestList = tPropvalue.Element("DestList").Value;
                        GetXmlValues.ListCreated = tPropvalue.Element("ListCreated").Value;
                        GetXmlValues.lstTemplateType = tPropvalue.Element("ListTemplateType").Value;
                        GetXmlValues.SrcList = tPropvalue.Element("SrcList").Value;
                        GetXmlValues.DestSPAuthenticationType = tPropvalue.Element("DestSpAuthenticationType").Value;
                        GetXmlValues.DestWndUserName = tPropvalue.Element("DestWndUserName").Value;
                        GetXmlValues.WndCredType = tPropvalue.Element("WndCredType").Value;
                        GetXmlValues.OverWriteConditions = tPropvalue.Element("OverWriteConditions").Value;
                        GetXmlValues.SelectStatement = tPropvalue.Element("SelectStatement").Value;
                        GetXmlValues.SrcSpAuthType = tPropvalue.Element("SrcSpAuthType").Value;
                        GetXmlValues.SrcSPUrl = tPropvalue.Element("SrcSPUrl").Value;
                        GetXmlValues.SrcWndUserName = tPropvalue.Element("SrcWndUserName").Value;
                        GetXmlValues.SrcWndCredType = tPropvalue.Element("SrcWndCredType").Value;
                        GetXmlValues.RdbDestination = tPropvalue.Element("RdbDestination").Value;
                        GetXmlValues.RdbPublish = tPropvalue.Element("RdbPublish").Value;
                        GetXmlValues.PublishUrl = tPropvalue.Element("PublishUrl").Value;
                        GetXmlValues.PublishListName = tPropvalue.Element("PublishListName").Value;
                        GetXmlValues.PublishFileName = tPropvalue.Element("PublishFileName").Value;
                        GetXmlValues.PublishFileFormat = tPropvalue.Element("PublishFileFormat").Value;
                        GetXmlValues.PublishOverwriteConditions = tPropvalue.Element("PublishOverwriteConditions").Value;
                        GetXmlValues.PublishAuthType = tPropvalue.Element("PublishAuthType").Value;
                        GetXmlValues.PublishUserName = tPropvalue.Element("PublishUsername").Value;
                        GetXmlValues.PublishWndCredType = tPropvalue.Element("PublishWndCredType").Value;
                        GetXmlValues.AutoSync = Boolean.Parse(tPropvalue.Element("AutoSync").Value);
                        GetXmlValues.TableName = tPropvalue.Element("TableName").Value;
                        GetXmlValues.ExportChecked = Boolean.Parse(tPropvalue.Element("ExportChecked").Value);
                        GetXmlValues.ExportPath = tPropvalue.Element("ExportPath").Value;
                        GetXmlValues.CompleteAction = tPropvalue.Element("CompleteAction").Value;
                        GetXmlValues.TemplateName = tPropvalue.Element("TemplateName").Value;
                        GetXmlValues.PerformAdd = true;
                        GetXmlValues.PerformDelete = true;
                        GetXmlValues.PerformUpdate = true;
                        GetXmlValues.AdName = string.Empty;
                        GetXmlValues.AdUserNam = string.Empty;
                        GetXmlValues.ItemFilterSettings = string.Empty;
                        GetXmlValues.SelectedFolderOption = string.Empty;
                        GetXmlValues.MailItemSettings = string.Empty;
                        GetXmlValues.MultipleList = Boolean.Parse(tPropvalue.Element("MultipleList").Value);
                        if (GetXmlValues.TaskType.ToLower() == "sptodb")
                        {
                            try
                            {
                                GetXmlValues.PerformAdd = Boolean.Parse(tPropvalue.Element("PerformAdd").Value);
                                GetXmlValues.PerformUpdate = Boolean.Parse(tPropvalue.Element("PerformUpdate").Value);
                                GetXmlValues.PerformDelete = Boolean.Parse(tPropvalue.Element("PerformDelete").Value);
                            }
                            catch (Exception ex)
                            {
                                MainForm.DBLogger.WriteToLog("Temptaskrunner", "TempTaskRunner()", ex.Message);
                            }
                        }
                        if (GetXmlValues.TaskType == "extosp" || GetXmlValues.TaskType == "msgtosp")
                        {
                            GetXmlValues.AdName = tPropvalue.Element("AdName").Value;
                            GetXmlValues.AdUserNam = tPropvalue.Element("AdUserName").Value;
                            GetXmlValues.ItemFilterSettings = tPropvalue.Element("ItemFilterSettings").Value;
                            GetXmlValues.SelectedFolderOption = tPropvalue.Element("SelectedFolderOption").Value;
                            GetXmlValues.MailItemSettings = tPropvalue.Element("MailItemSettings").Value;
                        }
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "FillDetails_TaskDetails", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "FillDetails()", ex.Message);
            }
            return GetXmlValues;
        }

        public string GetTaskType(string xmlType)
        {
            if (xmlType == "dbtosp")
            {
                return "Data Source to SharePoint";
            }
            else if (xmlType == "sptodb")
            {
                return "SharePoint to Data Source";
            }
            else if (xmlType == "dbtosplibrary")
            {
                return "Data Source to SharePoint Library";
            }
            else if (xmlType == "extosp")
            {
                return "Exchange to SharePoint";
            }
            return "Message Folders to SharePoint";
        }

        /// <summary>The selected task's name and scheduleType ("schedule" or "interactive"), or null with nothing selected.</summary>
        private ListViewItem SelectedTask
        {
            get { return lvConnections.SelectedItems.Count > 0 ? lvConnections.SelectedItems[0] : null; }
        }

        /// <summary>Rebuilds the seven detail lists of the selected task (its XML, ScheduleDetails.xml, Mappings.xml) and shows them.</summary>
        private void lvConnections_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                ListViewItem info = SelectedTask;
                if (info == null)
                    return;
                string selectedNodeText = info.Text;
                string scheduleType = (string)info.Tag;
                GetXmlValues = FillDetails(selectedNodeText, scheduleType);
                GetScheduleDetails GetScheduleValues = new GetScheduleDetails();
                string taskFolder = string.Format(@"{0}\{1}\{2}", AppDataPath(), scheduleType == "schedule" ? "TaskSettings" : "RunnowTasks", selectedNodeText);
                string configPath = string.Format(@"{0}\{1}{2}", taskFolder, "Mappings", ".xml");
                try
                {
                    if (scheduleType == "schedule")
                    {
                        foreach (var element in XDocument.Load(string.Format(@"{0}\{1}.xml", taskFolder, "ScheduleDetails")).Descendants("ScheduleProperties"))
                        {
                            try
                            {
                                GetScheduleValues.StartDate = element.Element("StartDate").Value;
                                GetScheduleValues.StartTime = element.Element("StartTime").Value;
                                GetScheduleValues.UserName = element.Element("UserName").Value;
                                GetScheduleValues.ScheduleType = element.Element("ScheduleType").Value;
                                GetScheduleValues.ScheduleRunType = element.Element("ScheduleRunType").Value;
                            }
                            catch (Exception ex)
                            {
                                MainForm.DBLogger.WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
                            }
                        }
                    }
                    this.ConnectionDetails(GetXmlValues, GetScheduleValues, configPath, selectedNodeText);
                }
                catch (Exception ex)
                {
                    MainForm.DBLogger.WriteToLog("MainWindow", "LoadDetailsView()", ex.Message);
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "LoadDetailsView()", ex.Message);
            }
            ShowDetails();
        }

        /// <summary>
        /// The four builders of 006 by task type: dbtosp (Forward), sptodb (Reverse, source and
        /// destination swapped, no publish/export), dbtosplibrary (Metadata, "Library Name") and the
        /// Exchange types (Exchange: server, version, login; one block per folder for multi-list tasks).
        /// </summary>
        private void ConnectionDetails(GetXmlDetails GetXmlValues, GetScheduleDetails GetScheduleValues, string configPath, string selectedNodeText)
        {
            string taskType = GetXmlValues.TaskType.ToLower();
            try
            {
                this.TaskProperty = new List<ConnectionDetailsView>();
                this.SourceProperty = new List<SourceDetailsView>();
                this.DestProperty = new List<DestinationDetailsView>();
                this.ColumnMappingProperty = new List<MappingDetailsView>();
                this.PublishProperty = new List<PublishDetailsView>();
                this.ExportProperty = new List<ExportDetailsView>();
                this.ScheduleProperty = new List<ScheduleDetailsView>();
                TaskProperty.Add(new ConnectionDetailsView() { Property = "Name", Value = selectedNodeText });
                TaskProperty.Add(new ConnectionDetailsView() { Property = "Description", Value = GetXmlValues.TaskDescription });
                TaskProperty.Add(new ConnectionDetailsView() { Property = "Type", Value = this.GetTaskType(GetXmlValues.TaskType) });
                bool sharePointSource = taskType == "dbtosp" || taskType == "dbtosplibrary";
                if (sharePointSource || taskType == "sptodb")
                {
                    List<KeyValuePair<string, string>> db = new List<KeyValuePair<string, string>>();
                    if (GetXmlValues.DataSourceProvider == 4 && sharePointSource)
                    {
                        db.Add(new KeyValuePair<string, string>("Source URL", GetXmlValues.SrcSPUrl));
                        db.Add(new KeyValuePair<string, string>("Login Name", GetXmlValues.SrcWndUserName));
                    }
                    else if (GetXmlValues.DataSourceProvider == (sharePointSource ? 5 : 4))
                    {
                        db.Add(new KeyValuePair<string, string>("Data Source", GetXmlValues.DataSource));
                        db.Add(new KeyValuePair<string, string>("ODBC Driver", GetXmlValues.OdbcDriver));
                        db.Add(new KeyValuePair<string, string>("Database Name", GetXmlValues.DataBaseName));
                        db.Add(new KeyValuePair<string, string>("Login Name", GetXmlValues.DbUserName));
                    }
                    else
                    {
                        db.Add(new KeyValuePair<string, string>("Data Source", GetXmlValues.DataSource));
                        if (GetXmlValues.DataSourceProvider != 2 && GetXmlValues.DataSourceProvider != 3)
                        {
                            db.Add(new KeyValuePair<string, string>("Login Name", GetXmlValues.DbUserName));
                            db.Add(new KeyValuePair<string, string>("Database Name", GetXmlValues.DataBaseName));
                        }
                    }
                    foreach (var row in db)
                    {
                        if (sharePointSource)
                            SourceProperty.Add(new SourceDetailsView() { Property = row.Key, Value = row.Value });
                        else
                            DestProperty.Add(new DestinationDetailsView() { Property = row.Key, Value = row.Value });
                    }
                }
                else
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataBaseName.ToLower() == "exchange online" ? "Office 365 for Exchange" : GetXmlValues.DataSource });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Version", Value = GetXmlValues.DataBaseName });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                }
                if (GetXmlValues.RdbDestination.ToLower() == "true")
                {
                    string listLabel = taskType == "dbtosp" || taskType == "sptodb" ? "List Name" : "Library Name";
                    if (taskType == "sptodb")
                    {
                        SourceProperty.Add(new SourceDetailsView() { Property = "URL", Value = GetXmlValues.DestinationUrl });
                        SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DestWndUserName });
                        SourceProperty.Add(new SourceDetailsView() { Property = listLabel, Value = GetXmlValues.DestList });
                    }
                    else
                    {
                        DestProperty.Add(new DestinationDetailsView() { Property = "URL", Value = GetXmlValues.DestinationUrl });
                        DestProperty.Add(new DestinationDetailsView() { Property = "Login Name", Value = GetXmlValues.DestWndUserName });
                        DestProperty.Add(new DestinationDetailsView() { Property = listLabel, Value = GetXmlValues.DestList });
                    }
                }
                if (taskType != "sptodb")
                {
                    if (GetXmlValues.RdbPublish.ToLower() == "true")
                    {
                        PublishProperty.Add(new PublishDetailsView() { Property = "URL", Value = GetXmlValues.PublishUrl });
                        PublishProperty.Add(new PublishDetailsView() { Property = "Login Name", Value = GetXmlValues.PublishUserName });
                        PublishProperty.Add(new PublishDetailsView() { Property = "List Name", Value = GetXmlValues.PublishListName });
                        PublishProperty.Add(new PublishDetailsView() { Property = "File Name", Value = string.Format("{0}{1}", GetXmlValues.PublishFileName, GetXmlValues.PublishFileFormat) });
                    }
                    if (GetXmlValues.ExportChecked)
                    {
                        ExportProperty.Add(new ExportDetailsView() { Property = "Location", Value = GetXmlValues.ExportPath });
                    }
                }
                // dbtosp reads Mappings.xml only when it exists; the other types fail here without it
                if (taskType != "dbtosp" || File.Exists(configPath))
                {
                    if (!GetXmlValues.MultipleList)
                    {
                        foreach (var element in XDocument.Load(configPath).Descendants("Column"))
                        {
                            try
                            {
                                var mappedColumn = new ColumnMapping();
                                mappedColumn.listColumn = element.Element("listColumn").Value;
                                mappedColumn.fldType = element.Element("listColumn").Value.Split('(')[1].Trim();
                                mappedColumn.dbColumn = element.Element("dbColumn").Value;
                                mappedColumn.refColumn = element.Element("refColumn").Value;
                                mappedColumn.dbfldtype = element.Element("dbColumn").Value.Split('(')[1].Trim();
                                ColumnMappingProperty.Add(new MappingDetailsView() { Property = mappedColumn.dbColumn, Value = mappedColumn.listColumn });
                            }
                            catch (Exception ex)
                            {
                                MainForm.DBLogger.WriteToLog("connectionhistory", "connectiondetails_mappedcolumns", ex.Message);
                            }
                        }
                    }
                    else if (!sharePointSource && taskType != "sptodb")
                    {
                        List<ColumnMappingDetails> MappedColoumnList = new List<ColumnMappingDetails>();
                        foreach (var element in XDocument.Load(configPath).Descendants("Mapping"))
                        {
                            ColumnMappingDetails mappedDetails = new ColumnMappingDetails();
                            mappedDetails.lstName = element.Attribute("lstName").Value;
                            mappedDetails.fldName = element.Attribute("folderName").Value;
                            mappedDetails.fldStringName = element.Attribute("folderStringName").Value;
                            mappedDetails.mappingDetails = new List<ColumnMapping>();
                            foreach (XElement element1 in element.Descendants("Column"))
                            {
                                var mappedColumn = new ColumnMapping();
                                mappedColumn.listColumn = element1.Attribute("lstColumn").Value;
                                mappedColumn.fldType = element1.Attribute("lstColumn").Value.Split('(')[1].Trim();
                                mappedColumn.dbColumn = element1.Attribute("folderColumn").Value;
                                mappedColumn.refColumn = element1.Attribute("refColumn").Value;
                                mappedColumn.dbfldtype = element1.Attribute("folderColumn").Value.Split('(')[1].Trim();
                                mappedDetails.mappingDetails.Add(mappedColumn);
                            }
                            MappedColoumnList.Add(mappedDetails);
                        }
                        foreach (var item in MappedColoumnList)
                        {
                            ColumnMappingProperty.Add(new MappingDetailsView() { Property = "Folder Name", Value = item.fldStringName });
                            ColumnMappingProperty.Add(new MappingDetailsView() { Property = "List Name", Value = item.lstName });
                            ColumnMappingProperty.Add(new MappingDetailsView() { Property = "Mapped Columns", Value = "" });
                            foreach (var item1 in item.mappingDetails)
                            {
                                ColumnMappingProperty.Add(new MappingDetailsView() { Property = String.Format("{0}", item1.dbColumn), Value = String.Format("{0}", item1.listColumn) });
                            }
                            ColumnMappingProperty.Add(new MappingDetailsView() { Property = "------------------------------------------------------------", Value = "--------------------------------------------------------------------------------------------" });
                        }
                    }
                }
                if (GetScheduleValues.ScheduleType != null)
                {
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Schedule Type", Value = GetScheduleValues.ScheduleRunType });
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Start Date", Value = GetScheduleValues.StartDate });
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Start Time", Value = GetScheduleValues.StartTime });
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistory", "connectiondetails", ex.Message);
            }
        }

        /// <summary>The seven lists below the connection list, one group each (the rows View settings shows).</summary>
        private void ShowDetails()
        {
            lvDetails.Items.Clear();
            lvDetails.Groups.Clear();
            AddDetails("Connection Details", TaskProperty.ConvertAll(r => new[] { r.Property, r.Value }));
            AddDetails("Source Details", SourceProperty.ConvertAll(r => new[] { r.Property, r.Value }));
            AddDetails("Destination Details", DestProperty.ConvertAll(r => new[] { r.Property, r.Value }));
            AddDetails("Mapping Details", ColumnMappingProperty.ConvertAll(r => new[] { r.Property, r.Value }));
            AddDetails("Publish Details", PublishProperty.ConvertAll(r => new[] { r.Property, r.Value }));
            AddDetails("Export Details", ExportProperty.ConvertAll(r => new[] { r.Property, r.Value }));
            AddDetails("Schedule Details", ScheduleProperty.ConvertAll(r => new[] { r.Property, r.Value }));
        }

        private void AddDetails(string header, List<string[]> rows)
        {
            if (rows.Count == 0)
                return;
            ListViewGroup group = lvDetails.Groups.Add(header, header);
            foreach (string[] row in rows)
            {
                lvDetails.Items.Add(new ListViewItem(new[] { row[0], row[1] ?? string.Empty }, group));
            }
        }

        /// <summary>New connection: TaskOptions, then the wizard of the chosen type; the list is reloaded when the wizard closes.</summary>
        private void newToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                TaskOptions frmTaskOption = new TaskOptions();
                frmTaskOption.StartPosition = FormStartPosition.CenterParent;
                frmTaskOption.ShowDialog();
                if (frmTaskOption.DialogResult == DialogResult.OK)
                {
                    string taskOperation = frmTaskOption.taskSelector;
                    try
                    {
                        MainForm.where = string.Empty;
                        MainForm.FinalQuery = string.Empty;
                        MainForm.columnconditionlist.Clear();
                        MainForm.tables.Clear();
                        MainForm.selectedcolumns.Clear();
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "dataSourceToSharePointToolStripMenuItem_Click()", ex.Message);
                    }
                    if (taskOperation == "dbtosp")
                    {
                        new frmSPDetails("", false, 0) { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                    }
                    else if (taskOperation == "sptodb")
                    {
                        try
                        {
                            new SPToDataSource("", false, 0) { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("MainWindow", "sharePointToDataSourceToolStripMenuItem_Click_1", ex.Message);
                        }
                    }
                    else if (taskOperation == "dbtosplibrary")
                    {
                        new DBtoSPLibrary("", false, 0) { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                    }
                    else if (taskOperation == "exchgtosp")
                    {
                        new ExchangeConnector("", false, 0, "publicfolders") { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                    }
                    else
                    {
                        new ExchangeConnector("", false, 0, "messagefolders") { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                    }
                    // a wizard that saved a run-now task closes itself (Cancel), so the list is read again either way
                    LoadScheduledTasks();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("mainwindowxaml", "btnconfigurationsettings_click", ex.Message);
                MessageBox.Show(ex.Message, "New", MessageBoxButtons.OK);
            }
        }

        /// <summary>Edit: the wizard of the task's type in edit mode (name, true, 0 scheduled / 1 run now).</summary>
        private void editToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ListViewItem info = SelectedTask;
            if (info == null)
                return;
            try
            {
                GetXmlValues = this.FillDetails(info.Text, (string)info.Tag);
                string taskName = info.Text;
                int r = (string)info.Tag == "interactive" ? 1 : 0;
                string taskType = this.GetTaskType(GetXmlValues.TaskType);
                if (taskType.ToLower() == "data source to sharepoint")
                {
                    new frmSPDetails(taskName, true, r) { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                }
                else if (taskType.ToLower() == "sharepoint to data source")
                {
                    new SPToDataSource(taskName, true, r) { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                }
                else if (taskType.ToLower() == "data source to sharepoint library")
                {
                    new DBtoSPLibrary(taskName, true, r) { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                }
                else if (taskType.ToLower() == "exchange to sharepoint")
                {
                    new ExchangeConnector(taskName, true, r, "publicfolders") { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                }
                else
                {
                    new ExchangeConnector(taskName, true, r, "messagefolders") { StartPosition = FormStartPosition.CenterScreen }.ShowDialog();
                }
                this.LoadScheduledTasks();
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "EditTask_Click", ex.Message);
                MessageBox.Show(ex.Message, "Edit", MessageBoxButtons.OK);
            }
        }

        private void toolStripButton2_Click(object sender, EventArgs e)
        {
            ListViewItem info = SelectedTask;
            if (info == null)
                return;
            try
            {
                CopyTask tasks = new CopyTask(info.Text, (string)info.Tag == "interactive" ? 1 : 0);
                tasks.ShowDialog();
                this.LoadScheduledTasks();
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("ConnectopParent", "toolstripbutton2_click", ex.Message);
            }
        }

        /// <summary>Delete, after Yes: a scheduled task's registration and its TaskSettings and TaskHistory folders, or a run-now task's folder.</summary>
        private void toolStripButton4_Click(object sender, EventArgs e)
        {
            ListViewItem info = SelectedTask;
            if (info == null)
                return;
            try
            {
                string taskName = info.Text;
                if (MessageBox.Show("Are you sure you want to delete the selected connection?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
                {
                    string taskRootfolder = string.Empty;
                    string taskTempfolder = string.Empty;
                    if ((string)info.Tag == "schedule")
                    {
                        ScheduleTaskSettings.SetScheduleTaskSettings(Application.StartupPath + "\\EDCTaskRunner.exe");
                        ScheduleTaskSettings.SetScheduleTaskSettings("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");
                        try
                        {
                            ScheduleTaskSettings.DeleteScheduleTask(taskName);
                        }
                        catch { }
                        taskRootfolder = string.Format(@"{0}\{1}\{2}", AppDataPath(), "TaskSettings", taskName);
                        taskTempfolder = string.Format(@"{0}\{1}\{2}", AppDataPath(), "TaskHistory", taskName);
                    }
                    else
                    {
                        taskRootfolder = string.Format(@"{0}\{1}\{2}", AppDataPath(), "RunnowTasks", taskName);
                        taskTempfolder = string.Format(@"{0}\{1}\{2}\{3}", AppDataPath(), "RunnowTasks", taskName, "TaskHistory");
                    }
                    if (Directory.Exists(taskRootfolder))
                        Directory.Delete(taskRootfolder, true);
                    if (Directory.Exists(taskTempfolder))
                        Directory.Delete(taskTempfolder, true);
                    this.LoadScheduledTasks();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "toolStripButton4_Click", ex.Message);
            }
        }

        /// <summary>Run now, after Yes: a scheduled task in EDCTaskRunner.exe (001), a run-now task in TempTaskRunner.</summary>
        private void runnowtoolstripmenuitem_click(object sender, EventArgs e)
        {
            ListViewItem info = SelectedTask;
            if (info == null)
                return;
            try
            {
                string taskName = info.Text;
                if (MessageBox.Show("Are you sure you want to run the selected connection?", "Run Now", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                {
                    if ((string)info.Tag == "schedule")
                    {
                        System.Diagnostics.Process.Start(Path.Combine(Application.StartupPath, "EDCTaskRunner.exe"), string.Format("\"{0}\"", taskName));
                    }
                    else
                    {
                        TempTaskRunner TaskRun = new TempTaskRunner(taskName);
                        if (!TaskRun.IsDisposed)
                        {
                            TaskRun.Show();
                        }
                    }
                    this.LoadScheduledTasks();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "runnowtoolstripmenuitem_click", ex.Message);
            }
        }

        private void viewSettingsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (SelectedTask != null)
                {
                    new TaskSettings(TaskProperty, SourceProperty, DestProperty, ColumnMappingProperty, PublishProperty, ExportProperty, ScheduleProperty) { StartPosition = FormStartPosition.CenterParent }.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "Hyperlink_Click_1()", ex.Message);
            }
        }

        private void historyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ListViewItem info = SelectedTask;
            try
            {
                if (info != null)
                {
                    GetXmlValues = this.FillDetails(info.Text, (string)info.Tag);
                    new TaskHistory(info.Text, GetXmlValues.TaskType, (string)info.Tag) { StartPosition = FormStartPosition.CenterParent }.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "Hyperlink_Click()", ex.Message);
            }
        }

        private void profilesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            new ManagedProfiles() { StartPosition = FormStartPosition.CenterParent }.ShowDialog();
        }

        /// <summary>Opens ErrorLog\ExternalDataConnectorErrorLog.txt of the data folder with its associated program.</summary>
        private void errorLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                System.Diagnostics.Process.Start(string.Format("{0}\\{1}\\{2}", AppDataPath(), "ErrorLog", Product.ProductName + "ErrorLog.txt"));
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("ConnectopParent", "newtoolstripbutton_click", ex.Message);
            }
        }

        private void aboutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                InitializeLicense(false);
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog("mainwindowxaml", "btnAbout_Click", ex.Message);
            }
        }

        private void refreshToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.LoadScheduledTasks();
        }

        private void exitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
