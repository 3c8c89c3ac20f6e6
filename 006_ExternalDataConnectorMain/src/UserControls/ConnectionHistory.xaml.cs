/*
 * Lists every saved connection as a tile and runs the create, edit, copy, delete, run, settings
 * and history actions on it. LoadScheduledTasks walks two folder trees, TaskSettings for scheduled
 * connections and RunnowTasks for run-now ones, reads each task through FillDetails and binds the
 * resulting LoadTileViewDetails list to lvConnections. Selecting a tile runs
 * lvConnections_SelectionChanged, which rereads that task and its schedule and mapping files, then
 * calls one of four builders that refill the seven property lists kept as fields. View Settings
 * hands those lists to a form, so a selection change must come first, and every action that
 * changes tasks on disk ends by calling LoadScheduledTasks again.
 */
namespace External_Data_Connector_Main.UserControls
{
    using ExternalConnector;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using System.Windows.Input;
    using System.Windows.Media.Imaging;
    using System.Xml.Linq;
    using Pelvera.Windows.Application.Schedule;
    using ConnectionDetailsView = ExternalConnector.TaskSettings.ConnectionDetailsView;
    using SourceDetailsView = ExternalConnector.TaskSettings.SourceDetailsView;
    using DestinationDetailsView = ExternalConnector.TaskSettings.DestinationDetailsView;
    using MappingDetailsView = ExternalConnector.TaskSettings.MappingDetailsView;
    using PublishDetailsView = ExternalConnector.TaskSettings.PublishDetailsView;
    using ExportDetailsView = ExternalConnector.TaskSettings.ExportDetailsView;
    using ScheduleDetailsView = ExternalConnector.TaskSettings.ScheduleDetailsView;

    public partial class ConnectionHistory : UserControl
    {
        /// <summary>
        /// Property and value rows for the settings form's sections: connection, source,
        /// destination, column mapping, publish, export and schedule. Each detail builder replaces
        /// all seven with new lists on every selection change, and Hyperlink_Click_1 passes the
        /// current ones to ExternalConnector.TaskSettings, so they always describe the tile that
        /// was selected most recently.
        /// </summary>
        private List<ConnectionDetailsView> TaskProperty = new List<ConnectionDetailsView>();
        private List<SourceDetailsView> SourceProperty = new List<SourceDetailsView>();
        private List<DestinationDetailsView> DestProperty = new List<DestinationDetailsView>();
        private List<MappingDetailsView> ColumnMappingProperty = new List<MappingDetailsView>();
        private List<PublishDetailsView> PublishProperty = new List<PublishDetailsView>();
        private List<ExportDetailsView> ExportProperty = new List<ExportDetailsView>();
        private List<ScheduleDetailsView> ScheduleProperty = new List<ScheduleDetailsView>();
        /// <summary>
        /// Shared result of the last FillDetails call. FillDetails both assigns this field and
        /// returns it, so callers that store the return value here hold the same object; the detail
        /// builders take a parameter with the same name, which hides this field inside them.
        /// </summary>
        private GetXmlDetails GetXmlValues = new GetXmlDetails();

        /// <summary>
        /// Loading the tiles is left to the Loaded event, which the markup routes to mnuView_Click,
        /// so nothing is read from disk in the constructor.
        /// </summary>
        public ConnectionHistory()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Uses the clicked menu item's header text as the view key, so a header must match one of
        /// the names compared in SwitchViewMenu exactly, including case.
        /// </summary>
        private void SwitchView_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MenuItem item = (MenuItem)sender;
                this.SwitchViewMenu(item.Header.ToString());
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistoryxaml", "SwitchViewMenu", ex.Message);
            }
        }

        /// <summary>
        /// Swaps the ListView's View for the resource whose key matches the given name; an
        /// unrecognised name leaves the current view as it was. FindResource searches upward from
        /// lvConnections, so it reaches the resources declared on this UserControl, where tileView
        /// lives.
        /// </summary>
        private void SwitchViewMenu(string Switchview)
        {
            try
            {
                if (Switchview == "GridView")
                {
                    this.lvConnections.View = this.lvConnections.FindResource("gridView") as ViewBase;
                }
                else if (Switchview == "IconView")
                {
                    this.lvConnections.View = this.lvConnections.FindResource("iconView") as ViewBase;
                }
                else if (Switchview == "TileView")
                {
                    this.lvConnections.View = this.lvConnections.FindResource("tileView") as ViewBase;
                }
                else if (Switchview == "OneButtonHeaderView")
                {
                    this.lvConnections.View = this.lvConnections.FindResource("OneButtonHeaderView") as ViewBase;
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistoryxaml", "changeview", ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds the whole tile list from disk. Each subfolder of the scheduled root becomes a
        /// tile tagged "schedule", then each subfolder of the run-now root becomes one tagged
        /// "interactive"; the folder name is the task name, which FillDetails uses to find the file
        /// named after it inside that folder. Any failure while reading one folder is logged and
        /// that folder is skipped, and the remaining folders still load.
        /// </summary>
        public void LoadScheduledTasks()
        {
            try
            {
                string dirName = string.Empty;
                string tempDir = string.Empty;
                string taskDirName = string.Empty;
                string configPath = string.Empty;
                string rootPath = string.Empty;
                string settingsPath = string.Empty;
                // The config folder under CommonApplicationData is created when missing, even
                // though only settings.xml inside it is read; the absence of that file is what
                // selects the CommonDocuments fallback root.
                string config = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(config))
                    Directory.CreateDirectory(config);
                settingsPath = string.Format(@"{0}\settings.xml", config);
                // Without settings.xml, scheduled tasks live under
                // CommonDocuments\ExternalDataConnector2x\TaskSettings. With it, each
                // AppdataFolder element's Location gives the root, and because the loop overwrites
                // dirName, the last element that has a Location wins.
                if (!File.Exists(settingsPath))
                {
                    dirName = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings");
                }
                else
                {
                    XDocument settings = XDocument.Load(settingsPath);
                    IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                    foreach (var appdataPathValue in appdataPath)
                    {
                        try
                        {
                            // A missing Location child makes Element return null, so reading Value
                            // throws; the catch logs it and keeps any root set by an earlier
                            // AppdataFolder element.
                            dirName = string.Format(@"{0}\{1}", appdataPathValue.Element("Location").Value, "TaskSettings");
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                // Creating the root when missing means GetDirectories always has a folder to list,
                // so a fresh install yields an empty tile list rather than an exception.
                if (!Directory.Exists(dirName))
                    Directory.CreateDirectory(dirName);
                string[] dirs = Directory.GetDirectories(dirName);
                List<LoadTileViewDetails> tileViewDetailsList = new List<LoadTileViewDetails>();
                // Each iteration has its own try, so one unreadable task is logged and the loop
                // moves on to the next folder.
                for (int dirCount = 0; dirCount <= dirs.Length - 1; dirCount++)
                {
                    try
                    {
                        string dirPath = dirs[dirCount];
                        string taskName = Path.GetFileName(dirPath);
                        // For a task named Sales this reads TaskSettings\Sales\Sales.xml. The call
                        // also overwrites the shared GetXmlValues field, which the rest of this
                        // iteration reads.
                        GetXmlValues = this.FillDetails(taskName, "schedule");
                        string SrcImage = string.Format("{0}", taskName);
                        string taskDescription = string.Format("Description: {0}", GetXmlValues.TaskDescription);
                        // The type label gets a leading space here so the tile reads "Name (Type)"
                        // when the bold name run and this plain run sit side by side; the run-now
                        // pass below builds it without that space.
                        string taskType = string.Format(" ({0})", GetTaskType(GetXmlValues.TaskType));
                        string taskSrc = string.Empty;
                        string taskDestination = string.Empty;
                        // For sptodb the database in DataSource is where data lands and the
                        // SharePoint address in DestinationUrl is where it comes from, so the
                        // headings are swapped to keep each value under the right word: such a
                        // tile shows "Destination: " before the DataSource value on its first
                        // address line.
                        if (GetXmlValues.TaskType.ToLower() != "sptodb")
                        {
                            taskSrc = string.Format("Source: {0}", GetXmlValues.DataSource);
                            taskDestination = string.Format("Destination: {0}", GetXmlValues.DestinationUrl);
                        }
                        else
                        {
                            taskSrc = string.Format("Destination: {0}", GetXmlValues.DataSource);
                            taskDestination = string.Format("Source: {0}", GetXmlValues.DestinationUrl);
                        }
                        BitmapImage srcImage = new BitmapImage();
                        // The icon follows the lowered task type. Any type other than the three
                        // database types, which includes both Exchange types, falls to the mail
                        // icon in the else branch.
                        if (GetXmlValues.TaskType.ToLower() == "dbtosp")
                        {
                            srcImage = new BitmapImage(new Uri("/images/database-arrow-left-icon.png", UriKind.Relative));
                        }
                        else if (GetXmlValues.TaskType.ToLower() == "sptodb")
                        {
                            srcImage = new BitmapImage(new Uri("/images/database-arrow-right-icon.png", UriKind.Relative));
                        }
                        else if (GetXmlValues.TaskType.ToLower() == "dbtosplibrary")
                        {
                            srcImage = new BitmapImage(new Uri("/images/database-check-icon.png", UriKind.Relative));
                        }
                        else
                        {
                            srcImage = new BitmapImage(new Uri("/images/mail-arrow-up-icon4.png", UriKind.Relative));
                            // For the Exchange types DataBaseName holds the version text; when it
                            // equals "exchange online" in any case, the source line shows a fixed
                            // Office 365 label instead of the DataSource value.
                            if (GetXmlValues.DataBaseName.ToLower() == "exchange online")
                            {
                                taskSrc = string.Format("Source: {0}", "Office 365 for Exchange");
                            }
                        }
                        // scheduleType is what every later handler uses to choose between the
                        // TaskSettings and RunnowTasks trees and between the scheduled and run-now
                        // code paths.
                        tileViewDetailsList.Add(new LoadTileViewDetails() { srcImage = srcImage, taskDescription = taskDescription, taskName = taskName, taskSrc = taskSrc, taskDestination = taskDestination, taskType = taskType, scheduleType = "schedule" });
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "loadscheduledtasks", ex.Message);
                    }
                }
                // The settings lookup is repeated for the run-now root, which sits beside
                // TaskSettings under the same Location, or under
                // CommonDocuments\ExternalDataConnector2x\RunnowTasks when settings.xml is absent.
                config = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(config))
                    Directory.CreateDirectory(config);
                settingsPath = string.Format(@"{0}\settings.xml", config);
                if (!File.Exists(settingsPath))
                {
                    rootPath = string.Format(@"{0}\{1}\{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks");
                }
                else
                {
                    XDocument settings = XDocument.Load(settingsPath);
                    IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                    foreach (var appdataPathValue in appdataPath)
                    {
                        try
                        {
                            rootPath = string.Format(@"{0}\{1}", appdataPathValue.Element("Location").Value, "RunnowTasks");
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                if (!Directory.Exists(rootPath))
                    Directory.CreateDirectory(rootPath);
                // Run-now tiles are appended to the same list after the scheduled ones, so
                // scheduled tasks always come first in the view.
                string[] TaskDirs = Directory.GetDirectories(rootPath);
                for (int taskdirCount = 0; taskdirCount <= TaskDirs.Length - 1; taskdirCount++)
                {
                    try
                    {
                        string taskdirPath = TaskDirs[taskdirCount];
                        string taskName = Path.GetFileName(taskdirPath);
                        // Passing "interactive" makes FillDetails read the task file under
                        // RunnowTasks instead of TaskSettings; the label, icon and Exchange Online
                        // rules below repeat the scheduled pass, except that the type text has no
                        // leading space.
                        this.GetXmlValues = this.FillDetails(taskName, "interactive");
                        string SrcImage = string.Format("{0}", taskName);
                        string taskDescription = string.Format("Description: {0}", GetXmlValues.TaskDescription);
                        string taskType = string.Format("({0})", GetTaskType(GetXmlValues.TaskType));
                        string taskSrc = string.Empty;
                        string taskDestination = string.Empty;
                        if (GetXmlValues.TaskType.ToLower() != "sptodb")
                        {
                            taskSrc = string.Format("Source: {0}", GetXmlValues.DataSource);
                            taskDestination = string.Format("Destination: {0}", GetXmlValues.DestinationUrl);
                        }
                        else
                        {
                            taskSrc = string.Format("Destination: {0}", GetXmlValues.DataSource);
                            taskDestination = string.Format("Source: {0}", GetXmlValues.DestinationUrl);
                        }
                        BitmapImage srcImage = new BitmapImage();
                        if (GetXmlValues.TaskType.ToLower() == "dbtosp")
                        {
                            srcImage = new BitmapImage(new Uri("/images/database-arrow-left-icon.png", UriKind.Relative));
                        }
                        else if (GetXmlValues.TaskType.ToLower() == "sptodb")
                        {
                            srcImage = new BitmapImage(new Uri("/images/database-arrow-right-icon.png", UriKind.Relative));
                        }
                        else if (GetXmlValues.TaskType.ToLower() == "dbtosplibrary")
                        {
                            srcImage = new BitmapImage(new Uri("/images/database-check-icon.png", UriKind.Relative));
                        }
                        else
                        {
                            srcImage = new BitmapImage(new Uri("/images/mail-arrow-up-icon4.png", UriKind.Relative));
                            if (GetXmlValues.DataBaseName.ToLower() == "exchange online")
                            {
                                taskSrc = string.Format("Source: {0}", "Office 365 for Exchange");
                            }
                        }
                        // Tagging the tile "interactive" is what later makes edit, copy, delete
                        // and run treat it as a run-now task with mode 1.
                        tileViewDetailsList.Add(new LoadTileViewDetails() { srcImage = srcImage, taskDescription = taskDescription, taskName = taskName, taskSrc = taskSrc, taskDestination = taskDestination, taskType = taskType, scheduleType = "interactive" });
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "loadscheduledtasks", ex.Message);
                    }
                }
                // Assigning a new ItemsSource replaces all tiles and drops the old selection.
                // Selecting index 0 raises SelectionChanged, which builds the detail lists for the
                // first tile, so View Settings has data straight after loading.
                lvConnections.ItemsSource = tileViewDetailsList;
                // With no tasks at all the create-task chooser opens at once. When a wizard from
                // it ends with OK it calls LoadScheduledTasks again, which reopens the chooser if
                // the list is still empty; cancelling the chooser or the wizard ends that cycle.
                if (tileViewDetailsList.Count > 0)
                    lvConnections.SelectedIndex = 0;
                else
                    ShowCreateTaskPage();
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "LoadScheduledtasks", ex.Message);
            }
        }

        /// <summary>
        /// Asks the TaskOptions form which kind of connection to create, clears the query-builder
        /// state held in static MainForm members so the new wizard starts with nothing selected,
        /// then opens the matching wizard with an empty name, false and mode 0. Only an OK result
        /// from the wizard reloads the tiles.
        /// </summary>
        private void ShowCreateTaskPage()
        {
            try
            {
                TaskOptions frmTaskOption = new TaskOptions();
                frmTaskOption.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
                frmTaskOption.ShowDialog();
                // DialogResult is read after ShowDialog returns; any result other than OK creates
                // nothing and leaves the tiles as they are.
                if (frmTaskOption.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    string taskOperation = frmTaskOption.taskSelector;
                    try
                    {
                        // These static members are shared with the wizards. A failure while
                        // clearing them is logged but does not stop the wizard from opening.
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
                    // The taskSelector values dbtosp, sptodb, dbtosplibrary and exchgtosp each
                    // pick a form; any other value falls through to the Exchange wizard in
                    // message-folder mode.
                    if (taskOperation == "dbtosp")
                    {
                        System.Windows.Forms.DialogResult r = new frmSPDetails("", false, 0) { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen }.ShowDialog();
                        if (r == System.Windows.Forms.DialogResult.OK)
                        {
                            LoadScheduledTasks();
                        }
                    }
                    else if (taskOperation == "sptodb")
                    {
                        try
                        {
                            System.Windows.Forms.DialogResult r = new SPToDataSource("", false, 0) { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen }.ShowDialog();
                            if (r == System.Windows.Forms.DialogResult.OK)
                            {
                                LoadScheduledTasks();
                            }
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("MainWindow", "sharePointToDataSourceToolStripMenuItem_Click_1", ex.Message);
                        }
                    }
                    else if (taskOperation == "dbtosplibrary")
                    {
                        System.Windows.Forms.DialogResult r = new DBtoSPLibrary("", false, 0) { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen }.ShowDialog();
                        if (r == System.Windows.Forms.DialogResult.OK)
                        {
                            LoadScheduledTasks();
                        }
                    }
                    else if (taskOperation == "exchgtosp")
                    {
                        // One Exchange wizard form serves both Exchange kinds; its last argument,
                        // "publicfolders" or "messagefolders", selects which kind it builds.
                        ExchangeConnector epf = new ExchangeConnector("", false, 0, "publicfolders") { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                        System.Windows.Forms.DialogResult r = epf.ShowDialog();
                        if (r == System.Windows.Forms.DialogResult.OK)
                        {
                            LoadScheduledTasks();
                        }
                    }
                    else
                    {
                        ExchangeConnector emf = new ExchangeConnector("", false, 0, "messagefolders") { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                        System.Windows.Forms.DialogResult r = emf.ShowDialog();
                        if (r == System.Windows.Forms.DialogResult.OK)
                        {
                            LoadScheduledTasks();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("mainwindowxaml", "btnconfigurationsettings_click", ex.Message);
            }
        }

        /// <summary>
        /// Loads one task's TaskProperties XML into a new GetXmlDetails and returns it. A
        /// scheduleType of "schedule" reads under TaskSettings and any other value under
        /// RunnowTasks, always from the root, then the task name as folder, then the task name plus
        /// ".xml" as file. Errors are logged, never thrown: a file that cannot be loaded returns
        /// the new object unfilled, and a missing required element stops filling at that element.
        /// </summary>
        public GetXmlDetails FillDetails(string selectedNodeText, string scheduleType)
        {
            // A fresh object on every call, also stored in the shared field, so values from the
            // previously read task never carry over into this one.
            GetXmlValues = new GetXmlDetails();
            try
            {
                string dirName = string.Empty;
                string scheduleDir = string.Empty;
                string mappingDir = string.Empty;
                string configPath = string.Empty;
                string rootPath = string.Empty;
                string settingsPath = string.Empty;
                // Both branches resolve the root from settings.xml exactly as LoadScheduledTasks
                // does and differ only in the tree name, so the two methods must stay in step for
                // tiles and details to find the same files.
                if (scheduleType == "schedule")
                {
                    string config = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(config))
                        Directory.CreateDirectory(config);
                    settingsPath = string.Format(@"{0}\settings.xml", config);
                    if (!File.Exists(settingsPath))
                    {
                        // The fallback path places the task name twice, once as the folder and
                        // once as the file stem: a task called Sales becomes
                        // ...\TaskSettings\Sales\Sales.xml.
                        dirName = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", selectedNodeText, selectedNodeText, ".xml");
                    }
                    else
                    {
                        XDocument settings = XDocument.Load(settingsPath);
                        IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                        foreach (var appdataPathValue in appdataPath)
                        {
                            try
                            {
                                // With settings.xml the path is built straight from Location,
                                // without the ExternalDataConnector2x folder used by the fallback.
                                dirName = string.Format(@"{0}\{1}\{2}\{3}{4}", appdataPathValue.Element("Location").Value, "TaskSettings", selectedNodeText, selectedNodeText, ".xml");
                            }
                            catch (Exception ex)
                            {
                                MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }
                }
                else
                {
                    string config = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(config))
                        Directory.CreateDirectory(config);
                    settingsPath = string.Format(@"{0}\settings.xml", config);
                    if (!File.Exists(settingsPath))
                    {
                        dirName = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", selectedNodeText, selectedNodeText, ".xml");
                    }
                    else
                    {
                        XDocument settings = XDocument.Load(settingsPath);
                        IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                        foreach (var appdataPathValue in appdataPath)
                        {
                            try
                            {
                                dirName = string.Format(@"{0}\{1}\{2}\{3}{4}", appdataPathValue.Element("Location").Value, "RunnowTasks", selectedNodeText, selectedNodeText, ".xml");
                            }
                            catch (Exception ex)
                            {
                                MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }
                }
                // A path that cannot be loaded sends control to the outer catch, which logs it and
                // returns the unfilled object.
                XDocument xdoc = XDocument.Load(dirName);
                // Normally there is one TaskProperties element; if several were present, each
                // would overwrite the values set from the one before it.
                IEnumerable<XElement> taskProps = xdoc.Descendants("TaskProperties");
                foreach (var tPropvalue in taskProps)
                {
                    try
                    {
                        // Description alone has its own empty catch, so a file without it keeps
                        // the default and the required elements below are still read.
                        try
                        {
                            GetXmlValues.TaskDescription = tPropvalue.Element("Description").Value;
                        }
                        catch { }
                        // Every element from here on is required: Element returns null for a
                        // missing child, so Value throws and the catch below skips all later
                        // assignments in this block. Order therefore matters, since a value read
                        // after a missing element keeps its initial value.
                        GetXmlValues.TaskType = tPropvalue.Element("TaskType").Value;
                        GetXmlValues.DataBaseName = tPropvalue.Element("DataBaseName").Value;
                        GetXmlValues.DataSource = tPropvalue.Element("DataSource").Value;
                        GetXmlValues.OdbcDriver = tPropvalue.Element("OdbcDriver").Value;
                        // int.Parse and Boolean.Parse throw on text they cannot read, such as an
                        // empty element, with the same effect as a missing element. Boolean.Parse
                        // accepts True and False in any letter case.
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
                        // The add, update and delete flags start as true and the Exchange-only
                        // values as empty strings, so task types that never store them still get
                        // defined values.
                        GetXmlValues.PerformAdd = true;
                        GetXmlValues.PerformDelete = true;
                        GetXmlValues.PerformUpdate = true;
                        GetXmlValues.AdName = string.Empty;
                        GetXmlValues.AdUserNam = string.Empty;
                        GetXmlValues.ItemFilterSettings = string.Empty;
                        GetXmlValues.SelectedFolderOption = string.Empty;
                        GetXmlValues.MailItemSettings = string.Empty;
                        // MultipleList decides later whether the mapping file is read as one flat
                        // column list or as one group per folder.
                        GetXmlValues.MultipleList = Boolean.Parse(tPropvalue.Element("MultipleList").Value);
                        // Only SharePoint-to-database tasks read the three operation flags. A
                        // failure is logged and keeps what was parsed before it: if PerformUpdate
                        // is missing, PerformAdd holds the stored value while update and delete
                        // stay true.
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
                        // These two types are compared without lowering, unlike the other type
                        // checks in this class, so only exact lower-case values read the Exchange
                        // fields.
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

        /// <summary>
        /// Maps a stored type code to its display text. Any code not listed, including msgtosp,
        /// gets "Message Folders to SharePoint". EditConnection_Click routes on these display
        /// strings, so changing the text here changes which edit form opens.
        /// </summary>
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

        /// <summary>
        /// Builds the detail lists for the newly selected tile. It rereads the task XML, works out
        /// where that task's ScheduleDetails.xml and Mappings.xml live, reads the schedule only for
        /// scheduled tasks, and passes everything to the builder for the task's type. Errors at
        /// either level are logged and leave the lists as the builder left them.
        /// </summary>
        private void lvConnections_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                GetScheduleDetails GetScheduleValues = new GetScheduleDetails();
                List<ColumnMapping> MappedColumnValues = new List<ColumnMapping>();
                // With no SelectedValuePath set, SelectedValue is the bound LoadTileViewDetails
                // object itself, so the cast recovers the tile's name and tree.
                LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                GetXmlValues = FillDetails(info.taskName, info.scheduleType);
                string selectedNodeText = info.taskName;
                try
                {
                    string dirName = string.Empty;
                    string settingsPath = string.Empty;
                    string configPath = string.Empty;
                    string tempDir = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(tempDir))
                        Directory.CreateDirectory(tempDir);
                    settingsPath = string.Format(@"{0}\settings.xml", tempDir);
                    // Scheduled tasks keep ScheduleDetails.xml and Mappings.xml beside the task
                    // file, for example TaskSettings\Sales\ScheduleDetails.xml; run-now tasks have
                    // only Mappings.xml, under RunnowTasks.
                    if (info.scheduleType == "schedule")
                    {
                        if (!File.Exists(settingsPath))
                        {
                            dirName = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", selectedNodeText, "ScheduleDetails");
                            configPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", selectedNodeText, "Mappings", ".xml");
                        }
                        else
                        {
                            XDocument settings = XDocument.Load(settingsPath);
                            IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                            foreach (var appdataPathValue in appdataPath)
                            {
                                try
                                {
                                    dirName = string.Format(@"{0}\{1}\{2}\{3}.xml", appdataPathValue.Element("Location").Value, "TaskSettings", selectedNodeText, "ScheduleDetails");
                                    configPath = string.Format(@"{0}\{1}\{2}\{3}{4}", appdataPathValue.Element("Location").Value, "TaskSettings", selectedNodeText, "Mappings", ".xml");
                                }
                                catch (Exception ex)
                                {
                                    MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                    }
                    else
                    {
                        if (!File.Exists(settingsPath))
                        {
                            configPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", selectedNodeText, "Mappings", ".xml");
                        }
                        else
                        {
                            XDocument settings = XDocument.Load(settingsPath);
                            IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                            foreach (var appdataPathValue in appdataPath)
                            {
                                try
                                {
                                    configPath = string.Format(@"{0}\{1}\{2}\{3}{4}", appdataPathValue.Element("Location").Value, "RunnowTasks", selectedNodeText, "Mappings", ".xml");
                                }
                                catch (Exception ex)
                                {
                                    MainForm.DBLogger.WriteToLog("TempTaskRunner", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                    }
                    if (info.scheduleType == "schedule")
                    {
                        // Only the scheduled branch above set dirName, which is why this read sits
                        // behind the same test.
                        XDocument schedulexdoc = XDocument.Load(dirName);
                        IEnumerable<XElement> elements = schedulexdoc.Descendants("ScheduleProperties");
                        foreach (var element in elements)
                        {
                            try
                            {
                                // A missing element is logged and ends reading of this record at
                                // that element, so the values assigned after it keep their initial
                                // state.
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
                    // Routes on the lowered type: dbtosp, sptodb and dbtosplibrary have their own
                    // builders, and every other type, which covers the Exchange kinds, goes to
                    // ExchangeCOnnectionDetails.
                    if (GetXmlValues.TaskType.ToLower() == "dbtosp")
                    {
                        this.ForwardConnectionDetails(GetXmlValues, GetScheduleValues, configPath, selectedNodeText);
                    }
                    else if (GetXmlValues.TaskType.ToLower() == "sptodb")
                    {
                        this.ReverseConnectionDetails(GetXmlValues, GetScheduleValues, configPath, selectedNodeText);
                    }
                    else if (GetXmlValues.TaskType.ToLower() == "dbtosplibrary")
                    {
                        this.MetadataConnectionDetails(GetXmlValues, GetScheduleValues, configPath, selectedNodeText);
                    }
                    else
                    {
                        this.ExchangeCOnnectionDetails(GetXmlValues, GetScheduleValues, configPath, selectedNodeText);
                    }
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
        }

        /// <summary>
        /// Fills the seven property lists for a database-to-SharePoint task. The numeric
        /// DataSourceProvider selects which source rows appear; RdbDestination and RdbPublish,
        /// stored as text, decide whether destination and publish rows appear, and ExportChecked
        /// adds the export location. Mapping rows come from Mappings.xml only when that file exists
        /// and the task is single-list.
        /// </summary>
        private void ForwardConnectionDetails(GetXmlDetails GetXmlValues, GetScheduleDetails GetScheduleValues, string configPath, string selectedNodeText)
        {
            try
            {
                // New lists are created rather than cleared, so a list already passed to a
                // settings form keeps its contents while the next tile's rows are built.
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
                // Provider values 4 and 5 add the SharePoint source fields and the ODBC source
                // fields respectively.
                if (GetXmlValues.DataSourceProvider == 4)
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Source URL", Value = GetXmlValues.SrcSPUrl });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.SrcWndUserName });
                }
                else if (GetXmlValues.DataSourceProvider == 5)
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                    SourceProperty.Add(new SourceDetailsView() { Property = "ODBC Driver", Value = GetXmlValues.OdbcDriver });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Database Name", Value = GetXmlValues.DataBaseName });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                }

                else if (GetXmlValues.DataSourceProvider == 2 || GetXmlValues.DataSourceProvider == 3)
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                }
                else
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Database Name", Value = GetXmlValues.DataBaseName });
                }
                // The flag is lowered before comparing, so "True" and "true" both count; any other
                // text, including "false", leaves the section empty.
                if (GetXmlValues.RdbDestination.ToLower() == "true")
                {
                    DestProperty.Add(new DestinationDetailsView() { Property = "URL", Value = GetXmlValues.DestinationUrl });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Login Name", Value = GetXmlValues.DestWndUserName });
                    DestProperty.Add(new DestinationDetailsView() { Property = "List Name", Value = GetXmlValues.DestList });
                }
                if (GetXmlValues.RdbPublish.ToLower() == "true")
                {
                    PublishProperty.Add(new PublishDetailsView() { Property = "URL", Value = GetXmlValues.PublishUrl });
                    PublishProperty.Add(new PublishDetailsView() { Property = "Login Name", Value = GetXmlValues.PublishUserName });
                    PublishProperty.Add(new PublishDetailsView() { Property = "List Name", Value = GetXmlValues.PublishListName });
                    // File name and format are joined as stored, so "Report" and ".csv" give
                    // "Report.csv"; any dot must already be part of the stored format.
                    PublishProperty.Add(new PublishDetailsView() { Property = "File Name", Value = string.Format("{0}{1}", GetXmlValues.PublishFileName, GetXmlValues.PublishFileFormat) });
                }
                if (GetXmlValues.ExportChecked)
                {
                    ExportProperty.Add(new ExportDetailsView() { Property = "Location", Value = GetXmlValues.ExportPath });
                }
                if (File.Exists(configPath))
                {
                    // Multi-list tasks skip this block, so their mapping section stays empty in
                    // this builder.
                    if (!GetXmlValues.MultipleList)
                    {
                        XDocument mappingxdoc = XDocument.Load(configPath);
                        IEnumerable<XElement> elements = mappingxdoc.Descendants("Column");
                        List<ColumnMapping> MappedColumnsList = new List<ColumnMapping>();
                        foreach (var element in elements)
                        {
                            try
                            {
                                var mappedColumn = new ColumnMapping();
                                mappedColumn.listColumn = element.Element("listColumn").Value;
                                // The type is the text after the first '(' trimmed: "Title (Text)"
                                // splits into "Title " and "Text)", giving "Text)" with the
                                // closing bracket kept. A value with no '(' has no second part, so
                                // indexing throws and the per-column catch drops only that column.
                                mappedColumn.fldType = element.Element("listColumn").Value.Split('(')[1].Trim();
                                mappedColumn.dbColumn = element.Element("dbColumn").Value;
                                mappedColumn.refColumn = element.Element("refColumn").Value;
                                mappedColumn.dbfldtype = element.Element("dbColumn").Value.Split('(')[1].Trim();
                                MappedColumnsList.Add(mappedColumn);
                            }
                            catch (Exception ex)
                            {
                                MainForm.DBLogger.WriteToLog("connectionhistory", "forwardconnectiondetails_mappedcolumns", ex.Message);
                            }
                        }
                        foreach (var item in MappedColumnsList)
                        {
                            // Each row shows the database column as the property and the list
                            // column as its value.
                            ColumnMappingProperty.Add(new MappingDetailsView() { Property = item.dbColumn, Value = item.listColumn });
                        }
                    }
                }
                // Schedule rows depend on ScheduleType, which only the scheduled path in
                // lvConnections_SelectionChanged assigns; the row labelled Schedule Type shows
                // ScheduleRunType.
                if (GetScheduleValues.ScheduleType != null)
                {
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Schedule Type", Value = GetScheduleValues.ScheduleRunType });
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Start Date", Value = GetScheduleValues.StartDate });
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Start Time", Value = GetScheduleValues.StartTime });
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistory", "forwardconnectiondetails", ex.Message);
            }
        }

        /// <summary>
        /// Fills the lists for a SharePoint-to-database task. The roles are mirrored from
        /// ForwardConnectionDetails: database fields go into the destination section and the
        /// SharePoint address, login and list go into the source section. No publish or export rows
        /// are built for this type.
        /// </summary>
        private void ReverseConnectionDetails(GetXmlDetails GetXmlValues, GetScheduleDetails GetScheduleValues, string configPath, string selectedNodeText)
        {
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
                if (GetXmlValues.DataSourceProvider == 4)
                {
                    DestProperty.Add(new DestinationDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                    DestProperty.Add(new DestinationDetailsView() { Property = "ODBC Driver", Value = GetXmlValues.OdbcDriver });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Database Name", Value = GetXmlValues.DataBaseName });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                }
                else if (GetXmlValues.DataSourceProvider == 2 || GetXmlValues.DataSourceProvider == 3)
                {
                    DestProperty.Add(new DestinationDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                }
                else
                {
                    DestProperty.Add(new DestinationDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Database Name", Value = GetXmlValues.DataBaseName });
                }
                // The SharePoint end is stored in the Dest fields for both directions, as the
                // swapped tile labels also show, so those fields feed the source section here.
                if (GetXmlValues.RdbDestination.ToLower() == "true")
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "URL", Value = GetXmlValues.DestinationUrl });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DestWndUserName });
                    SourceProperty.Add(new SourceDetailsView() { Property = "List Name", Value = GetXmlValues.DestList });
                }
                // A Mappings.xml that cannot be loaded sends control to the outer catch, so
                // neither mapping nor schedule rows are added for that task.
                if (!GetXmlValues.MultipleList)
                {
                    XDocument mappingxdoc = XDocument.Load(configPath);
                    IEnumerable<XElement> elements = mappingxdoc.Descendants("Column");
                    List<ColumnMapping> MappedColumnsList = new List<ColumnMapping>();
                    foreach (var element in elements)
                    {
                        try
                        {
                            var mappedColumn = new ColumnMapping();
                            mappedColumn.listColumn = element.Element("listColumn").Value;
                            mappedColumn.fldType = element.Element("listColumn").Value.Split('(')[1].Trim();
                            mappedColumn.dbColumn = element.Element("dbColumn").Value;
                            mappedColumn.refColumn = element.Element("refColumn").Value;
                            mappedColumn.dbfldtype = element.Element("dbColumn").Value.Split('(')[1].Trim();
                            MappedColumnsList.Add(mappedColumn);
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("connectionhistory", "metadataconnectiondetails_mappedcolumns", ex.Message);
                        }
                    }
                    foreach (var item in MappedColumnsList)
                    {
                        ColumnMappingProperty.Add(new MappingDetailsView() { Property = item.dbColumn, Value = item.listColumn });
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
                MainForm.DBLogger.WriteToLog("connectionhistory", "reverseconnectiondetails", ex.Message);
            }
        }

        /// <summary>
        /// Fills the lists for a database-to-SharePoint-library task. It follows
        /// ForwardConnectionDetails except that the destination row is labelled Library Name and
        /// Mappings.xml is loaded directly, so a file that cannot be loaded leaves the mapping and
        /// schedule sections empty after logging.
        /// </summary>
        private void MetadataConnectionDetails(GetXmlDetails GetXmlValues, GetScheduleDetails GetScheduleValues, string configPath, string selectedNodeText)
        {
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
                if (GetXmlValues.DataSourceProvider == 4)
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Source URL", Value = GetXmlValues.SrcSPUrl });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.SrcWndUserName });
                }
                else if (GetXmlValues.DataSourceProvider == 5)
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                    SourceProperty.Add(new SourceDetailsView() { Property = "ODBC Driver", Value = GetXmlValues.OdbcDriver });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Database Name", Value = GetXmlValues.DataBaseName });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                }

                else if (GetXmlValues.DataSourceProvider == 2 || GetXmlValues.DataSourceProvider == 3)
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                }
                else
                {
                    SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = GetXmlValues.DataSource });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                    SourceProperty.Add(new SourceDetailsView() { Property = "Database Name", Value = GetXmlValues.DataBaseName });
                }
                if (GetXmlValues.RdbDestination.ToLower() == "true")
                {
                    DestProperty.Add(new DestinationDetailsView() { Property = "URL", Value = GetXmlValues.DestinationUrl });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Login Name", Value = GetXmlValues.DestWndUserName });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Library Name", Value = GetXmlValues.DestList });
                }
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
                if (!GetXmlValues.MultipleList)
                {
                    XDocument mappingxdoc = XDocument.Load(configPath);
                    IEnumerable<XElement> elements = mappingxdoc.Descendants("Column");
                    List<ColumnMapping> MappedColumnsList = new List<ColumnMapping>();
                    foreach (var element in elements)
                    {
                        try
                        {
                            var mappedColumn = new ColumnMapping();
                            mappedColumn.listColumn = element.Element("listColumn").Value;
                            mappedColumn.fldType = element.Element("listColumn").Value.Split('(')[1].Trim();
                            mappedColumn.dbColumn = element.Element("dbColumn").Value;
                            mappedColumn.refColumn = element.Element("refColumn").Value;
                            mappedColumn.dbfldtype = element.Element("dbColumn").Value.Split('(')[1].Trim();
                            MappedColumnsList.Add(mappedColumn);
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("connectionhistory", "metadataconnectiondetails_mappedcolumns", ex.Message);
                        }
                    }
                    foreach (var item in MappedColumnsList)
                    {
                        ColumnMappingProperty.Add(new MappingDetailsView() { Property = item.dbColumn, Value = item.listColumn });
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
                MainForm.DBLogger.WriteToLog("connectionhistory", "metadataconnectiondetails", ex.Message);
            }
        }

        /// <summary>
        /// Fills the lists for the Exchange task types. The source section shows the server,
        /// version and login, with Exchange Online shown under the same fixed Office 365 label as
        /// on the tiles. Single-list tasks read a flat Column list; multi-list tasks read one
        /// Mapping element per folder and show each as a block of rows closed by a dashed
        /// separator.
        /// </summary>
        private void ExchangeCOnnectionDetails(GetXmlDetails GetXmlValues, GetScheduleDetails GetScheduleValues, string configPath, string selectedNodeText)
        {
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
                string dataSource = GetXmlValues.DataSource;
                if (GetXmlValues.DataBaseName.ToLower() == "exchange online")
                {
                    dataSource = "Office 365 for Exchange";
                }
                SourceProperty.Add(new SourceDetailsView() { Property = "Data Source", Value = dataSource });
                // For these types DataBaseName holds the Exchange version text, which is why it
                // appears under Version.
                SourceProperty.Add(new SourceDetailsView() { Property = "Version", Value = GetXmlValues.DataBaseName });
                SourceProperty.Add(new SourceDetailsView() { Property = "Login Name", Value = GetXmlValues.DbUserName });
                if (GetXmlValues.RdbDestination.ToLower() == "true")
                {
                    DestProperty.Add(new DestinationDetailsView() { Property = "URL", Value = GetXmlValues.DestinationUrl });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Login Name", Value = GetXmlValues.DestWndUserName });
                    DestProperty.Add(new DestinationDetailsView() { Property = "Library Name", Value = GetXmlValues.DestList });
                }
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
                if (!GetXmlValues.MultipleList)
                {
                    XDocument mappingxdoc = XDocument.Load(configPath);
                    IEnumerable<XElement> elements = mappingxdoc.Descendants("Column");
                    List<ColumnMapping> MappedColumnsList = new List<ColumnMapping>();
                    foreach (var element in elements)
                    {
                        try
                        {
                            var mappedColumn = new ColumnMapping();
                            mappedColumn.listColumn = element.Element("listColumn").Value;
                            mappedColumn.fldType = element.Element("listColumn").Value.Split('(')[1].Trim();
                            mappedColumn.dbColumn = element.Element("dbColumn").Value;
                            mappedColumn.refColumn = element.Element("refColumn").Value;
                            mappedColumn.dbfldtype = element.Element("dbColumn").Value.Split('(')[1].Trim();
                            MappedColumnsList.Add(mappedColumn);
                        }
                        catch (Exception ex)
                        {
                            MainForm.DBLogger.WriteToLog("MainWindow", "ExchangeCOnnectionDetails()_mappedColumns", ex.Message);
                        }
                    }
                    foreach (var item in MappedColumnsList)
                    {
                        ColumnMappingProperty.Add(new MappingDetailsView() { Property = item.dbColumn, Value = item.listColumn });
                    }
                }
                else
                {
                    // In the multi-list layout each Mapping element carries lstName, folderName
                    // and folderStringName attributes and holds Column elements with lstColumn,
                    // folderColumn and refColumn attributes. There is no per-column catch here, so
                    // one malformed column or missing attribute aborts the method into the outer
                    // catch before any mapping rows are added.
                    List<ColumnMappingDetails> MappedColoumnList = new List<ColumnMappingDetails>();
                    XDocument xdoc = XDocument.Load(configPath);
                    IEnumerable<XElement> elements = xdoc.Descendants("Mapping");
                    foreach (var element in elements)
                    {
                        ColumnMappingDetails mappedDetails = new ColumnMappingDetails();
                        mappedDetails.lstName = element.Attribute("lstName").Value;
                        mappedDetails.fldName = element.Attribute("folderName").Value;
                        mappedDetails.fldStringName = element.Attribute("folderStringName").Value;
                        // Reassigning elements does not disturb the loop over Mapping elements,
                        // because foreach already holds the enumerator of the original sequence.
                        elements = element.Descendants("Column");
                        mappedDetails.mappingDetails = new List<ColumnMapping>();
                        foreach (XElement element1 in elements)
                        {
                            var mappedColumn = new ColumnMapping();
                            mappedColumn.listColumn = element1.Attribute("lstColumn").Value;
                            // The same '(' split as the flat layout: "Subject (Text)" gives
                            // "Text)".
                            mappedColumn.fldType = element1.Attribute("lstColumn").Value.Split('(')[1].Trim();
                            mappedColumn.dbColumn = element1.Attribute("folderColumn").Value;
                            mappedColumn.refColumn = element1.Attribute("refColumn").Value;
                            mappedColumn.dbfldtype = element1.Attribute("folderColumn").Value.Split('(')[1].Trim();
                            mappedDetails.mappingDetails.Add(mappedColumn);
                        }
                        MappedColoumnList.Add(mappedDetails);
                    }
                    // For each folder the section gets a Folder Name row with the display name, a
                    // List Name row, a Mapped Columns heading with an empty value, one row per
                    // column from folder column to list column, then a dashed separator row.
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
                if (GetScheduleValues.ScheduleType != null)
                {
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Schedule Type", Value = GetScheduleValues.ScheduleRunType });
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Start Date", Value = GetScheduleValues.StartDate });
                    ScheduleProperty.Add(new ScheduleDetailsView() { Property = "Start Time", Value = GetScheduleValues.StartTime });
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "ExchangeCOnnectionDetails()", ex.Message);
            }
        }

        /// <summary>
        /// Opens the run history for the selected tile, passing its name, the task type from the
        /// reread XML and its schedule type to TaskHistory.
        /// </summary>
        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Both the tile's History link and the context menu reach here; with nothing
                // selected the click does nothing.
                if (lvConnections.SelectedItems.Count > 0)
                {
                    LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                    GetXmlValues = this.FillDetails(info.taskName, info.scheduleType);
                    string taskName = info.taskName;
                    System.Windows.Forms.Form form = new TaskHistory(taskName, GetXmlValues.TaskType, info.scheduleType) { StartPosition = System.Windows.Forms.FormStartPosition.CenterParent };
                    form.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "Hyperlink_Click()", ex.Message);
            }
        }

        /// <summary>
        /// Selects the tile under the pointer before the ListView handles the press. An element
        /// inside a tile, such as a link, inherits the tile's LoadTileViewDetails as its
        /// DataContext, so setting SelectedItem here raises SelectionChanged and rebuilds the
        /// detail lists before the link's Click, which fires on release, reads them.
        /// </summary>
        private void lvConnections_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                FrameworkElement source = e.OriginalSource as FrameworkElement;
                if (source != null)
                {
                    // Elements outside any tile, such as empty space in the list, have no
                    // LoadTileViewDetails context, so the selection is left unchanged.
                    LoadTileViewDetails info = source.DataContext as LoadTileViewDetails;
                    if (info != null)
                    {
                        // Setting the same item again raises no SelectionChanged, so the lists
                        // already built for it are kept.
                        this.lvConnections.SelectedItem = info;
                    }
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "lvConnections_PreviewMouseLeftButtonDown()", ex.Message);
            }
        }

        /// <summary>
        /// Opens the settings form for the selected tile with the seven lists built by the last
        /// SelectionChanged; the preview handler has already selected the tile under the pointer,
        /// so the lists belong to that tile.
        /// </summary>
        private void Hyperlink_Click_1(object sender, RoutedEventArgs e)
        {
            try
            {
                if (lvConnections.SelectedItems.Count > 0)
                {
                    LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                    GetXmlValues = this.FillDetails(info.taskName, info.scheduleType);
                    string taskName = info.taskName;
                    System.Windows.Forms.Form form = new ExternalConnector.TaskSettings(TaskProperty, SourceProperty, DestProperty, ColumnMappingProperty, PublishProperty, ExportProperty, ScheduleProperty) { StartPosition = System.Windows.Forms.FormStartPosition.CenterParent };
                    form.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("MainWindow", "Hyperlink_Click_1()", ex.Message);
            }
        }

        /// <summary>
        /// Wired to the UserControl's Loaded event in the markup: it switches to the tile template
        /// first and then reads the tasks. Loaded can fire again when the control re-enters the
        /// visual tree, and each time the tiles are reread from disk.
        /// </summary>
        private void mnuView_Click(object sender, RoutedEventArgs e)
        {
            this.SwitchViewMenu("TileView");
            this.LoadScheduledTasks();
        }

        /// <summary>
        /// Opens the matching wizard in edit mode for the selected task, passing its name, true and
        /// a mode of 0 for scheduled or 1 for run-now. The wizard is chosen by the display text
        /// from GetTaskType, so msgtosp and any unknown type reach the message-folder Exchange
        /// form. The tiles are reloaded after the dialog closes, whatever its result.
        /// </summary>
        private void EditConnection_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (lvConnections.SelectedValue != null)
                {
                    LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                    GetXmlValues = this.FillDetails(info.taskName, info.scheduleType);
                    string taskName = info.taskName;
                    int r = 0;
                    if (info.scheduleType == "interactive")
                    {
                        r = 1;
                    }
                    // The inner try catches everything, so the cursor reset that follows it runs
                    // even when a dialog throws.
                    Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                    try
                    {
                        string taskType = this.GetTaskType(GetXmlValues.TaskType);
                        if (taskType.ToLower() == "data source to sharepoint")
                        {
                            System.Windows.Forms.Form frmSp = new frmSPDetails(taskName, true, r) { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                            frmSp.ShowDialog();
                        }
                        else if (taskType.ToLower() == "sharepoint to data source")
                        {
                            System.Windows.Forms.Form spToDb = new SPToDataSource(taskName, true, r) { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                            spToDb.ShowDialog();
                        }
                        else if (taskType.ToLower() == "data source to sharepoint library")
                        {
                            System.Windows.Forms.Form spToDb = new DBtoSPLibrary(taskName, true, r) { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                            spToDb.ShowDialog();
                        }
                        else if (taskType.ToLower() == "exchange to sharepoint")
                        {
                            ExchangeConnector emf = new ExchangeConnector(taskName, true, r, "publicfolders") { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                            emf.ShowDialog();
                        }
                        else
                        {
                            ExchangeConnector eaf = new ExchangeConnector(taskName, true, r, "messagefolders") { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                            eaf.ShowDialog();
                        }
                        this.LoadScheduledTasks();
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "EditTask_Click", ex.Message);
                    }
                    Mouse.OverrideCursor = null;
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistoryxaml", "editconnection_click", ex.Message);
            }
        }

        /// <summary>
        /// Opens CopyTask for the selected task with mode 0 for scheduled or 1 for run-now, then
        /// reloads the tiles whatever the dialog returned, so a new copy appears in the list.
        /// </summary>
        private void CopyConnection_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (lvConnections.SelectedValue != null)
                {
                    Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                    LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                    GetXmlValues = this.FillDetails(info.taskName, info.scheduleType);
                    string taskName = info.taskName;
                    int r = 0;
                    if (info.scheduleType == "interactive")
                    {
                        r = 1;
                    }
                    try
                    {
                        CopyTask tasks = new CopyTask(taskName, r);
                        tasks.ShowDialog();
                        this.LoadScheduledTasks();
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("ConnectopParent", "toolstripbutton2_click", ex.Message);
                    }
                    Mouse.OverrideCursor = null;
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistoryxaml", "copyconnection_click", ex.Message);
            }
        }

        /// <summary>
        /// After confirmation, removes a task's folders and, for scheduled tasks, its schedule.
        /// Scheduled tasks keep history in a sibling TaskHistory folder named after the task;
        /// run-now tasks keep it inside their own folder as RunnowTasks\&lt;name&gt;\TaskHistory,
        /// so deleting the root already removes it and the second existence check then finds
        /// nothing.
        /// </summary>
        private void DeleteConnection_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (lvConnections.SelectedValue != null)
                {
                    Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                    try
                    {
                        LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                        string taskName = info.taskName;
                        int r = 0;
                        if (info.scheduleType == "interactive")
                        {
                            r = 1;
                        }
                        // Nothing is removed unless the answer is Yes; answering No leaves the
                        // files and schedule untouched.
                        if (MessageBox.Show("Are you sure you want to delete the selected connection?", "Delete", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) == MessageBoxResult.Yes)
                        {
                            string taskRootfolder = string.Empty;
                            string taskTempfolder = string.Empty;
                            if (r == 0)
                            {
                                // For every scheduled delete these ScheduleTaskSettings calls
                                // receive the runner's path and fixed job names before the task's
                                // own schedule is removed by name.
                                ScheduleTaskSettings.DeleteAppEnvironmentVariable(System.Windows.Forms.Application.StartupPath + "\\EDCTaskRunner.exe");
                                ScheduleTaskSettings.DeleteTask("EDCSCHEDULEMGR.JobScheduler", "EDCScheduleMgrLIB_1286");
                                // A failure removing the named schedule is ignored so that the
                                // task folders are still deleted.
                                try
                                {
                                    ScheduleTaskSettings.DeleteSchedule(taskName);
                                }
                                catch { }
                                string tempDir = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                                if (!Directory.Exists(tempDir))
                                    Directory.CreateDirectory(tempDir);
                                string settingsPath = string.Format(@"{0}\settings.xml", tempDir);
                                if (!File.Exists(settingsPath))
                                {
                                    taskRootfolder = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName);
                                    taskTempfolder = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskHistory", taskName);
                                }
                                else
                                {
                                    XDocument settings = XDocument.Load(settingsPath);
                                    IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                                    foreach (var appdataPathValue in appdataPath)
                                    {
                                        try
                                        {
                                            taskRootfolder = string.Format(@"{0}\{1}\{2}", appdataPathValue.Element("Location").Value, "TaskSettings", taskName);
                                            taskTempfolder = string.Format(@"{0}\{1}\{2}", appdataPathValue.Element("Location").Value, "TaskHistory", taskName);
                                        }
                                        catch (Exception ex)
                                        {
                                            MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                string tempDir = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                                if (!Directory.Exists(tempDir))
                                    Directory.CreateDirectory(tempDir);
                                string settingsPath = string.Format(@"{0}\settings.xml", tempDir);
                                if (!File.Exists(settingsPath))
                                {
                                    taskRootfolder = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName);
                                    taskTempfolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "TaskHistory");
                                }
                                else
                                {
                                    XDocument settings = XDocument.Load(settingsPath);
                                    IEnumerable<XElement> appdataPath = settings.Descendants("AppdataFolder");
                                    foreach (var appdataPathValue in appdataPath)
                                    {
                                        try
                                        {
                                            taskRootfolder = string.Format(@"{0}\{1}\{2}", appdataPathValue.Element("Location").Value, "RunnowTasks", taskName);
                                            taskTempfolder = string.Format(@"{0}\{1}\{2}\{3}", appdataPathValue.Element("Location").Value, "RunnowTasks", taskName, "TaskHistory");
                                        }
                                        catch (Exception ex)
                                        {
                                            MainForm.DBLogger.WriteToLog("MainWindow", "AppDataFolderRead", ex.Message);
                                        }
                                    }
                                }
                            }
                            // Delete with recursive set removes the folder and all its contents;
                            // the existence checks keep an already missing folder from throwing.
                            if (Directory.Exists(taskRootfolder))
                                Directory.Delete(taskRootfolder, true);
                            if (Directory.Exists(taskTempfolder))
                                Directory.Delete(taskTempfolder, true);
                            // Reloading selects the first remaining tile, or opens the create-task
                            // chooser when none are left.
                            this.LoadScheduledTasks();
                        }
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "toolStripButton4_Click", ex.Message);
                    }
                    Mouse.OverrideCursor = null;
                }
            }
            catch (Exception ex)
            {
                MainForm.DBLogger.WriteToLog("connectionhistoryxaml", "deleteconnection_click", ex.Message);
            }
        }

        /// <summary>
        /// Runs the selected task after confirmation. Scheduled tasks start EDCTaskRunner.exe from
        /// the application's startup folder with the task name in quotes, so a name with spaces
        /// arrives as one argument; run-now tasks open a TempTaskRunner form. Neither path waits
        /// for the run, so the reload that follows does not reflect its outcome.
        /// </summary>
        private void mnuRunNow_Click(object sender, RoutedEventArgs e)
        {
            if (lvConnections.SelectedValue != null)
            {
                try
                {
                    LoadTileViewDetails info = (LoadTileViewDetails)lvConnections.SelectedValue;
                    string taskName = info.taskName;
                    int r = 0;
                    if (info.scheduleType == "interactive")
                    {
                        r = 1;
                    }
                    try
                    {
                        if (r == 0)
                        {
                            if (MessageBox.Show("Are you sure you want to run the selected connection?", "Run Now", MessageBoxButton.YesNo, MessageBoxImage.Asterisk) == MessageBoxResult.Yes)
                            {
                                System.Diagnostics.Process d = System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath + "\\EDCTaskRunner.exe", string.Format("\"{0}\"", taskName));
                                this.LoadScheduledTasks();
                            }
                        }
                        else
                        {
                            if (MessageBox.Show("Are you sure you want to run the selected connection?", "Run Now", MessageBoxButton.YesNo, MessageBoxImage.Asterisk) == MessageBoxResult.Yes)
                            {
                                // Show is modeless, so this handler continues while the form runs;
                                // IsDisposed is checked first so a form already disposed is never
                                // shown.
                                TempTaskRunner TaskRun = new TempTaskRunner(taskName);
                                if (!TaskRun.IsDisposed)
                                {
                                    TaskRun.Show();
                                }
                                this.LoadScheduledTasks();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        MainForm.DBLogger.WriteToLog("MainWindow", "runnowtoolstripmenuitem_click", ex.Message);
                    }
                }
                catch (Exception ex)
                {
                    MainForm.DBLogger.WriteToLog("MainWindow", "runnowtoolstripmenuitem_click", ex.Message);
                }
            }
        }

        /// <summary>
        /// One tile's bound data: the markup template binds srcImage, taskName, taskType,
        /// taskDescription, taskSrc and taskDestination. scheduleType is not displayed; it holds
        /// "schedule" or "interactive" and selects the task tree and code path in every action
        /// handler.
        /// </summary>
        public class LoadTileViewDetails
        {
            public BitmapImage srcImage { get; set; }
            public string taskName { get; set; }
            public string taskDescription { get; set; }
            public string taskSrc { get; set; }
            public string taskDestination { get; set; }
            public string taskType { get; set; }
            public string scheduleType { get; set; }
        }
    }
}
