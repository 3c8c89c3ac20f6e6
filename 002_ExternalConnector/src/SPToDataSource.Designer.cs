using System.Linq;

namespace ExternalConnector
{
    public partial class SPToDataSource
    {
        private GetXmlDetails DisplaySelected(string taskname)
        {
            GetXmlDetails _Getxml = new GetXmlDetails();

            txt_ConnName_Task.Text = taskname;
            bannerText(tabControlWizard.SelectedIndex);

            System.Collections.Generic.List<ColumnMapping> _mappings = new System.Collections.Generic.List<ColumnMapping>();

            GetScheduleDetails _Getscheduleparamaters = new GetScheduleDetails();

            string Profilepath = string.Empty;
            string XmlPath = string.Empty;
            string MappingXmlPath = string.Empty;
            string connectionString = string.Empty;
            string ScheduleXmlPath = string.Empty;
            string databaseDisplayName = string.Empty;

            if (nodeIndex == 0)
            {
                string setupFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!System.IO.Directory.Exists(setupFolder))
                {
                    System.IO.Directory.CreateDirectory(setupFolder);
                }

                string configFilePath = string.Format(@"{0}\settings.xml", setupFolder);
                if (!System.IO.File.Exists(configFilePath))
                {
                    Profilepath = string.Format(@"{0}\{1}\{2}\{3}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskname);
                    XmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskname, taskname);
                    MappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskname, "Mappings");
                    ScheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskname, "ScheduleDetails");

                }
                else
                {
                    System.Xml.Linq.XDocument settingsDocument = System.Xml.Linq.XDocument.Load(configFilePath);

                    System.Collections.Generic.IEnumerable<System.Xml.Linq.XElement> appDataFolderSource = from source in settingsDocument.Descendants("AppdataFolder") select source;


                    foreach (System.Xml.Linq.XElement appDataFolderElement in appDataFolderSource)
                    {
                        System.Xml.Linq.XElement appDataFolder = appDataFolderElement;

                        try
                        {
                            Profilepath = string.Format(@"{0}\{1}\{2}", appDataFolder.Element("Location").Value, "TaskSettings", taskname);
                            XmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", appDataFolder.Element("Location").Value, "TaskSettings", taskname, taskname);
                            MappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", appDataFolder.Element("Location").Value, "TaskSettings", taskname, "Mappings");
                            ScheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", appDataFolder.Element("Location").Value, "TaskSettings", taskname, "ScheduleDetails");
                        }
                        catch (System.Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }

                    }

                }
            }
            else
            {
                string setupFolder = string.Format(@"{0}\{1}\{2}\{3}\{4}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                if (!System.IO.Directory.Exists(setupFolder))
                {
                    System.IO.Directory.CreateDirectory(setupFolder);
                }

                string configFilePath = string.Format(@"{0}\settings.xml", setupFolder);
                if (!System.IO.File.Exists(configFilePath))
                {
                    Profilepath = string.Format(@"{0}\{1}\{2}\{3}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskname);
                    XmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskname, taskname);
                    MappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskname, "Mappings");
                    ScheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskname, "ScheduleDetails");
                }
                else
                {
                    System.Xml.Linq.XDocument settingsDocument = System.Xml.Linq.XDocument.Load(configFilePath);

                    System.Collections.Generic.IEnumerable<System.Xml.Linq.XElement> appDataFolderSource = from source in settingsDocument.Descendants("AppdataFolder") select source;

                    foreach (System.Xml.Linq.XElement appDataFolderElement in appDataFolderSource)
                    {
                        System.Xml.Linq.XElement appDataFolder = appDataFolderElement;

                        try
                        {
                            Profilepath = string.Format(@"{0}\{1}\{2}", appDataFolder.Element("Location").Value, "RunnowTasks", taskname);
                            XmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", appDataFolder.Element("Location").Value, "RunnowTasks", taskname, taskname);
                            MappingXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", appDataFolder.Element("Location").Value, "RunnowTasks", taskname, "Mappings");
                            ScheduleXmlPath = string.Format(@"{0}\{1}\{2}\{3}.xml", appDataFolder.Element("Location").Value, "RunnowTasks", taskname, "ScheduleDetails");
                        }
                        catch (System.Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("frmSPDetails", "AppDataFolderRead", ex.Message);
                        }

                    }

                }



            }

            ProfileManager profilemanager = new ProfileManager();
            string[] Profiles = profilemanager.GetProfiles();
            cmbSharePointUserName.Items.Clear();
            cmbDatabaseUserName.Items.Clear();
            foreach (string Profile in Profiles)
            {
                cmbSharePointUserName.Items.Add(Profile);
                cmbDatabaseUserName.Items.Add(Profile);
            }

            System.Xml.Linq.XDocument taskXmlDocument = System.Xml.Linq.XDocument.Load(XmlPath);
            System.Collections.Generic.IEnumerable<System.Xml.Linq.XElement> taskXmlDetails = from taskXml in taskXmlDocument.Descendants("TaskProperties") select taskXml;

            foreach (System.Xml.Linq.XElement taskElement in taskXmlDetails)
            {
                System.Xml.Linq.XElement taskDetails = taskElement;

                _Getxml.TaskType = taskDetails.Element("TaskType").Value;
                _Getxml.TableName = taskDetails.Element("TableName").Value;
                _Getxml.DataBaseName = taskDetails.Element("DataBaseName").Value;
                _Getxml.TableName = taskDetails.Element("TableName").Value;
                _Getxml.DataSource = taskDetails.Element("DataSource").Value;
                _Getxml.OdbcDriver = taskDetails.Element("OdbcDriver").Value;
                _Getxml.DataSourceProvider = int.Parse(taskDetails.Element("DataSourceProvider").Value);
                _Getxml.DbAuthType = taskDetails.Element("DbAuthType").Value;
                _Getxml.DbUserName = taskDetails.Element("DbUserName").Value;
                _Getxml.DestinationUrl = taskDetails.Element("DestinationUrl").Value;
                _Getxml.DestList = taskDetails.Element("DestList").Value;
                _Getxml.ListCreated = taskDetails.Element("ListCreated").Value;
                _Getxml.lstTemplateType = taskDetails.Element("ListTemplateType").Value;
                _Getxml.SrcList = taskDetails.Element("SrcList").Value;
                _Getxml.DestSPAuthenticationType = taskDetails.Element("DestSpAuthenticationType").Value;
                _Getxml.DestWndUserName = taskDetails.Element("DestWndUserName").Value;
                _Getxml.OverWriteConditions = taskDetails.Element("OverWriteConditions").Value;
                _Getxml.QueryType = taskDetails.Element("QueryType").Value;
                _Getxml.SelectStatement = taskDetails.Element("SelectStatement").Value;
                _Getxml.SrcSpAuthType = taskDetails.Element("SrcSpAuthType").Value;
                _Getxml.SrcSPUrl = taskDetails.Element("SrcSPUrl").Value;
                _Getxml.SrcWndUserName = taskDetails.Element("SrcWndUserName").Value;

                // Source & Destination
                _Getxml.RdbDestination = taskDetails.Element("RdbDestination").Value;
                _Getxml.RdbPublish = taskDetails.Element("RdbPublish").Value;

                _Getxml.PublishUrl = taskDetails.Element("PublishUrl").Value;
                _Getxml.PublishListName = taskDetails.Element("PublishListName").Value;
                _Getxml.PublishFileName = taskDetails.Element("PublishFileName").Value;
                _Getxml.PublishFileFormat = taskDetails.Element("PublishFileFormat").Value;
                _Getxml.PublishOverwriteConditions = taskDetails.Element("PublishOverwriteConditions").Value;
                _Getxml.PublishWndCredType = taskDetails.Element("PublishWndCredType").Value;
                _Getxml.PublishAuthType = taskDetails.Element("PublishAuthType").Value;
                _Getxml.PublishUserName = taskDetails.Element("PublishUsername").Value;

                _Getxml.AutoSync = false;
                _Getxml.ExportChecked = false;
                _Getxml.ExportPath = string.Empty;
                _Getxml.CompleteAction = string.Empty;


              
                try
                {
                    _Getxml.PerformAdd = bool.Parse(taskDetails.Element("PerformAdd").Value);
                    _Getxml.PerformUpdate = bool.Parse(taskDetails.Element("PerformUpdate").Value);
                    _Getxml.PerformDelete = bool.Parse(taskDetails.Element("PerformDelete").Value);

                    chkPerformAdd.Checked = _Getxml.PerformAdd;
                    chkPerformDelete.Checked = _Getxml.PerformDelete;
                    chkPerformUpdate.Checked = _Getxml.PerformUpdate;


                    _Getxml.TaskDescription = taskDetails.Element("Description").Value;
                }
                catch (System.Exception ex)
                {
                    Logger.GetInstance().WriteToLog("sptodatasource", "edittaskloadproperties", ex.Message);
                }

            }

            

            txtDescription.Text = _Getxml.TaskDescription;
            chkPerformAdd.Checked = _Getxml.PerformAdd;
            chkPerformDelete.Checked = _Getxml.PerformDelete;
            chkPerformUpdate.Checked = _Getxml.PerformUpdate;

            if (_Getxml.RdbDestination.ToLower() == "true")
            {
                System.Xml.Linq.XDocument mappingXmlDocument = System.Xml.Linq.XDocument.Load(MappingXmlPath);
                System.Collections.Generic.IEnumerable<System.Xml.Linq.XElement> mappingXmlDetails = from mappingXml in mappingXmlDocument.Descendants("Column") select mappingXml;

                foreach (System.Xml.Linq.XElement taskElement in mappingXmlDetails)
                {
                    ColumnMapping _mapping = new ColumnMapping();

                    _mapping.listColumn = taskElement.Element("listColumn").Value;
                    _mapping.fldType = taskElement.Element("listColumn").Value.Split('(')[1].Trim(); ;
                    _mapping.dbColumn = taskElement.Element("dbColumn").Value;
                    _mapping.refColumn = taskElement.Element("refColumn").Value;

                    _mappings.Add(_mapping);

                }
            }


            if (nodeIndex == 0)
            {
                System.Xml.Linq.XDocument scheduleParamterXmlDocument = System.Xml.Linq.XDocument.Load(ScheduleXmlPath);
                System.Collections.Generic.IEnumerable<System.Xml.Linq.XElement> scheduleParameterXmlDetails = from scheduleParameterXml in scheduleParamterXmlDocument.Descendants("ScheduleProperties") select scheduleParameterXml;

                foreach (System.Xml.Linq.XElement taskElement in scheduleParameterXmlDetails)
                {
                    System.Xml.Linq.XElement scheduleParameter = taskElement;
                    try
                    {
                        _Getscheduleparamaters.DayOfMonth = scheduleParameter.Element("DayOfMonth").Value;
                        _Getscheduleparamaters.DaysInterval = scheduleParameter.Element("DaysInterval").Value;
                        _Getscheduleparamaters.EnableDefaultScheduleParameter = scheduleParameter.Element("EnableDefaultScheduleParameter").Value;
                        _Getscheduleparamaters.EnableSchedule = scheduleParameter.Element("EnableSchedule").Value;
                        _Getscheduleparamaters.HasEndDate = scheduleParameter.Element("HasEndDate").Value;
                        _Getscheduleparamaters.IdleInterval = scheduleParameter.Element("IdleInterval").Value;
                        _Getscheduleparamaters.IsRepeated = scheduleParameter.Element("IsRepeated").Value;
                        _Getscheduleparamaters.RepeatedCount = scheduleParameter.Element("RepeatedCount").Value;
                        _Getscheduleparamaters.RepeatedDuration = scheduleParameter.Element("RepeatedDuration").Value;
                        _Getscheduleparamaters.ScheduleParameter = scheduleParameter.Element("ScheduleParameter").Value;
                        _Getscheduleparamaters.ScheduleRunType = scheduleParameter.Element("ScheduleRunType").Value;
                        _Getscheduleparamaters.ScheduleTaskType = scheduleParameter.Element("ScheduleTaskType").Value;
                        _Getscheduleparamaters.SelectedMonths = scheduleParameter.Element("SelectedMonths").Value;
                        _Getscheduleparamaters.SelectedWeekDays = scheduleParameter.Element("SelectedWeekDays").Value;
                        _Getscheduleparamaters.StartDate = scheduleParameter.Element("StartDate").Value;
                        _Getscheduleparamaters.StartTime = scheduleParameter.Element("StartTime").Value;
                        _Getscheduleparamaters.StopTaskIfStillRunning = scheduleParameter.Element("StopTaskIfStillRunning").Value;
                        _Getscheduleparamaters.TaskName = scheduleParameter.Element("TaskName").Value;
                        _Getscheduleparamaters.UserName = scheduleParameter.Element("UserName").Value;
                        _Getscheduleparamaters.WeekDays = scheduleParameter.Element("WeekDays").Value;
                        _Getscheduleparamaters.WeekPart = scheduleParameter.Element("WeekPart").Value;
                        _Getscheduleparamaters.WeeksInterval = scheduleParameter.Element("WeeksInterval").Value;
                        _Getscheduleparamaters.OptDayChecked = scheduleParameter.Element("OptDayChecked").Value;
                        _Getscheduleparamaters.ScheduleType = scheduleParameter.Element("ScheduleType").Value;

                    }
                    catch (System.Exception ex)
                    {
                        Logger.GetInstance().WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
                    }

                }

            }

           

            int tmpindex = _Getxml.DataSourceProvider;

            txtSharePointSiteUrl.Text = _Getxml.DestinationUrl;

            if (_Getxml.DbAuthType.ToLower() == "sqlauthentication")
            {
                rdbSqlAuthentication.Checked = true;

                cmbDatabaseUserName.Enabled = true;
                txtDatabasePassword.Enabled = true;
            }
            else
            {
                rdbWindowsAuthentication.Checked = true;
                cmbDatabaseUserName.Enabled = false;
                txtDatabasePassword.Enabled = false;

            }


            if (_Getxml.DestSPAuthenticationType.ToLower() == "windowsauthentication")
            {
                cmbSharePointAuthentication.SelectedIndex = 0;

                if (_Getxml.DestWndUserName.ToLower() == (System.Environment.UserDomainName + "\\" + System.Environment.UserName).ToLower())
                {
                    cmbSharePointUserName.Text = _Getxml.DestWndUserName;
                    txtSharePointPassword.Text = "StoredCredentials";
                }
                else
                {
                    System.Net.NetworkCredential networkCredentials = (System.Net.NetworkCredential)profilemanager.GetNetworkCredential(_Getxml.DestWndUserName);
                    cmbSharePointUserName.Text = networkCredentials.UserName;
                    txtSharePointPassword.Text = networkCredentials.Password;
                }


            }
            else if (_Getxml.DestSPAuthenticationType.ToLower() == "formsauthentication")
            {
                cmbSharePointAuthentication.SelectedIndex = 1;

                if (_Getxml.DestWndUserName.ToLower() == (System.Environment.UserDomainName + "\\" + System.Environment.UserName).ToLower())
                {
                    cmbSharePointUserName.Text = _Getxml.DestWndUserName;
                    txtSharePointPassword.Text = "StoredCredentials";
                }
                else
                {
                    System.Net.NetworkCredential networkCredentials = (System.Net.NetworkCredential)profilemanager.GetNetworkCredential(_Getxml.DestWndUserName);
                    cmbSharePointUserName.Text = networkCredentials.UserName;
                    txtSharePointPassword.Text = networkCredentials.Password;
                }

            }
            else if (_Getxml.DestSPAuthenticationType.ToLower() == "cloudauthentication")
            {
                cmbSharePointAuthentication.SelectedIndex = 2;

                if (_Getxml.DestWndUserName.ToLower() == (System.Environment.UserDomainName + "\\" + System.Environment.UserName).ToLower())
                {
                    cmbSharePointUserName.Text = _Getxml.DestWndUserName;
                    txtSharePointPassword.Text = "StoredCredentials";
                }
                else
                {
                    System.Net.NetworkCredential networkCredentials = (System.Net.NetworkCredential)profilemanager.GetNetworkCredential(_Getxml.DestWndUserName);
                    cmbSharePointUserName.Text = networkCredentials.UserName;
                    txtSharePointPassword.Text = networkCredentials.Password;
                }

            }
            else if (_Getxml.DestSPAuthenticationType.ToLower() == "federatedauthentication")
            {
                cmbSharePointAuthentication.SelectedIndex = 3;
            }


            cmbDatabaseType.SelectedIndex = _Getxml.DataSourceProvider;

            if (cmbDatabaseType.SelectedIndex == 4)
            {
                int pos = cmbOdbcDriver.Items.IndexOf(_Getxml.OdbcDriver);
                cmbOdbcDriver.SelectedIndex = pos;
            }

            txtDataSource.Text = _Getxml.DataSource;

            if (!(tmpindex > 1))
            {
                if (_Getxml.DbAuthType.ToLower() == "windowsauthentication")
                {
                    rdbWindowsAuthentication.Checked = true;
                }
                else
                {
                    System.Net.NetworkCredential networkCredentials = (System.Net.NetworkCredential)profilemanager.GetNetworkCredential(_Getxml.DbUserName);
                    cmbDatabaseUserName.Text = networkCredentials.UserName;
                    txtDatabasePassword.Text = networkCredentials.Password;
                }

                cmbDatabaseName.Text = _Getxml.DataBaseName;

                if (_Getxml.DbAuthType.ToLower() == "windowsauthentication")
                {
                    connectionString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtDataSource.Text, cmbDatabaseName.Text.Trim());

                    if (tmpindex == 1)
                    {

                        connectionString = string.Format("Data Source={0}; Integrated Security=True;", txtDataSource.Text);
                    }

                    databaseDisplayName = connectionString;
                }
                else
                {
                    connectionString = new System.Data.SqlClient.SqlConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), InitialCatalog = cmbDatabaseName.Text.Trim(), UserID = cmbDatabaseUserName.Text, Password = txtDatabasePassword.Text }.ConnectionString;
                    databaseDisplayName = string.Format("Data Source={0}; Initial Catalog={1}; User ID={2};", txtDataSource.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text);


                    if (tmpindex == 1)
                    {
                        connectionString = new System.Data.OracleClient.OracleConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), UserID = cmbDatabaseUserName.Text, Password = txtDatabasePassword.Text }.ConnectionString;
                        databaseDisplayName = string.Format("Data Source={0}; User ID={1}; ", txtDataSource.Text.Trim(), cmbDatabaseUserName.Text);
                    }
                }

                if (txtDataSource.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("Database server name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("User name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else
                {
                    try
                    {
                        System.Collections.Generic.List<string> dbNames = new System.Collections.Generic.List<string>();

                        string connectionstring = string.Empty;

                        if (rdbWindowsAuthentication.Checked)
                        {
                            connectionstring = "Data Source=" + txtDataSource.Text.Trim() + "; Initial Catalog=" + cmbDatabaseName.Text.Trim() + "; Integrated Security=True;";
                        }
                        else if (rdbSqlAuthentication.Checked)
                        {
                            connectionstring = new System.Data.SqlClient.SqlConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), InitialCatalog = cmbDatabaseName.Text.Trim(), UserID = cmbDatabaseUserName.Text.Trim(), Password = txtDatabasePassword.Text.Trim() }.ConnectionString;
                            profilemanager = new ProfileManager();
                            string[] _Profiles = profilemanager.GetProfiles();

                            if (!profilemanager.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    profilemanager.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (System.Exception ex)
                                {
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }

                        }


                        try
                        {
                            if (tmpindex == 0)
                            {
                                using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(connectionString))
                                {
                                    connection.Open();
                                    string sql = @"SELECT name FROM sys.sysdatabases";
                                    System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand(sql, connection);
                                    System.Data.SqlClient.SqlDataReader reader = command.ExecuteReader();
                                    while (reader.Read())
                                    {

                                        dbNames.Add(reader.GetString(0));
                                    }
                                }
                            }

                            if (tmpindex == 1)
                            {

                                using (System.Data.OracleClient.OracleConnection connection = new System.Data.OracleClient.OracleConnection(connectionString))
                                {
                                    connection.Open();
                                    string sql = "SELECT name FROM sys.sysdatabases";
                                    System.Data.OracleClient.OracleCommand command = new System.Data.OracleClient.OracleCommand(sql, connection);
                                    System.Data.OracleClient.OracleDataReader reader = command.ExecuteReader();
                                    while (reader.Read())
                                    {

                                        dbNames.Add(reader.GetString(0));

                                    }
                                }
                            }


                            cmbDatabaseName.DataSource = dbNames;

                            int pos = cmbDatabaseName.Items.IndexOf(_Getxml.DataBaseName);
                            cmbDatabaseName.SelectedIndex = pos;

                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                        }
                        catch (System.Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                        }

                    }
                    catch (System.Exception ex)
                    {
                        System.Windows.Forms.MessageBox.Show(ex.Message, "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }

                }
            }
            else if (tmpindex == 4)
            {
                if (_Getxml.DbAuthType.ToLower() == "windowsauthentication")
                {
                    rdbWindowsAuthentication.Checked = true;
                }
                else
                {
                    System.Net.NetworkCredential networkCredentials = (System.Net.NetworkCredential)profilemanager.GetNetworkCredential(_Getxml.DbUserName);
                    cmbDatabaseUserName.Text = networkCredentials.UserName;
                    txtDatabasePassword.Text = networkCredentials.Password;
                }

                cmbDatabaseName.Text = _Getxml.DataBaseName;

                connectionString = string.Empty;

                connectionString = getdatabasename(cmbOdbcDriver.Text);

                if (txtDataSource.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("Database server name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("User name cannot be null", "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                else
                {
                    try
                    {
                        System.Collections.Generic.List<string> dbNames = new System.Collections.Generic.List<string>();

                        string connectionstring = string.Empty;

                        if (rdbWindowsAuthentication.Checked)
                        {
                            connectionstring = getdatabasename(_Getxml.OdbcDriver);

                        }
                        else if (rdbSqlAuthentication.Checked)
                        {
                            connectionstring = getdatabasename(_Getxml.OdbcDriver);

                            profilemanager = new ProfileManager();
                            string[] _Profiles = profilemanager.GetProfiles();

                            if (!profilemanager.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
                            {
                                try
                                {
                                    profilemanager.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
                                }
                                catch (System.Exception ex)
                                {
                                    Logger.GetInstance().WriteToLog("AddProfile", "combobox2_Dropdown", ex.Message);
                                }
                            }
                        }

                        try
                        {
                            using (System.Data.Odbc.OdbcConnection connection = new System.Data.Odbc.OdbcConnection(connectionString))
                            {
                                connection.Open();
                                string sql = @"SELECT name FROM sys.sysdatabases";
                                System.Data.Odbc.OdbcCommand command = new System.Data.Odbc.OdbcCommand(sql, connection);
                                System.Data.Odbc.OdbcDataReader reader = command.ExecuteReader();
                                while (reader.Read())
                                {
                                    dbNames.Add(reader.GetString(0));

                                }
                            }



                            cmbDatabaseName.DataSource = dbNames;
                            int pos = cmbDatabaseName.Items.IndexOf(_Getxml.DataBaseName);
                            cmbDatabaseName.SelectedIndex = pos;

                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
                        }
                        catch (System.Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
                        }

                    }
                    catch (System.Exception ex)
                    {
                        System.Windows.Forms.MessageBox.Show(ex.Message, "Connection Wizard", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }

                }

            }
            cmbTableName.Text = _Getxml.TableName;

            getselectedtableentities();
            cmbSharePointList.Text = _Getxml.DestList;

            if (nodeIndex == 0)
            {
                DisplayScheduleDetails(_Getscheduleparamaters);
            }
            else
            {
                rdbRunNow.Checked = true;

            }

            return _Getxml;
        }
    }
}
