#region Namespaces
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Xml.Linq;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Collections.Generic;
using Microsoft.Exchange.WebServices.Data;
using System.Linq;
using AdvancedDataGridView;
using System.Net;

#endregion Namespaces

namespace ExternalConnector
{
    #region Main Class

    public partial class ExchangeConnector : Form
    {
        #region Explicatory Methods

        #region MappingDetails

        /// <summary>
        /// Get the Single Mapped details if any
        /// </summary>
        /// <param name="loadMappingID"></param>
        private void LoadMapping(string loadMappingID)
        {
            if (!multipleList)
            {
                List<ColumnMapping> columnMappingDetails = new List<ColumnMapping>();
                try
                {
                    string xmlPath = string.Empty;

                    if (nodeIndex == 0)
                    {
                        string appDataConfigDirectory = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        if (!Directory.Exists(appDataConfigDirectory))
                        {
                            Directory.CreateDirectory(appDataConfigDirectory);
                        }
                        string appDataConfigFile = string.Format("{0}\\settings.xml", appDataConfigDirectory);
                        if (!File.Exists(appDataConfigFile))
                        {
                            xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", loadMappingID, "Mappings");
                        }
                        else
                        {
                            XDocument configXML = XDocument.Load(appDataConfigFile);
                            IEnumerable<XElement> configDetails = configXML.Descendants("AppdataFolder");
                            foreach (XElement configDetail in configDetails)
                            {
                                try
                                {
                                    xmlPath = string.Format("{0}\\{1}\\{2}\\{3}.xml", configDetail.Element("Location").Value, "TaskSettings", loadMappingID, "Mappings");
                                }
                                catch (Exception ex)
                                {
                                    _Log.WriteToLog("ExchangeCOnnector", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                    }
                    else
                    {
                        string appDataConfigDirectory = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                        if (!Directory.Exists(appDataConfigDirectory))
                        {
                            Directory.CreateDirectory(appDataConfigDirectory);
                        }
                        string appDataConfigFile = string.Format("{0}\\settings.xml", appDataConfigDirectory);
                        if (!File.Exists(appDataConfigFile))
                        {
                            xmlPath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", loadMappingID, "Mappings");
                        }
                        else
                        {
                            XDocument configXML = XDocument.Load(appDataConfigFile);
                            IEnumerable<XElement> configDetails = configXML.Descendants("AppdataFolder");
                            foreach (XElement configDetail in configDetails)
                            {
                                try
                                {
                                    xmlPath = string.Format("{0}\\{1}\\{2}\\{3}.xml", configDetail.Element("Location").Value, "RunnowTasks", loadMappingID, "Mappings");
                                }
                                catch (Exception ex)
                                {
                                    _Log.WriteToLog("Exchangeconnector", "AppDataFolderRead", ex.Message);
                                }
                            }
                        }
                    }

                    XDocument xDocument = XDocument.Load(xmlPath);
                    var xElements = xDocument.Descendants("Column");
                    foreach (var xElement in xElements)
                    {
                        ColumnMapping addMappingDetail = new ColumnMapping();
                        addMappingDetail.listColumn = xElement.Element("listColumn").Value;
                        addMappingDetail.fldType = xElement.Element("listColumn").Value.Split('(')[1].Trim();
                        addMappingDetail.dbColumn = xElement.Element("dbColumn").Value;
                        addMappingDetail.refColumn = xElement.Element("refColumn").Value;
                        columnMappingDetails.Add(addMappingDetail);
                    }
                    List<string> lstItemsDis = new List<string>();
                    List<string> lstItemsSrc = new List<string>();
                    for (int j = 0; j <= columnMappingDetails.Count - 1; j++)
                    {
                        lstItemsDis = new List<string>();
                        lstItemsSrc = new List<string>();

                        dgvMapping.Rows.Add();
                        ColumnMapping columnMapping = columnMappingDetails[j];
                        DataGridViewComboBoxCell comboBoxCellOne = (DataGridViewComboBoxCell)this.dgvMapping.Rows[j].Cells[0];
                        foreach (var item in comboBoxCellOne.Items)
                        {
                            object obj = item;
                            lstItemsSrc.Add(obj.ToString());
                        }
                        if (lstItemsSrc.Contains(columnMapping.listColumn))
                        {
                            comboBoxCellOne.Value = columnMapping.listColumn;
                        }
                        DataGridViewComboBoxCell comboBoxCellTwo = (DataGridViewComboBoxCell)this.dgvMapping.Rows[j].Cells[1];
                        foreach (var item in comboBoxCellTwo.Items)
                        {
                            object obj = item;
                            lstItemsDis.Add(obj.ToString());
                        }
                        if (lstItemsDis.Contains(columnMapping.dbColumn))
                        {
                            comboBoxCellTwo.Value = columnMapping.dbColumn;
                        }
                        DataGridViewCheckBoxCell checkBoxCellThree = (DataGridViewCheckBoxCell)this.dgvMapping.Rows[j].Cells[2];
                        checkBoxCellThree.Value = bool.Parse(columnMapping.refColumn);
                    }
                }
                catch (Exception ex)
                {
                    _Log.WriteToLog("exchangeconnector()", "mappingDetails()", ex.Message);
                }
            }
            else
            {
                try
                {
                    if (tgvMultipleMapping.Rows.Count == 0)
                    {
                        foreach (ColumnMappingDetails colMapping in columnMappingDetailsList)
                        {
                            try
                            {
                                if (cmbFolderSelection.SelectedIndex == 0)
                                {
                                    TreeGridNode newTreeNode = this.tgvMultipleMapping.Nodes.Add(new object[] { colMapping.fldName.Split('|')[0], colMapping.lstName, false });

                                    newTreeNode.Tag = string.Format("{0}|{1}", colMapping.fldName.Split('|')[0], colMapping.lstName);
                                    foreach (ColumnMapping childColMapping in colMapping.mappingDetails)
                                    {
                                        TreeGridNode childTreeNode = newTreeNode.Nodes.Add(new object[] { childColMapping.dbColumn, childColMapping.listColumn, bool.Parse(childColMapping.refColumn) });
                                        childTreeNode.Tag = string.Format("{0}|{1}", childColMapping.dbColumn, childColMapping.listColumn);
                                    }
                                    newTreeNode.Expand();
                                }
                                else
                                {
                                    nameCheck nc = new nameCheck();
                                    string[] allfldNames = colMapping.fldName.Split('|');
                                    nc.fldNametoCompare = string.Empty;
                                    if (allfldNames.Length == 2)
                                    {
                                        nc.fldNametoCompare = allfldNames[0].Trim();
                                    }
                                    else if (allfldNames.Length == 3)
                                    {
                                        nc.fldNametoCompare = string.Format("{0}|{1}", allfldNames[0].Trim(), allfldNames[1].Trim());
                                    }
                                    var srcDetails = from KeyValuePair<string, string> item in cmbFolders.Items where nc.CheckName(item) == true select item;
                                    if (srcDetails.ToList().Count > 0)
                                    {
                                        TreeGridNode newTreeNode = this.tgvMultipleMapping.Nodes.Add(new object[] { srcDetails.ToList()[0].Value, colMapping.lstName, false });
                                        newTreeNode.Tag = string.Format("{0}|{1}", srcDetails.ToList()[0].Key, colMapping.lstName);
                                        foreach (ColumnMapping childColMapping in colMapping.mappingDetails)
                                        {
                                            TreeGridNode childTreeNode = newTreeNode.Nodes.Add(new object[] { childColMapping.dbColumn, childColMapping.listColumn, bool.Parse(childColMapping.refColumn) });
                                            childTreeNode.Tag = string.Format("{0}|{1}", childColMapping.dbColumn, childColMapping.listColumn);
                                        }
                                        newTreeNode.Expand();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                _Log.WriteToLog("exchangeconnector", "mappingdetails()_loadmultimapping", ex.Message);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    _Log.WriteToLog("exchangeconnector()", "mappingDetails()_else", ex.Message);
                }
            }
        }

        #endregion MappingDetails

        #region ConstructADQuery

        private bool ConstructADQuery()
        {
            bool output = true;
            try
            {
                string directoryUsername = drpDirUserName.Text.Trim();
                string directoryPassword = txtDirPassword.Text.Trim();
                if (directoryPassword.ToLower() == "storedcredentials")
                {
                    directoryUsername = "";
                    directoryPassword = "";
                }
                ADQueryOptions Options = ADQueryOptions.AllUsers;
                ActiveDirectoryDetail adQuery = new ActiveDirectoryDetail(Options)
                {
                    Username = directoryUsername,
                    Password = directoryPassword,
                    DomainControllerName = txtDC.Text.Trim()
                };
                Guid guid = Guid.NewGuid();
                string adQueryString = string.Empty;
                using (var stringWriter = new StringWriter())
                {
                    var serializer = new XmlSerializer(typeof(ActiveDirectoryDetail));
                    serializer.Serialize(stringWriter, adQuery);
                    adQueryString = stringWriter.ToString();
                }

                adusers = adQuery.GetUsers();

                if (adusers.Count == 0)
                {
                    output = false;
                }
            }
            catch (Exception ex)
            {
                if (adusers.Count == 0)
                {
                    output = false;
                    MessageBox.Show(ex.Message, "Directory Search", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    _Log.WriteToLog("exchangeconnector()", "ConstructADQuery()", ex.Message);
                }
            }
            return output;
        }

        #endregion ConstructADQuery

        #region ButtonActions

        private void btnRecAdd_Click(object sender, EventArgs e)
        {
            try
            {
                RecipientPicker recipientPicker = new RecipientPicker(adusers, this.txtExchangeLocation.Text.Trim());
                recipientPicker.ShowDialog();
                recipientPicker.Dispose();
                if (recipientPicker.DialogResult == DialogResult.OK)
                {
                    foreach (RecipientPicker.SelectedUsers lvItem in RecipientPicker.selectedUsers)
                    {
                        try
                        {
                            string indexOf = string.Format("{0}{1}", lvItem.name, lvItem.email);
                            if (!lvRecipient.Items.ContainsKey(indexOf))
                            {
                                ListViewItem lsVwItem = new ListViewItem(lvItem.name);
                                lsVwItem.SubItems.Add(lvItem.email);
                                lsVwItem.ImageIndex = 0;
                                lsVwItem.Name = string.Format("{0}{1}", lvItem.name, lvItem.email);
                                lvRecipient.Items.Add(lsVwItem);
                            }
                            buttonUpdated = true;
                        }
                        catch (Exception ex)
                        {
                            _Log.WriteToLog("exchangeconnector", "btnRecAdd_Click", ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("exchangeconnector()", "btnRecAdd_Click()", ex.Message);
            }
        }

        private void drpDirUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                ProfileManager _Profilemgmt = new ProfileManager();
                if (drpDirUserName.Text != "" && drpDirUserName.Text != null)
                {
                    NetworkCredential netCred = (NetworkCredential)_Profilemgmt.GetNetworkCredential(drpDirUserName.Text);
                    drpDirUserName.Text = netCred.UserName;
                    txtDirPassword.Text = netCred.Password;
                }
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("ExchangeConnector", "drpDirUserName_SelectedIndexChanged", ex.Message);
            }
        }

        private void btnUserBrowse_Click(object sender, EventArgs e)
        {
            try
            {
                RecipientPicker recipientPicker = new RecipientPicker(adusers, this.txtExchangeLocation.Text.Trim());
                recipientPicker.ShowDialog();
                recipientPicker.Dispose();
                if (recipientPicker.DialogResult == DialogResult.OK)
                {
                    string userName = string.Empty;
                    foreach (RecipientPicker.SelectedUsers user in RecipientPicker.selectedUsers)
                    {
                        userName += string.Format("{0}; ", user.name);
                    }
                    userName = userName.Trim();
                }
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("ExchangeConnector", "btnUserBrowse_Click", ex.Message);
            }
        }

        private void btnRecRemove_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection idxList = this.lvRecipient.SelectedIndices;
                foreach (int index in idxList.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    try
                    {
                        ListViewItem lVItem = this.lvRecipient.Items[index];
                        this.lvRecipient.Items.Remove(lVItem);
                        if (index != 0)
                        {
                            this.lvRecipient.Items[index - 1].Selected = true;
                            this.lvRecipient.Select();
                        }
                        else if (this.lvRecipient.Items.Count > 0)
                        {
                            this.lvRecipient.Items[0].Selected = true;
                            this.lvRecipient.Select();
                        }
                        buttonUpdated = true;
                    }
                    catch(Exception ex)
                    {
                        _Log.WriteToLog("ExchangeConnector", "btnRecRemove_Click_lvSelectedItems", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("ExchangeConnector", "btnRecRemove_Click",ex.Message);
            }
        }

        private void btnDirProfile_Click(object sender, EventArgs e)
        {
            try
            {
                ManagedProfiles objProfile = new ManagedProfiles();
                objProfile.ShowDialog();
                objProfile.Dispose();
                drpDirUserName.Items.Clear();
                ProfileManager _Profilemgmt = new ProfileManager();
                string[] getprofiles = _Profilemgmt.GetProfiles();
                drpDirUserName.Items.AddRange(getprofiles);
                this.Refresh();
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("ExchangeConnector", "btnDirProfile_Click", ex.Message);
            }
        }

        private void btnFilterTemplate_Click(object sender, EventArgs e)
        {
            FilterTemplate objUserTemplates = new FilterTemplate(true, adusers)
            {
                StartPosition = FormStartPosition.CenterScreen
            };
            objUserTemplates.ShowDialog();
            objUserTemplates.Dispose();
        }

        private void btnDirCncl_Click(object sender, EventArgs e)
        {
            if (isCancelled)
            {
                MessageBox.Show("Cancellation is in progress. Please wait...", "Load Mailboxes", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            this.isCancelled = true;
        }

        #endregion ButtonActions

        #region Validations

        #region Site

        /// <summary>
        /// validates process once anyone of the Radio button is chosen
        /// </summary>
        /// <returns></returns>
        private bool RadioBtnChecked()
        {
            bool output = true;
            #region Required Fields validation

            if (rdoSelectedIndexes.Checked)
            {
                int Count = 0;
                folderTypesSelected = new List<string>();
                if (chkInbox.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkInbox.Tag.ToString());
                }
                if (chkCalendar.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkCalendar.Tag.ToString());
                }
                if (chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkAllItems.Tag.ToString());
                }
                if (chkContacts.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkContacts.Tag.ToString());
                }
                if (chkDeletedItems.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkDeletedItems.Tag.ToString());
                }
                if (chkDrafts.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkDrafts.Tag.ToString());
                }
                if (chkJournal.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkJournal.Tag.ToString());
                }
                if (chkNotes.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkNotes.Tag.ToString());
                }
                if (chkOutbox.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkOutbox.Tag.ToString());
                }
                if (chkSentItems.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkSentItems.Tag.ToString());
                }
                if (chkTasks.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkTasks.Tag.ToString());
                }
                if (chkRSSFeed.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkRSSFeed.Tag.ToString());
                }
                if (chkJunkEmail.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkJunkEmail.Tag.ToString());
                }
                if (chkArchive.Checked && !chkAllItems.Checked)
                {
                    Count = Count + 1;
                    folderTypesSelected.Add(chkArchive.Tag.ToString());
                }
                if (Count == 0)
                {
                    MessageBox.Show("Select atleast one folder type to proceed", "Folder Type", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    output = false;
                }
            }
            else if (rdoTreeDisp.Checked)
            {
                checkedNodes = new List<string>();
                foreach (TreeNode folder in tvExchangeStructure.Nodes)
                {
                    try
                    {
                        foreach (TreeNode listItem in folder.Nodes)
                        {
                            try
                            {
                                if (listItem.Checked && listItem.Tag != null)
                                {
                                    checkedNodes.Add(listItem.Tag.ToString());
                                }
                                if (listItem.Nodes.Count > 0)
                                {
                                    SubFolder(listItem, ref checkedNodes);
                                }
                            }
                            catch (Exception ex)
                            {
                                _Log.WriteToLog("Exchangeconnector", "fldsvalidation_listItem.Nodes", ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        _Log.WriteToLog("Exchangeconnector", "fldsvalidation_tvExchangeStructure.Nodes", ex.Message);
                    }
                }

                if (checkedNodes.Count == 0)
                {
                    output = false;
                    MessageBox.Show("Select atleast folder to continue", "Available Folders", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            #endregion Required Fields validation

            return output;
        }

        #endregion Site

        #region AllTypesChkBoxChecked

        /// <summary>
        /// tick all the sub types of folders if needed
        /// </summary>
        private void chkAllItems_CheckedChanged(object sender, EventArgs e)
        {
            if (chkAllItems.Checked)
            {
                chkDeletedItems.Checked = true;
                chkDrafts.Checked = true;
                chkJournal.Checked = true;
                chkNotes.Checked = true;
                chkOutbox.Checked = true;
                chkTasks.Checked = true;
                chkSentItems.Checked = true;
                chkRSSFeed.Checked = true;
                chkJunkEmail.Checked = true;
                chkArchive.Checked = true;
            }
            else
            {
                chkDeletedItems.Checked = false;
                chkDrafts.Checked = false;
                chkJournal.Checked = false;
                chkNotes.Checked = false;
                chkOutbox.Checked = false;
                chkTasks.Checked = false;
                chkSentItems.Checked = false;
                chkRSSFeed.Checked = false;
                chkJunkEmail.Checked = false;
                chkArchive.Checked = false;
            }
        }

        #endregion AllTypesChkBoxChecked

        #region Button Unused

        private void btnRefreshLocation_Click(object sender, EventArgs e)
        {
        }

        private void btnRefreshExchange_Click(object sender, EventArgs e)
        {
        }

        private void btnSPFolders_Click(object sender, EventArgs e)
        {
        }

        #endregion Button Unused

        #endregion Validations

        #endregion Explicatory Methods
    }

    #endregion Main Class
}
