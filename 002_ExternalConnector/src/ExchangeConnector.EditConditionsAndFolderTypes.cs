#region Imports 

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Security;
using Microsoft.Exchange.WebServices.Data;

#endregion

namespace ExternalConnector
{
    public partial class ExchangeConnector : Form
    {
        /// <summary>
        /// This function is used to load ExchangeConnector Folder Email filter settings edit/runnow mode.
        /// Reads the selected folders and the item conditions from the task's settings files and loads them into the controls.
        /// </summary>
        private void LoadEditFolderItemConditions()
        {
            try
            {
                if (isEditMode)
                {
                    var exportconfigpath = string.Empty;
                    var Folder_exportconfigpath = string.Empty;
                    var Folder_mappingpath = string.Empty;
                    var Folder_exportfilepath = string.Empty;
                    var Folder_itemconditionspath = string.Empty;
                    var Folder_selectedItemspath = string.Empty;
                    var TaskPathnode = treeSelectedNode;
                    if (nodeIndex == 0)
                    {
                        try
                        {
                            var fileLocation = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                            if (!Directory.Exists(fileLocation))
                            {
                                Directory.CreateDirectory(fileLocation);
                            }
                            var pathlist = string.Format("{0}\\settings.xml", fileLocation);
                            if (!File.Exists(pathlist))
                            {
                                exportconfigpath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskPathnode);
                                Folder_exportconfigpath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskPathnode, TaskPathnode);
                                Folder_mappingpath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskPathnode, "Mappings");
                                Folder_exportfilepath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskPathnode, "ScheduleDetails");
                                Folder_itemconditionspath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskPathnode, "ItemConditions");
                                Folder_selectedItemspath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", TaskPathnode, "SelectedFolders");
                            }
                            else
                            {
                                var dox = XDocument.Load(pathlist);
                                var b = dox.Descendants("AppdataFolder");
                                foreach (var pathlistnode in b)
                                {
                                    var pathlistele = pathlistnode;
                                    try
                                    {
                                        exportconfigpath = string.Format("{0}\\{1}\\{2}", pathlistele.Element("Location").Value, "TaskSettings", TaskPathnode);
                                        Folder_exportconfigpath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "TaskSettings", TaskPathnode, TaskPathnode);
                                        Folder_mappingpath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "TaskSettings", TaskPathnode, "Mappings");
                                        Folder_exportfilepath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "TaskSettings", TaskPathnode, "ScheduleDetails");
                                        Folder_itemconditionspath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "TaskSettings", TaskPathnode, "ItemConditions");
                                        Folder_selectedItemspath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "TaskSettings", TaskPathnode, "SelectedFolders");
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.ConnectorEngine.WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                                    }
                                }
                            }
                        }

                        catch (Exception ex)
                        { Logger.ConnectorEngine.WriteToLog("ExchangeConnector", "LoadEditFolderItemCOnditions", ex.Message); }
                    }
                    else
                    {
                        try
                        {
                            var fileLocation = string.Format("{0}\\{1}\\{2}\\{3}\\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                            if (!Directory.Exists(fileLocation))
                            {
                                Directory.CreateDirectory(fileLocation);
                            }
                            var pathlist = string.Format("{0}\\settings.xml", fileLocation);
                            if (!File.Exists(pathlist))
                            {
                                exportconfigpath = string.Format("{0}\\{1}\\{2}\\{3}", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskPathnode);
                                Folder_exportconfigpath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskPathnode, TaskPathnode);
                                Folder_mappingpath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskPathnode, "Mappings");
                                Folder_exportfilepath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskPathnode, "ScheduleDetails");
                                Folder_itemconditionspath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskPathnode, "ItemConditions");
                                Folder_selectedItemspath = string.Format("{0}\\{1}\\{2}\\{3}\\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", TaskPathnode, "SelectedFolders");
                            }
                            else
                            {
                                var dox = XDocument.Load(pathlist);
                                var b = dox.Descendants("AppdataFolder");
                                foreach (var pathlistnode in b)
                                {
                                    var pathlistele = pathlistnode;
                                    try
                                    {
                                        exportconfigpath = string.Format("{0}\\{1}\\{2}", pathlistele.Element("Location").Value, "RunnowTasks", TaskPathnode);
                                        Folder_exportconfigpath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "RunnowTasks", TaskPathnode, TaskPathnode);
                                        Folder_mappingpath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "RunnowTasks", TaskPathnode, "Mappings");
                                        Folder_exportfilepath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "RunnowTasks", TaskPathnode, "ScheduleDetails");
                                        Folder_itemconditionspath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "RunnowTasks", TaskPathnode, "ItemConditions");
                                        Folder_selectedItemspath = string.Format("{0}\\{1}\\{2}\\{3}.xml", pathlistele.Element("Location").Value, "RunnowTasks", TaskPathnode, "SelectedFolders");
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.ConnectorEngine.WriteToLog("ExchangeConnector", "AppDataFolderRead", ex.Message);
                                    }
                                }
                            }
                        }

                        catch (Exception ex)
                        { Logger.ConnectorEngine.WriteToLog("ExchangeConnector", "LoadEditFolderItemCOnditions!0", ex.Message); }
                    }
                    if (File.Exists(Folder_selectedItemspath))
                    {
                        var doc = XDocument.Load(Folder_selectedItemspath);
                        IEnumerable<XElement> TaskFoldersettings = doc.Descendants("FolderIds");
                        chkAllPublicFolders.Checked = false;
                        chkPublicFoldersRecursive.Checked = false;
                        chkAllItems.Checked = false;
                        chkMessageFoldersRecursive.Checked = false;
                        chkInbox.Checked = false;
                        chkDrafts.Checked = false;
                        chkSentItems.Checked = false;
                        chkDeletedItems.Checked = false;
                        chkContacts.Checked = false;
                        chkTasks.Checked = false;
                        chkCalendar.Checked = false;
                        chkJournal.Checked = false;
                        chkCustom.Checked = false;
                        foreach (XElement node in TaskFoldersettings)
                        {
                            try
                            {
                                var folderId = node.Element("FolderId").Value;
                                if (folderId == "publicfolders")
                                {
                                    chkAllPublicFolders.Checked = true;
                                }
                                else if (folderId == "publicfoldersrecursive")
                                {
                                    chkPublicFoldersRecursive.Checked = true;
                                }
                                else if (folderId == "messagefolders")
                                {
                                    chkAllItems.Checked = true;
                                }
                                else if (folderId == "messagefoldersrecursive")
                                {
                                    chkMessageFoldersRecursive.Checked = true;
                                }
                                else if (folderId == "inbox")
                                {
                                    chkInbox.Checked = true;
                                }
                                else if (folderId == "drafts")
                                {
                                    chkDrafts.Checked = true;
                                }
                                else if (folderId == "sentitems")
                                {
                                    chkSentItems.Checked = true;
                                }
                                else if (folderId == "deleteditems")
                                {
                                    chkDeletedItems.Checked = true;
                                }
                                else if (folderId == "contacts")
                                {
                                    chkContacts.Checked = true;
                                }
                                else if (folderId == "tasks")
                                {
                                    chkTasks.Checked = true;
                                }
                                else if (folderId == "calendar")
                                {
                                    chkCalendar.Checked = true;
                                }
                                else if (folderId == "journal")
                                {
                                    chkJournal.Checked = true;
                                }
                                else if (folderId == "custom")
                                {
                                    chkCustom.Checked = true;
                                }
                                else
                                {
                                    chkOthers.Checked = true;
                                }
                            }
                            catch (Exception ex)
                            {
                                Logger.ConnectorEngine.WriteToLog("ExchangeConnector", "Loadeditfolderitemconditions()", ex.Message);

                            }
                        }
                    }
                    if (File.Exists(Folder_itemconditionspath))
                    {
                        var doc2 = XDocument.Load(Folder_itemconditionspath);
                        IEnumerable<XElement> TaskFoldersettings = doc2.Descendants("Join");
                        foreach (XElement node in TaskFoldersettings)
                        {
                            try
                            {
                                var Key = node.Element("property").Value;
                                var condition = node.Element("condition").Value;
                                var valuetxt = node.Element("value").Value;
                                var includeval = bool.Parse(node.Element("exclude").Value);
                                var lvItemKey = string.Format("{0}{1}{2}", Key, condition, valuetxt);

                                switch (Key.ToLower())
                                {
                                    case "received":
                                    case "sent":
                                    case "created":
                                    case "modified":
                                        IEnumerable<DataGridViewRow> rows = dgvDateConditions.Rows.Cast<DataGridViewRow>().Where(r => r.Tag.ToString() == lvItemKey);
                                        if (rows.ToList().Count == 0)
                                        {
                                            int num = dgvDateConditions.Rows.Add(Key, condition, valuetxt, includeval, imageListConditions.Images[1]);
                                            dgvDateConditions.Rows[num].Tag = lvItemKey;
                                        }
                                        break;
                                    case "subject":
                                    case "body":
                                        IEnumerable<DataGridViewRow> Subjectrows = dgvContentConditions.Rows.Cast<DataGridViewRow>().Where(r => r.Tag.ToString() == lvItemKey);
                                        if (Subjectrows.ToList().Count == 0)
                                        {
                                            int num = dgvContentConditions.Rows.Add(Key, condition, valuetxt, includeval, imageListConditions.Images[1]);
                                            dgvContentConditions.Rows[num].Tag = lvItemKey;
                                        }
                                        break;
                                    case "from":
                                    case "to":
                                    case "cc":
                                        IEnumerable<DataGridViewRow> Addressrows = dgvRecipientConditions.Rows.Cast<DataGridViewRow>().Where(r => r.Tag.ToString() == lvItemKey);
                                        if (Addressrows.ToList().Count == 0)
                                        {
                                            int num = dgvRecipientConditions.Rows.Add(Key, condition, valuetxt, includeval, imageListConditions.Images[1]);
                                            dgvRecipientConditions.Rows[num].Tag = lvItemKey;
                                        }
                                        break;
                                    case "categories":
                                    case "read or unread":
                                    case "hasattachments":
                                    case "importance":
                                    case "size":
                                        IEnumerable<DataGridViewRow> OtherSettingsrows = dgvOtherConditions.Rows.Cast<DataGridViewRow>().Where(r => r.Tag.ToString() == lvItemKey);
                                        if (OtherSettingsrows.ToList().Count == 0)
                                        {
                                            int num = dgvOtherConditions.Rows.Add(Key, condition, valuetxt, includeval, imageListConditions.Images[1]);
                                            dgvOtherConditions.Rows[num].Tag = lvItemKey;
                                        }
                                        break;
                                }
                            }
                            catch (Exception ex)
                            {
                                Logger.ConnectorEngine.WriteToLog("ExchangeCOnnector", "LoadEditFolderItemCOnditions_itemconditionspath()", ex.Message);

                            }
                        }
                    }
                }


            }
            catch (Exception ex)
            {
                Logger.ConnectorEngine.WriteToLog("ExchangeCOnnector", "LoadEditFolderItemCOnditions_itemconditionspath()", ex.Message);
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void InboxChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkInbox.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void DraftsChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkDrafts.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void SentItemsChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkSentItems.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void DeletedItemsChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkDeletedItems.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void ContactsChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkContacts.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void TasksChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkTasks.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void CalendarChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkCalendar.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void JournalChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkJournal.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to keep the message folders option in step with the single folder options.
        /// </summary>
        private void CustomChkbox_CheckdChanged(object sender, EventArgs e)
        {
            if (!chkCustom.Checked)
            {
                chkAllItems.CheckedChanged -= new EventHandler(chkSelectAll_CheckedChanged);
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += new EventHandler(chkSelectAll_CheckedChanged);
            }
            if (chkInbox.Checked && chkDrafts.Checked &&
                chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked
                && chkTasks.Checked && chkCalendar.Checked && chkJournal.Checked && chkCustom.Checked &&
                chkOthers.Checked)
            {
                chkAllItems.Checked = true;
            }
        }

        /// <summary>
        /// This function is used to get the logical opertor used to filter mail items.
        /// </summary>
        /// <returns>LogicalOperator</returns>
        private LogicalOperator GetLogicalOperator()
        {
            if (rdItm_And.Checked)
            {
                return LogicalOperator.And;
            }
            else
            {
                return LogicalOperator.Or;
            }
        }
    }
}
