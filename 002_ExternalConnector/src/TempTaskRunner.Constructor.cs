using System;
using System.IO;
using System.Web;
using System.Net;
using System.Xml.Linq;
using System.Windows.Forms;
using System.Diagnostics;
using System.Collections;
using System.Collections.Generic;
using System.ServiceModel;
using System.Net.NetworkInformation;
using System.Management.Automation;
using System.Data.SqlClient;
using System.Data.Odbc;
using System.Data.OracleClient;
using System.Diagnostics.Eventing.Reader;

using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;

using SWF = System.Windows.Forms;
using SPList = Microsoft.SharePoint.Client;

using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.Exchange.WebServices.Data;

namespace ExternalConnector
{
    public partial class TempTaskRunner : System.Windows.Forms.Form
    {
        #region Properties

        CookieCollection coll = null;
        CookieCollection srcCollection = null;

        List<ColumnMapping> columnMap = new List<ColumnMapping>();

        string ModuleName = "ExternalConnector_TempTaskRunner";

        List<ColumnMappingDetails> mappingDetail = new List<ColumnMappingDetails>();

        string RecurrData = string.Empty;
        int calEventType = 0;
        List<ExchangeFolderMapping> exFolderDetail = new List<ExchangeFolderMapping>();
        List<ExchangeItemMapping> exMailDetail = new List<ExchangeItemMapping>();
        List<RecipientDetails> recipients = new List<RecipientDetails>();
        List<string> folderIds = new List<string>();
        GetXmlDetails GetInputXmlDetails = new GetXmlDetails();

        Stopwatch stopwatch = new Stopwatch();

        DateTime lastSyncTime = DateTime.MinValue;

        TimeSpan tsCaptureTime = TimeSpan.Zero;

        TimeSpan tsFormatdate = TimeSpan.Zero;

        string currentTimestamp = System.DateTime.Now.ToString("yyyyMMddHHmmss");

        string currentTime = System.DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
        string _TaskName = string.Empty;
        string _ConnectionType = string.Empty;

        SqlConnection sqlServerConn = new SqlConnection();

        OracleConnection oracleConn = new OracleConnection();

        OdbcConnection odbcConn = new OdbcConnection();

        int noOfRowsSynced = 0;

        ExchangeService Service = new ExchangeService();

        System.Net.NetworkCredential ExchangeCredentials = null;

        #endregion

        public TempTaskRunner(string taskName)
        {
            try
            {
                InitializeComponent();
                try
                {
                    bugNosCollection.Clear();
                    bugNosDeleted.Clear();
                    bugNosUpdated.Clear();
                    oracleDateColumn.Clear();
                    totalRecords = RecordsTobeAdded = AddedRecords = SkippedRecords = RecordstobeModified = ModifiedRecords = RecordstobeDeleted = DeletedRecords = RecordstobeOverwritten = OverWrittenRecords = FoldersProcessed = 0;
                }
                catch (Exception ex)
                {
                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"temptaskrunner", @"TempTaskRunner", ex.Message);
                }
                pnlDetails.Visible = false;
                pnlProgress.Height = 96;
                this.Height = 255;
                try
                {
                    Application.EnableVisualStyles();
                }
                catch
                {
                }

                _TaskName = taskName;
                txtTaskValue.Text = taskName;

                string strTaskPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!Directory.Exists(strTaskPath))
                {
                    Directory.CreateDirectory(strTaskPath);
                }

                string taskSettingsPath = string.Format(@"{0}\settings.xml", strTaskPath);

                if (!System.IO.File.Exists(taskSettingsPath))
                {
                    logFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}\{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "TaskHistory", currentTimestamp);
                }
                else
                {
                    XDocument xmlFldr = XDocument.Load(taskSettingsPath);
                    System.Collections.Generic.IEnumerable<XElement> locationDetails = xmlFldr.Descendants("AppdataFolder");

                    foreach (var tempLocationDetails in locationDetails)
                    {
                        XElement locationDetails1 = tempLocationDetails;

                        try
                        {
                            logFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "TaskHistory", currentTimestamp);
                        }
                        catch (Exception ex)
                        {
                            ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"AppDataFolderRead", ex.Message);
                        }
                    }
                }

                if (string.IsNullOrEmpty(logFolder))
                {
                    logFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", ConnectorParent.AppDataPath(), "RunnowTasks", _TaskName, "TaskHistory", currentTimestamp);
                }
                historyPath = getLogPath();
                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }

                ErrorLogging.ErrorLogger.Initialize(Pelvera.Windows.Application.Logging.LogFileType.ErrorLog);

                ErrorLogging.ErrorLogger.Instance().ProductLongName = @"External Data Connector for SharePoint";
                ErrorLogging.ErrorLogger.Instance().ProductName = "ExternalDataConnector";
                ErrorLogging.ErrorLogger.Instance().GatewaySignalName = @"External Data Connector Gateway";
                ErrorLogging.ErrorLogger.Instance().ProductVersion = Product.Version;
                ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogging.ErrorLogger.Instance().WriteToLog("Schedule task started: " + _TaskName, "", "");

                string appDataPath = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x");
                Licensing.LicenseManager licenseManager = new Licensing.LicenseManager();

                licenseManager.SetLicensePath(appDataPath);
                licenseManager.ProductTitle = Product.FullName;
                licenseManager.ProductVersionKey = Product.Version;

                int returnval = (int)licenseManager.Evaluate("EDC", Product.Version, 1);
                Product.EvalType = (Product.EvalTypeEnum)returnval;
                Product.isEvalPeriodExpired = licenseManager.IsLicenseValid;

                if (Product.isEvalPeriodExpired == false && Product.EvalType != Product.EvalTypeEnum.Expired)
                {
                    lblStartTime1.Text = @"Start Time : " + System.DateTime.Now.ToLongDateString() + " " + System.DateTime.Now.ToLongTimeString();
                    string taskPath = string.Empty;
                    string taskColumnPath = string.Empty;
                    string taskFolderPath = string.Empty;
                    string taskListPath = string.Empty;
                    string ItemPath = string.Empty;
                    string exchFolderPath = string.Empty;
                    string recipientsPath = string.Empty;
                    string listMapPath = string.Empty;

                    string strPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(strPath))
                    {
                        Directory.CreateDirectory(strPath);
                    }

                    taskSettingsPath = string.Format(@"{0}\settings.xml", strPath);

                    if (!System.IO.File.Exists(taskSettingsPath))
                    {
                        taskPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, _TaskName, ".xml");
                        taskColumnPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "Mappings", ".xml");
                        taskFolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "FolderConditions", ".xml");
                        ItemPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "ItemConditions", ".xml");
                        exchFolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "SelectedFolders", ".xml");
                        recipientsPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "Recipients", ".xml");
                        listMapPath = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", _TaskName, "ListMapping", ".xml");
                    }
                    else
                    {
                        XDocument xmlFldr = XDocument.Load(taskSettingsPath);
                        System.Collections.Generic.IEnumerable<XElement> locationDetails = xmlFldr.Descendants("AppdataFolder");

                        foreach (var tempLocationDetails in locationDetails)
                        {
                            XElement locationDetails1 = tempLocationDetails;

                            try
                            {
                                taskPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, _TaskName, ".xml");
                                taskColumnPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "Mappings", ".xml");
                                taskFolderPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "FolderConditions", ".xml");
                                ItemPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "ItemConditions", ".xml");
                                exchFolderPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "SelectedFolders", ".xml");
                                recipientsPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "Recipients", ".xml");
                                listMapPath = string.Format(@"{0}\{1}\{2}\{3}{4}", locationDetails1.Element("Location").Value, "RunnowTasks", _TaskName, "ListMapping", ".xml");
                            }
                            catch (Exception ex)
                            {
                                ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"AppDataFolderRead", ex.Message);
                            }
                        }
                    }

                    XDocument loaded = XDocument.Load(taskPath);
                    System.Collections.Generic.IEnumerable<XElement> taskDetails = loaded.Descendants("TaskProperties");

                    #region read input credentials
                    foreach (var tempTaskDetails in taskDetails)
                    {
                        XElement tmpTaskDetails = tempTaskDetails;

                        try
                        {
                            GetInputXmlDetails.TaskType = tmpTaskDetails.Element("TaskType").Value;
                            GetInputXmlDetails.DataBaseName = tmpTaskDetails.Element("DataBaseName").Value;
                            GetInputXmlDetails.DataSource = tmpTaskDetails.Element("DataSource").Value;
                            GetInputXmlDetails.OdbcDriver = tmpTaskDetails.Element("OdbcDriver").Value;

                            GetInputXmlDetails.DataSourceProvider = int.Parse(tmpTaskDetails.Element("DataSourceProvider").Value);
                            GetInputXmlDetails.DbAuthType = tmpTaskDetails.Element("DbAuthType").Value;
                            GetInputXmlDetails.DbUserName = tmpTaskDetails.Element("DbUserName").Value;
                            GetInputXmlDetails.DestinationUrl = tmpTaskDetails.Element("DestinationUrl").Value;
                            GetInputXmlDetails.DestList = tmpTaskDetails.Element("DestList").Value;
                            GetInputXmlDetails.ListCreated = tmpTaskDetails.Element("ListCreated").Value;
                            GetInputXmlDetails.lstTemplateType = tmpTaskDetails.Element("ListTemplateType").Value;
                            GetInputXmlDetails.SrcList = tmpTaskDetails.Element("SrcList").Value;
                            GetInputXmlDetails.DestSPAuthenticationType = tmpTaskDetails.Element("DestSpAuthenticationType").Value;
                            GetInputXmlDetails.DestWndUserName = tmpTaskDetails.Element("DestWndUserName").Value;
                            GetInputXmlDetails.WndCredType = tmpTaskDetails.Element("WndCredType").Value;
                            GetInputXmlDetails.OverWriteConditions = tmpTaskDetails.Element("OverWriteConditions").Value;
                            GetInputXmlDetails.SelectStatement = tmpTaskDetails.Element("SelectStatement").Value;
                            GetInputXmlDetails.SrcSpAuthType = tmpTaskDetails.Element("SrcSpAuthType").Value;
                            GetInputXmlDetails.SrcSPUrl = tmpTaskDetails.Element("SrcSPUrl").Value;
                            GetInputXmlDetails.SrcWndUserName = tmpTaskDetails.Element("SrcWndUserName").Value;
                            GetInputXmlDetails.SrcWndCredType = tmpTaskDetails.Element("SrcWndCredType").Value;

                            GetInputXmlDetails.RdbDestination = tmpTaskDetails.Element("RdbDestination").Value;
                            GetInputXmlDetails.RdbPublish = tmpTaskDetails.Element("RdbPublish").Value;
                            GetInputXmlDetails.PublishUrl = tmpTaskDetails.Element("PublishUrl").Value;
                            GetInputXmlDetails.PublishListName = tmpTaskDetails.Element("PublishListName").Value;
                            GetInputXmlDetails.PublishFileName = tmpTaskDetails.Element("PublishFileName").Value;
                            GetInputXmlDetails.PublishFileFormat = tmpTaskDetails.Element("PublishFileFormat").Value;
                            GetInputXmlDetails.PublishOverwriteConditions = tmpTaskDetails.Element("PublishOverwriteConditions").Value;
                            GetInputXmlDetails.PublishAuthType = tmpTaskDetails.Element("PublishAuthType").Value;
                            GetInputXmlDetails.PublishUserName = tmpTaskDetails.Element("PublishUsername").Value;
                            GetInputXmlDetails.PublishWndCredType = tmpTaskDetails.Element("PublishWndCredType").Value;

                            GetInputXmlDetails.AutoSync = bool.Parse(tmpTaskDetails.Element("AutoSync").Value);

                            GetInputXmlDetails.TableName = tmpTaskDetails.Element("TableName").Value;
                            GetInputXmlDetails.ExportChecked = bool.Parse(tmpTaskDetails.Element("ExportChecked").Value);
                            GetInputXmlDetails.ExportPath = tmpTaskDetails.Element("ExportPath").Value;
                            GetInputXmlDetails.CompleteAction = tmpTaskDetails.Element("CompleteAction").Value;

                            GetInputXmlDetails.PerformAdd = true;
                            GetInputXmlDetails.PerformDelete = true;
                            GetInputXmlDetails.PerformUpdate = true;

                            GetInputXmlDetails.AdName = string.Empty;
                            GetInputXmlDetails.AdUserNam = string.Empty;
                            GetInputXmlDetails.ItemFilterSettings = string.Empty;
                            GetInputXmlDetails.SelectedFolderOption = string.Empty;
                            GetInputXmlDetails.MailItemSettings = string.Empty;
                            GetInputXmlDetails.MultipleList = bool.Parse(tmpTaskDetails.Element("MultipleList").Value);

                            GetInputXmlDetails.TargetFolderPath = string.Empty;
                            GetInputXmlDetails.TargetSpecificFolder = false;
                            try
                            {
                                GetInputXmlDetails.TargetFolderPath = tmpTaskDetails.Element("TargetFolderPath").Value;
                                GetInputXmlDetails.TargetSpecificFolder = bool.Parse(tmpTaskDetails.Element("TargetSpecificFolder").Value.ToString());
                            }
                            catch { }
                            //read SAP Host
                            try
                            {
                                GetInputXmlDetails.SAPHost = tmpTaskDetails.Element("SAPHost").Value;
                            }
                            catch { }
                            btnDetails.Visible = false;
                            if (GetInputXmlDetails.TaskType.ToLower() == "sptodb")
                            {
                                try
                                {

                                    GetInputXmlDetails.PerformAdd = bool.Parse(tmpTaskDetails.Element("PerformAdd").Value);
                                    GetInputXmlDetails.PerformUpdate = bool.Parse(tmpTaskDetails.Element("PerformUpdate").Value);
                                    GetInputXmlDetails.PerformDelete = bool.Parse(tmpTaskDetails.Element("PerformDelete").Value);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"Temptaskrunner", @"TempTaskRunner()", ex.Message);
                                }
                            }
                            if (GetInputXmlDetails.TaskType == "extosp")
                            {
                                GetInputXmlDetails.AdName = tmpTaskDetails.Element("AdName").Value;
                                GetInputXmlDetails.AdUserNam = tmpTaskDetails.Element("AdUserName").Value;
                                GetInputXmlDetails.ItemFilterSettings = tmpTaskDetails.Element("ItemFilterSettings").Value;
                                GetInputXmlDetails.SelectedFolderOption = tmpTaskDetails.Element("SelectedFolderOption").Value;
                                GetInputXmlDetails.MailItemSettings = tmpTaskDetails.Element("MailItemSettings").Value;
                                GetInputXmlDetails.MailBoxType = tmpTaskDetails.Element("MailBoxType").Value;

                                btnDetails.Visible = true;

                            }
                            if (GetInputXmlDetails.TaskType == "msgtosp")
                            {
                                GetInputXmlDetails.AdName = tmpTaskDetails.Element("AdName").Value;
                                GetInputXmlDetails.AdUserNam = tmpTaskDetails.Element("AdUserName").Value;
                                GetInputXmlDetails.ItemFilterSettings = tmpTaskDetails.Element("ItemFilterSettings").Value;
                                GetInputXmlDetails.SelectedFolderOption = tmpTaskDetails.Element("SelectedFolderOption").Value;
                                GetInputXmlDetails.MailItemSettings = tmpTaskDetails.Element("MailItemSettings").Value;
                                GetInputXmlDetails.MailBoxType = tmpTaskDetails.Element("MailBoxType").Value;

                                btnDetails.Visible = true;
                            }
                            if (GetInputXmlDetails.DestSPAuthenticationType.ToLower() == "federatedauthentication")
                            {
                                coll = GetAuthenticatedCookies(GetInputXmlDetails.DestinationUrl);
                                if (coll == null)
                                {
                                    coll = GetAuthenticatedCookies(GetInputXmlDetails.DestinationUrl, GetInputXmlDetails.DestinationUrl, this, false);
                                }
                            }
                            if (GetInputXmlDetails.DestSPAuthenticationType.ToLower() == "cloudauthentication")
                            {
                                ProfileManager PM = new ProfileManager();
                                System.Net.NetworkCredential CR = (System.Net.NetworkCredential)PM.GetNetworkCredential(GetInputXmlDetails.DestWndUserName);
                            }
                            if (GetInputXmlDetails.DataSourceProvider == 4 && GetInputXmlDetails.SrcSpAuthType.ToLower() == "federatedauthentication")
                            {
                                srcCollection = GetAuthenticatedCookies(GetInputXmlDetails.SrcSPUrl);
                                if (srcCollection == null)
                                {
                                    srcCollection = GetAuthenticatedCookies(GetInputXmlDetails.SrcSPUrl, GetInputXmlDetails.SrcSPUrl, this, false);
                                }
                            }
                            if (GetInputXmlDetails.DataSourceProvider == 4 && GetInputXmlDetails.SrcSpAuthType.ToLower() == "cloudauthentication")
                            {
                                ProfileManager PM = new ProfileManager();
                                System.Net.NetworkCredential CR = (System.Net.NetworkCredential)PM.GetNetworkCredential(GetInputXmlDetails.SrcWndUserName);
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                            ErrorLogging.ErrorLogger.Instance().WriteToLog(@"Temptaskrunner", @"TempTaskRunner()", ex.Message);
                        }
                    }
                    #endregion

                    #region ColumnMapping
                    if (GetInputXmlDetails.RdbDestination.ToLower() == "true")
                    {
                        if (!GetInputXmlDetails.MultipleList)
                        {
                            XDocument xmlMappingDetails = XDocument.Load(taskColumnPath);
                            System.Collections.Generic.IEnumerable<XElement> mappingCellDetails = xmlMappingDetails.Descendants("Column");

                            foreach (var tempMappingCellDetails in mappingCellDetails)
                            {
                                XElement mappingCellDetails1 = tempMappingCellDetails;

                                try
                                {
                                    ColumnMapping map = new ColumnMapping();
                                    map.listColumn = mappingCellDetails1.Element("listColumn").Value;
                                    map.fldType = mappingCellDetails1.Element("listColumn").Value.Split('(')[1].Trim();
                                    map.dbColumn = mappingCellDetails1.Element("dbColumn").Value;
                                    map.refColumn = mappingCellDetails1.Element("refColumn").Value;
                                    map.dbfldtype = mappingCellDetails1.Element("dbColumn").Value.Split('(')[1].Trim();
                                    this.columnMap.Add(map);

                                }
                                catch (Exception ex)
                                {
                                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"TempTaskRunner()", ex.Message);
                                }
                            }
                        }
                        else
                        {
                            XDocument xmlMappingDetails = XDocument.Load(taskColumnPath);
                            System.Collections.Generic.IEnumerable<XElement> mapDetails = xmlMappingDetails.Descendants("Mapping");
                            foreach (var tempMapDetails in mapDetails)
                            {
                                ColumnMappingDetails mapDetail = new ColumnMappingDetails();
                                mapDetail.lstName = tempMapDetails.Attribute("lstName").Value;
                                mapDetail.fldName = tempMapDetails.Attribute("folderName").Value;

                                System.Collections.Generic.IEnumerable<XElement> mappingCellDetails = tempMapDetails.Descendants("Column");

                                mapDetail.mappingDetails = new List<ColumnMapping>();

                                foreach (XElement mappingCellDetails1 in mappingCellDetails)
                                {
                                    ColumnMapping map = new ColumnMapping();
                                    map.listColumn = mappingCellDetails1.Attribute("lstColumn").Value;
                                    map.fldType = mappingCellDetails1.Attribute("lstColumn").Value.Split('(')[1].Trim();
                                    map.dbColumn = mappingCellDetails1.Attribute("folderColumn").Value;
                                    map.refColumn = mappingCellDetails1.Attribute("refColumn").Value;
                                    map.dbfldtype = mappingCellDetails1.Attribute("folderColumn").Value.Split('(')[1].Trim();
                                    mapDetail.mappingDetails.Add(map);
                                }
                                mappingDetail.Add(mapDetail);
                            }
                        }
                    }
                    #endregion

                    #region Exchange Folder,Item,Recipients,Folder Ids
                    if (GetInputXmlDetails.TaskType.ToLower() == "extosp" || GetInputXmlDetails.TaskType == "msgtosp")
                    {
                        if  (System.IO.File.Exists(taskFolderPath))
                        {
                            XDocument exchMappingDetails = XDocument.Load(taskFolderPath);
                            System.Collections.Generic.IEnumerable<XElement> exchangeCellDetails = exchMappingDetails.Descendants("Join");

                            foreach (var tempexchangeCellDetails in exchangeCellDetails)
                            {
                                XElement exchangeCellDetails1 = tempexchangeCellDetails;

                                try
                                {
                                    ExchangeFolderMapping map = new ExchangeFolderMapping();
                                    map.property = exchangeCellDetails1.Element("property").Value;
                                    map.condition = exchangeCellDetails1.Element("condition").Value;
                                    map.value = exchangeCellDetails1.Element("value").Value;
                                    map.logical = exchangeCellDetails1.Element("logical").Value;

                                    this.exFolderDetail.Add(map);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"TempTaskRunner()", ex.Message);
                                }
                            }
                        }

                        if (System.IO.File.Exists(ItemPath))
                        {
                            XDocument exchMappingDetails = XDocument.Load(ItemPath);
                            System.Collections.Generic.IEnumerable<XElement> exchangeCellDetails = exchMappingDetails.Descendants("Join");

                            foreach (var tempexchangeCellDetails in exchangeCellDetails)
                            {
                                XElement exchangeCellDetails1 = tempexchangeCellDetails;

                                try
                                {
                                    ExchangeItemMapping map = new ExchangeItemMapping();
                                    map.property = exchangeCellDetails1.Element("property").Value;
                                    map.condition = exchangeCellDetails1.Element("condition").Value;
                                    map.value = exchangeCellDetails1.Element("value").Value;
                                    map.exclude = bool.Parse(exchangeCellDetails1.Element("exclude").Value);

                                    this.exMailDetail.Add(map);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"TempTaskRunner()", ex.Message);
                                }
                            }
                        }

                        if (System.IO.File.Exists(exchFolderPath))
                        {
                            XDocument exchMappingDetails = XDocument.Load(exchFolderPath);
                            System.Collections.Generic.IEnumerable<XElement> exchangeCellDetails = exchMappingDetails.Descendants("FolderIds");

                            foreach (var tempexchangeCellDetails in exchangeCellDetails)
                            {
                                XElement exchangeCellDetails1 = tempexchangeCellDetails;

                                try
                                {
                                    this.folderIds.Add(exchangeCellDetails1.Element("FolderId").Value.ToString());
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"TempTaskRunner()", ex.Message);
                                }
                            }
                        }

                        if (System.IO.File.Exists(recipientsPath))
                        {
                            XDocument exchMappingDetails = XDocument.Load(recipientsPath);
                            System.Collections.Generic.IEnumerable<XElement> exchangeCellDetails = exchMappingDetails.Descendants("User");

                            foreach (var tempexchangeCellDetails in exchangeCellDetails)
                            {
                                XElement exchangeCellDetails1 = tempexchangeCellDetails;

                                try
                                {
                                    RecipientDetails tmpDetail = new RecipientDetails();
                                    tmpDetail.displayName = exchangeCellDetails1.Element("displayName").Value;
                                    tmpDetail.smtpAddress = exchangeCellDetails1.Element("smtpAddress").Value;
                                    recipients.Add(tmpDetail);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TempTaskRunner", @"TempTaskRunner()", ex.Message);
                                }
                            }
                        }
                    }
                    #endregion

                    if (GetInputXmlDetails.TaskType.ToLower() == "dbtosp")
                    {
                        lblDestination.Text = GetInputXmlDetails.DestinationUrl;

                        if (GetInputXmlDetails.DataSourceProvider == 4)
                            lblsource.Text = GetInputXmlDetails.SrcSPUrl;
                        else
                            lblsource.Text = GetInputXmlDetails.DataSource;
                    }
                    else if (GetInputXmlDetails.TaskType.ToLower() == "sptodb")
                    {
                        lblDestination.Text = GetInputXmlDetails.DataSource;
                        lblsource.Text = GetInputXmlDetails.DestinationUrl;
                    }
                    else if (GetInputXmlDetails.TaskType.ToLower() == "dbtosplibrary")
                    {
                        lblDestination.Text = GetInputXmlDetails.DestinationUrl;
                        lblsource.Text = GetInputXmlDetails.DataSource;
                    }
                    else if (GetInputXmlDetails.TaskType.ToLower() == "extosp" || GetInputXmlDetails.TaskType == "msgtosp")
                    {
                        lblDestination.Text = GetInputXmlDetails.DestinationUrl;
                        lblsource.Text = GetInputXmlDetails.DataSource;
                        if (GetInputXmlDetails.DataBaseName.ToLower() == "exchange online")
                        {
                            lblsource.Text = "Office 365 for Exchange";
                        }
                    }

                    CreateHandle(); // the worker reports through Invoke, which needs the window before Show
                    stopwatch.Start();
                    timer1.Start();
                    workerLoad.RunWorkerAsync();
                }
                else
                {
                    ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                    ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TaskRunner", @"External Data Connector license expired", @"Your license has expired. Please purchase and activate the product for further use");
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                ErrorLogging.ErrorLogger.Instance().ErrorLogPath = logFolder + "\\ErrorLog";
                ErrorLogging.ErrorLogger.Instance().WriteToLog(@"TaskRunner", @"FormLoad", ex.Message);
                MessageBox.Show(ex.Message + " The Connection may have been deleted by another user.", "Copy Runner", MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.Close();
            }
        }
    }
}
