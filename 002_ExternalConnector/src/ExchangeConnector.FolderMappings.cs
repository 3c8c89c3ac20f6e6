using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Net;
using System.Windows.Forms;
using System.IO;
using System.Xml.Linq;
using Microsoft.Exchange.WebServices.Data;
using SP = Microsoft.SharePoint.Client;

namespace ExternalConnector
{
    public partial class ExchangeConnector : Form
    {
        private void LoadItemConditions(object sender, EventArgs e)
        {
            dgvDateConditions.Rows.Clear();
            dgvRecipientConditions.Rows.Clear();
            dgvOtherConditions.Rows.Clear();
            dgvContentConditions.Rows.Clear();

            string itemConditionsFile = string.Format("{0}\\{1}\\{2}\\{3}.xml", logFolder, "FilterTemplates", cmbItemConditionTemplate.Text, "ItemConditions");
            if (File.Exists(itemConditionsFile))
            {
                XDocument xDoc = XDocument.Load(itemConditionsFile);
                var itemconditions = xDoc.Descendants("Join");
                foreach (XElement itemcondition in itemconditions)
                {
                    try
                    {
                        string property = itemcondition.Element("property").Value;
                        string condition = itemcondition.Element("condition").Value;
                        string value = itemcondition.Element("value").Value;
                        bool isExcluded = bool.Parse(itemcondition.Element("exclude").Value);
                        string lvItemKey = string.Format("{0}{1}{2}", property, condition, value);

                        DataGridView conditionGrid = null;
                        switch (property.ToLower())
                        {
                            case "received":
                            case "sent":
                            case "created":
                            case "modified":
                                conditionGrid = dgvDateConditions;
                                break;
                            case "subject":
                            case "body":
                                conditionGrid = dgvContentConditions;
                                break;
                            case "from":
                            case "to":
                            case "cc":
                                conditionGrid = dgvRecipientConditions;
                                break;
                            case "categories":
                            case "read or unread":
                            case "hasattachments":
                            case "importance":
                            case "size":
                                conditionGrid = dgvOtherConditions;
                                break;
                        }

                        if (conditionGrid != null)
                        {
                            var existingRows = conditionGrid.Rows.Cast<DataGridViewRow>().Where(row => Convert.ToString(row.Tag) == lvItemKey);
                            if (existingRows.ToList().Count == 0)
                            {
                                int rowIndex = conditionGrid.Rows.Add(property, condition, value, isExcluded, imageListConditions.Images[1]);
                                conditionGrid.Rows[rowIndex].Tag = lvItemKey;
                            }
                        }
                    }
                    catch (Exception ee)
                    {
                        Logger.GetInstance().WriteToLog("Exchangeconnector", "fldsvalidation_mappeditemconditions_foreach()", ee.Message);
                    }
                }
            }
        }

        private void FolderTypesOption_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbFolderTypes.Checked)
            {
                cmbFolderSelection.SelectedIndex = 0;
            }
        }

        private void CheckedFoldersOption_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbAvailableFolders.Checked)
            {
                cmbFolderSelection.SelectedIndex = 1;
            }
        }

        private void LoadFolderMappings(SP.ListCollection lists)
        {
            try
            {
                drpMultiList.DataSource = null;
                cmbFolders.DataSource = null;
                drpMultiList.Items.Clear();
                cmbFolders.Items.Clear();

                List<string> listTitles = new List<string>();
                foreach (SP.List list in lists)
                {
                    if (rdbListsAndLibraries.Checked)
                    {
                        if ((list.BaseTemplate == 100 || list.BaseTemplate == 104 || list.BaseTemplate == 101 || list.BaseTemplate == 105 || list.BaseTemplate == 107 || list.BaseTemplate == 106 || list.BaseTemplate == 171) && list.BaseTemplate != 600 && !list.Hidden && !list.IsApplicationList)
                        {
                            listTitles.Add(list.Title);
                        }
                    }
                    else if (rdbLists.Checked)
                    {
                        if ((list.BaseTemplate == 100 || list.BaseTemplate == 104 || list.BaseTemplate == 105 || list.BaseTemplate == 107 || list.BaseTemplate == 106 || list.BaseTemplate == 171) && list.BaseTemplate != 600 && !list.Hidden && !list.IsApplicationList)
                        {
                            listTitles.Add(list.Title);
                        }
                    }
                    else if (rdbLibraries.Checked)
                    {
                        if (list.BaseTemplate == 101 && list.BaseTemplate != 600 && !list.Hidden && !list.IsApplicationList)
                        {
                            listTitles.Add(list.Title);
                        }
                    }
                }

                foreach (string title in listTitles)
                {
                    drpMultiList.Items.Add(title);
                }
                if (drpMultiList.Items.Count > 0)
                {
                    drpMultiList.SelectedIndex = 0;
                }

                if (cmbFolderSelection.SelectedIndex == 0)
                {
                    foreach (string folderType in folderTypesSelected)
                    {
                        try
                        {
                            if (!folderType.Contains("recursive"))
                            {
                                cmbFolders.Items.Add(folderType);
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("exchangeconnector", "loadfoldermappings_folderTypesSelected", ex.Message);
                        }
                    }
                    if (cmbFolders.Items.Count > 0)
                    {
                        cmbFolders.SelectedIndex = 0;
                    }
                }
                else if (cmbFolderSelection.SelectedIndex == 1)
                {
                    Dictionary<string, string> folderNames = new Dictionary<string, string>();
                    foreach (string checkedNode in checkedNodes)
                    {
                        try
                        {
                            if (checkedNode.Contains('|'))
                            {
                                string[] nodeParts = checkedNode.Split('|');
                                bool canImpersonate = CanImpersonate(Service, nodeParts[1]);
                                if (canImpersonate)
                                {
                                    Service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, nodeParts[1]);
                                }
                                else
                                {
                                    Service.ImpersonatedUserId = null;
                                }
                                Folder folder = Folder.Bind(Service, new FolderId(nodeParts[0]));
                                folderNames.Add(checkedNode, string.Format("{0} | {1}", folder.DisplayName, nodeParts[1]));
                            }
                            else
                            {
                                Service.ImpersonatedUserId = null;
                                Folder folder = Folder.Bind(Service, new FolderId(checkedNode));
                                folderNames.Add(checkedNode, string.Format("{0}", folder.DisplayName));
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("exchangeconnector", "loadfoldermappings_checkedNodes", ex.Message);
                        }
                    }
                    cmbFolders.DataSource = new BindingSource(folderNames, null);
                    cmbFolders.DisplayMember = "Value";
                    cmbFolders.ValueMember = "Key";
                }

                if (cmbFolders.Items.Count > 0)
                {
                    cmbFolders.SelectedIndex = 0;
                }
                if (isEditMode)
                {
                    LoadSavedMappings(treeSelectedNode);
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("ExchangeConnector", "LoadFolderMappings", ex.Message);
            }
        }

        private void LoadNewListMappings()
        {
            SP.ClientContext context = new SP.ClientContext(txtSharePointSiteUrl.Text);
            gridColumnMapping.Columns.Clear();

            if (cmbAuthenticationType.SelectedIndex == 3)
            {
                context.ExecutingWebRequest += (object requestSender, SP.WebRequestEventArgs requestArgs) =>
                {
                    requestArgs.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                    requestArgs.WebRequestExecutor.WebRequest.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                    foreach (Cookie cookie in coll)
                    {
                        requestArgs.WebRequestExecutor.WebRequest.CookieContainer.Add(cookie);
                    }
                };
            }
            else if (cmbAuthenticationType.SelectedIndex == 2)
            {
                SecureString securePassword = new SecureString();
                foreach (char c in txtSharePointPassword.Text.Trim())
                {
                    securePassword.AppendChar(c);
                }
                context.Credentials = new SP.SharePointOnlineCredentials(cmbSharePointUserName.Text.Trim(), securePassword);
            }
            else if (cmbAuthenticationType.SelectedIndex == 1)
            {
                context.AuthenticationMode = SP.ClientAuthenticationMode.FormsAuthentication;
                context.FormsAuthenticationLoginInfo = new SP.FormsAuthenticationLoginInfo(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
            }
            else if (cmbAuthenticationType.SelectedIndex == 0)
            {
                if (txtSharePointPassword.Text == "StoredCredentials")
                {
                    context.Credentials = CredentialCache.DefaultCredentials;
                }
                else
                {
                    if (cmbSharePointUserName.Text.Trim().Contains("\\"))
                    {
                        string[] domainUser = cmbSharePointUserName.Text.Trim().Split('\\');
                        context.Credentials = new NetworkCredential(domainUser[1], txtSharePointPassword.Text.Trim(), domainUser[0]);
                    }
                    else
                    {
                        context.Credentials = new NetworkCredential(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                    }
                    ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificate;
                    try
                    {
                        context.ExecutingWebRequest += (object objsender, SP.WebRequestEventArgs obje) =>
                        {
                            obje.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
                        };
                    }
                    catch (Exception ex)
                    {
                        Logger.GetInstance().WriteToLog("ExchangeConnector", "loadMappings()", ex.Message);
                    }

                    ProfileManager profileManager = new ProfileManager();
                    string[] profiles = profileManager.GetProfiles();
                    if (!profileManager.IsProfileExists(cmbSharePointUserName.Text.Trim()))
                    {
                        try
                        {
                            profileManager.AddProfile(cmbSharePointUserName.Text.Trim(), txtSharePointPassword.Text.Trim());
                        }
                        catch (Exception ex)
                        {
                            Logger.GetInstance().WriteToLog("LoadMappings", "LoadMappings_AddProfile", ex.Message + " User: " + cmbSharePointUserName.Text);
                        }
                    }
                }
            }

            SP.ListCollection lists = context.Web.Lists;
            context.Load(lists);
            context.ExecuteQuery();

            DataGridViewTextBoxColumn spColumn = new DataGridViewTextBoxColumn();
            DataGridViewComboBoxColumn spColumnType = new DataGridViewComboBoxColumn();
            DataGridViewComboBoxColumn dbColumn = new DataGridViewComboBoxColumn();
            DataGridViewCheckBoxColumn referenceColumn = new DataGridViewCheckBoxColumn();

            spColumn.HeaderText = "SharePoint List Columns";
            spColumnType.HeaderText = "Field Type";
            dbColumn.HeaderText = "Mail Item Properties";
            referenceColumn.HeaderText = "Reference column";
            spColumn.Name = "SPColumn";
            spColumnType.Name = "SPColumnType";
            dbColumn.Name = "DBColumn";

            List<string> mailItemProperties = new List<string>();
            List<string> columnTypes = new List<string>();
            columnTypes.AddRange(new string[] { "Single line of text", "Multiple line of text", "Number", "Date and Time", "Yes/No", "Person or Group" });
            mailItemProperties.AddRange(new string[]
            {
                "From (System.String)",
                "To (System.String)",
                "Cc (System.String)",
                "Body (System.String)",
                "Subject (System.String)",
                "DateTimeReceived (System.String)",
                "DateTimeSent (System.String)",
                "ItemSize (System.String)",
                "End Time (System.String)",
                "Location (System.String)",
                "Organizer (System.String)",
                "Start Time (System.String)",
                "All Day Event (System.String)",
                "Recurrence (System.String)",
                "ToRecipients (System.String)",
                "CcRecipients (System.String)",
                "BccRecipients (System.String)",
                "First Name (System.String)",
                "Full Name (System.String)",
                "Last Name (System.String)",
                "Business Phone (System.String)",
                "Home Phone (System.String)",
                "Mobile Number (System.String)",
                "Fax Number (System.String)",
                "Company (System.String)",
                "Job Title (System.String)",
                "Address (System.String)",
                "Email Address (System.String)",
                "CompleteDate (System.String)",
                "Contacts (System.String)",
                "DueDate (System.String)",
                "% Complete (System.String)",
                "StartDate (System.String)",
                "Task Status (System.String)"
            });

            foreach (string mailItemProperty in mailItemProperties)
            {
                try
                {
                    dbColumn.Items.Add(mailItemProperty);
                }
                catch (Exception ex)
                {
                    Logger.GetInstance().WriteToLog("NewList_DbColumns", "NewList_DbCOlumnsAdd", ex.Message + " Column: " + mailItemProperty);
                }
            }
            foreach (string columnType in columnTypes)
            {
                try
                {
                    spColumnType.Items.Add(columnType);
                }
                catch (Exception ex)
                {
                    Logger.GetInstance().WriteToLog("Exchangeconnector", "loadmappings_lstcolumntypes", ex.Message);
                }
            }

            gridColumnMapping.Columns.Add(spColumn);
            gridColumnMapping.Columns.Add(spColumnType);
            gridColumnMapping.Columns.Add(dbColumn);
            gridColumnMapping.Columns.Add(referenceColumn);
            spColumn.Width = 180;
            spColumnType.Width = 150;
            dbColumn.Width = 200;
            referenceColumn.Width = 100;
            referenceColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
        }

        private void FolderList_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                parentListView = "folder";
                ListViewItem draggedItem = (ListViewItem)e.Item;
                if (draggedItem.Tag != null)
                {
                    folderIdTag = draggedItem.Tag.ToString();
                }
                parentListItemIndex = draggedItem.Index;
                this.DoDragDrop(draggedItem.Text, DragDropEffects.Move);
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("MainForm", "sourcetabletree_ItemDrag()", ex.Message);
            }
        }

        private void FolderList_DragEnter(object sender, DragEventArgs e)
        {
            try
            {
                if (e.Data.GetDataPresent(typeof(string)))
                {
                    e.Effect = DragDropEffects.Move;
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("MainForm", "addedtabletree_DragEnter()", ex.Message);
            }
        }

        private void List_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                parentListView = "list";
                ListViewItem draggedItem = (ListViewItem)e.Item;
                parentListItemIndex = draggedItem.Index;
                this.DoDragDrop(draggedItem.Text, DragDropEffects.Move);
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("MainForm", "sourcetabletree_ItemDrag()", ex.Message);
            }
        }

        private void ReverseList_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                parentListView = "reverse";
                ListViewItem draggedItem = (ListViewItem)e.Item;
                parentListItemIndex = draggedItem.Index;
                this.DoDragDrop(draggedItem.Text, DragDropEffects.Move);
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("MainForm", "sourcetabletree_ItemDrag()", ex.Message);
            }
        }

        private void List_DragEnter(object sender, DragEventArgs e)
        {
            try
            {
                if (e.Data.GetDataPresent(typeof(string)))
                {
                    e.Effect = DragDropEffects.Move;
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("MainForm", "addedtabletree_DragEnter()", ex.Message);
            }
        }

        private void ReverseList_DragEnter(object sender, DragEventArgs e)
        {
            try
            {
                if (e.Data.GetDataPresent(typeof(string)))
                {
                    e.Effect = DragDropEffects.Move;
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog("MainForm", "addedtabletree_DragEnter()", ex.Message);
            }
        }

        private void OnEventIgnored(object sender, EventArgs e)
        {
        }
    }
}
