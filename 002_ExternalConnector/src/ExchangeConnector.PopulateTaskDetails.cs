using System;
using System.Collections.Generic;
using System.IO;
using System.Web.Services;
using System.Windows.Forms;
using System.Xml.Serialization;
using Microsoft.SharePoint.Client;
using Microsoft.VisualBasic;
using System.Resources;
using System.Linq;
using System.ComponentModel;
using System.Security.Cryptography;
using System.Net;
using System.Xml.Linq;
using Microsoft.Win32;
using System.Security;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Security;
using System.Linq.Expressions;
using Microsoft.Exchange.WebServices.Data;
using System.Net.Security;

namespace ExternalConnector
{
    public partial class ExchangeConnector : System.Windows.Forms.Form
    {
        private GetXmlDetails PopulateTaskDetails(string taskName)
        {
            GetXmlDetails xml = new GetXmlDetails();
            txtTaskname.Text = taskName;
            LoadSPlistsAuthentication(cmbAuthenticationType.SelectedIndex);
            List<ColumnMapping> mappingCollection = new List<ColumnMapping>();
            GetScheduleDetails getSchedulexml = new GetScheduleDetails();
            string appdataFilelocation = string.Empty;
            string _taskFileLocation = string.Empty;
            string _ColumnMappingLocation = string.Empty;
            string _getSchedulelocation = string.Empty;
            string _FolderConditionLocation = string.Empty;
            string _ItemConditionLocation = string.Empty;
            string _SelectedFoldersLocation = string.Empty;
            string _RecipientLocation = string.Empty;
            string strSettingsfilePath = string.Empty;
            if (nodeIndex == 0)
            {
                //Edit
                string staticTaskconfigpath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), ConstantParam.Pelvera, ConstantParam.ExternalDataConnector, "2x", ConstantParam.Config);
                if (!Directory.Exists(staticTaskconfigpath))
                {
                    Directory.CreateDirectory(staticTaskconfigpath);
                }

                strSettingsfilePath = string.Format(@"{0}\settings.xml", staticTaskconfigpath);
                if (!System.IO.File.Exists(strSettingsfilePath))
                {
                    string sourceAppdataFilelocation = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName);
                    appdataFilelocation= sourceAppdataFilelocation;
                    _taskFileLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, taskName);
                    _ColumnMappingLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, ConstantParam.Mappings);
                    _getSchedulelocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, ConstantParam.ScheduleDetails);
                    _FolderConditionLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, ConstantParam.FolderConditions);
                    _ItemConditionLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, ConstantParam.ItemConditions, ".xml");
                    _SelectedFoldersLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, ConstantParam.SelectedFolders, ".xml");
                    _RecipientLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}{5}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.TaskSettings, taskName, ConstantParam.Recipients, ".xml");
                }
                else
                {
                    XDocument xDoc1 = XDocument.Load(strSettingsfilePath);
                    var settingsInfo = xDoc1.Descendants(ConstantParam.AppdataFolder);
                    foreach (var loSettingsaDetails in settingsInfo)
                    {
                        try
                        {
                            appdataFilelocation = string.Format(@"{0}\{1}\{2}",loSettingsaDetails.Element(ConstantParam.Location).Value , ConstantParam.TaskSettings, taskName);
                            _taskFileLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, taskName);
                            _ColumnMappingLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, ConstantParam.Mappings);
                            _getSchedulelocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, ConstantParam.ScheduleDetails);
                            _FolderConditionLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, ConstantParam.FolderConditions);
                            _ItemConditionLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, ConstantParam.ItemConditions);
                            _SelectedFoldersLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, ConstantParam.SelectedFolders);
                            _RecipientLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.TaskSettings, taskName, ConstantParam.Recipients);
                        }
                        catch (Exception ex)
                        {
                            LogMessage.GetInstance().WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
            }
            else
            {
                //Run
                string staticTaskconfigpath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), ConstantParam.Pelvera, ConstantParam.ExternalDataConnector, "2x", ConstantParam.Config);
                if (!Directory.Exists(staticTaskconfigpath))
                {
                    Directory.CreateDirectory(staticTaskconfigpath);
                }

                strSettingsfilePath = string.Format(@"{0}\settings.xml", staticTaskconfigpath);
                if (!System.IO.File.Exists(strSettingsfilePath))
                {
                    string sourceAppdataFilelocation = string.Format(@"{0}\{1}\{2}\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName);
                    appdataFilelocation = sourceAppdataFilelocation;
                    _taskFileLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, taskName);
                    _ColumnMappingLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, ConstantParam.Mappings);
                    _getSchedulelocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, ConstantParam.ScheduleDetails);
                    _FolderConditionLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, ConstantParam.FolderConditions);
                    _ItemConditionLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, ConstantParam.ItemConditions);
                    _SelectedFoldersLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, ConstantParam.SelectedFolders);
                    _RecipientLocation = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ConstantParam.ExternalDataConnector2x, ConstantParam.RunnowTasks, taskName, ConstantParam.Recipients);
                }
                else
                {
                    XDocument xDoc1 = XDocument.Load(strSettingsfilePath);
                    var settingsInfo = xDoc1.Descendants(ConstantParam.AppdataFolder);
                    foreach (var loSettingsaDetails in settingsInfo)
                    {
                        try
                        {
                            appdataFilelocation = string.Format(@"{0}\{1}\{2}", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName);
                            _taskFileLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, taskName);
                            _ColumnMappingLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, ConstantParam.Mappings);
                            _getSchedulelocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, ConstantParam.ScheduleDetails);
                            _FolderConditionLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, ConstantParam.FolderConditions);
                            _ItemConditionLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, ConstantParam.ItemConditions);
                            _SelectedFoldersLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, ConstantParam.SelectedFolders);
                            _RecipientLocation = string.Format(@"{0}\{1}\{2}\{3}.xml", loSettingsaDetails.Element(ConstantParam.Location).Value, ConstantParam.RunnowTasks, taskName, ConstantParam.Recipients);

                        }
                        catch (Exception ex)
                        {
                            LogMessage.GetInstance().WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
            }

            ProfileManager profileManager = new ProfileManager();
            string[] profiles = profileManager.GetProfiles();
            cbSPUsername.Items.Clear();

            foreach (var profile in profiles)
            {
                cbSPUsername.Items.Add(profile);
            }

            // For tasks
            XDocument xDoc = XDocument.Load(_taskFileLocation);
            var taskInfo = xDoc.Descendants(ConstantParam.TaskProperties);

            foreach (var taskDetails in taskInfo)
            {
                xml.TaskType = taskDetails.Element(MyXmlElement.TaskType).Value;
                xml.TableName = taskDetails.Element(MyXmlElement.TableName).Value;
                xml.DataBaseName = taskDetails.Element(MyXmlElement.DataBaseName).Value;
                xml.TableName = taskDetails.Element(MyXmlElement.TableName).Value;
                xml.DataSource = taskDetails.Element(MyXmlElement.DataSource).Value;
                xml.OdbcDriver = taskDetails.Element(MyXmlElement.OdbcDriver).Value;
                xml.DataSourceProvider = int.Parse(taskDetails.Element(MyXmlElement.DataSourceProvider).Value);
                xml.DbAuthType = taskDetails.Element(MyXmlElement.DbAuthType).Value;
                xml.DbUserName = taskDetails.Element(MyXmlElement.DbUserName).Value;
                xml.DestinationUrl = taskDetails.Element(MyXmlElement.DestinationUrl).Value;
                xml.DestList = taskDetails.Element(MyXmlElement.DestList).Value;
                xml.ListCreated = taskDetails.Element(MyXmlElement.ListCreated).Value;
                xml.lstTemplateType = taskDetails.Element(MyXmlElement.ListTemplateType).Value;
                xml.SrcList = taskDetails.Element(MyXmlElement.SrcList).Value;
                xml.DestSPAuthenticationType = taskDetails.Element(MyXmlElement.DestSpAuthenticationType).Value;
                xml.DestWndUserName = taskDetails.Element(MyXmlElement.DestWndUserName).Value;
                xml.OverWriteConditions = taskDetails.Element(MyXmlElement.OverWriteConditions).Value;
                xml.QueryType = taskDetails.Element(MyXmlElement.QueryType).Value;
                xml.SelectStatement = taskDetails.Element(MyXmlElement.SelectStatement).Value;
                xml.SrcSpAuthType = taskDetails.Element(MyXmlElement.SrcSpAuthType).Value;
                xml.SrcSPUrl = taskDetails.Element(MyXmlElement.SrcSPUrl).Value;
                xml.SrcWndUserName = taskDetails.Element(MyXmlElement.SrcWndUserName).Value;
                xml.RdbDestination = taskDetails.Element(MyXmlElement.RdbDestination).Value;
                xml.RdbPublish = taskDetails.Element(MyXmlElement.RdbPublish).Value;
                xml.PublishUrl = taskDetails.Element(MyXmlElement.PublishUrl).Value;
                xml.PublishListName = taskDetails.Element(MyXmlElement.PublishListName).Value;
                xml.PublishFileName = taskDetails.Element(MyXmlElement.PublishFileName).Value;
                xml.PublishFileFormat = taskDetails.Element(MyXmlElement.PublishFileFormat).Value;
                xml.PublishOverwriteConditions = taskDetails.Element(MyXmlElement.PublishOverwriteConditions).Value;
                xml.PublishWndCredType = taskDetails.Element(MyXmlElement.PublishWndCredType).Value;
                xml.PublishAuthType = taskDetails.Element(MyXmlElement.PublishAuthType).Value;
                xml.PublishUserName = taskDetails.Element(MyXmlElement.PublishUsername).Value;
                xml.AutoSync = bool.Parse(taskDetails.Element(MyXmlElement.AutoSync).Value);
                xml.ExportChecked = bool.Parse(taskDetails.Element(MyXmlElement.ExportChecked).Value);
                xml.ExportPath = taskDetails.Element(MyXmlElement.ExportPath).Value;
                xml.CompleteAction = taskDetails.Element(MyXmlElement.CompleteAction).Value;
                xml.AdName = taskDetails.Element(MyXmlElement.AdName).Value;
                xml.AdUserNam = taskDetails.Element(MyXmlElement.AdUserName).Value;
                xml.ItemFilterSettings = taskDetails.Element(MyXmlElement.ItemFilterSettings).Value;
                xml.SelectedFolderOption = taskDetails.Element(MyXmlElement.SelectedFolderOption).Value;
                xml.MultipleList = bool.Parse(taskDetails.Element(MyXmlElement.MultipleList).Value);
                xml.TemplateName = taskDetails.Element(MyXmlElement.TemplateName).Value;
                xml.MailItemSettings = taskDetails.Element(MyXmlElement.MailItemSettings).Value;
                xml.TargetFolderPath = string.Empty;
                xml.TargetSpecificFolder = false;
                try
                {
                    xml.TaskDescription = taskDetails.Element(MyXmlElement.Description).Value;
                    xml.MailBoxType = taskDetails.Element(MyXmlElement.MailBoxType).Value;
                    xml.TargetFolderPath = taskDetails.Element(MyXmlElement.TargetFolderPath).Value;
                    xml.TargetSpecificFolder = bool.Parse(taskDetails.Element(MyXmlElement.TargetSpecificFolder).Value.ToString());
                }
                catch
                {

                }

            }

            txtDescription.Text = xml.TaskDescription;
            if (xml.MailBoxType == Constants.all)
            {
                rdAllMailBox.Checked = true;
            }
            else
            {
                rdspecficUser.Checked = true;
            }
            if (xml.MailItemSettings == Constants.attachments)
            {
                rdAttachmentsOnly.Checked = true;
            }

            if (xml.MailItemSettings == Constants.data)
            {
                rdDataOnly.Checked = true;
            }

            if (xml.MailItemSettings == "data and attachments")
            {
                rdDataAndAttachments.Checked = true;
            }

            if (xml.MultipleList)
            {
                rdDifferentMappingForFolderOption.Checked = true;
            }
            else
            {
                rdSingleMappingForFolderOption.Checked = true;
            }

            if (xml.SelectedFolderOption == Constants.availablefolders)
            {
                rdAvailableFolders.Checked = true;
            }

            if (xml.SelectedFolderOption == Constants.foldertypes)
            {
                rdFolderTypes.Checked = true;
            }

            if(xml.ItemFilterSettings.ToLower() == Constants.and)
            {
                rdItm_And.Checked = true;
            }
            else
            {
                rdItm_Or.Checked = true;
            }
            

            //Set Items
            if (xml.TemplateName != string.Empty && cmbItemConditionTemplate.Items.Contains(xml.TemplateName))
            {
                int id = cmbItemConditionTemplate.Items.IndexOf(xml.TemplateName);
                cmbItemConditionTemplate.SelectedIndex = id;
            }

            if (xml.DataBaseName == "Exchange Online")
            {
                rbltExchangeOnline.Checked = true;
            }
            else
            {
                rbltOnPremExchange.Checked = true;
                cmbExchangeVersion.Text = xml.DataBaseName;
            }
            txtExchangeServerName.Text = xml.DataSource;
            ChildDomainController.Text = xml.AdName;
            ProfileManager ProfileManager = new ProfileManager();
            if (ProfileManager.IsProfileExists(xml.DbUserName))
            {
                NetworkCredential objIntegratedSecurityNetworkCredential = (System.Net.NetworkCredential)ProfileManager.GetNetworkCredential(xml.DbUserName);

                cmbExchangeUserName.Text = objIntegratedSecurityNetworkCredential.UserName;
                txtExchangePassword.Text = objIntegratedSecurityNetworkCredential.Password;
            }
            else
            {
                cmbExchangeUserName.Text = xml.DbUserName;
                txtExchangePassword.Text = string.Empty;
            }

            if (ProfileManager.IsProfileExists(xml.AdUserNam))
            {
                NetworkCredential objIntegratedSecurityNetworkCredential = (System.Net.NetworkCredential)ProfileManager.GetNetworkCredential(xml.AdUserNam);
                txtWndUserName.Text = objIntegratedSecurityNetworkCredential.UserName;
                txtWndPassword.Text = objIntegratedSecurityNetworkCredential.Password;
            }
            else
            {
                txtWndUserName.Text = xml.AdUserNam;
                txtWndPassword.Text = string.Empty;
            }

            if (xml.RdbDestination.ToLower() == "true")
            {
                if (!xml.MultipleList)
                {
                    // For Column Mapping
                    XDocument mapdoc = XDocument.Load(_ColumnMappingLocation);
                    var mapInfo = mapdoc.Descendants(MyXmlElement.Column);

                    foreach (var mapDetails in mapInfo)
                    {
                        ColumnMapping map = new ColumnMapping();
                        map.listColumn = mapDetails.Element(MyXmlElement.listColumn).Value;
                        map.fldType = mapDetails.Element(MyXmlElement.listColumn).Value.Split('(')[1].Trim();
                        map.dbColumn = mapDetails.Element(MyXmlElement.dbColumn).Value;
                        map.refColumn = mapDetails.Element(MyXmlElement.refColumn).Value;
                        mappingCollection.Add(map);
                    }
                }
                else
                {
                    MultipleMappingCollection = new List<ColumnMappingDetails>();
                    XDocument mapdoc = XDocument.Load(_ColumnMappingLocation);
                    var mapInfo = mapdoc.Descendants(MyXmlElement.Mapping);

                    foreach (var mapDetails in mapInfo)
                    {
                        ColumnMappingDetails mapping = new ColumnMappingDetails();
                        mapping.lstName = mapDetails.Attribute(MyXmlElement.lstName).Value;
                        mapping.fldName = mapDetails.Attribute(MyXmlElement.folderName).Value;

                        mapInfo = mapDetails.Descendants(MyXmlElement.Column);
                        mapping.mappingDetails = new List<ColumnMapping>();
                        foreach (var mapDetts in mapInfo)
                        {
                            ColumnMapping map = new ColumnMapping();
                            map.listColumn = mapDetts.Attribute(MyXmlElement.lstColumn).Value;
                            map.fldType = mapDetts.Attribute(MyXmlElement.lstColumn).Value.Split('(')[1].Trim();
                            map.dbColumn = mapDetts.Attribute(MyXmlElement.folderColumn).Value;
                            map.refColumn = mapDetts.Attribute(MyXmlElement.refColumn).Value;
                            map.dbfldtype = mapDetts.Attribute(MyXmlElement.folderColumn).Value.Split('(')[1].Trim();
                            mapping.mappingDetails.Add(map);
                        }

                        MultipleMappingCollection.Add(mapping);
                    }
                }
            }
            List<RecipientDetails> recipientsCollection = new List<RecipientDetails>();
            try
            {
                if (xml.MailBoxType == "specific")
                {
                    XDocument XDrecipients = XDocument.Load(_RecipientLocation);
                    var UserInfo = XDrecipients.Descendants(ConstantParam.User);

                    foreach (var XElement in UserInfo)
                    {
                        try
                        {
                            RecipientDetails Users = new RecipientDetails();
                            Users.smtpAddress = XElement.Element("smtpAddress").Value;
                            Users.displayName = XElement.Element("displayName").Value;
                            recipientsCollection.Add(Users);
                        }
                        catch (Exception ex)
                        {
                            LogMessage.GetInstance().WriteToLog("exchangeconnector", LogFuncName.Edittaskloadproperties_loadrecipients_mappedColumns, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogMessage.GetInstance().WriteToLog("exchangeconnector", LogFuncName.Edittaskloadproperties_loadrecipients, ex.Message);
            }

            if (recipientsCollection.Count > 0)
            {
                foreach (RecipientDetails XElementUsers in recipientsCollection)
                {
                    try
                    {
                        string Str_mappingName = string.Format("{0}{1}", XElementUsers.displayName, XElementUsers.smtpAddress);
                        if (!lstViewRecipients.Items.ContainsKey(Str_mappingName))
                        {
                            ListViewItem luser = new ListViewItem(XElementUsers.displayName);
                            luser.SubItems.Add(XElementUsers.smtpAddress);
                            luser.ImageIndex = 0;
                            luser.Name = string.Format("{0}{1}", XElementUsers.displayName, XElementUsers.smtpAddress);
                            lstViewRecipients.Items.Add(luser);
                        }
                    }
                    catch (Exception ex)
                    {
                        LogMessage.GetInstance().WriteToLog("exchangeconnector", LogFuncName.Edittaskloadproperties_loadrecipientslstView, ex.Message);
                    }
                }
            }

            //Load Schedule information only for Edit
            if (nodeIndex == 0)
            {
                // For Scheduling
                XDocument scheduleDoc = XDocument.Load(_getSchedulelocation);
                var ScheduleInfo = scheduleDoc.Descendants(MyXmlElement.ScheduleProperties);

                foreach (var schedDetails in ScheduleInfo)
                {
                    try
                    {
                        getSchedulexml.DayOfMonth = schedDetails.Element(MyXmlElement.DayOfMonth).Value;
                        getSchedulexml.DaysInterval = schedDetails.Element(MyXmlElement.DaysInterval).Value;
                        getSchedulexml.EnableDefaultScheduleParameter = schedDetails.Element(MyXmlElement.EnableDefaultScheduleParameter).Value;
                        getSchedulexml.EnableSchedule = schedDetails.Element(MyXmlElement.EnableSchedule).Value;
                        getSchedulexml.HasEndDate = schedDetails.Element(MyXmlElement.HasEndDate).Value;
                        getSchedulexml.IdleInterval = schedDetails.Element(MyXmlElement.IdleInterval).Value;
                        getSchedulexml.IsRepeated = schedDetails.Element(MyXmlElement.IsRepeated).Value;
                        getSchedulexml.RepeatedCount = schedDetails.Element(MyXmlElement.RepeatedCount).Value;
                        getSchedulexml.RepeatedDuration = schedDetails.Element(MyXmlElement.RepeatedDuration).Value;
                        getSchedulexml.ScheduleParameter = schedDetails.Element(MyXmlElement.ScheduleParameter).Value;
                        getSchedulexml.ScheduleRunType = schedDetails.Element(MyXmlElement.ScheduleRunType).Value;
                        getSchedulexml.ScheduleTaskType = schedDetails.Element(MyXmlElement.ScheduleTaskType).Value;
                        getSchedulexml.SelectedMonths = schedDetails.Element(MyXmlElement.SelectedMonths).Value;
                        getSchedulexml.SelectedWeekDays = schedDetails.Element(MyXmlElement.SelectedWeekDays).Value;
                        getSchedulexml.StartDate = schedDetails.Element(MyXmlElement.StartDate).Value;
                        getSchedulexml.StartTime = schedDetails.Element(MyXmlElement.StartTime).Value;
                        getSchedulexml.StopTaskIfStillRunning = schedDetails.Element(MyXmlElement.StopTaskIfStillRunning).Value;
                        getSchedulexml.TaskName = schedDetails.Element(MyXmlElement.TaskName).Value;
                        getSchedulexml.UserName = schedDetails.Element(MyXmlElement.UserName).Value;
                        getSchedulexml.WeekDays = schedDetails.Element(MyXmlElement.WeekDays).Value;
                        getSchedulexml.WeekPart = schedDetails.Element(MyXmlElement.WeekPart).Value;
                        getSchedulexml.WeeksInterval = schedDetails.Element(MyXmlElement.WeeksInterval).Value;
                        getSchedulexml.OptDayChecked = schedDetails.Element(MyXmlElement.OptDayChecked).Value;
                        getSchedulexml.ScheduleType = schedDetails.Element(MyXmlElement.ScheduleType).Value;

                    }
                    catch (Exception ex)
                    {
                        LogMessage.GetInstance().WriteToLog("CopyTask", "CreateSchedule()", ex.Message);
                    }
                }  
            }

            //Destination Sharepoint 
            txtDestURL.Text = xml.DestinationUrl;
            if (xml.DestSPAuthenticationType.ToLower() == "windowsauthentication")
            {
                cmbSPAuthType.SelectedIndex = 0;
                if (xml.DestWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
                {
                    cbSPUsername.Text = xml.DestWndUserName;
                    txtSPPassword.Text = Constants.StoredCredentials;
                }
                else
                {
                    NetworkCredential objIntegratedSecurityNetworkCredential = (System.Net.NetworkCredential)profileManager.GetNetworkCredential(xml.DestWndUserName);

                    cbSPUsername.Text = objIntegratedSecurityNetworkCredential.UserName;
                    txtSPPassword.Text = objIntegratedSecurityNetworkCredential.Password;
                }
            }
            else if (xml.DestSPAuthenticationType.ToLower() == "formsauthentication")
            {
                cmbSPAuthType.SelectedIndex = 1;
                if (xml.DestWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
                {
                    cbSPUsername.Text = xml.DestWndUserName;
                    txtSPPassword.Text = Constants.StoredCredentials;
                }
                else
                {
                    NetworkCredential objIntegratedSecurityNetworkCredential = (System.Net.NetworkCredential)profileManager.GetNetworkCredential(xml.DestWndUserName);

                    cbSPUsername.Text = objIntegratedSecurityNetworkCredential.UserName;
                    txtSPPassword.Text = objIntegratedSecurityNetworkCredential.Password;
                }
            }
            else if (xml.DestSPAuthenticationType.ToLower() == "cloudauthentication")
            {
                cmbSPAuthType.SelectedIndex = 2;
                if (xml.DestWndUserName.ToLower() == (Environment.UserDomainName + "\\" + Environment.UserName).ToLower())
                {
                    cbSPUsername.Text = xml.DestWndUserName;
                    txtSPPassword.Text = Constants.StoredCredentials;
                }
                else
                {
                    NetworkCredential objIntegratedSecurityNetworkCredential = (System.Net.NetworkCredential)profileManager.GetNetworkCredential(xml.DestWndUserName);

                    cbSPUsername.Text = objIntegratedSecurityNetworkCredential.UserName;
                    txtSPPassword.Text = objIntegratedSecurityNetworkCredential.Password;
                }
            }
            else if (xml.DestSPAuthenticationType.ToLower() == "federatedauthentication")
            {
                cmbSPAuthType.SelectedIndex = 3;
            }
                


            //Columns Radion button
            rdbColumnsHavingDifferentNames.Checked = true;

            OverWritePopulateTaskDetails(xml.OverWriteConditions); 
            // For Schedule tasks
            //Not for Load and Copy
            if (nodeIndex == 0)
            {
                LoadSchduleCheckBoxForEdit(getSchedulexml);
            }

            //For Load and Copy
            else
            {
                rdbRunNow.Checked = true;
            }
            return xml;
        }
    }
}
