using Microsoft.VisualBasic;
using System;
using System.IO;
using System.Data.SqlClient;
using System.Data.OracleClient;
using System.Data.Odbc;
using System.Collections.Generic;
using System.Data;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using System.Net;
using System.Security.Principal;
using System.ServiceModel;
using System.Text;
using System.Windows.Forms;
using ListData;
using Microsoft.SharePoint.Client;
using ListData.Permissions;
using System.Xml.Serialization;
using WebSVC;
using ListWebService;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Net.Mail;
using Microsoft.Win32;
using System.Xml.Linq;
using Microsoft.Exchange.WebServices.Data;
using System.Security.Cryptography.X509Certificates;
using System.Web.Services.Description;
using System.CodeDom.Compiler;
using System.CodeDom;
using File = System.IO.File;
using Form = System.Windows.Forms.Form;

namespace ExternalConnector
{
	public partial class Bidirectional : Form
	{

		private GetXmlDetails getTaskdetails(string taskName)
		{
			GetXmlDetails details = new GetXmlDetails();
			
			txtConnectionName.Text = taskName;
			bannerText(tabControlWizard.SelectedIndex);
			string list = string.Empty, theColumns = string.Empty, viewString = string.Empty, viewFields = string.Empty, joinMappingsPath = string.Empty, settingsPath = string.Empty;
			string configFolder, settingsFile;
			if (nodeIndex == 0)
			{
				configFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Fabrikam", "ExternalDataConnector", "2x", "Config");
				if (!Directory.Exists(configFolder))
				{
					Directory.CreateDirectory(configFolder);
				}

				settingsFile = string.Format("{0}\\settings.xml", configFolder);
				
				if (!File.Exists(settingsFile))
				{
					list = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName);
					theColumns = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, taskName);
					viewString = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "Mappings");
					viewFields = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "ScheduleDetails");
					joinMappingsPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "JoinMappings");
					settingsPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "JoinProperties");
				}
				else
				{
					var settingsDoc = XDocument.Load(settingsFile);
					var folders = settingsDoc.Descendants("AppdataFolder");
					foreach (var row in folders)
					{
						var tValue = row;
						try
						{
							list = string.Format("{0}\\{1}\\{2}", tValue.Element("Location").Value, "TaskSettings", taskName);
							theColumns = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "TaskSettings", taskName, taskName);
							viewString = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "TaskSettings", taskName, "Mappings");
							viewFields = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "TaskSettings", taskName, "ScheduleDetails");
							joinMappingsPath = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "TaskSettings", taskName, "JoinMappings");
							settingsPath = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "TaskSettings", taskName, "JoinProperties");
						}
						catch (Exception ex)
						{
							GetLog.WriteToLog("frmSPDetails", "AppDataFolderRead",ex.Message);
						}
					}
				}
			}
			else
			{
				configFolder = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Fabrikam", "ExternalDataConnector", "2x", "Config");
				if (!Directory.Exists(configFolder))
				{
					Directory.CreateDirectory(configFolder);
				}

				settingsFile = string.Format("{0}\\settings.xml", configFolder);
        
				if (!File.Exists(settingsFile))
				{
					list = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName);
					theColumns = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, taskName);
					viewString = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "Mappings");
					viewFields = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "ScheduleDetails");
					joinMappingsPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "JoinMappings");
					settingsPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "JoinProperties");
				}
				else
				{
					var settingsDoc = XDocument.Load(settingsFile);
					var folders = settingsDoc.Descendants("AppdataFolder");
					foreach (var row in folders)
					{
						var tValue = row;
						try
						{
							list = string.Format("{0}\\{1}\\{2}", tValue.Element("Location").Value, "RunnowTasks", taskName);
							theColumns = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "RunnowTasks", taskName, taskName);
							viewString = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "RunnowTasks", taskName, "Mappings");
							viewFields = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "RunnowTasks", taskName, "ScheduleDetails");
							joinMappingsPath = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "RunnowTasks", taskName, "JoinMappings");
							settingsPath = string.Format("{0}\\{1}\\{2}\\{3}.xml", tValue.Element("Location").Value, "RunnowTasks", taskName, "JoinProperties");
						}
						catch (Exception ex)
						{
							GetLog.WriteToLog("frmSPDetails", "AppDataFolderRead",ex.Message);
						}
					}
				}
			}
			ProfileManager profileLocal = new ProfileManager();
			string[] classObject = profileLocal.GetProfiles();
			cmbSharePointUserName.Items.Clear();
			cmbDatabaseUserName.Items.Clear();
			cmbSourceUserName.Items.Clear();
			foreach (string profile in classObject)
			{
				cmbSharePointUserName.Items.Add(profile);
				cmbDatabaseUserName.Items.Add(profile);
				cmbSourceUserName.Items.Add(profile);
			}
			
			var taskDoc = XDocument.Load(theColumns);
			var taskRows = taskDoc.Descendants("TaskProperties");
			foreach (var row in taskRows)
			{
				var tValue = row;
				details.TaskType = tValue.Element("TaskType").Value;
				details.TableName = tValue.Element("TableName").Value;
				details.DataBaseName = tValue.Element("DataBaseName").Value;
				details.TableName = tValue.Element("TableName").Value;
				details.DataSource = tValue.Element("DataSource").Value;
				details.OdbcDriver = tValue.Element("OdbcDriver").Value;
				details.DataSourceProvider = Convert.ToInt32(tValue.Element("DataSourceProvider").Value);
				details.DbAuthType = tValue.Element("DbAuthType").Value;
				details.DbUserName = tValue.Element("DbUserName").Value;
				details.DestinationUrl = tValue.Element("DestinationUrl").Value;
				details.DestList = tValue.Element("DestList").Value;
				details.ListCreated = tValue.Element("ListCreated").Value;
				details.lstTemplateType = tValue.Element("ListTemplateType").Value;
				details.SrcList = tValue.Element("SrcList").Value;
				details.DestSPAuthenticationType = tValue.Element("DestSpAuthenticationType").Value;
				details.DestWndUserName = tValue.Element("DestWndUserName").Value;
				details.OverWriteConditions = tValue.Element("OverWriteConditions").Value;
				details.QueryType = tValue.Element("QueryType").Value;
				details.SelectStatement = tValue.Element("SelectStatement").Value;
				details.SrcSpAuthType = tValue.Element("SrcSpAuthType").Value;
				details.SrcSPUrl = tValue.Element("SrcSPUrl").Value;
				details.SrcWndUserName = tValue.Element("SrcWndUserName").Value;
				
				details.RdbDestination = tValue.Element("RdbDestination").Value;
				details.RdbPublish = tValue.Element("RdbPublish").Value;
				details.PublishUrl = tValue.Element("PublishUrl").Value;
				details.PublishListName = tValue.Element("PublishListName").Value;
				details.PublishFileName = tValue.Element("PublishFileName").Value;
				details.PublishFileFormat = tValue.Element("PublishFileFormat").Value;
				details.PublishOverwriteConditions = tValue.Element("PublishOverwriteConditions").Value;
				details.PublishWndCredType = tValue.Element("PublishWndCredType").Value;
				details.PublishAuthType = tValue.Element("PublishAuthType").Value;
				details.PublishUserName = tValue.Element("PublishUsername").Value;
				
				details.AutoSync = Convert.ToBoolean(tValue.Element("AutoSync").Value);
				details.ExportChecked = Convert.ToBoolean(tValue.Element("ExportChecked").Value);
				details.ExportPath = tValue.Element("ExportPath").Value;
				details.CompleteAction = tValue.Element("CompleteAction").Value;
			}
			if (File.Exists(settingsPath))
			{
				
				try
				{
					MainForm.where = string.Empty;
					MainForm.FinalQuery = string.Empty;
					MainForm.columnconditionlist.Clear();
					MainForm.tables.Clear();
					MainForm.selectedcolumns.Clear();
					var joindoc = XDocument.Load(settingsPath);
					var allrecords = joindoc.Descendants("JoinMappings");
					var joindetails = new JoinDetails();
					foreach (var column in allrecords)
					{
						
						joindetails.WhereQuery = column.Element("WhereQuery").Value;
						joindetails.ColumnConditions = column.Element("ColumnConditions").Value;
						joindetails.SelectedTables = column.Element("SelectedTables").Value;
						joindetails.SelectedColumns = column.Element("SelectedColumns").Value;
						joindetails.FinalQuery = column.Element("FinalQuery").Value;
						
					}
					
					MainForm.where = joindetails.WhereQuery;
					MainForm.FinalQuery = joindetails.FinalQuery;
					string[] columnconditions = joindetails.ColumnConditions.Split('|');
					if (columnconditions.Length > 0)
					{
						foreach (string column in columnconditions)
						{
							if(column!="")
							MainForm.columnconditionlist.Add(column);
						}
					}
					else
					{
						if (joindetails.ColumnConditions != "")
							MainForm.columnconditionlist.Add(joindetails.ColumnConditions);
					}
					string[] tables = joindetails.SelectedTables.Split(',');
					if (tables.Length > 0)
					{
						foreach (string table in tables)
						{
							if(table!="")
							MainForm.tables.Add(table);
						}
					}
					else
					{
						if (joindetails.SelectedTables != "")
							MainForm.tables.Add(joindetails.SelectedTables);
					}
					string[] columns = joindetails.SelectedColumns.Split(',');
					if (columns.Length > 0)
					{
						foreach (string column in columns)
						{
							if(column!="")
							MainForm.selectedcolumns.Add(column);
						}
					}
					else
					{
						if (joindetails.SelectedColumns != "")
							MainForm.selectedcolumns.Add(joindetails.SelectedColumns);
					}
				}
				catch (Exception ex)
				{
					GetLog.WriteToLog("frmSPDetails", "EditTaskLOadProperties_JoinProperties",ex.Message);
				}
			}
			if (File.Exists(joinMappingsPath))
			{
				try
				{
					var joinDoc = XDocument.Load(joinMappingsPath);
					var joinRows = joinDoc.Descendants("Join");
					MainForm.joinPreviewDetails.Clear();
					foreach (var column in joinRows)
					{
						var tValue = column;
						var joins = new JoinMapping();
						joins.leftTable = tValue.Element("leftTable").Value;
						joins.rightTable = tValue.Element("rightTable").Value;
						joins.leftColumn = tValue.Element("leftColumn").Value;
						joins.rightCOlumn = tValue.Element("rightCOlumn").Value;
						joins.joinType = tValue.Element("joinType").Value;
						joins.joinOperator = tValue.Element("joinOperator").Value;
						MainForm.joinPreviewDetails.Add(joins);
					}
				}
				catch (Exception ex)
				{
					GetLog.WriteToLog("frmSPDetails", "EditTaskLOadProperties_joinMappings",ex.Message);
				}
			}
			chkAutoSync.Checked = details.AutoSync;
			chkExportOldData.Checked = details.ExportChecked;
			if (details.CompleteAction != string.Empty)
			{
				
				txtCompleteAction.Text = details.CompleteAction;
			}

			
			if (details.ExportChecked)
			{
				txtExportPath.Text = details.ExportPath;
			}
		
			
			List<ColumnMapping> columnMappings = new List<ColumnMapping>();
			if (details.RdbDestination.ToLower() == "true")
			{
				var mappingsDoc = XDocument.Load(viewString);
				var mappingRows = mappingsDoc.Descendants("Column");
				foreach (var column in mappingRows)
				{
					var tValue = column;
					var filters = new ColumnMapping();
					filters.listColumn = tValue.Element("listColumn").Value;
					filters.fldType = tValue.Element("listColumn").Value.Split('(')[1].Trim();

					filters.dbColumn = tValue.Element("dbColumn").Value;
					filters.refColumn = tValue.Element("refColumn").Value;
					columnMappings.Add(filters);
				}
			}
			if (details.RdbDestination.ToLower() == "true")
			{
				grpDestinationList.Enabled = true;
				chkDestination.Checked = true;
			}

			if (details.RdbDestination.ToLower() == "false")
			{
				grpDestinationList.Enabled = false;
				chkDestination.Checked = false;
			}
			
			if (details.RdbPublish.ToLower() == "true")
			{
				chkPublish.Checked = true;
				pnlPublish.Enabled = true;
				txtPublishSiteUrl.Text = details.PublishUrl;
				txtPublishDocName.Text = details.PublishFileName;
				cmbPublishFileFormat.Text = details.PublishFileFormat;
				cmbPublishOverwriteCondition.Text = details.PublishOverwriteConditions;
				cmbPublishLibrary.Text = details.PublishListName;
				PublishDestinationList();
			}
			if (details.RdbPublish.ToLower() == "false")
			{
				pnlPublish.Enabled = false;
				chkPublish.Checked = false;
			}
			

			GetScheduleDetails scheduleDetails = new GetScheduleDetails();
			if (nodeIndex == 0)
			{
        var scheduleDoc = XDocument.Load(viewFields);
        var scheduleRows = scheduleDoc.Descendants("ScheduleProperties");
        foreach (var optiontype in scheduleRows)
        {
          var tValue = optiontype;
          try
          {
            scheduleDetails.DayOfMonth = tValue.Element("DayOfMonth").Value;
            scheduleDetails.DaysInterval = tValue.Element("DaysInterval").Value;
            scheduleDetails.EnableDefaultScheduleParameter = tValue.Element("EnableDefaultScheduleParameter").Value;
            scheduleDetails.EnableSchedule = tValue.Element("EnableSchedule").Value;
            scheduleDetails.HasEndDate = tValue.Element("HasEndDate").Value;
            scheduleDetails.IdleInterval = tValue.Element("IdleInterval").Value;
            scheduleDetails.IsRepeated = tValue.Element("IsRepeated").Value;
            scheduleDetails.RepeatedCount = tValue.Element("RepeatedCount").Value;
            scheduleDetails.RepeatedDuration = tValue.Element("RepeatedDuration").Value;
            scheduleDetails.ScheduleParameter = tValue.Element("ScheduleParameter").Value;
            scheduleDetails.ScheduleRunType = tValue.Element("ScheduleRunType").Value;
            scheduleDetails.ScheduleTaskType = tValue.Element("ScheduleTaskType").Value;
            scheduleDetails.SelectedMonths = tValue.Element("SelectedMonths").Value;
            scheduleDetails.SelectedWeekDays = tValue.Element("SelectedWeekDays").Value;
            scheduleDetails.StartDate = tValue.Element("StartDate").Value;
            scheduleDetails.StartTime = tValue.Element("StartTime").Value;
            scheduleDetails.StopTaskIfStillRunning = tValue.Element("StopTaskIfStillRunning").Value;
            scheduleDetails.TaskName = tValue.Element("TaskName").Value;
            scheduleDetails.UserName = tValue.Element("UserName").Value;
            scheduleDetails.WeekDays = tValue.Element("WeekDays").Value;
            scheduleDetails.WeekPart = tValue.Element("WeekPart").Value;
            scheduleDetails.WeeksInterval = tValue.Element("WeeksInterval").Value;
            scheduleDetails.OptDayChecked = tValue.Element("OptDayChecked").Value;
            scheduleDetails.ScheduleType = tValue.Element("ScheduleType").Value;
          }
          catch (Exception ex)
          {
            GetLog.WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
            
          }
        }


      }

			int drpDestProvider = int.Parse(details.DataSourceProvider.ToString());

			txtSharePointSiteUrl.Text = details.DestinationUrl;
			txtBuiltQuery.Text = details.SelectStatement;

			if (details.DbAuthType.ToLower() == "sqlauthentication")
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

			if (details.DestSPAuthenticationType.ToLower() == "windowsauthentication")
			{
				cmbSharePointAuthentication.SelectedIndex = 0;
				if (details.DestWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
				{
					cmbSharePointUserName.Text = details.DestWndUserName;
					txtSharePointPassword.Text = "StoredCredentials";
				}
				else
				{
					var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.DestWndUserName);
					cmbSharePointUserName.Text = oGetDetails.UserName;
					txtSharePointPassword.Text = oGetDetails.Password;
				}

			}
			else if (details.DestSPAuthenticationType.ToLower() == "formsauthentication")
			{
				cmbSharePointAuthentication.SelectedIndex = 1;
				if (details.DestWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
				{
					cmbSharePointUserName.Text = details.DestWndUserName;
					txtSharePointPassword.Text = "StoredCredentials";
				}
				else
				{

					var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.DestWndUserName);
					cmbSharePointUserName.Text = oGetDetails.UserName;
					txtSharePointPassword.Text = oGetDetails.Password;
				}

			}
			else if (details.DestSPAuthenticationType.ToLower() == "cloudauthentication")
			{
				cmbSharePointAuthentication.SelectedIndex = 2;
				if (details.DestWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
				{
					cmbSharePointUserName.Text = details.DestWndUserName;
					txtSharePointPassword.Text = "StoredCredentials";
				}
				else
				{

					var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.DestWndUserName);
					cmbSharePointUserName.Text = oGetDetails.UserName;
					txtSharePointPassword.Text = oGetDetails.Password;
				}

			}
			else if (details.DestSPAuthenticationType.ToLower() == "federatedauthentication")
			{
				cmbSharePointAuthentication.SelectedIndex = 3;
			}

			cmbDatabaseType.SelectedIndex = details.DataSourceProvider;
			if (cmbDatabaseType.SelectedIndex == 5)
			{
				var drivers = cboODBCDriver.Items.IndexOf(details.OdbcDriver);
				cboODBCDriver.SelectedIndex = drivers;
			}
			txtDataSource.Text = details.DataSource;

			if (drpDestProvider <= 1)
			{
				txtConnectionString.Text = displayConnString;
				if (details.DbAuthType.ToLower() == "windowsauthentication")
				{
					rdbWindowsAuthentication.Checked = true;
				}
				else
				{
					var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.DbUserName);
					cmbDatabaseUserName.Text = oGetDetails.UserName;
					txtDatabasePassword.Text = oGetDetails.Password;
				}
				txtdbtype.Text = cmbDatabaseType.SelectedItem.ToString();
				cmbDatabaseName.Text = details.DataBaseName;
				if (details.DbAuthType.ToLower() == "windowsauthentication")
				{
					connString = string.Format("Data Source={0}; Initial Catalog={1}; Integrated Security=True;", txtDataSource.Text, cmbDatabaseName.Text.Trim());
					if (drpDestProvider == 1)
					{
						connString = string.Format("Data Source={0}; Integrated Security=True;", txtDataSource.Text);
					}
					displayConnString = connString;
				}
				else
				{
					connString = new SqlConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), InitialCatalog = cmbDatabaseName.Text.Trim(), UserID = cmbDatabaseUserName.Text, Password = txtDatabasePassword.Text }.ConnectionString;
					displayConnString = string.Format("Data Source={0}; Initial Catalog={1}; User ID={2};", txtDataSource.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text);
					if (drpDestProvider == 1)
					{
						connString = new OracleConnectionStringBuilder { DataSource = txtDataSource.Text.Trim(), UserID = cmbDatabaseUserName.Text, Password = txtDatabasePassword.Text }.ConnectionString;
						displayConnString = string.Format("Data Source={0}; User ID={1}; ", txtDataSource.Text.Trim(), cmbDatabaseUserName.Text);
					}
				}
				if (txtDataSource.Text == "")
				{
					MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}

				else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
				{
					MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}

				else
				{
					try
					{
						var databaseNames = new List<string>();

						if (!rdbWindowsAuthentication.Checked && rdbSqlAuthentication.Checked)
						{
							var profileStore = new ProfileManager();
							string[] someProfiles = profileStore.GetProfiles();

							if (!profileStore.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
							{
								try
								{
									profileStore.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
									GetLog.WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
								}
								catch (Exception ex)
								{
									GetLog.WriteToLog("AddProfile", "combobox2_Dropdown",ex.Message);
								}
							}
						}

						try
						{
							if (drpDestProvider == 0)
							{
								using (SqlConnection myConnection = new SqlConnection(connString))
								{
									myConnection.Open();
									string oString = "SELECT name FROM sys.sysdatabases";
									SqlCommand oCmd = new SqlCommand(oString, myConnection);
									SqlDataReader oReader = oCmd.ExecuteReader();

									while (oReader.Read())
									{
										databaseNames.Add(oReader.GetString(0));
									}
								}
							}
							if (drpDestProvider == 1)
							{
								using (OracleConnection myConnection = new OracleConnection(connString))
								{
									myConnection.Open();
									string oString = "SELECT name FROM sys.sysdatabases";
									OracleCommand oCmd = new OracleCommand(oString, myConnection);
									OracleDataReader oReader = oCmd.ExecuteReader();

									while (oReader.Read())
									{
										databaseNames.Add(oReader.GetString(0));
									}
								}
							}

							cmbDatabaseName.DataSource = databaseNames;
							var databaseIndex = cmbDatabaseName.Items.IndexOf(details.DataBaseName);
							cmbDatabaseName.SelectedIndex = databaseIndex;
							GetLog.WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
						}

						catch (Exception ex)
						{
							GetLog.WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
						}

					}
					catch (Exception ex)
					{
						MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}
			}
			else if (drpDestProvider == 5)
			{
				txtConnectionString.Text = displayConnString;
				if (details.DbAuthType.ToLower() == "windowsauthentication")
				{
					rdbWindowsAuthentication.Checked = true;
				}
				else
				{
					var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.DbUserName);
					cmbDatabaseUserName.Text = oGetDetails.UserName;
					txtDatabasePassword.Text = oGetDetails.Password;
				}
				txtdbtype.Text = cmbDatabaseType.SelectedItem.ToString();
				cmbDatabaseName.Text = details.DataBaseName;
				var constring=string.Empty;
				constring = GetOdbcDriverConnectionString(cboODBCDriver.Text);
				if (txtDataSource.Text == "")
				{
					MessageBox.Show("Database server name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}

				else if (rdbSqlAuthentication.Checked && cmbDatabaseUserName.Text == "")
				{
					MessageBox.Show("User name cannot be null", "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}

				else
				{
					try
					{
						var databaseNames = new List<string>();
						string odbcConnString = string.Empty;
						
						if (rdbWindowsAuthentication.Checked)
						{
							odbcConnString = GetOdbcDriverConnectionString(details.OdbcDriver);
						}
						else if (rdbSqlAuthentication.Checked)
						{
							odbcConnString = GetOdbcDriverConnectionString(details.OdbcDriver);
							var profileStore = new ProfileManager();
							string[] someProfiles = profileStore.GetProfiles();

							if (!profileStore.IsProfileExists(cmbDatabaseUserName.Text.Trim()))
							{
								try
								{
									profileStore.AddProfile(cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
									GetLog.WriteToLog("AddProfile", "combobox2_Dropdown", cmbDatabaseUserName.Text.Trim() + " added to credential manager");
								}
								catch (Exception ex)
								{
									GetLog.WriteToLog("AddProfile", "combobox2_Dropdown",ex.Message);
								}
							}
						}

						try
						{
							using (OdbcConnection myConnection = new OdbcConnection(constring))
							{
								myConnection.Open();
								string oString = "SELECT name FROM sys.sysdatabases";
								OdbcCommand oCmd = new OdbcCommand(oString, myConnection);
								OdbcDataReader oReader = oCmd.ExecuteReader();

								while (oReader.Read())
								{
									databaseNames.Add(oReader.GetString(0));
								}
							}

							cmbDatabaseName.DataSource = databaseNames;
							var databaseIndex = cmbDatabaseName.Items.IndexOf(details.DataBaseName);
							cmbDatabaseName.SelectedIndex = databaseIndex;
							GetLog.WriteToLog("DbNamesAdd", "drpDatabaseName_Add", "Database names added");
						}

						catch (Exception ex)
						{
							GetLog.WriteToLog("DbNamesAdd", "drpDatabaseName_Add", ex.Message);
						}

					}
					catch (Exception ex)
					{
						MessageBox.Show(ex.Message, "Connection Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}

			}
			else if (drpDestProvider == 2 || drpDestProvider == 3)
			{
				grpDatabaseAuthentication.Enabled = false;
				grpDatabase.Enabled = false;
			}
			else if (drpDestProvider == 4)
			{
				txtSourceSiteUrl.Text = details.SrcSPUrl;
				if (details.SrcSpAuthType.ToLower() == "windowsauthentication")
				{
					cmbSourceAuthentication.SelectedIndex = 0;
					if (details.SrcWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
					{
						cmbSourceUserName.Text = details.SrcWndUserName;
						txtSourcePassword.Text = "StoredCredentials";
					}
					else
					{
						var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.SrcWndUserName);
						cmbSourceUserName.Text = oGetDetails.UserName;
						txtSourcePassword.Text = oGetDetails.Password;
					}
				}

				else if (details.SrcSpAuthType.ToLower() == "formsauthentication")
				{
					cmbSourceAuthentication.SelectedIndex = 1;
					if (details.SrcWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
					{
						cmbSourceUserName.Text = details.SrcWndUserName;
						txtSourcePassword.Text = "StoredCredentials";
					}
					else
					{
						var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.SrcWndUserName);
						cmbSourceUserName.Text = oGetDetails.UserName;
						txtSourcePassword.Text = oGetDetails.Password;
					}
				}
				if (details.SrcSpAuthType.ToLower() == "cloudauthentication")
				{
					cmbSourceAuthentication.SelectedIndex = 2;
					if (details.SrcWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
					{
						cmbSourceUserName.Text = details.SrcWndUserName;
						txtSourcePassword.Text = "StoredCredentials";
					}
					else
					{
						var oGetDetails = (NetworkCredential)profileLocal.GetNetworkCredential(details.SrcWndUserName);
						cmbSourceUserName.Text = oGetDetails.UserName;
						txtSourcePassword.Text = oGetDetails.Password;
					}
				}

				else if (details.SrcSpAuthType.ToLower() == "federatedauthentication")
				{
					cmbSourceAuthentication.SelectedIndex = 3;
				}
				LoadSPLists(details.SrcList);
				
			}

			rdbExistingList.Checked = true;
			SetDataOption(details.OverWriteConditions);
			if (nodeIndex == 0)
			{
				ShowScheduleDetails(scheduleDetails);
			}
			else
			{
				rdbRunNow.Checked = true;
			}
			return details;
			
		}
	}
}
