/*
 * The members the other pieces of ExchangeConnector call but that stand nowhere under the called
 * name: the wizard's state under its several names, the helpers called under other names (each
 * forwards to the one that exists), and the few the code needs that exist nowhere.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using System.Xml.Linq;
using AdvancedDataGridView;
using ExchangeMailExtractor;
using Microsoft.Exchange.WebServices.Data;
using Pelvera.Windows.Application.Schedule;
using SP = Microsoft.SharePoint.Client;

namespace ExternalConnector
{
    public partial class ExchangeConnector
    {
        public delegate void UpdateCallback();

        #region State under its several names
        private bool multipleList;
        private List<string> checkedNodes = new List<string>();
        private bool isSpecificFoldersLoaded;
        private ProcessStatus processStatus;
        private TreeNode treeViewNode;
        private string treeViewFolder = string.Empty;
        private string selectedNodeName = string.Empty;
        private bool eDc9qZ;
        private bool buttonUpdated;
        private bool MultipleUsers { get { return buttonUpdated; } }
        /// <summary>The recipients (e-mail, name) whose mailbox folders GetMsgFolders lists.</summary>
        private Dictionary<string, string> DestinationFolders { get { return mailboxdict; } }
        private List<ColumnMapping> multiListMapping = new List<ColumnMapping>();
        private List<string> multiListColumnItems = new List<string>();
        private List<string> multiFolderColumnItems = new List<string>();
        private string parentListView = string.Empty;
        private string folderIdTag = string.Empty;
        private int parentListItemIndex;
        private string selectedMonths = string.Empty;
        private List<ColumnMappingDetails> columnMappingDetailsList = new List<ColumnMappingDetails>();
        private List<ColumnMappingDetails> MultipleMappingCollection { get { return columnMappingDetailsList; } set { columnMappingDetailsList = value; } }
        private List<FolderAttributeCollection> folderDetails { get { return folderAttributeCollection; } set { folderAttributeCollection = value; } }
        private List<FolderAttributeCollection> FolderattributevaluesCol { get { return folderAttributeCollection; } }
        private List<FolderAttributeCollection> FolderAttributes { get { return folderAttributeCollection; } }
        private List<FolderAttributeCollection> AttributesChecked { get { return folderAttributeCollection; } }
        /// <summary>The folder a run-now task is written to; ScheduleTaskCreation writes to TaskSettings.</summary>
        private string taskFolderName = "RunnowTasks";
        private ScheduleTaskCredentials scheduleCredentials;
        #endregion

        #region Helpers called under other names
        private bool ValidateTab(int tabindex) { return fldsValidation(tabindex); }
        private ExchangeVersion GetExhangeServerVersion(string version) { return GetExchangeVersion(version); }
        private static WebProxy GetWebProxy() { return setProxy(); }
        private static WebProxy GetProxy() { return setProxy(); }
        private bool HasAccessToMailBox(ExchangeService service, string smtpAddress) { return TestImpersonation(service, smtpAddress); }
        private bool CanImpersonate(ExchangeService service, string smtpAddress) { return TestImpersonation(service, smtpAddress); }
        private void AddFolderToTree(TreeNode node, string[] folderPath, folderCollection folder, string smtpAddress) { AddExchangePublicNodes(node, folderPath, folder, smtpAddress); }
        private void CheckAllChild_Nodes(TreeNode node, bool isChecked) { checkAllChildNodes(node, isChecked); }
        private void SubFolder(TreeNode node, ref List<string> folderIds) { GetSubNodeTagsonChecked(node, ref folderIds); }
        private void Reloadchildnodes(TreeNode node, ref List<string> folderIds) { GetSubEditNodeTagsonChecked(node, ref folderIds); }
        private void GetPublicFOlderStructure() { GetFolderbyTypes(); }
        private SP.ClientContext GetClientContext() { return GetContext(); }
        private string getColumnTypeName(string type) { return fieldTypesMapping(type); }
        private void createNewList(string listName) { LstCreate_RunScheduledOperation(listName); }
        private GetXmlDetails GetXmlDetailsInfo(string taskName) { return PopulateTaskDetails(taskName); }
        private void LoadEditTaskSettings() { LoadEditFolderItemConditions(); }
        private void SetEditMapping(string taskName) { LoadMapping(taskName); }
        private void LoadSavedMappings(string taskName) { LoadMapping(taskName); }
        private bool LoadOnlineAdUsersNew() { return ConstructADQuery(); }
        private string getItemFilterSettings() { return GetLogicalOperator().ToString().ToLower(); }
        private void fndLsts(SP.ListCollection lists) { LoadFolderMappings(lists); }
        private void OverWritePopulateTaskDetails(string overwrite) { DuplicateSetting(overwrite); }
        private void LoadSchduleCheckBoxForEdit(GetScheduleDetails schedule) { ScheduleDetailsEdit(schedule); }
        private void GetAllFolders() { LoadTreeViewNew(); }

        private static bool ValidateServerCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(Convert.ToString(sender)); }
        private static bool RemoteCertificateValidationCallback(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender, certificate, chain, errors); }
        private static bool spsRemoteCertificateValidationCallback(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender, certificate, chain, errors); }
        private static bool MyRemoteCertificateValidationCallback(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors) { return ValidateServerCertificate(sender, certificate, chain, errors); }

        public static CookieCollection GetAuthenticatedCookies(string targetSiteUrl, string loginPageUrl, Form parentWindow, bool isSecondAttempt)
        {
            using (ClaimsWebAuth claimsWebAuth = new ClaimsWebAuth(targetSiteUrl, loginPageUrl))
            {
                return parentWindow == null ? claimsWebAuth.Show(isSecondAttempt) : claimsWebAuth.Show(parentWindow, isSecondAttempt);
            }
        }

        public static CookieCollection GetAuthenticatedCookies(string url)
        {
            using (ClaimsWebAuth claimsWebAuth = new ClaimsWebAuth())
            {
                return claimsWebAuth.ExtractAuthCookiesFromUrl(url);
            }
        }
        #endregion

        #region Written for the wizard
        /// <summary>Shows a tab: its banner, and the grids built from the choices of the tabs before it.</summary>
        private void ShowTab(int tabIndex)
        {
            bannertext(tabIndex);
            try
            {
                if (tabIndex == 3)
                {
                    string folders = rdbFolderTypes.Checked + "|" + string.Join(",", rdbFolderTypes.Checked ? folderTypesSelected ?? new List<string>() : checkedNodes);
                    if (!Equals(tvwFolderAttributes.Tag, folders))
                    {
                        LoadFolderAttributes();
                        tvwFolderAttributes.Tag = folders;
                    }
                }
                else if (tabIndex == 10)
                {
                    string list = string.Join("|", txtSharePointSiteUrl.Text, Cmb_LName.Text, rdbNewList.Checked, cmbListTemplate.Text, string.Join(",", folderAttributeCollection.Select(a => a.folderAttribute)));
                    if (gridColumnMapping.Columns.Count == 0 || !Equals(gridColumnMapping.Tag, list))
                    {
                        LoadMappings();
                        gridColumnMapping.Tag = list;
                    }
                }
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("ExchangeConnector", "ShowTab", ex.Message);
            }
        }

        /// <summary>Folder tab: folder types from the checked type boxes, or the checked folders of the tree.</summary>
        private bool ValidateMailboxFolders()
        {
            if (!rdbFolderTypes.Checked)
            {
                return RadioBtnChecked();
            }
            folderTypesSelected = new List<string>();
            foreach (CheckBox folderType in new CheckBox[] { chkAllPublicFolders, chkPublicFoldersRecursive, chkAllItems, chkMessageFoldersRecursive, chkInbox, chkDrafts, chkSentItems, chkDeletedItems, chkContacts, chkTasks, chkCalendar, chkJournal, chkCustom, chkOthers })
            {
                if (folderType.Checked)
                {
                    folderTypesSelected.Add(folderType.Tag.ToString());
                }
            }
            if (folderTypesSelected.Count == 0)
            {
                MessageBox.Show("Select atleast one folder type to proceed", "Folder Type", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
            return true;
        }

        /// <summary>"All message folders" checks or clears every message folder type.</summary>
        private void chkSelectAll_CheckedChanged(object sender, EventArgs e)
        {
            foreach (CheckBox folderType in new CheckBox[] { chkInbox, chkDrafts, chkSentItems, chkDeletedItems, chkContacts, chkTasks, chkCalendar, chkJournal, chkCustom, chkOthers })
            {
                folderType.Checked = chkAllItems.Checked;
            }
        }

        /// <summary>Folders change the item properties to map: the single-list grid is built again when next shown.</summary>
        private void ResetListMappings()
        {
            gridColumnMapping.Columns.Clear();
            gridColumnMapping.Tag = null;
        }

        /// <summary>Keeps the folder-to-list mappings of the tree grid, which LoadMapping shows again once the grid is emptied.</summary>
        private void SaveColumnMappings()
        {
            if (!multipleList)
            {
                return;
            }
            columnMappingDetailsList = new List<ColumnMappingDetails>();
            foreach (TreeGridNode folderNode in tgvMultiListMapping.Nodes)
            {
                ColumnMappingDetails mapping = new ColumnMappingDetails();
                mapping.fldName = Convert.ToString(folderNode.Tag);
                mapping.fldStringName = Convert.ToString(folderNode.Cells[0].Value);
                mapping.lstName = Convert.ToString(folderNode.Cells[1].Value);
                mapping.mappingDetails = new List<ColumnMapping>();
                foreach (TreeGridNode columnNode in folderNode.Nodes)
                {
                    ColumnMapping column = new ColumnMapping();
                    column.dbColumn = Convert.ToString(columnNode.Cells[0].Value);
                    column.listColumn = Convert.ToString(columnNode.Cells[1].Value);
                    column.refColumn = Convert.ToString(columnNode.Cells[2].Value);
                    mapping.mappingDetails.Add(column);
                }
                columnMappingDetailsList.Add(mapping);
            }
        }

        /// <summary>A Person or Group column takes a user: only a mail address property may fill it.</summary>
        private string fldAdUser()
        {
            string[] addressProperties = { "From", "To", "Cc", "ToRecipients", "CcRecipients", "BccRecipients", "Organizer", "Owner", "Email Address" };
            bool newList = gridColumnMapping.Columns.Count == 4;
            foreach (DataGridViewRow row in gridColumnMapping.Rows)
            {
                string column = Convert.ToString(row.Cells[0].Value);
                string type = newList ? Convert.ToString(row.Cells[1].Value) : column;
                string property = Convert.ToString(row.Cells[newList ? 2 : 1].Value);
                bool person = newList ? type == "Person or Group" : type.EndsWith("(User)") || type.EndsWith("(UserMulti)");
                if (person && property != string.Empty && !addressProperties.Contains(property.Split('(')[0].Trim()))
                {
                    return string.Format("The column {0} holds users: map it to an address property (From, To, Cc, Organizer ...)", column);
                }
            }
            return string.Empty;
        }

        /// <summary>User name and password are asked for every SharePoint sign-in but the federated one.</summary>
        private void LoadSPlistsAuthentication(int authenticationType)
        {
            cmbSharePointUserName.Enabled = authenticationType != 3;
            txtSharePointPassword.Enabled = authenticationType != 3;
        }

        /// <summary>The folder tab of the list: its root folder ("root") and the folders below it.</summary>
        private void LoadTreeViewNew()
        {
            tvTargetFolders.Nodes.Clear();
            TreeNode root = tvTargetFolders.Nodes.Add("root", rdbNewList.Checked ? Txt_thDstName.Text.Trim() : Cmb_LName.Text.Trim());
            if (rdbExistingList.Checked)
            {
                LoadSubFolders(root, root.Name);
            }
            root.Expand();
            TreeNode[] saved = isEditMode && taskDetails != null ? tvTargetFolders.Nodes.Find(taskDetails.TargetFolderPath ?? string.Empty, true) : new TreeNode[0];
            tvTargetFolders.SelectedNode = saved.Length > 0 ? saved[0] : root;
        }

        /// <summary>Fills a node with the folders below the list folder it stands for (its server-relative URL, or "root").</summary>
        private void LoadSubFolders(TreeNode node, string folderUrl)
        {
            try
            {
                SP.ClientContext context = GetContext();
                SP.Folder folder = context.Web.Lists.GetByTitle(Cmb_LName.Text.Trim()).RootFolder;
                context.Load(folder);
                context.ExecuteQuery();
                if (folderUrl != "root")
                {
                    folder = FindListFolder(context, folder, folderUrl) ?? folder;
                }
                node.Nodes.Clear();
                AddListFolders(context, node, folder);
            }
            catch (Exception ex)
            {
                _Log.WriteToLog("ExchangeConnector", "LoadSubFolders", ex.Message);
            }
        }

        private static void AddListFolders(SP.ClientContext context, TreeNode node, SP.Folder folder)
        {
            context.Load(folder.Folders);
            context.ExecuteQuery();
            foreach (SP.Folder subFolder in folder.Folders)
            {
                string name = subFolder.ServerRelativeUrl.Substring(subFolder.ServerRelativeUrl.LastIndexOf('/') + 1);
                if (name != "Forms")
                {
                    AddListFolders(context, node.Nodes.Add(subFolder.ServerRelativeUrl, name), subFolder);
                }
            }
        }

        private static SP.Folder FindListFolder(SP.ClientContext context, SP.Folder folder, string folderUrl)
        {
            context.Load(folder.Folders);
            context.ExecuteQuery();
            foreach (SP.Folder subFolder in folder.Folders)
            {
                if (string.Equals(subFolder.ServerRelativeUrl, folderUrl, StringComparison.OrdinalIgnoreCase))
                {
                    return subFolder;
                }
                if (folderUrl.StartsWith(subFolder.ServerRelativeUrl + "/", StringComparison.OrdinalIgnoreCase))
                {
                    return FindListFolder(context, subFolder, folderUrl);
                }
            }
            return null;
        }

        /// <summary>
        /// Saves the connection as a scheduled task: asks the account the task runs as, writes the task's
        /// files to TaskSettings\&lt;name&gt;\ (the files a run-now task has) and registers the schedule.
        /// </summary>
        public void ScheduleTaskCreation()
        {
            scheduleCredentials = new ScheduleTaskCredentials();
            scheduleCredentials.StartPosition = FormStartPosition.CenterScreen;
            if (scheduleCredentials.ShowDialog() != DialogResult.OK)
            {
                return;
            }
            taskFolderName = "TaskSettings";
            try
            {
                TempTaskCreation();
            }
            finally
            {
                taskFolderName = "RunnowTasks";
            }
        }

        /// <summary>TempTaskCreation's end for a scheduled task: registers it and writes ScheduleDetails.xml.</summary>
        private void RegisterScheduledTask(string taskName)
        {
            ScheduleTaskSettings schedule = CreateSchedule(taskName, scheduleCredentials.taskUser, scheduleCredentials.taskPass);
            ScheduleSettingsXml(schedule);
            _Log.WriteToLog("ExchangeConnector", "ScheduleTaskCreation()", "Task " + taskName + " is scheduled");
            Close();
        }
        #endregion
    }
}
