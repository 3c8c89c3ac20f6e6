using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using AdvancedDataGridView;

namespace ExternalConnector
{
    public partial class ExchangeConnector : Form
    {
        public void TempTaskCreation()
        {
            try
            {
                if (chkSaveTemplate.Checked)
                {
                    SearchQueryName = txtTemplateName.Text.Trim();
                }

                var oldTaskPath = string.Empty;
                var templateFilterSaveFolder = string.Empty;
                var connectionDataPath = $@"{Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)}\{"Pelvera"}\{"ExternalDataConnector"}\{"2x"}\{"Config"}";
                if (!Directory.Exists(connectionDataPath)) { Directory.CreateDirectory(connectionDataPath); }

                var connectionSettingsFile = $@"{connectionDataPath}\settings.xml";

                
                if (!File.Exists(connectionSettingsFile))
                {
                    oldTaskPath = $@"{Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)}\{"ExternalDataConnector2x"}\{taskFolderName}";
                    templateFilterSaveFolder = $@"{Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)}\{"ExternalDataConnector2x"}\{"FilterTemplates"}";
                
                }
                else
                {
                    var connectionSettings = XDocument.Load(connectionSettingsFile);
                    var connectionSettingsElements = connectionSettings.Descendants("AppdataFolder");
                    foreach (XElement connectionSetting in connectionSettingsElements)
                    {
                        try
                        {
                            oldTaskPath = $@"{connectionSetting.Element("Location").Value}\{taskFolderName}";
                            templateFilterSaveFolder = $@"{connectionSetting.Element("Location").Value}\{"FilterTemplates"}";
                        }
                        catch (Exception ex)
                        {
                            Logger.getInstance().WriteToLog("ExchangeConnector",
                                "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                var taskName = string.Empty;

                if (SearchQueryName != "")
                {
                    taskName = SearchQueryName; 
                    if (!Directory.Exists(templateFilterSaveFolder))
                    {
                        Directory.CreateDirectory(templateFilterSaveFolder);
                    }
                    if (!Directory.Exists($@"{templateFilterSaveFolder}\{taskName}")) { Directory.CreateDirectory($@"{templateFilterSaveFolder}\{taskName}"); }
                }

                if (txtConnectionName.Text.Trim() == string.Empty)
                {
                    errorProvider.SetError(txtConnectionName, "Connection name cannot be empty");
                    return;
                }

                errorProvider.Clear();
                if (taskExists($@"{oldTaskPath}\{txtConnectionName.Text.Trim()}") && !isEditMode)
                {
                    MessageBox.Show("Connection with the same name already exists. Create a connection with an unique name", "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                var myTask = txtConnectionName.Text.Trim();
                if (!Directory.Exists(oldTaskPath))
                {
                    Directory.CreateDirectory(oldTaskPath);

                }

                DataTable SchedulerxTable = new DataTable("TaskProperties");
                SchedulerxTable.Columns.Add("TaskType");
                SchedulerxTable.Columns.Add("DestinationUrl");
                SchedulerxTable.Columns.Add("DestSpAuthenticationType");
                SchedulerxTable.Columns.Add("DestWndUserName");
                SchedulerxTable.Columns.Add("WndCredType");
                SchedulerxTable.Columns.Add("FedAuthUrl");
                SchedulerxTable.Columns.Add("DataSourceProvider");
                SchedulerxTable.Columns.Add("DataSource");
                SchedulerxTable.Columns.Add("OdbcDriver");
                SchedulerxTable.Columns.Add("DbAuthType");
                SchedulerxTable.Columns.Add("DbUserName");
                SchedulerxTable.Columns.Add("DataBaseName");
                SchedulerxTable.Columns.Add("TableName");
                SchedulerxTable.Columns.Add("SrcSPUrl");
                SchedulerxTable.Columns.Add("SrcSpAuthType");
                SchedulerxTable.Columns.Add("SrcWndUserName");
                SchedulerxTable.Columns.Add("SrcWndCredType");
                SchedulerxTable.Columns.Add("SrcFedAuthUrl");
                SchedulerxTable.Columns.Add("DestList");
                SchedulerxTable.Columns.Add("ListCreated");
                SchedulerxTable.Columns.Add("ListTemplateType");
                SchedulerxTable.Columns.Add("SrcList");
                SchedulerxTable.Columns.Add("QueryType");
                SchedulerxTable.Columns.Add("SelectStatement");
                SchedulerxTable.Columns.Add("OverWriteConditions");
                SchedulerxTable.Columns.Add("RdbDestination");
                SchedulerxTable.Columns.Add("RdbPublish");
                SchedulerxTable.Columns.Add("PublishUrl");
                SchedulerxTable.Columns.Add("PublishListName");
                SchedulerxTable.Columns.Add("PublishFileName");
                SchedulerxTable.Columns.Add("PublishFileFormat");
                SchedulerxTable.Columns.Add("PublishWndCredType");
                SchedulerxTable.Columns.Add("PublishOverwriteConditions");
                SchedulerxTable.Columns.Add("PublishAuthType");
                SchedulerxTable.Columns.Add("PublishUsername");
                SchedulerxTable.Columns.Add("AutoSync");
                SchedulerxTable.Columns.Add("ExportChecked");
                SchedulerxTable.Columns.Add("ExportPath");
                SchedulerxTable.Columns.Add("CompleteAction");
                SchedulerxTable.Columns.Add("AdName");
                SchedulerxTable.Columns.Add("AdUserName");
                SchedulerxTable.Columns.Add("ItemFilterSettings");
                SchedulerxTable.Columns.Add("FolderFilterSettings");
                SchedulerxTable.Columns.Add("SelectedFolderOption");
                SchedulerxTable.Columns.Add("MailItemSettings");
                SchedulerxTable.Columns.Add("MultipleList");
                SchedulerxTable.Columns.Add("TemplateName");
                SchedulerxTable.Columns.Add("Description");
                SchedulerxTable.Columns.Add("MailBoxType");
                SchedulerxTable.Columns.Add("TargetFolderPath");
                SchedulerxTable.Columns.Add("TargetSpecificFolder");

                var schedulerxRow = SchedulerxTable.NewRow();

                if (rdbAllMailboxes.Checked)
                {
                    schedulerxRow["MailBoxType"] = "all";
                }
                else
                {
                    schedulerxRow["MailBoxType"] = "specific";
                }
                if (exchgConnType == "publicfolders")
                {
                    schedulerxRow["TaskType"] = "extosp";
                }
                else
                {
                    schedulerxRow["TaskType"] = "msgtosp";
                }
                schedulerxRow["TargetFolderPath"] = string.Empty;
                schedulerxRow["TargetSpecificFolder"] = false;

                try
                {
                    schedulerxRow["TargetFolderPath"] = tvTargetFolders.SelectedNode.Name;
                    schedulerxRow["TargetSpecificFolder"] = chkTargetSpecificFolder.Checked;
                }
                catch (Exception ex)
                {
                    Logger.getInstance().WriteToLog(exchg, "temptaskcreation", ex.Message);
                }
                schedulerxRow["RdbDestination"] = true;
                schedulerxRow["RdbPublish"] = false;
                schedulerxRow["AutoSync"] = false;
                schedulerxRow["TableName"] = string.Empty;
                schedulerxRow["ExportChecked"] = false;
                schedulerxRow["CompleteAction"] = string.Empty;
                schedulerxRow["AdName"] = txtAdName.Text.Trim();
                schedulerxRow["AdUserName"] = txtAdUserName.Text.Trim();
                schedulerxRow["ItemFilterSettings"] = getItemFilterSettings();
                schedulerxRow["MailItemSettings"] = string.Empty;
                schedulerxRow["MultipleList"] = multipleList;
                schedulerxRow["TemplateName"] = SearchQueryName == "" || SearchQueryName == null ? string.Empty : SearchQueryName;
                schedulerxRow["Description"] = txtDescription.Text.Trim();

                if (rdbAttachments.Checked)
                {
                    schedulerxRow["MailItemSettings"] = "attachments";
                }
                if (rdbData.Checked)
                {
                    schedulerxRow["MailItemSettings"] = "data";
                }
                if (rdbDataAndAttachments.Checked)
                {
                    schedulerxRow["MailItemSettings"] = "data and attachments";
                }

                if (rdbFolderTypes.Checked)
                {
                    schedulerxRow["SelectedFolderOption"] = "foldertypes";
                }
                if (rdbAvailableFolders.Checked)
                {
                    schedulerxRow["SelectedFolderOption"] = "availablefolders";
                }
                schedulerxRow["ExportPath"] = string.Empty;
                schedulerxRow["PublishUrl"] = string.Empty;
                schedulerxRow["PublishListName"] = string.Empty;
                schedulerxRow["PublishFileName"] = string.Empty;
                schedulerxRow["PublishFileFormat"] = string.Empty;
                schedulerxRow["PublishOverwriteConditions"] = string.Empty;
                schedulerxRow["PublishAuthType"] = string.Empty;
                schedulerxRow["PublishUsername"] = string.Empty;
                schedulerxRow["PublishWndCredType"] = string.Empty;
                schedulerxRow["DestinationUrl"] = txtDestinationUrl.Text.Trim();

                if (cmbAuthenticationType.SelectedIndex == 0)
                {
                    schedulerxRow["DestSpAuthenticationType"] = "WindowsAuthentication";
                    schedulerxRow["DestWndUserName"] = txtDestUserName.Text.Trim();
                    if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                    {
                        schedulerxRow["WndCredType"] = "Default";
                    }
                    else
                    {
                        schedulerxRow["WndCredType"] = "Entered";
                        ProfileManager defaultprofile = new ProfileManager();
                        var profilemanager = defaultprofile.GetProfiles();
                    }
                    schedulerxRow["FedAuthUrl"] = string.Empty;
                    lblDestUserSummary.Text = txtDestUserName.Text.Trim();
                }
                if (cmbAuthenticationType.SelectedIndex == 1)
                {
                    schedulerxRow["DestSpAuthenticationType"] = "FormsAuthentication";
                    schedulerxRow["DestWndUserName"] = txtDestUserName.Text.Trim();
                    if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                    {
                        schedulerxRow["WndCredType"] = "Default";
                    }
                    else
                    {
                        schedulerxRow["WndCredType"] = "Entered";
                        ProfileManager defaultprofile = new ProfileManager();
                        var profilemanager = defaultprofile.GetProfiles();
                    }
                    schedulerxRow["FedAuthUrl"] = string.Empty;
                    lblDestUserSummary.Text = txtDestUserName.Text.Trim();
                }
                if (cmbAuthenticationType.SelectedIndex == 2)
                {
                    schedulerxRow["DestSpAuthenticationType"] = "CloudAuthentication";
                    schedulerxRow["DestWndUserName"] = txtDestUserName.Text.Trim();
                    if (txtSharePointPassword.Text.ToLower() == "storedcredentials")
                    {
                        schedulerxRow["WndCredType"] = "Default";
                    }
                    else
                    {
                        schedulerxRow["WndCredType"] = "Entered";
                        ProfileManager defaultprofile = new ProfileManager();
                        var profilemanager = defaultprofile.GetProfiles();
                    }
                    schedulerxRow["FedAuthUrl"] = string.Empty;
                    lblDestUserSummary.Text = txtDestUserName.Text.Trim();
                }
                if (cmbAuthenticationType.SelectedIndex == 3)
                {
                    schedulerxRow["DestSpAuthenticationType"] = "FederatedAuthentication";
                    schedulerxRow["DestWndUserName"] = string.Empty;
                    schedulerxRow["FedAuthUrl"] = txtDestinationUrl.Text.Trim();
                    lblDestUserSummary.Text = "Use Federated Authentication";
                    schedulerxRow["WndCredType"] = string.Empty;
                }
                schedulerxRow["DataSourceProvider"] = 0;
                schedulerxRow["DataSource"] = txtExchangeServerName.Text.Trim();
                schedulerxRow["OdbcDriver"] = string.Empty;
                if (txtExchangePassword.Text.Trim().ToLower() == "storedcredentials")
                {
                    schedulerxRow["DbAuthType"] = "Default";
                }
                else
                {
                    schedulerxRow["DbAuthType"] = "Entered";
                }

                schedulerxRow["DbUserName"] = cmbExchangeUserName.Text.Trim();
                if (rdbExchangeServer.Checked)
                {
                    schedulerxRow["DataBaseName"] = cmbExchangeVersion.Text.Trim();
                }
                else
                {
                    schedulerxRow["DataBaseName"] = "Exchange Online";
                }


                schedulerxRow["SrcSPUrl"] = string.Empty;
                schedulerxRow["SrcSpAuthType"] = string.Empty;
                schedulerxRow["SrcWndUserName"] = string.Empty;
                schedulerxRow["SrcList"] = string.Empty;
                schedulerxRow["SrcWndCredType"] = string.Empty;


                if (chkDestinationList.Checked)
                {
                    if (rdbExistingList.Checked)
                    {
                        schedulerxRow["DestList"] = cmbExistingList.Text.Trim();
                        schedulerxRow["ListCreated"] = "false";
                        schedulerxRow["ListTemplateType"] = string.Empty;
                    }
                    if (rdbNewList.Checked)
                    {
                        createNewList(txtNewListName.Text.Trim());
                        schedulerxRow["DestList"] = txtNewListName.Text.Trim();
                        schedulerxRow["ListCreated"] = "true";
                        schedulerxRow["ListTemplateType"] = cmbListTemplate.Text;
                    }
                }
                else
                {
                    schedulerxRow["DestList"] = string.Empty;
                    schedulerxRow["ListCreated"] = "false";
                    schedulerxRow["ListTemplateType"] = string.Empty;
                }


                schedulerxRow["QueryType"] = string.Empty;
                schedulerxRow["SelectStatement"] = string.Empty;
                if (!multipleList)
                {
                    schedulerxRow["OverWriteConditions"] = cmbOverwriteConditions.Text;
                }
                else
                {
                    schedulerxRow["OverWriteConditions"] = cmbMultiListOverwriteConditions.Text;
                }

                if (!multipleList)
                {
                    #region single list

                    //Mapping save
                    ColumnMappingList mappingList = new ColumnMappingList();

                    #region MapListColumns
                    for (int i = 0; i <= dgvColumnMapping.Rows.Count - 1; i++)
                    {
                        ColumnMapping item = new ColumnMapping();
                        try
                        {
                            var dbColumn = string.Empty;
                            string csvColumn = string.Empty;
                            string refColumn = string.Empty;

                            if (rdbNewList.Checked)
                            {
                                DataGridViewTextBoxCell listColumnCell =
                                    dgvColumnMapping.Rows[i].Cells[0] as DataGridViewTextBoxCell;
                                DataGridViewComboBoxCell typeCell =
                                    dgvColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                DataGridViewComboBoxCell dbColumnCell =
                                    dgvColumnMapping.Rows[i].Cells[2] as DataGridViewComboBoxCell;
                                DataGridViewCheckBoxCell refColumnCell =
                                    dgvColumnMapping.Rows[i].Cells[3] as DataGridViewCheckBoxCell;

                                if (listColumnCell.Value != null && dbColumnCell.Value != null)
                                {
                                    dbColumn = string.Format("{0 } ({1})", listColumnCell.Value.ToString(), getColumnTypeName(typeCell.Value.ToString()));
                                    csvColumn = dbColumnCell.Value.ToString();
                                    if (refColumnCell.Value != null)
                                        refColumn = refColumnCell.Value.ToString();
                                    else
                                        refColumn = "false";
                                }
                                else
                                {
                                    dbColumn = null;
                                    csvColumn = null;
                                    refColumn = null;
                                }
                            }
                            else
                            {
                                DataGridViewComboBoxCell listColumnCell =
                                    dgvColumnMapping.Rows[i].Cells[0] as DataGridViewComboBoxCell;
                                DataGridViewComboBoxCell dbColumnCell =
                                    dgvColumnMapping.Rows[i].Cells[1] as DataGridViewComboBoxCell;
                                DataGridViewCheckBoxCell refColumnCell =
                                    dgvColumnMapping.Rows[i].Cells[2] as DataGridViewCheckBoxCell;

                                if (listColumnCell.Value != null && dbColumnCell.Value != null)
                                {
                                    dbColumn = listColumnCell.Value.ToString();
                                    csvColumn = dbColumnCell.Value.ToString();
                                    if (refColumnCell.Value != null)
                                        refColumn = refColumnCell.Value.ToString();
                                    else
                                        refColumn = "false";
                                }
                                else
                                {
                                    dbColumn = null;
                                    csvColumn = null;
                                    refColumn = null;
                                }
                            }
                            if (dbColumn != null && csvColumn != null)
                            {
                                item.listColumn = dbColumn;
                                item.dbColumn = csvColumn;
                                item.refColumn = refColumn;
                                mappingList.mappingDetails.Add(item);
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.getInstance().WriteToLog("TaskSchedule", "Schedule_Save()", ex.Message);
                        }
                    }

                    //Save the mappings
                    if (!Directory.Exists($@"{oldTaskPath}\{myTask}"))
                    {
                        Directory.CreateDirectory($@"{oldTaskPath}\{myTask}");

                    }
                    XmlSerializer serializer = new XmlSerializer(typeof(ColumnMappingList));
                    StreamWriter writer = new StreamWriter(oldTaskPath + "\\" + myTask + "\\" + "Mappings.xml");
                    serializer.Serialize(writer, mappingList);
                    writer.Close();


                    #endregion
                    #endregion
                }
                else
                {
                    #region multiple list

                    try
                    {
                        DataTable MultilistTable = new DataTable();

                        MultilistTable.Columns.Add("lstName");
                        MultilistTable.Columns.Add("folderName");
                        MultilistTable.Columns.Add("folderStringName");
                        MultilistTable.Columns.Add("lstColumn");
                        MultilistTable.Columns.Add("folderColumn");
                        MultilistTable.Columns.Add("refColumn");

                        foreach (DataGridViewRow item in tgvMultiListMapping.Rows)
                        {
                            TreeGridNode nodex = (TreeGridNode)item;

                            if (nodex.Level == 1)
                            {
                                foreach (TreeGridNode node in nodex.Nodes)
                                {
                                    var XRow = MultilistTable.NewRow();
                                    XRow["folderName"] = item.Tag;
                                    XRow["folderStringName"] = nodex.Cells[0].Value;
                                    XRow["lstName"] = nodex.Cells[1].Value;
                                    XRow["lstColumn"] = node.Cells[1].Value;
                                    XRow["folderColumn"] = node.Cells[0].Value;
                                    XRow["refColumn"] = node.Cells[2].Value;
                                    MultilistTable.Rows.Add(XRow);
                                    MultilistTable.AcceptChanges();
                                }

                            }


                        }
                        XElement XcsvVerify = new XElement("Mappings",
                            from row in MultilistTable.AsEnumerable()
                            group row by new
                            {
                                lstName = row.Field<string>("lstName"),
                                folderName = row.Field<string>("folderName"),
                                folderstringName = row.Field<string>("folderStringName"),
                            }
                                into g
                                select new XElement("Mapping",
                                    new XAttribute("lstName", g.Key.lstName ?? string.Empty),
                                    new XAttribute("folderName", g.Key.folderName ?? string.Empty),
                                    new XAttribute("folderStringName", g.Key.folderstringName ?? string.Empty),
                                    from row in g
                                    select new XElement("Column",
                                        new XAttribute("lstColumn", row.Field<string>("lstColumn") ?? string.Empty),
                                        new XAttribute("folderColumn", row.Field<string>("folderColumn") ?? string.Empty),
                                        new XAttribute("refColumn", row.Field<string>("refColumn") ?? "false"))));

                        //Save the mappings
                        if (!Directory.Exists($@"{oldTaskPath}\{myTask}"))
                        {
                            Directory.CreateDirectory($@"{oldTaskPath}\{myTask}");

                        }
                        XDocument xDoc = new XDocument(XcsvVerify);
                        using (XmlTextWriter xTe = new XmlTextWriter(oldTaskPath + "\\" + myTask + "\\" + "Mappings.xml",
                            new UTF8Encoding(false)))
                        {
                            xDoc.Save(xTe);
                        }
                    }

                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("exchangeconnector", "multiListMapSave", ex.Message);
                    }
                    #endregion
                }
                if (!Directory.Exists($@"{oldTaskPath}\{myTask}"))
                {
                    Directory.CreateDirectory($@"{oldTaskPath}\{myTask}");
                }
                SchedulerxTable.Rows.Add(schedulerxRow);
                SchedulerxTable.WriteXml(oldTaskPath + "\\" + myTask + "\\" + myTask + ".xml");

                #region Write selected folders into xml

                if (!Directory.Exists($@"{oldTaskPath}\{myTask}"))
                {
                    Directory.CreateDirectory($@"{oldTaskPath}\{myTask}");
                }
                if (rdbFolderTypes.Checked)
                {
                    try
                    {
                        DataTable folderIdsTable = new DataTable("FolderIds");
                        folderIdsTable.Columns.Add("FolderId");
                        foreach (string folderName in folderTypesSelected)
                        {
                            var folderLabel = folderName;
                            if (folderLabel != "others")
                            {
                                var folderIdsRow = folderIdsTable.NewRow();
                                folderIdsRow["FolderId"] = folderLabel;
                                folderIdsTable.Rows.Add(folderIdsRow);
                            }
                            else
                            {
                                var folderIdsRow = folderIdsTable.NewRow();
                                folderIdsRow["FolderId"] = "junk";
                                folderIdsTable.Rows.Add(folderIdsRow);
                                folderIdsRow = folderIdsTable.NewRow();
                                folderIdsRow["FolderId"] = "search";
                                folderIdsTable.Rows.Add(folderIdsRow);
                                folderIdsRow = folderIdsTable.NewRow();
                                folderIdsRow["FolderId"] = "notes";
                                folderIdsTable.Rows.Add(folderIdsRow);
                                folderIdsRow = folderIdsTable.NewRow();
                                folderIdsRow["FolderId"] = "sync";
                                folderIdsTable.Rows.Add(folderIdsRow);
                            }
                        }
                        folderIdsTable.WriteXml($@"{oldTaskPath}\{myTask}\SelectedFolders.xml");
                    }

                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("exchangeconnector", "temptaskcreation_FolderTypescreate", ex.Message);
                    }
                }
                if (rdbAvailableFolders.Checked)
                {
                    try
                    {
                        DataTable folderIdsTable = new DataTable("FolderIds");
                        folderIdsTable.Columns.Add("FolderId");

                        foreach (string folderName in checkedNodes)
                        {
                            var folderLabel = folderName;
                            var folderIdsRow = folderIdsTable.NewRow();
                            folderIdsRow["FolderId"] = folderLabel;
                            folderIdsTable.Rows.Add(folderIdsRow);
                        }

                        folderIdsTable.WriteXml($@"{oldTaskPath}\{myTask}\SelectedFolders.xml");
                    }

                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("exchangeconnector", "temptaskcreation_AvailableFolderscreate", ex.Message);
                    }

                }
                #endregion

                //Write generic condition mappings
                #region MapCondition

                ItemMappingList conditionList = new ItemMappingList();

                foreach (DataGridViewRow lstItem in dgvBasicConditions.Rows)
                {
                    try
                    {
                        ExchangeItemMapping filterMappingItem = new ExchangeItemMapping();
                        var exchangeProperty = lstItem.Cells[0].Value.ToString();
                        var exchangeCondition = lstItem.Cells[1].Value.ToString();
                        var exchangeValue = lstItem.Cells[2].Value.ToString();
                        var isExcludeOption = bool.Parse(lstItem.Cells[3].Value.ToString());
                        if (exchangeProperty != null && exchangeCondition != null && exchangeValue != null)
                        {
                            filterMappingItem.property = exchangeProperty;
                            filterMappingItem.condition = exchangeCondition;
                            filterMappingItem.value = exchangeValue;
                            filterMappingItem.exclude = isExcludeOption;
                            conditionList.mappingDetails.Add(filterMappingItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("ExchangeConnector", "temptaskcreation()_lvBasic.Items", ex.Message);
                    }
                }

                foreach (DataGridViewRow lstItem in dgvAdvancedConditions.Rows)
                {
                    try
                    {
                        ExchangeItemMapping filterMappingItem = new ExchangeItemMapping();
                        var exchangeProperty = lstItem.Cells[0].Value.ToString();
                        var exchangeCondition = lstItem.Cells[1].Value.ToString();
                        var exchangeValue = lstItem.Cells[2].Value.ToString();
                        var isExcludeOption = bool.Parse(lstItem.Cells[3].Value.ToString());
                        if (exchangeProperty != null && exchangeCondition != null && exchangeValue != null)
                        {
                            filterMappingItem.property = exchangeProperty;
                            filterMappingItem.condition = exchangeCondition;
                            filterMappingItem.value = exchangeValue;
                            filterMappingItem.exclude = isExcludeOption;
                            conditionList.mappingDetails.Add(filterMappingItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("ExchangeConnector", "temptaskcreation()_lvBasic.Items", ex.Message);
                    }
                }

                foreach (DataGridViewRow lstItem in dgvCustomConditions.Rows)
                {
                    try
                    {
                        ExchangeItemMapping filterMappingItem = new ExchangeItemMapping();
                        var exchangeProperty = lstItem.Cells[0].Value.ToString();
                        var exchangeCondition = lstItem.Cells[1].Value.ToString();
                        var exchangeValue = lstItem.Cells[2].Value.ToString();
                        var isExcludeOption = bool.Parse(lstItem.Cells[3].Value.ToString());
                        if (exchangeProperty != null && exchangeCondition != null && exchangeValue != null)
                        {
                            filterMappingItem.property = exchangeProperty;
                            filterMappingItem.condition = exchangeCondition;
                            filterMappingItem.value = exchangeValue;
                            filterMappingItem.exclude = isExcludeOption;
                            conditionList.mappingDetails.Add(filterMappingItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("ExchangeConnector", "temptaskcreation()_lvBasic.Items", ex.Message);
                    }
                }

                foreach (DataGridViewRow lstItem in dgvAdditionalConditions.Rows)
                {
                    try
                    {
                        ExchangeItemMapping filterMappingItem = new ExchangeItemMapping();
                        var exchangeProperty = lstItem.Cells[0].Value.ToString();
                        var exchangeCondition = lstItem.Cells[1].Value.ToString();
                        var exchangeValue = lstItem.Cells[2].Value.ToString();
                        var isExcludeOption = bool.Parse(lstItem.Cells[3].Value.ToString());
                        if (exchangeProperty != null && exchangeCondition != null && exchangeValue != null)
                        {
                            filterMappingItem.property = exchangeProperty;
                            filterMappingItem.condition = exchangeCondition;
                            filterMappingItem.value = exchangeValue;
                            filterMappingItem.exclude = isExcludeOption;
                            conditionList.mappingDetails.Add(filterMappingItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.getInstance().WriteToLog("ExchangeConnector", "temptaskcreation()_lvBasic.Items", ex.Message);
                    }
                }

                if (conditionList != null)
                {
                    //Create directory
                    if (!Directory.Exists(oldTaskPath + "\\" + myTask))
                    {
                        Directory.CreateDirectory(oldTaskPath + "\\" + myTask);
                    }

                    //Serialize and create XML file
                    XmlSerializer serializer = new XmlSerializer(typeof(ItemMappingList));
                    StreamWriter writer = new StreamWriter(oldTaskPath + "\\" + myTask + "\\" + "ItemConditions.xml");
                    serializer.Serialize(writer, conditionList);
                    writer.Close();

                    if (SearchQueryName != ""&&SearchQueryName!=null)
                    {
                        File.Copy(Path.Combine(oldTaskPath + "\\" + myTask, "ItemConditions.xml"), Path.Combine(templateFilterSaveFolder+'\\'+taskName, "ItemConditions.xml"), true);
                    }
                }

                #endregion

                #region To save the recipient Users
                RecipientMappingList alertUsers = new RecipientMappingList();
                if (rdbSelectedRecipients.Checked)
                {
                    foreach (ListViewItem user in lstRecipientUsers.Items)
                    {
                        try
                        {
                            RecipientDetails item = new RecipientDetails();
                            var userEmail = user.SubItems[1].Text;
                            var userName = user.Text;

                            if (userEmail != null && userName != null)
                            {
                                item.smtpAddress = userEmail;
                                item.displayName = userName;
                                alertUsers.mappingDetails.Add(item);
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.getInstance().WriteToLog("exchangeconnector",
                                "temptaskcreation_lstRecipientUsers_foreach", ex.Message);
                        }
                    }
                }
                else
                {
                    foreach (var user in adusers)
                    {
                        try
                        {
                            RecipientDetails item = new RecipientDetails();
                            var userEmail = user.Email;
                            var userName = user.Name;

                            if (userEmail != null && userName != null)
                            {
                                item.smtpAddress = userEmail;
                                item.displayName = userName;
                                alertUsers.mappingDetails.Add(item);
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.getInstance().WriteToLog("exchangeconnector",
                                "temptaskcreation_lstRecipientUsers_foreach", ex.Message);
                        }
                    }
                }

                if (alertUsers != null)
                {
                    //Create directory
                    if (!Directory.Exists(oldTaskPath + "\\" + myTask))
                    {
                        Directory.CreateDirectory(oldTaskPath + "\\" + myTask);
                    }

                    //Serialize and create XML file
                    XmlSerializer serializer = new XmlSerializer(typeof(RecipientMappingList));
                    StreamWriter writer = new StreamWriter(oldTaskPath + "\\" + myTask + "\\" + "Recipients.xml");
                    serializer.Serialize(writer, alertUsers);
                    writer.Close();
                }

                #endregion

                #region To check for attribute save

                AttributeMappingList attributeDetails = new AttributeMappingList();
                if (AttributesChecked.Count > 0)
                {
                    foreach (var attribute in AttributesChecked)
                    {
                        ItemAttributeMapping item = new ItemAttributeMapping();
                        item.folderName = attribute.folderName;
                        item.folderColumnName = attribute.folderAttribute;
                        attributeDetails.mappingDetails.Add(item);
                    }
                }

                if (attributeDetails != null)
                {
                    //Create directory
                    if (!Directory.Exists(oldTaskPath + "\\" + myTask))
                    {
                        Directory.CreateDirectory(oldTaskPath + "\\" + myTask);
                    }

                    //Serialize and create XML file
                    XmlSerializer serializer = new XmlSerializer(typeof(AttributeMappingList));
                    StreamWriter writer = new StreamWriter(oldTaskPath + "\\" + myTask + "\\" + "AttributeMapping.xml");
                    serializer.Serialize(writer, attributeDetails);
                    writer.Close();
                }

                #endregion

                Logger.getInstance().WriteToLog("ExchangeConnector", "TempTaskCreation()", "Task " + myTask + " is scheduled");

                if (taskFolderName != "RunnowTasks") { RegisterScheduledTask(myTask); return; }
                TempTaskRunner tp = new TempTaskRunner(txtConnectionName.Text.Trim());
                tp.Show();
                this.Close();
            }
            catch (Exception ex)
            {
                Logger.getInstance().WriteToLog("TaskSchedule", "TaskScheduler()", ex.Message);
                MessageBox.Show(ex.Message, "Create Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
