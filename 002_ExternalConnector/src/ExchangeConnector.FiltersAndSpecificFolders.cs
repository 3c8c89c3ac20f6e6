namespace ExternalConnector
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Windows.Forms;
    using Microsoft.Exchange.WebServices.Data;

    public partial class ExchangeConnector : Form
    {
        #region Events Related

        # region ExchangeConnector Events

        // Select or unselect all items when the first item is checked
        private void tvAllTypes_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            CheckedListBox chkboxList = (CheckedListBox)sender;
            if (e.Index == 0)
            {
                chkboxList.ItemCheck -= tvAllTypes_ItemCheck;
                CheckItems(chkboxList, e.NewValue == CheckState.Checked);
                chkboxList.ItemCheck += tvAllTypes_ItemCheck;
            }
        }

        // Check or uncheck all check boxes
        private void CheckItems(CheckedListBox chkboxList, bool isChecked)
        {
            for (int i = 0; i <= chkboxList.Items.Count - 1; i++)
            {
                chkboxList.SetItemChecked(i, isChecked);
            }
        }

        // Expand the entire tree
        private void treeViewExchangeStructure_BeforeCheck(object sender, EventArgs e)
        {
            tvwFolderAttributes.Dock = DockStyle.Fill;
            tvwFolderAttributes.ExpandAll();
        }

        private void treeViewExchangeStructure_AfterCheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (e.Action != TreeViewAction.Unknown)
                {
                    if (e.Node.Nodes.Count > 0)
                    {
                        CheckAllChild_Nodes(e.Node, e.Node.Checked);
                    }
                }
            }
            catch (Exception er)
            {
                new DefaultSettings().WriteToLog("ExchangeConnector", "tvexchangestructure_aftercheck", er.Message);
            }
        }

        private void treeListAllTypes_AfterCheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (e.Node != null)
                {
                    if (e.Node.Nodes.Count > 0)
                    {
                        CheckAllChild_Nodes(e.Node, e.Node.Checked);
                    }
                }
            }
            catch (Exception er)
            {
                new DefaultSettings().WriteToLog("ExchangeConnector", "treeListAllTypes_AfterCheck", er.Message);
            }
        }

        private void rdbServer_CheckedChanged(object sender, EventArgs e)
        {
            grpActiveDirectory.Visible = true;
            lblExchangeVersion.Visible = true;
            cmbExchangeVersion.Visible = true;
            lblExchangeServer.Visible = true;
            txtExchangeServerName.Visible = true;
            cmbExchangeUserName.Text = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
            txtExchangePassword.Text = "storedcredentials";
            lblUserNameHint.Text = "(contoso\\johndoe)";
            if (rdbExchangeOnline.Checked)
            {
                grpActiveDirectory.Visible = false;
                lblExchangeVersion.Visible = false;
                cmbExchangeVersion.Visible = false;
                lblExchangeServer.Visible = false;
                txtExchangeServerName.Visible = false;
                cmbExchangeUserName.Text = "";
                txtExchangePassword.Text = "";
                lblUserNameHint.Text = "(user@company.onmicrosoft.com)";
            }
        }

        #region Date Ranges
        private void btndaterange_Click(object sender, EventArgs e)
        {
            DateRangeFilter dateRangeFilter = new DateRangeFilter();
            DialogResult result = dateRangeFilter.ShowDialog();
            dateRangeFilter.Dispose();

            if (result == DialogResult.OK)
            {
                foreach (DateRangeFilter.RowMapping oRow in DateRangeFilter.dgRowCollection)
                {
                    try
                    {
                        string lvItemKey = string.Format("{0}{1}{2}", oRow.itemFieldValue,oRow.itemoperatorValue, oRow.advValue);
                        IEnumerable<DataGridViewRow> query = from DataGridViewRow tb in dgvDateConditions.Rows.Cast<DataGridViewRow>() where tb.Tag.Equals(lvItemKey) select tb;

                        if (query.ToList().Count == 0)
                        {
                            int index = dgvDateConditions.Rows.Add(oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue, oRow.exclude, imageListConditions.Images[1]);
                            dgvDateConditions.Rows[index].Tag = lvItemKey;
                        }
                    }
                    catch (Exception er)
                    {
                        new DefaultSettings().WriteToLog("exchangeconnector", "btndaterange_click", er.Message);
                    }
                }
            }
        }

        private void btncontentfilter_Click(object sender, EventArgs e)
        {
            ContentFilter contentFilter = new ContentFilter();
            DialogResult result = contentFilter.ShowDialog();
            contentFilter.Dispose();

            if (result == DialogResult.OK)
            {
                foreach (ContentFilter.RowMapping oRow in ContentFilter.dgRowCollection)
                {
                    try
                    {
                        string lvItemKey = string.Format("{0}{1}{2}", oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue);
                        IEnumerable<DataGridViewRow> query = from DataGridViewRow tb in dgvContentConditions.Rows.Cast<DataGridViewRow>() where tb.Tag.Equals(lvItemKey) select tb;

                        if (query.ToList().Count == 0)
                        {
                            int index = dgvContentConditions.Rows.Add(oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue, oRow.exclude, imageListConditions.Images[1]);
                            dgvContentConditions.Rows[index].Tag = lvItemKey;
                        }
                    }
                    catch (Exception er)
                    {
                        new DefaultSettings().WriteToLog("exchangeconnector", "btndaterange_click", er.Message);
                    }
                }
            }
        }
        private void btnrecipientfilter_Click(object sender, EventArgs e)
        {
            RecipientFilter recipientFilter = new RecipientFilter(adusers);
            DialogResult result = recipientFilter.ShowDialog();
            recipientFilter.Dispose();

            if (result == DialogResult.OK)
            {
                foreach (RecipientFilter.RowMapping oRow in RecipientFilter.dgRowCollection)
                {
                    try
                    {
                        string lvItemKey = string.Format("{0}{1}{2}", oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue);
                        IEnumerable<DataGridViewRow> query = from DataGridViewRow tb in dgvRecipientConditions.Rows.Cast<DataGridViewRow>() where tb.Tag.Equals(lvItemKey) select tb;

                        if (query.ToList().Count == 0)
                        {
                            int index = dgvRecipientConditions.Rows.Add(oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue, oRow.exclude, imageListConditions.Images[1]);
                            dgvRecipientConditions.Rows[index].Tag = lvItemKey;
                        }
                    }
                    catch (Exception er)
                    {
                        new DefaultSettings().WriteToLog("exchangeconnector", "btndaterange_click", er.Message);
                    }
                }
            }
        }
        private void btnMessageheaderfilter_Click(object sender, EventArgs e)
        {
            HeaderFilter headerFilter = new HeaderFilter();
            DialogResult result = headerFilter.ShowDialog();
            headerFilter.Dispose();

            if (result == DialogResult.OK)
            {
                foreach (HeaderFilter.RowMapping oRow in HeaderFilter.dgRowCollection)
                {
                    try
                    {
                        string lvItemKey = string.Format("{0}{1}{2}", oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue);
                        IEnumerable<DataGridViewRow> query = from DataGridViewRow tb in dgvOtherConditions.Rows.Cast<DataGridViewRow>() where tb.Tag.Equals(lvItemKey) select tb;

                        if (query.ToList().Count == 0)
                        {
                            int index = dgvOtherConditions.Rows.Add(oRow.itemFieldValue, oRow.itemoperatorValue, oRow.advValue, oRow.exclude, imageListConditions.Images[1]);
                            dgvOtherConditions.Rows[index].Tag = lvItemKey;
                        }
                    }
                    catch (Exception er)
                    {
                        new DefaultSettings().WriteToLog("exchangeconnector", "btndaterange_click", er.Message);
                    }
                }
            }
        }

        private void dataGridView2_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dgvRecipientConditions.CurrentCell.ColumnIndex == 4 && dgvRecipientConditions.CurrentCell.RowIndex >= 0)
            {
                dgvRecipientConditions.Rows.Remove(dgvRecipientConditions.CurrentRow);
            }
        }

        private void dataGridView3_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dgvContentConditions.CurrentCell.ColumnIndex == 4 && dgvContentConditions.CurrentCell.RowIndex >= 0)
            {
                dgvContentConditions.Rows.Remove(dgvContentConditions.CurrentRow);
            }
        }

        private void dataGridView1_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dgvDateConditions.CurrentCell.ColumnIndex == 4 && dgvDateConditions.CurrentCell.RowIndex >= 0)
            {
                dgvDateConditions.Rows.Remove(dgvDateConditions.CurrentRow);
            }
        }

        private void dataGridView4_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dgvOtherConditions.CurrentCell.ColumnIndex == 4 && dgvOtherConditions.CurrentCell.RowIndex >= 0)
            {
                dgvOtherConditions.Rows.Remove(dgvOtherConditions.CurrentRow);
            }
        }

        #endregion

        #region Message Filter Events
        private void rdbGetAllWithoutFilter_CheckedChanged(object sender, EventArgs e)
        {
            pnlSaveTemplate.Enabled = false;
            cmbItemConditionTemplate.Enabled = false;
            btnFilterTemplate.Enabled = false;
            if (rdbSpecifyCriteria.Checked)
            {
                pnlSaveTemplate.Enabled = true;
            }

            if (rdbSavedSearch.Checked)
            {
                if (cmbItemConditionTemplate.Items.Count > 0 && cmbItemConditionTemplate.SelectedIndex == -1)
                {
                    cmbItemConditionTemplate.SelectedIndex = 0;
                }

                cmbItemConditionTemplate.Enabled = true;
                btnFilterTemplate.Enabled = true;
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            NewQueryName dateRangeFilter = new NewQueryName();
            dateRangeFilter.ShowDialog();
            SearchQueryName = dateRangeFilter.SearchQueryName;
            dateRangeFilter.Dispose();
        }
        #endregion

        #region EmailFilterEvents

        // Validates the Impersonation
        private bool TestImpersonation(ExchangeService service, string mlid)
        {
            try
            {
                // Connect to the mailbox via impersonation
                service.ImpersonatedUserId = new ImpersonatedUserId(ConnectingIdType.SmtpAddress, mlid);
                Folder testFolder = Folder.Bind(service, WellKnownFolderName.JunkEmail);
                return true;
            }
            catch
            {
                return false;
            }
        }

        private void rdbShowSpecificFolders_CheckedChanged(object sender, EventArgs e)
        {
            pnlFolderTree.Enabled = false;
            rdbAvailableFolders.Visible = true;

            if (chkShowSpecificFolders.Checked)
            {
                lstSpecificFolders.Items.Clear();
                pnlFolderTree.Enabled = true;
            }
            else
            {
                lstSpecificFolders.Items.Clear();
                rdbFolderTypes.Checked = true;
                rdbAvailableFolders.Visible = false;
                pnlFolderTree.Enabled = false;
            }
        }

        /// <summary>
        /// Load Specific Folders
        /// </summary>
        private void rdbSepcificFolders_Click(object sender, EventArgs e)
        {
            if (!bwLoadData.IsBusy)
            {
                bwLoadData.RunWorkerAsync();
            }
        }
        #endregion

        #region Email Folder Events
        private void rdbSpecificFolders_Checked(object sender, EventArgs e)
        {
            try
            {
                tvTargetFolders.Visible = false;
                btnRefreshSpecificFolders.Visible = false;

                if (rdoSpecificFolder.Checked)
                {
                    tvTargetFolders.Visible = true;
                    btnRefreshSpecificFolders.Visible = true;

                    if (!isSpecificFoldersLoaded)
                    {
                        processStatus = new ProcessStatus(false);
                        processStatus.ProcessStart += ProcessStatus_ProcessStart;
                        processStatus.RunProcess(null, "LoadFolders", null);
                    }
                }
            }
            catch (Exception er)
            {
                new DefaultSettings().WriteToLog("exchangeconnector", "rdbRootFolder_CheckedChanged", er.Message);
            }
        }

        private void rdbRootFolder_CheckedChanged(object sender, EventArgs e)
        {

        }
        #endregion

        #endregion
        private void chkAll_CheckedChanged(object sender, EventArgs e)
        {
            if (!(chkInbox.Checked && chkDrafts.Checked && chkSentItems.Checked && chkDeletedItems.Checked && chkContacts.Checked && chkTasks.Checked && chkCalendar.Checked &&
                chkJournal.Checked && chkCustom.Checked && chkOthers.Checked))
            {
                chkAllItems.CheckedChanged -= chkSelectAll_CheckedChanged;
                chkAllItems.Checked = false;
                chkAllItems.CheckedChanged += chkSelectAll_CheckedChanged;
            }
            else
            {
                chkAllItems.Checked = true;
            }
        }

        private void combo_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if ((sender as ComboBox).DroppedDown)
                    (sender as ComboBox).DroppedDown = false;
            }
            catch
            {
            }
        }

        private void combo_KeyDown_1(object sender, KeyEventArgs e)
        {
            try
            {
                if ((sender as ComboBox).DroppedDown)
                    (sender as ComboBox).DroppedDown = false;
            }
            catch
            {
            }
        }

        private void combo_KeyDown_2(object sender, KeyEventArgs e)
        {
            try
            {
                if ((sender as ComboBox).DroppedDown)
                    (sender as ComboBox).DroppedDown = false;
            }
            catch
            {
            }
        }

        private void ProcessStatus_ProcessStart(object sender, ProcessStatusEventArgs e)
        {
            try
            {
                processStatus.ShowProgress = true;
                processStatus.ShowCancel = true;
                processStatus.ShowStatus = true;

                switch (e.ProcessName)
                {
                    case "LoadFolders":
                        isSpecificFoldersLoaded = true;
                        if (this.InvokeRequired)
                        {
                            this.Invoke(new MethodInvoker(() =>
                            {
                                ProcssUpdater = new UpdateCallback(updateprocessbar);
                                GetAllFolders();
                            }));
                        }
                        else
                        {
                            ProcssUpdater = new UpdateCallback(updateprocessbar);
                            GetAllFolders();
                        }
                        break;
                    case "LoadSubFolders":
                        isSpecificFoldersLoaded = true;
                        if (this.InvokeRequired)
                        {
                            this.Invoke(new MethodInvoker(() =>
                            {
                                ProcssUpdater = new UpdateCallback(updateprocessbar);
                                LoadSubFolders(treeViewNode, selectedNodeName);
                            }));
                        }
                        else
                        {
                            ProcssUpdater = new UpdateCallback(updateprocessbar);
                            LoadSubFolders(treeViewNode, selectedNodeName);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                new DefaultSettings().WriteToLog("exchangeconnector", "ProcessStatus_ProcessStart", ex.Message);
            }
        }

        private void btnRefreshSpecificFolders_Click(object sender, EventArgs e)
        {
            try
            {
                if (rdoSpecificFolder.Checked)
                {
                    tvTargetFolders.Visible = true;
                    btnRefreshSpecificFolders.Visible = true;

                    processStatus = new ProcessStatus(false);
                    processStatus.ProcessStart += ProcessStatus_ProcessStart;
                    processStatus.RunProcess(null, "LoadFolders", null);
                }
            }
            catch (Exception ex)
            {
                new DefaultSettings().WriteToLog("exchangeconnector", "btnRefreshSpecificFolders_Click", ex.Message);
            }
        }

        #region Load Specific Folders Events
        private void treeSpecificFolders_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        { }

        private void treeSpecificFolders_AfterExpand(object sender, TreeViewEventArgs e)
        { }

        private void treeSpecificFolders_BeforeExpand_1(object sender, TreeViewCancelEventArgs e)
        {
            string methodName = "treeSpecificFolders_BeforeExpand_1";
            try
            {
                //Lets load the subfolders if the node is for folders else lets not do it again
                if (e.Node.Name != "root")
                {
                    treeViewFolder = e.Node.Text;
                    selectedNodeName = e.Node.Name;
                    treeViewNode = e.Node;
                    processStatus = new ProcessStatus(false);
                    processStatus.ProcessStart += ProcessStatus_ProcessStart;
                    processStatus.RunProcess(null, "LoadSubFolders", null);
                }
            }
            catch (Exception ex)
            {
                new DefaultSettings().WriteToLog(classNameExchConnector, methodName, ex.Message);
            }
        }

        /// <summary>
        /// Updating the user interface in the thread
        /// </summary>
        private void updateprocessbar()
        {
            processStatus.UpdateResult("loading the list of folders...");
        }
        #endregion

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
