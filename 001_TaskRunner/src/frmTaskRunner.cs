/*
 * Runs one scheduled sync task in a form. The constructor takes the task name from the command
 * line, works out a log folder for this run, sets up the error logger and checks the license. It
 * then loads the task's XML settings files into the fields declared below. Paths come from the
 * Location under AppdataFolder in settings.xml when that file exists, and from a common-documents
 * folder when it doesn't. Source and destination labels are filled in, and only then are the
 * stopwatch, timer and background worker started. Any failure that reaches the outer catch is
 * logged, shown in a message box, and closes the form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Linq;
using System.Diagnostics;
using System.Globalization;
using ExternalConnector;
using System.Net.Security;
using Microsoft.Exchange.WebServices.Data;
using Pelvera.Windows.Application.Logging;
using System.Collections;
using System.Windows.Forms;
using System.Security.Principal;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;

namespace TaskRunner
{
    public partial class frmTaskRunner : Form
    {

        #region "Constructor"

        /// <summary>
        /// All setup runs inside one outer try. The inner try blocks catch failures they can
        /// recover from, log them, and let setup go on. Anything else reaches the outer catch,
        /// which closes the form.
        /// </summary>
        public frmTaskRunner()
        {
            // Must come first, because the following lines set properties on controls (pinkBox,
            // grpScheduleDesc, labels, chkkeepchange) that InitializeComponent creates.
            InitializeComponent();
            try
            {
                // performCleanup sits outside the inner try, so an exception from it skips the
                // rest of setup and closes the form through the outer catch.
                performCleanup();
                try
                {
                    // These four collections are cleared in their own try, so a failure here is
                    // only logged under "taskrunnerform" and setup continues.
                    listProperties.Clear();
                    consessionHistoryTable.Clear();
                    attachementlistForTargetItemId.Clear();
                    threadCollection.Clear();
                }
                catch (Exception ex)
                {
                    EDCLogger.GetInstance.WriteToLog("taskrunnerform", "frmTaskRunner", ex.Message);
                }
                // Sets the starting layout: the pink box is hidden, and the schedule group and the
                // form get fixed heights before any task data is shown.
                pinkBox.Visible = false;
                grpScheduleDesc.Height = 96;
                this.Height = 255;
                try
                {
                    // Any exception from enabling visual styles is ignored so that it can't stop
                    // the task from running.
                    System.Windows.Forms.Application.EnableVisualStyles();
                }
                catch { }

                // Setup only goes ahead when taskCancelled is false. Otherwise the else branch
                // closes the form and warns that a cancelled sync is still finishing.
                if (!taskCancelled)
                {
                    taskCancelled = false;

                    //Command lines for Name
                    try
                    {
                        // Reading index 1 throws when no argument was given, which sends control
                        // to the catch below. Index 0 is the program itself, so index 1 is the
                        // first real argument.
                        Taskname = Environment.GetCommandLineArgs()[1];
                        // A task name that contains spaces arrives as several arguments, so they
                        // are joined again. For the arguments "app.exe", "Daily", "Sync", the loop
                        // builds " Daily", then " Daily Sync", and Trim gives "Daily Sync".
                        if (Environment.GetCommandLineArgs().Length > 2)
                        {
                            Taskname = string.Empty;
                            for (int i = 1; i <= Environment.GetCommandLineArgs().Length - 1; i++)
                            {
                                Taskname = string.Format("{0} {1}", Taskname, Environment.GetCommandLineArgs()[i]);
                            }
                            Taskname = Taskname.Trim();
                        }

                    }
                    catch
                    {
                        // With no argument, the user sees an error, the form is closed, and return
                        // skips the whole setup.
                        MessageBox.Show("Command line missing", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        this.Close();
                        return;
                    }

                    if (Taskname == string.Empty || Taskname == "" || Taskname == null)
                    {
                        // A blank name is replaced with a fixed task name, so the later paths
                        // always have a folder segment.
                        Taskname = "test pst schedule";
                    }

                    // Shows the resolved task name in the schedule description group.
                    lblscheduledesc.Text = Taskname;

                    /*****************************************
                    * Get settings.xml created during task setup, parse it and retrieve the AppData Folder
                    //DO NOT MODIFY THIS CODE BLOCK - START
                    *****************************************/
                    string appdataFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    // Creates the shared Config folder under common application data if it is
                    // missing. settings.xml is looked up in this folder.
                    if (!Directory.Exists(appdataFolder))
                    {
                        Directory.CreateDirectory(appdataFolder);
                    }
                    string settingsfile = string.Format("{0}\\settings.xml", appdataFolder);
                    // Without settings.xml, this run's log folder is built under common documents
                    // as ...\TaskHistory\<Taskname>\<TimeStamp>. Because of the timestamp, each
                    // run gets its own folder.
                    if (!File.Exists(settingsfile))
                    {
                        logFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskHistory", Taskname, TimeStamp);
                    }
                    else
                    {
                        // Each AppdataFolder element is read in turn. If there are several, the
                        // last one with a readable Location decides logFolder.
                        XDocument settingsXdoc = XDocument.Load(settingsfile);
                        IEnumerable<XElement> dataVal = settingsXdoc.Descendants("AppdataFolder");
                        foreach (XElement settingsVal in dataVal)
                        {
                            XElement settingsNode = settingsVal;
                            try
                            {
                                // With Location "C:\Data" and task "Daily Sync", logFolder becomes
                                // C:\Data\TaskHistory\Daily Sync\ followed by the 14-digit
                                // TimeStamp.
                                logFolder = string.Format("{0}\\{1}\\{2}\\{3}", settingsNode.Element("Location").Value, "TaskHistory", Taskname, TimeStamp);
                            }
                            catch (Exception ex)
                            {
                                // A missing Location child makes Element return null, so reading
                                // Value throws. The error is logged and logFolder keeps its
                                // earlier value.
                                EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                EDCLogger.GetInstance.WriteToLog("TaskRunnerFOrm", "AppDataFolderRead", ex.Message);
                            }
                        }
                    }
                    /******************************
                     //DO NOT MODIFY THIS CODE BLOCK - END
                    ******************************/

                    if (string.IsNullOrEmpty(logFolder))
                    {
                        // Reached when settings.xml exists but gave no usable Location, for
                        // example when it has no AppdataFolder element. The folder then falls back
                        // to ConnectorParent.AppDataPath() with the same
                        // TaskHistory\<Taskname>\<TimeStamp> layout.
                        logFolder = string.Format("{0}\\{1}\\{2}\\{3}", ConnectorParent.AppDataPath(), "TaskHistory", Taskname, TimeStamp);
                    }
                    // The history location comes from getAppDataFolderLocation and is kept in
                    // historyPath.
                    historyPath = getAppDataFolderLocation();

                    // Directory.CreateDirectory also creates any missing parent folders, so
                    // TaskHistory, the task folder and the timestamp folder are all made in one
                    // call.
                    if (!Directory.Exists(logFolder))
                    {
                        Directory.CreateDirectory(logFolder);
                    }

                    // The logger is set up only after logFolder is final, so this run's error log
                    // goes to <logFolder>\ErrorLog.
                    EDCLogger.SetLogFileType(LogFileType.ERROR);
                    EDCLogger.GetInstance.ProductLongName = "External Data Connector for SharePoint";
                    EDCLogger.GetInstance.ProductName = "ExternalDataConnector";
                    EDCLogger.GetInstance.GatewaySignalName = "External Data Connector Gateway";
                    EDCLogger.GetInstance.ProductVersion = Product.Version;
                    EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                    // Writes the first log entry for the run, naming the task that started.
                    EDCLogger.GetInstance.WriteToLog(string.Format("Schedule task started: {0}", Taskname), "", "");


                    #region License_Check_DotNet

                    // The license path is the parent of the Config folder used above, under common
                    // application data.
                    string licenseFolder = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
                    Licensing.LicenseManager licenseValidator = new Licensing.LicenseManager();
                    licenseValidator.SetLicensePath(licenseFolder);
                    licenseValidator.ProductTitle = Product.FullName;
                    licenseValidator.ProductVersionKey = Product.Version;
                    // Evaluate's result is cast to int and then to Product.EvalTypeEnum. It is
                    // stored on Product, not in this form's EvalType field.
                    int evalType = (int)licenseValidator.Evaluate("EDC", Product.Version, 1);
                    Product.EvalType = (Product.EvalTypeEnum)evalType;
                    // Both license flags are also kept on Product. The gate below reads
                    // isEvalPeriodExpired, which takes the validator's IsLicenseValid value.
                    Product.isEvalPeriodExpired = licenseValidator.IsLicenseValid;
                    Product.isEvalPeriodStarted = licenseValidator.IsExpiringSoon;

                    #endregion

                    // The task only runs when Product.isEvalPeriodExpired is false and the
                    // evaluation type is not None. Otherwise the else branch logs the message and
                    // closes the form.
                    if (!Product.isEvalPeriodExpired && Product.EvalType != Product.EvalTypeEnum.None)
                    {

                        // These hold the paths of the task's seven settings files. They are filled
                        // by the second settings.xml lookup below.
                        string tasksetting_file = string.Empty;
                        string Mappingfile = string.Empty;
                        string FolderConditionfile = string.Empty;
                        string Itemconditionfile = string.Empty;
                        string SelectedFolderfile = string.Empty;
                        string RecipientFile = string.Empty;
                        string list_mappingfile = string.Empty;




                        // Records the start time on screen in the long date and time formats of
                        // the current culture.
                        lblStart.Text = "Start Time : " + DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString();

                        
                        /*****************************************
                        * Get settings.xml created during task setup, parse it and retrieve the AppData Folder
                        //DO NOT MODIFY THIS CODE BLOCK - START
                        *****************************************/
                        appdataFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        // Repeats the Config folder check and the settings.xml lookup, this time
                        // to find the task settings files rather than the log folder.
                        if (!Directory.Exists(appdataFolder))
                        {
                            Directory.CreateDirectory(appdataFolder);
                        }
                        settingsfile = string.Format("{0}\\settings.xml", appdataFolder);
                        if (!File.Exists(settingsfile))
                        {
                            // Without settings.xml, every file sits in
                            // ...\TaskSettings\<Taskname>\. The main file is named after the task,
                            // so "Daily Sync" gives ...\TaskSettings\Daily Sync\Daily Sync.xml.
                            tasksetting_file = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, Taskname, ".xml");
                            Mappingfile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, "Mappings", ".xml");
                            FolderConditionfile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, "FolderConditions", ".xml");
                            Itemconditionfile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, "ItemConditions", ".xml");
                            SelectedFolderfile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, "SelectedFolders", ".xml");
                            RecipientFile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, "Recipients", ".xml");
                            list_mappingfile = string.Format("{0}\\{1}\\{2}\\{3}\\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", Taskname, "ListMapping", ".xml");
                        }
                        else
                        {
                            XDocument settingsXdoc = XDocument.Load(settingsfile);
                            IEnumerable<XElement> dataVal = settingsXdoc.Descendants("AppdataFolder");
                            foreach (XElement settingsVal in dataVal)
                            {
                                XElement settingsNode = settingsVal;
                                try
                                {
                                    // With settings.xml, the same seven file names are placed
                                    // under <Location>\TaskSettings\<Taskname>\. As above, the
                                    // last AppdataFolder element with a readable Location wins.
                                    tasksetting_file = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, Taskname, ".xml");
                                    Mappingfile = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, "Mappings", ".xml");
                                    FolderConditionfile = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, "FolderConditions", ".xml");
                                    Itemconditionfile = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, "ItemConditions", ".xml");
                                    SelectedFolderfile = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, "SelectedFolders", ".xml");
                                    RecipientFile = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, "Recipients", ".xml");
                                    list_mappingfile = string.Format("{0}\\{1}\\{2}\\{3}{4}", settingsNode.Element("Location").Value, "TaskSettings", Taskname, "ListMapping", ".xml");
                                }
                                catch (Exception ex)
                                {
                                    // A missing Location is logged, and the paths keep whatever an
                                    // earlier element assigned.
                                    EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                    EDCLogger.GetInstance.WriteToLog("TaskRunnerFOrm", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                        /******************************
                         //DO NOT MODIFY THIS CODE BLOCK - END
                        ******************************/

                        //Connection_file
                        XDocument connXdoc = XDocument.Load(tasksetting_file);
                        // Every TaskProperties element in the task file is copied into
                        // objTaskXmlDetails, so a later element overwrites an earlier one. Any
                        // required child that is missing makes Value throw, and the outer catch
                        // closes the form.
                        IEnumerable<XElement> connectionStngs = connXdoc.Descendants("TaskProperties");
                        foreach (XElement connStngs in connectionStngs)
                        {
                            XElement connNode = connStngs;
                            objTaskXmlDetails.TaskType = connNode.Element("TaskType").Value;
                            objTaskXmlDetails.DataBaseName = connNode.Element("DataBaseName").Value;
                            objTaskXmlDetails.DataSource = connNode.Element("DataSource").Value;
                            objTaskXmlDetails.OdbcProvider = connNode.Element("OdbcDriver").Value;
                            // int.Parse throws on a value that isn't numeric. The value is later
                            // compared with 4 to decide whether the source is read from SrcSPUrl.
                            objTaskXmlDetails.DataSourceProvider = int.Parse(connNode.Element("DataSourceProvider").Value);
                            objTaskXmlDetails.DbAuthType = connNode.Element("DbAuthType").Value;
                            objTaskXmlDetails.DbUserName = connNode.Element("DbUserName").Value;
                            objTaskXmlDetails.DestinationUrl = connNode.Element("DestinationUrl").Value;
                            objTaskXmlDetails.DestList = connNode.Element("DestList").Value;
                            objTaskXmlDetails.ListCreated = connNode.Element("ListCreated").Value;
                            objTaskXmlDetails.lstTemplateType = connNode.Element("ListTemplateType").Value;
                            objTaskXmlDetails.SrcList = connNode.Element("SrcList").Value;
                            objTaskXmlDetails.DestSPAuthenticationType = connNode.Element("DestSpAuthenticationType").Value;
                            objTaskXmlDetails.DestWndUserName = connNode.Element("DestWndUserName").Value;
                            objTaskXmlDetails.WndCredType = connNode.Element("WndCredType").Value;
                            objTaskXmlDetails.OverWriteConditions = connNode.Element("OverWriteConditions").Value;
                            objTaskXmlDetails.SelectStatement = connNode.Element("SelectStatement").Value;
                            objTaskXmlDetails.SrcSpAuthType = connNode.Element("SrcSpAuthType").Value;
                            objTaskXmlDetails.SrcSPUrl = connNode.Element("SrcSPUrl").Value;
                            objTaskXmlDetails.SrcWndUserName = connNode.Element("SrcWndUserName").Value;
                            objTaskXmlDetails.SrcWndCredType = connNode.Element("SrcWndCredType").Value;
                            objTaskXmlDetails.RdbDestination = connNode.Element("RdbDestination").Value;
                            objTaskXmlDetails.RdbPublish = connNode.Element("RdbPublish").Value;
                            objTaskXmlDetails.PublishUrl = connNode.Element("PublishUrl").Value;
                            objTaskXmlDetails.PublishListName = connNode.Element("PublishListName").Value;
                            objTaskXmlDetails.PublishFileName = connNode.Element("PublishFileName").Value;
                            objTaskXmlDetails.PublishFileFormat = connNode.Element("PublishFileFormat").Value;
                            objTaskXmlDetails.PublishOverwriteConditions = connNode.Element("PublishOverwriteConditions").Value;
                            objTaskXmlDetails.PublishAuthType = connNode.Element("PublishAuthType").Value;
                            objTaskXmlDetails.PublishUserName = connNode.Element("PublishUsername").Value;
                            objTaskXmlDetails.PublishWndCredType = connNode.Element("PublishWndCredType").Value;
                            // Boolean.Parse accepts only "true" or "false", in any letter case,
                            // with surrounding spaces allowed. Any other text throws to the outer
                            // catch.
                            objTaskXmlDetails.AutoSync = Boolean.Parse(connNode.Element("AutoSync").Value);
                            objTaskXmlDetails.TableName = connNode.Element("TableName").Value;
                           
                            objTaskXmlDetails.ExportChecked = Boolean.Parse(connNode.Element("ExportChecked").Value);
                            objTaskXmlDetails.ExportPath = connNode.Element("ExportPath").Value;
                            objTaskXmlDetails.CompleteAction = connNode.Element("CompleteAction").Value;
                            // Add, delete and update all default to true. Only an sptodb task
                            // reads its own values for them below.
                            objTaskXmlDetails.PerformAdd = true;
                            objTaskXmlDetails.PerformDelete = true;
                            objTaskXmlDetails.PerformUpdate = true;
                            // The mailbox-related fields start empty. Only the extosp and msgtosp
                            // branches fill them.
                            objTaskXmlDetails.AdName = string.Empty;
                            objTaskXmlDetails.AdUserNam = string.Empty;
                            objTaskXmlDetails.ItemFilterSettings = string.Empty;
                            objTaskXmlDetails.SelectedFolderOption = string.Empty;
                            objTaskXmlDetails.MailItemSettings = string.Empty;
                            objTaskXmlDetails.MultipleList = Boolean.Parse(connNode.Element("MultipleList").Value);
                            // The keep-change checkbox is hidden by default and shown only for the
                            // two mailbox task types.
                            chkkeepchange.Visible = false;
                            try
                            {
                                // These elements are optional, and a missing one is silently
                                // skipped. TargetFolderPath is set before the parse, so it keeps
                                // its value even if TargetSpecificFolder is missing.
                                objTaskXmlDetails.TargetFolderPath = connNode.Element("TargetFolderPath").Value;
                                objTaskXmlDetails.TargetSpecificFolder = bool.Parse(connNode.Element("TargetSpecificFolder").Value.ToString());
                            }
                            catch { }
                            try
                            {
                                // SAPHost is optional, and a missing element leaves the property
                                // as it was.
                                objTaskXmlDetails.SAPHost = connNode.Element("SAPHost").Value;
                            }
                            catch { }

                            if (objTaskXmlDetails.TaskType.ToLower() == "sptodb")
                            {
                                try
                                {
                                    // The values are parsed in order. If PerformUpdate fails,
                                    // PerformAdd already has its parsed value while update and
                                    // delete stay true, and the error is only logged.
                                    objTaskXmlDetails.PerformAdd = Boolean.Parse(connNode.Element("PerformAdd").Value);
                                    objTaskXmlDetails.PerformUpdate = Boolean.Parse(connNode.Element("PerformUpdate").Value);
                                    objTaskXmlDetails.PerformDelete = Boolean.Parse(connNode.Element("PerformDelete").Value);
                                }
                                catch (Exception ex)
                                {
                                    EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                    EDCLogger.GetInstance.WriteToLog("taskrunnerform", "taskrunnerform()", ex.Message);
                                }
                            }
                            // For this task type the six mailbox elements are required. A missing
                            // one throws to the outer catch.
                            if (objTaskXmlDetails.TaskType == "extosp")
                            {
                                objTaskXmlDetails.AdName = connNode.Element("AdName").Value;
                                objTaskXmlDetails.AdUserNam = connNode.Element("AdUserName").Value;
                                objTaskXmlDetails.ItemFilterSettings = connNode.Element("ItemFilterSettings").Value;
                                objTaskXmlDetails.SelectedFolderOption = connNode.Element("SelectedFolderOption").Value;
                                objTaskXmlDetails.MailItemSettings = connNode.Element("MailItemSettings").Value;
                                objTaskXmlDetails.MailBoxType = connNode.Element("MailBoxType").Value;
                                // Shows the keep-change option because this is a mailbox task.
                                chkkeepchange.Visible = true;
                            }

                            // Needs the same six elements as the extosp branch and also shows the
                            // keep-change option.
                            if (objTaskXmlDetails.TaskType == "msgtosp")
                            {
                                objTaskXmlDetails.AdName = connNode.Element("AdName").Value;
                                objTaskXmlDetails.AdUserNam = connNode.Element("AdUserName").Value;
                                objTaskXmlDetails.ItemFilterSettings = connNode.Element("ItemFilterSettings").Value;
                                objTaskXmlDetails.SelectedFolderOption = connNode.Element("SelectedFolderOption").Value;
                                objTaskXmlDetails.MailItemSettings = connNode.Element("MailItemSettings").Value;
                                objTaskXmlDetails.MailBoxType = connNode.Element("MailBoxType").Value;
                                chkkeepchange.Visible = true;
                            }

                            // For federated sign-in to the destination, cookies are first
                            // requested with the URL alone. If that returns null, the overload
                            // that also takes this form is tried. The result is kept in coll.
                            if (objTaskXmlDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
                            {
                                coll = GetAuthenticatedCookies(objTaskXmlDetails.DestinationUrl);
                                if (coll == null)
                                {
                                    coll = GetAuthenticatedCookies(objTaskXmlDetails.DestinationUrl, objTaskXmlDetails.DestinationUrl, this, false);
                                }
                            }
                            // For cloud sign-in, the stored credential is looked up by
                            // DestWndUserName. The cast throws InvalidCastException if the
                            // returned object is not a NetworkCredential, and the outer catch then
                            // closes the form.
                            if (objTaskXmlDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
                            {
                                ProfileManager destProMgr = new ProfileManager();
                                System.Net.NetworkCredential netCrd = (System.Net.NetworkCredential)destProMgr.GetNetworkCredential(objTaskXmlDetails.DestWndUserName);
                            }

                            // Source-side sign-in applies only when DataSourceProvider is 4. It
                            // uses the same two-step cookie request against SrcSPUrl and stores
                            // the result in srcCollection.
                            if (objTaskXmlDetails.DataSourceProvider == 4 && objTaskXmlDetails.SrcSpAuthType.ToLower() == "federatedauthentication")
                            {
                                srcCollection = GetAuthenticatedCookies(objTaskXmlDetails.SrcSPUrl);
                                if (srcCollection == null)
                                {
                                    srcCollection = GetAuthenticatedCookies(objTaskXmlDetails.SrcSPUrl, objTaskXmlDetails.SrcSPUrl, this, false);
                                }
                            }

                            // The cloud credential for the source is looked up by SrcWndUserName,
                            // with the same cast rule as for the destination.
                            if (objTaskXmlDetails.DataSourceProvider == 4 && objTaskXmlDetails.SrcSpAuthType.ToLower() == "cloudauthentication")
                            {
                                ProfileManager destProMgr = new ProfileManager();
                                System.Net.NetworkCredential netCrd = (System.Net.NetworkCredential)destProMgr.GetNetworkCredential(objTaskXmlDetails.SrcWndUserName);
                            }


                        }
                        // RdbDestination is a string, so "True" and "true" both match here after
                        // lowercasing.
                        if (objTaskXmlDetails.RdbDestination.ToLower() == "true")
                        {
                            // A single-list task reads plain Column elements into
                            // arFolderValuesTocollection. A multiple-list task reads grouped
                            // Mapping elements into arrMapping.
                            if (objTaskXmlDetails.MultipleList == false)
                            {
                                //Mapping_file
                                XDocument mappingDoc = XDocument.Load(Mappingfile);
                                // Each Column element carries its values as child elements named
                                // listColumn, dbColumn and refColumn.
                                IEnumerable<XElement> arrMapps = mappingDoc.Descendants("Column");
                                foreach (XElement arrMap in arrMapps)
                                {
                                    XElement connNode = arrMap;
                                    try
                                    {
                                        ColumnMapping lstcollection = new ColumnMapping();
                                        lstcollection.listColumn = connNode.Element("listColumn").Value;
                                        // The type is the text after the first "(", trimmed.
                                        // "Title (Text)" splits into "Title " and "Text)", so
                                        // fldType becomes "Text)". A name with no "(" makes index
                                        // 1 throw.
                                        lstcollection.fldType = connNode.Element("listColumn").Value.Split('(')[1].Trim();
                                        lstcollection.dbColumn = connNode.Element("dbColumn").Value;
                                        lstcollection.refColumn = connNode.Element("refColumn").Value;
                                        lstcollection.dbfldtype = connNode.Element("dbColumn").Value.Split('(')[1].Trim();
                                        // A column is added only after all five values are read,
                                        // so a malformed column is logged and left out while the
                                        // rest still load.
                                        arFolderValuesTocollection.Add(lstcollection);

                                    }
                                    catch (Exception ex)
                                    {
                                        EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                        EDCLogger.GetInstance.WriteToLog("taskrunnerform", "taskrunnerform()", ex.Message);
                                    }
                                }
                            }
                            else
                            {
                                //Mapping_file
                                XDocument mappingDoc = XDocument.Load(Mappingfile);
                                // Each Mapping element names a list (lstName) and a folder
                                // (folderName) and holds its own Column elements, which are read
                                // from attributes rather than child elements.
                                IEnumerable<XElement> arrMapps = mappingDoc.Descendants("Mapping");
                                foreach (XElement arrMap in arrMapps)
                                {
                                    ColumnMappingDetails mapping = new ColumnMappingDetails();
                                    mapping.lstName = arrMap.Attribute("lstName").Value;
                                    mapping.fldName = arrMap.Attribute("folderName").Value;

                                    IEnumerable<XElement> connectioncolumn = arrMap.Descendants("Column");
                                    // A new list is created for every mapping so that each group
                                    // keeps only its own columns.
                                    mapping.mappingDetails = new List<ColumnMapping>();
                                    foreach (XElement connNode in connectioncolumn)
                                    {
                                        ColumnMapping lstcollection = new ColumnMapping();
                                        // Unlike the single-list branch, there is no per-column
                                        // try here. A missing attribute or a name without "("
                                        // throws to the outer catch and stops the whole setup.
                                        lstcollection.listColumn = connNode.Attribute("lstColumn").Value;
                                        lstcollection.fldType = connNode.Attribute("lstColumn").Value.Split('(')[1].Trim();
                                        lstcollection.dbColumn = connNode.Attribute("folderColumn").Value;
                                        lstcollection.refColumn = connNode.Attribute("refColumn").Value;
                                        lstcollection.dbfldtype = connNode.Attribute("folderColumn").Value.Split('(')[1].Trim();
                                        mapping.mappingDetails.Add(lstcollection);
                                    }
                                    // The mapping is added only after all its columns have parsed.
                                    arrMapping.Add(mapping);
                                }
                            }
                        }

                        // Folder conditions, item conditions, selected folders and recipients are
                        // loaded only for the two mailbox task types. Each file is optional, and a
                        // missing file leaves its list empty.
                        if (objTaskXmlDetails.TaskType.ToLower() == "extosp" || objTaskXmlDetails.TaskType.ToLower() == "msgtosp")
                        {
                            if (File.Exists(FolderConditionfile) == true)
                            {
                                //Folder_Condition
                                XDocument folderConditons = XDocument.Load(FolderConditionfile);
                                // Each Join element becomes one folder condition with property,
                                // condition, value and logical parts, kept in file order in
                                // SelectedList.
                                IEnumerable<XElement> cndtns = folderConditons.Descendants("Join");
                                foreach (XElement Rule in cndtns)
                                {
                                    XElement connNode = Rule;
                                    try
                                    {
                                        ExchangeFolderMapping folderMapping = new ExchangeFolderMapping();
                                        folderMapping.property = connNode.Element("property").Value;
                                        folderMapping.condition = connNode.Element("condition").Value;
                                        folderMapping.value = connNode.Element("value").Value;
                                        folderMapping.logical = connNode.Element("logical").Value;
                                        // Added only when all four children were read. A bad rule
                                        // is logged and skipped.
                                        SelectedList.Add(folderMapping);
                                    }
                                    catch (Exception ex)
                                    {
                                        EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                        EDCLogger.GetInstance.WriteToLog("taskrunnerform", "taskrunnerform()", ex.Message);
                                    }
                                }
                            }
                            // Item conditions use the same Join element name but carry an exclude
                            // flag instead of a logical operator.
                            if (File.Exists(Itemconditionfile) == true)
                            {
                                //Item_Condition
                                XDocument itemConditons = XDocument.Load(Itemconditionfile);
                                IEnumerable<XElement> itmcndtns = itemConditons.Descendants("Join");
                                foreach (XElement Rule in itmcndtns)
                                {
                                    XElement connNode = Rule;
                                    try
                                    {
                                        ExchangeItemMapping itemMapping = new ExchangeItemMapping();
                                        itemMapping.property = connNode.Element("property").Value;
                                        itemMapping.condition = connNode.Element("condition").Value;
                                        itemMapping.value = connNode.Element("value").Value;
                                        // exclude must be "true" or "false". Any other value makes
                                        // Boolean.Parse throw, and the whole rule is logged and
                                        // skipped.
                                        itemMapping.exclude = Boolean.Parse(connNode.Element("exclude").Value);
                                        conditionList.Add(itemMapping);
                                    }
                                    catch (Exception ex)
                                    {
                                        EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                        EDCLogger.GetInstance.WriteToLog("taskrunnerform", "taskrunnerform()", ex.Message);
                                    }

                                }
                            }
                            // Each FolderIds element contributes one entry to sharedfolderIds.
                            if (File.Exists(SelectedFolderfile) == true)
                            {
                                //Selected_FolderList
                                XDocument SelectedFolderInfo = XDocument.Load(SelectedFolderfile);
                                IEnumerable<XElement> folderIdList = SelectedFolderInfo.Descendants("FolderIds");
                                foreach (XElement folder in folderIdList)
                                {
                                    XElement connNode = folder;
                                    try
                                    {
                                        // Element returns only the first FolderId child, so any
                                        // further FolderId children of the same FolderIds element
                                        // are not read.
                                        sharedfolderIds.Add(connNode.Element("FolderId").Value.ToString());
                                    }
                                    catch (Exception ex)
                                    {
                                        EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                        EDCLogger.GetInstance.WriteToLog("taskrunnerform", "taskrunnerform()", ex.Message);
                                    }
                                }
                            }
                            // Each User element supplies a display name and an SMTP address. Users
                            // missing either value are logged and skipped.
                            if (File.Exists(RecipientFile) == true)
                            {
                                //Recip_Mail_filter_For_Nt
                                XDocument connXdoc1 = XDocument.Load(RecipientFile);
                                IEnumerable<XElement> Rec_Mail = connXdoc1.Descendants("User");
                                foreach (XElement Recp in Rec_Mail)
                                {
                                    XElement connNode = Recp;
                                    try
                                    {
                                        RecipientDetails recipient = new RecipientDetails();
                                        recipient.displayName = connNode.Element("displayName").Value;
                                        recipient.smtpAddress = connNode.Element("smtpAddress").Value;
                                        // Recipients keep file order in arRecipients.
                                        arRecipients.Add(recipient);
                                    }
                                    catch (Exception ex)
                                    {
                                        EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                                        EDCLogger.GetInstance.WriteToLog("taskrunnerform", "taskrunnerform()", ex.Message);
                                    }
                                }
                            }

                        }

                        // Chooses what the source and destination labels show for each task type.
                        // An unrecognised type leaves both labels as they were.
                        if (objTaskXmlDetails.TaskType.ToLower() == "dbtosp")
                        {
                            lblDest.Text = objTaskXmlDetails.DestinationUrl;
                            // When the provider is 4, the source is shown as SrcSPUrl; for any
                            // other provider it is shown as DataSource.
                            if (objTaskXmlDetails.DataSourceProvider == 4)
                            {
                                lblsrc.Text = objTaskXmlDetails.SrcSPUrl;
                            }
                            else
                            {
                                lblsrc.Text = objTaskXmlDetails.DataSource;
                            }
                        }
                        else if (objTaskXmlDetails.TaskType.ToLower() == "sptodb")
                        {
                            // For sptodb the labels are swapped: the database side is shown as the
                            // destination and DestinationUrl as the source.
                            lblDest.Text = objTaskXmlDetails.DataSource;
                            lblsrc.Text = objTaskXmlDetails.DestinationUrl;
                        }
                        else if (objTaskXmlDetails.TaskType.ToLower() == "dbtosplibrary")
                        {
                            lblDest.Text = objTaskXmlDetails.DestinationUrl;
                            lblsrc.Text = objTaskXmlDetails.DataSource;
                        }
                        else if (objTaskXmlDetails.TaskType.ToLower() == "extosp" || objTaskXmlDetails.TaskType.ToLower() == "msgtosp")
                        {
                            lblDest.Text = objTaskXmlDetails.DestinationUrl;
                            lblsrc.Text = objTaskXmlDetails.DataSource;
                            // When the database name is "exchange online" in any letter case, a
                            // fixed service name is shown instead of the raw DataSource.
                            if (objTaskXmlDetails.DataBaseName.ToLower() == "exchange online")
                            {
                                lblsrc.Text = "Office 365 for Exchange";
                            }
                        }
                        // The stopwatch and timer start just before the background worker. Since
                        // this is the last step, every field loaded above is complete before any
                        // background work begins.
                        objStopTime.Start();
                        timercnt.Start();
                        bgWorker.RunWorkerAsync();
                    }
                    else
                    {
                        // When the license check fails, the message is only written to the error
                        // log before the form closes. No message box is shown.
                        EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                        EDCLogger.GetInstance.WriteToLog("TaskRunner", "External Data Connector license expired", "Your license has expired. Please purchase and activate the product for further use");
                        this.Close();
                    }
                }
                else
                {
                    // The form is closed before the warning appears, so the message box is shown
                    // on its own.
                    this.Close();
                    MessageBox.Show("Synchronizer waiting for canceled sync process to finish. Please try after sometime", "Synchronizer", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                // Any error from setup ends up here. It is logged under "FormLoad" in
                // <logFolder>\ErrorLog, and the message shown adds that the connection may have
                // been deleted by another user.
                EDCLogger.GetInstance.ErrorLogPath = string.Format("{0}\\ErrorLog", logFolder);
                EDCLogger.GetInstance.WriteToLog("TaskRunner", "FormLoad", ex.Message);
                MessageBox.Show(ex.Message + " The Connection may have been deleted by another user.", "Synchronizer", MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.Close();
            }
        }

        #endregion

        #region "Declarations"

        /// <summary>
        /// These three fields are not written by the constructor, which stores the license results
        /// on Product instead.
        /// </summary>
        Product.EvalTypeEnum EvalType;
        bool isEvalPeriodExp;
        bool isEvalPeriodStarted;
        CookieContainer cookieJar;
        /// <summary>
        /// Cookies for the destination URL. They are set only when the destination uses federated
        /// authentication and stay null otherwise.
        /// </summary>
        private CookieCollection coll;
        string ModuleName = "TaskRunner_frmTaskRunner";
        /// <summary>
        /// Cookies for the source URL. They are set only when DataSourceProvider is 4 with
        /// federated authentication.
        /// </summary>
        private CookieCollection srcCollection;
        string RecurrData = string.Empty;
       

        #region Declaration_For_TaskRunner

        #region Variables_Fn_GetSettings

        /// <summary>
        /// Starts at 0. The constructor doesn't change it.
        /// </summary>
        int calEventType = 0;
        /// <summary>
        /// Folder rules from the FolderConditions file, in file order. The list stays empty when
        /// that file is missing or the task is not a mailbox type.
        /// </summary>
        private List<ExchangeFolderMapping> SelectedList = new List<ExchangeFolderMapping>();
        /// <summary>
        /// Item rules from the ItemConditions file, each with its exclude flag.
        /// </summary>
        private List<ExchangeItemMapping> conditionList = new List<ExchangeItemMapping>();
        /// <summary>
        /// Folder ids taken from the SelectedFolders file.
        /// </summary>
        private List<string> sharedfolderIds = new List<string>();
        /// <summary>
        /// Column mappings for a single-list task, filled only when RdbDestination is true and
        /// MultipleList is false.
        /// </summary>
        private List<ColumnMapping> arFolderValuesTocollection = new List<ColumnMapping>();
        /// <summary>
        /// Per-list mapping groups for a multiple-list task, each holding its own columns.
        /// </summary>
        private List<ColumnMappingDetails> arrMapping = new List<ColumnMappingDetails>();
        /// <summary>
        /// Recipients read from the Recipients file for the mailbox task types.
        /// </summary>
        private List<RecipientDetails> arRecipients = new List<RecipientDetails>();
        /// <summary>
        /// Created when the form is created, so the constructor can set its properties directly. It
        /// holds everything read from TaskProperties.
        /// </summary>
        private TaskXmlDetails objTaskXmlDetails = new TaskXmlDetails();


        #endregion

        #region Variables_Fn_Update_TaskSettings
        /// <summary>
        /// Both mail times start at DateTime.MinValue and are not changed by the constructor.
        /// </summary>
        DateTime FirstMail = System.DateTime.MinValue;
        DateTime LastMail = System.DateTime.MinValue;
        /// <summary>
        /// Download and upload durations start at zero.
        /// </summary>
        TimeSpan Downloadtime = TimeSpan.Zero;
        TimeSpan UploadTime = TimeSpan.Zero;
        /// <summary>
        /// Started at the end of a successful setup, just before the background worker runs.
        /// </summary>
        Stopwatch objStopTime = new Stopwatch();
        #endregion

        #region Common_Variables

        //extosp
        string TimeStamp = System.DateTime.Now.ToString("yyyyMMddHHmmss");
        /// <summary>
        /// Like TimeStamp above it, this is set while the fields initialise, before the constructor
        /// body runs, so logFolder uses a time taken as the form is created. The invariant culture
        /// keeps the slashes and colons literal whatever the user's regional settings are.
        /// </summary>
        string ScheduleRunTime = System.DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
        List<string> senButUserList = new List<string>();
        string pstFilePath = string.Empty;
        /// <summary>
        /// Filled by getAppDataFolderLocation during setup.
        /// </summary>
        string historyPath = string.Empty;

        //commonfnGetSettings
        string configpath = "";
        /// <summary>
        /// Filled from the command-line arguments, or set to the fixed fallback name when blank. It
        /// names both the TaskHistory and the TaskSettings subfolders.
        /// </summary>
        string Taskname = string.Empty;
        string profileName = string.Empty;
        /// <summary>
        /// The three database connection objects are created with no connection string. The
        /// constructor does not open any of them.
        /// </summary>
        SqlConnection SqlCon = new SqlConnection();
        OracleConnection OracleCon = new OracleConnection();
        OdbcConnection oODbCon = new OdbcConnection();

        //TaskUpdte
        int ProProgressMax;
        /// <summary>
        /// Item counters for the run. They start at 0 because they are unassigned int fields.
        /// </summary>
        int ApptotalItemCount;
        int totalItemCount;
        string FirstMailMsg = string.Empty;
        /// <summary>
        /// Stored as the text "false" rather than as a bool.
        /// </summary>
        string isFirstMilMsgAlone = "false";
        string ta_mailitemId;
        string topicurl = string.Empty;
        /// <summary>
        /// Starts empty. The constructor doesn't set it.
        /// </summary>
        string SAPConnector = string.Empty;

        //create_taskupdateNotification
        string taskupdatesyncNotification = string.Empty;
        #endregion

        #endregion

        /// <summary>
        /// Created when the form is created, with no URL or credentials set by the constructor.
        /// </summary>
        ExchangeService Service = new ExchangeService();

        #endregion

    }
}
