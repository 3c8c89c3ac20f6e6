/*
 * Lets the user build folder conditions and item conditions as rows in two list views, then in
 * edit mode writes them as XML files under a chosen folder path. The constructor takes existing
 * condition lists and directory users, and LoadDetails copies them into lstFolderSearch, lvBasic
 * and the three recipient lists. Each tab's Add handler turns control values into a row of field,
 * condition, value and, for items, an exclude flag. A row is skipped when its concatenated key
 * already exists. Each item tab's Remove handler deletes selected rows of the shared lvBasic. Save
 * reads the rows back in list order, serializes them with XmlSerializer and closes the form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SelectedUsers = ExternalConnector.RecipientPicker.SelectedUsers;

namespace ExternalConnector
{
    public partial class ExchangeFilters : Form
    {
        /// <summary>
        /// Starts as an empty list that the constructor replaces with the caller's folder
        /// conditions, and LoadDetails reads it to fill lstFolderSearch. btnSave_CLick never adds
        /// to or changes this list; the rows it collects go to FolderConditions.xml instead.
        /// </summary>
        public List<ExchangeFolderMapping> returnedfolderConditions = new List<ExchangeFolderMapping>();
        /// <summary>
        /// Starts as an empty list that the constructor replaces with the caller's item conditions,
        /// and LoadDetails reads it to fill lvBasic. btnSave_CLick never changes this list; the
        /// rows it collects go to ItemConditions.xml instead.
        /// </summary>
        public List<ExchangeItemMapping> returneditemConditions = new List<ExchangeItemMapping>();
        /// <summary>
        /// When true, the constructor loads the passed conditions and users, and Save writes both
        /// XML files. When false, both steps are skipped, so Save only closes the form.
        /// </summary>
        public bool returnedisEdit = true;
        /// <summary>
        /// Directory that Save writes into. The code puts a backslash before each file name, so a
        /// path P gives P\FolderConditions.xml and P\ItemConditions.xml.
        /// </summary>
        public string selectedNodePath = string.Empty;

        /// <summary>
        /// Users offered on the From, To and Cc tabs. The constructor may set this to null, which
        /// LoadDetails checks before reading it.
        /// </summary>
        private List<ADUserDetails> aduserDetails = new List<ADUserDetails>();
        /// <summary>
        /// Creates the controls, stores the inputs and, in edit mode, copies them into the lists.
        /// Every exception is logged and swallowed here, so the form still opens even when setup
        /// stopped part way, and the caller gets no error.
        /// </summary>
        public ExchangeFilters(List<ExchangeFolderMapping> folderConditions, List<ExchangeItemMapping> itemConditions, bool isEdit, string selectedNode, List<ADUserDetails> adUsers)
        {
            try
            {

            
            // Must run first, because every control used below and in LoadDetails is created
            // inside it.
            InitializeComponent();
            // Selecting index 0 (Yesterday) raises drpDateRangeConditions_SelectedIndexChanged,
            // which keeps both date pickers disabled. The Date Range tab therefore starts with a
            // condition that needs no typed date, and its combo text is never empty when
            // btnAdvancedAdd_Click reads it.
            drpDateRangeConditions.SelectedIndex = 0;

            // Stored before LoadDetails runs, because that method fills the three recipient lists
            // from this field.
            this.aduserDetails = adUsers;

            // The caller's list objects are kept by reference, not copied, so this form and the
            // caller hold the same lists.
            returnedfolderConditions = folderConditions;
            returneditemConditions = itemConditions;
            returnedisEdit = isEdit;
            selectedNodePath = selectedNode;

            // LoadDetails fills the recipient lists as well as the conditions. Outside edit mode,
            // the From, To and Cc tabs therefore show no users to pick.
            if (returnedisEdit == true)
            {
                LoadDetails();
            }


            // The designer makes pnlFolderString 23 pixels tall while its radio buttons run down
            // to y=49, so filling panel4 is what makes all three string operators visible. This
            // matches Display Name, the property the designer checks by default.
            pnlFolderString.Visible = true;
            pnlFolderString.Dock = DockStyle.Fill;

            }
            catch (Exception ex)
            {
                // The constructor's own name goes into the log entry as the location, and nothing
                // is rethrown.
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeFilters", "ExchangeFilters()", ex.Message);
            }
        }

        /// <summary>
        /// Copies the stored folder conditions, item conditions and users into the list views. Each
        /// section and each element has its own try block, so one bad entry is logged and skipped
        /// while the rest still load. Every row gets a Name key built from its texts, and a row
        /// whose key is already present is not added, which drops duplicates.
        /// </summary>
        private void LoadDetails()
        {
            try
            {
                if (returnedfolderConditions.Count > 0)
                {
                    Int32 counter = 0;
                    foreach (var item in returnedfolderConditions)
                    {
                        ExchangeFolderMapping conditions = new ExchangeFolderMapping();
                        try
                        {

                            string property = string.Empty;
                            string condition = string.Empty;
                            string value = string.Empty;
                            // Folder rows have three columns (property, condition, value),
                            // matching the lstFolderSearch headers. They carry no exclude flag,
                            // because folder conditions have none.
                            ListViewItem newitem = new ListViewItem(item.property);
                            newitem.SubItems.Add(item.condition);
                            newitem.SubItems.Add(item.value);
                            // The key joins the three texts with no separator; Item Count, > and
                            // 10 give "Item Count>10". btnFolderAdd_Click builds the same key, so
                            // a loaded row blocks an identical row added later.
                            string key = string.Format("{0}{1}{2}", item.property, item.condition, item.value);
                            newitem.Name = key;

                            if (!lstFolderSearch.Items.ContainsKey(key))
                            {
                                lstFolderSearch.Items.Add(newitem);
                            }
                            counter++;
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeFilters", "LoadDetails_returnedfolderConditions", ex.Message);
                        }
                    }
                }

                if (returneditemConditions.Count > 0)
                {
                    foreach (var item in returneditemConditions)
                    {
                        try
                        {
                            // Item rows have four columns, in the order Save reads them back:
                            // field, condition, value, exclude.
                            ListViewItem newitem = new ListViewItem(item.property);
                            newitem.SubItems.Add(item.condition);
                            newitem.SubItems.Add(item.value);
                            // bool.ToString gives "True" or "False". These are the same texts the
                            // Add handlers write and that bool.Parse in btnSave_CLick reads back.
                            newitem.SubItems.Add(item.exclude.ToString());
                            // The exclude flag is not part of the key. Two conditions that differ
                            // only in that flag therefore collapse to whichever was loaded first.
                            string key = string.Format("{0}{1}{2}", item.property, item.condition, item.value);
                            newitem.Name = key;
                            if (!lvBasic.Items.ContainsKey(key))
                            {
                                lvBasic.Items.Add(newitem);
                            }

                            // After each condition the first row is selected and the list focused.
                            // The list holds at least one row here, because a row was either just
                            // added or already had this key.
                            lvBasic.Items[0].Selected = true;
                            lvBasic.Select();
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeFilters", "LoadDetails_returneditemConditions", ex.Message);
                        }
                    }
                }


                // Users are loaded only when a non-null, non-empty list was passed. Each user gets
                // a separate row in each of the three recipient lists.
                if (aduserDetails != null && aduserDetails.Count > 0)
                {
                    try
                    {
                        foreach (var item in aduserDetails)
                        {
                            try
                            {
                                // The key is name then email with no separator, so name N and
                                // email E give "NE". The same string becomes the row's Name, which
                                // lets ContainsKey find it again.
                                var aduser = string.Format("{0}{1}", item.Name, item.Email);
                                if (!lstRecipientUsers.Items.ContainsKey(aduser))
                                {
                                    // Only the Name and Email columns are filled, so Department
                                    // stays blank. ImageIndex 0 is the single image the designer
                                    // loads into imageList1, which all three lists share as
                                    // SmallImageList.
                                    ListViewItem aduserItem = new ListViewItem(item.Name);
                                    aduserItem.SubItems.Add(item.Email);
                                    aduserItem.ImageIndex = 0;
                                    aduserItem.Name = string.Format("{0}{1}", item.Name, item.Email);
                                    lstRecipientUsers.Items.Add(aduserItem);

                                }
                                // Each list gets its own ListViewItem, because a WinForms
                                // ListViewItem can belong to only one ListView at a time.
                                if (!lvToCcUsers.Items.ContainsKey(aduser))
                                {
                                    ListViewItem aduserItem = new ListViewItem(item.Name);
                                    aduserItem.SubItems.Add(item.Email);
                                    aduserItem.ImageIndex = 0;
                                    aduserItem.Name = string.Format("{0}{1}", item.Name, item.Email);
                                    lvToCcUsers.Items.Add(aduserItem);
                                }
                                if (!lvCcOnly.Items.ContainsKey(aduser))
                                {
                                    ListViewItem aduserItem = new ListViewItem(item.Name);
                                    aduserItem.SubItems.Add(item.Email);
                                    aduserItem.ImageIndex = 0;
                                    aduserItem.Name = string.Format("{0}{1}", item.Name, item.Email);
                                    lvCcOnly.Items.Add(aduserItem);
                                }
                            }
                            catch (Exception ex)
                            {
                                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeFilters", "LoadDetails_aduserDetails_foreach", ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeFilters", "LoadDetails_aduserDetails.Count>0", ex.Message);
                    }
                        
                }


            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeFilters", "LoadDetails()", ex.Message);
            }

        }

        /// <summary>
        /// In edit mode, turns the rows of lstFolderSearch and lvBasic back into a
        /// FolderMappingList and an ItemMappingList, serializes them under selectedNodePath, then
        /// closes the form. A failure writing either file shows the message and returns, so the
        /// form stays open. Folder conditions are written first, so a failure there means
        /// ItemConditions.xml is not written at all.
        /// </summary>
        private void btnSave_CLick(object sender, EventArgs e)
        {
            try
            {
                if (returnedisEdit == true)
                {
                    #region folderconditions

                    // Built fresh from the list view, so the file holds exactly the rows now
                    // shown, removals included, and not the list passed to the constructor.
                    FolderMappingList folderConditions = new FolderMappingList();

                    foreach (ListViewItem item in lstFolderSearch.Items)
                    {
                        ExchangeFolderMapping item1 = new ExchangeFolderMapping();
                        try
                        {
                            string property = string.Empty;
                            string condition = string.Empty;
                            string value = string.Empty;
                            // Columns are read by position: the item text is the property, subitem
                            // 1 the condition and subitem 2 the value. This is the order
                            // LoadDetails and btnFolderAdd_Click write.
                            string itemProperty = item.Text;
                            string itemCondition = item.SubItems[1].Text;
                            string itemValue = item.SubItems[2].Text;

                            if (itemProperty != null && itemCondition != null)
                            {
                                property = itemProperty;
                                condition = itemCondition;
                                value = itemValue;
                            }
                            else
                            {
                                property = null;
                                condition = null;
                                value = null;
                            }

                            if (property != null && condition != null)
                            {
                                item1.property = property;
                                item1.condition = condition;
                                item1.value = value;
                                // Every saved folder condition gets the logical operator OR,
                                // because the dialog has no control for choosing another.
                                item1.logical = "OR";
                                folderConditions.mappingDetails.Add(item1);
                            }
                        }
                        catch (Exception ex)
                        {
                            // A row that fails, for example one with too few columns, is logged
                            // and left out of the file; the other rows are still saved.
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("Exchangefilter", "btnSave_CLick_grdNarrowSearch_for", ex.Message);
                        }
                    }

                    if (folderConditions != null)
                    {
                        try
                        {
                            System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(FolderMappingList));
                            // StreamWriter with a path creates the file or overwrites it, so each
                            // save replaces the previous folder conditions rather than merging
                            // with them.
                            System.IO.StreamWriter writer = new
                            System.IO.StreamWriter(selectedNodePath + "\\FolderConditions.xml");
                            serializer.Serialize(writer, folderConditions);
                            writer.Close();
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("Exchangefilter", "btnSave_CLick_FolderConditions_write", ex.Message);
                            // The user sees the error text, and the return skips both the item
                            // file and Close, so Save can be tried again.
                            MessageBox.Show(ex.Message);
                            return;
                        }
                    }
                    #endregion
                    
                    #region itemConditions
                    // Item conditions are collected from lvBasic in the order the rows appear,
                    // which is the order they were added, less any removed rows.
                    ItemMappingList itemConditions = new ItemMappingList();

                    foreach (ListViewItem item in lvBasic.Items)
                    {
                        try
                        {
                            ExchangeItemMapping condition = new ExchangeItemMapping();
                            string property = item.SubItems[0].Text;
                            string condition1 = item.SubItems[1].Text;
                            string value = item.SubItems[2].Text;
                            // bool.Parse accepts "True" or "False" in any letter case. A row whose
                            // fourth column holds other text, or that has fewer than four columns,
                            // throws here; it is logged and left out of the saved file.
                            bool exclude = bool.Parse(item.SubItems[3].Text);

                            if (property != null && condition1 != null && value != null)
                            {
                                condition.property = property;
                                condition.condition = condition1;
                                condition.value = value;
                                condition.exclude = exclude;
                                itemConditions.mappingDetails.Add(condition);
                            }
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("Exchangefilter", "btnSave_CLick_lvBasic_foreach", ex.Message);
                        }
                    }

                    if (itemConditions != null)
                    {
                        try
                        {
                            System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(ItemMappingList));
                            System.IO.StreamWriter writer = new
                                System.IO.StreamWriter(selectedNodePath + "\\ItemConditions.xml");
                            // Also overwrites any earlier ItemConditions.xml, so removed rows
                            // disappear from the file on the next save.
                            serializer.Serialize(writer, itemConditions);
                            writer.Close();
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("Exchangefilter", "btnSave_CLick_ItemConditions_write", ex.Message);
                            // As with the folder file, the error is shown and the form stays open.
                            // FolderConditions.xml has already been written by this point.
                            MessageBox.Show(ex.Message);
                            return;
                        }
                    }
                    
                    #endregion

                }


                // Also reached when returnedisEdit is false, so in that mode Save only closes the
                // form without writing anything.
                this.Close();
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("Exchangefilter", "btnSave_CLick", ex.Message);
            }
        }

        /// <summary>
        /// Turns the four Subject boxes into Subject/Contains rows of lvBasic, splitting words on
        /// semicolons. Any-of words become one row joined by " | ", all-of words one row each, and
        /// the exact phrase one row as typed. None-of words become one row each with exclude True.
        /// Empty boxes add nothing, and several boxes can add rows in one click.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            try
            {
                if (txtAnyWords.Text != "")
                {
                    // "a;b;c" splits into three words. The words are not trimmed one by one, so
                    // "a; b" yields " b" with its leading space.
                    string[] words = txtAnyWords.Text.Trim().Split(';');
                    string all = string.Empty;
                    foreach (string w in words)
                    {
                        all = all + " | " + w;
                    }
                    // For a, b, c the loop builds " | a | b | c". Trim gives "| a | b | c",
                    // TrimStart('|') drops the leading bar, and the last Trim leaves "a | b | c".
                    // TrimEnd('|') only changes the text when the last word itself ends in a bar.
                    all = all.Trim().TrimEnd('|').TrimStart('|').Trim();

                    ListViewItem newitem = new ListViewItem("Subject");
                    newitem.SubItems.Add("Contains");
                    newitem.SubItems.Add(all);
                    newitem.SubItems.Add("False");
                    // The key holds the joined text, so the same words in another order make a
                    // different key and add a second row.
                    string key = string.Format("{0}{1}{2}", "Subject", "Contains", all);
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (txtAllWords.Text != "")
                {
                    // Each word becomes its own row, so the words are saved as separate
                    // conditions. A word that already has a Subject/Contains row, include or
                    // exclude, is skipped.
                    string[] words = txtAllWords.Text.Trim().Split(';');
                    foreach (string w in words)
                    {
                        ListViewItem newitem = new ListViewItem("Subject");
                        newitem.SubItems.Add("Contains");
                        newitem.SubItems.Add(w);
                        newitem.SubItems.Add("False");
                        string key = string.Format("{0}{1}{2}", "Subject", "Contains", w);
                        newitem.Name = key;
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                    }
                }

                if (txtExactWords.Text != "")
                {
                    ListViewItem newitem = new ListViewItem("Subject");
                    newitem.SubItems.Add("Contains");
                    // The phrase is trimmed at both ends but never split, so any semicolons inside
                    // it stay part of the value.
                    newitem.SubItems.Add(txtExactWords.Text.Trim());
                    newitem.SubItems.Add("False");
                    string key = string.Format("{0}{1}{2}", "Subject", "Contains", txtExactWords.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (txtNoneWords.Text != "")
                {
                    string[] words = txtNoneWords.Text.Trim().Split(';');

                    foreach (string w in words)
                    {
                        ListViewItem newitem = new ListViewItem("Subject");
                        newitem.SubItems.Add("Contains");
                        newitem.SubItems.Add(w);
                        // Only none-of words set the exclude column to True. They use the same key
                        // format as include rows, so a word already added as an include row is not
                        // added again as an exclude row.
                        newitem.SubItems.Add("True");
                        string key = string.Format("{0}{1}{2}", "Subject", "Contains", w);
                        newitem.Name = key;
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button3_Click", ex.Message);
            }

        }

        /// <summary>
        /// Removes every selected lvBasic row. Every item tab's Remove button works on this same
        /// list, so rows from any tab can be removed from the Subject tab.
        /// </summary>
        private void button4_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                // Indices are copied to a list and sorted high to low before any removal. Removing
                // a higher row first leaves the lower indices pointing at the same rows, and the
                // copy keeps the loop steady while the selection changes below. With rows 1 and 3
                // selected, row 3 goes and row 2 is selected, then row 1 goes and row 0 is
                // selected.
                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    try
                    {
                        // Parsing the int's own text returns the same index.
                        int index = int.Parse(item.ToString());

                        ListViewItem selectedItem = lvBasic.Items[index];
                        lvBasic.Items.Remove(selectedItem);

                        // Removing row i selects row i-1. Removing row 0 selects the new first row
                        // if any rows remain, so the list keeps a selection for the next click.
                        if (int.Parse(item.ToString()) != 0)
                        {
                            lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                            lvBasic.Select();
                        }
                        else if (lvBasic.Items.Count > 0)
                        {
                            lvBasic.Items[0].Selected = true;
                            lvBasic.Select();
                        }
                    }
                    catch (Exception ex)
                    {
                        // An error on one index is logged, and the loop goes on with the next
                        // index.
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button4_Click_lvSelectedItems", ex.Message);
                    }
                }

            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button4_Click", ex.Message);
            }
        }

        /// <summary>
        /// Works like the Subject tab's Add but writes Body rows. Each box is tested after
        /// trimming, so a box holding only spaces adds nothing.
        /// </summary>
        private void btnBodyAdd_Click(object sender, EventArgs e)
        {
            try
            {
                if (txtBodyAny.Text.Trim() != "")
                {
                    // Semicolons separate the words, and each word is left untrimmed, as on the
                    // Subject tab.
                    string[] words = txtBodyAny.Text.Trim().Split(';');
                    string all = string.Empty;
                    foreach (string w in words)
                    {
                        all = all + " | " + w;
                    }
                    // "x;y" becomes " | x | y" in the loop and "x | y" after the trims, which is
                    // stored as a single Body/Contains value.
                    all = all.Trim().TrimEnd('|').TrimStart('|').Trim();

                    ListViewItem newitem = new ListViewItem("Body");
                    newitem.SubItems.Add("Contains");
                    newitem.SubItems.Add(all);
                    newitem.SubItems.Add("False");
                    // The key is "BodyContains" plus the joined text. A Subject row with the same
                    // text does not clash with it, because the field name leads the key.
                    string key = string.Format("{0}{1}{2}", "Body", "Contains", all);
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (txtBodyAll.Text.Trim() != "")
                {
                    // All-of body words become one row each, skipped when a Body/Contains row for
                    // that word already exists.
                    string[] words = txtBodyAll.Text.Trim().Split(';');
                    foreach (string w in words)
                    {
                        ListViewItem newitem = new ListViewItem("Body");
                        newitem.SubItems.Add("Contains");
                        newitem.SubItems.Add(w);
                        newitem.SubItems.Add("False");
                        string key = string.Format("{0}{1}{2}", "Body", "Contains", w);
                        newitem.Name = key;
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                    }
                }

                if (txtBodyExact.Text.Trim() != "")
                {
                    ListViewItem newitem = new ListViewItem("Body");
                    newitem.SubItems.Add("Contains");
                    newitem.SubItems.Add(txtBodyExact.Text.Trim());
                    newitem.SubItems.Add("False");
                    // The key uses the same trimmed phrase as the value, so it matches what
                    // LoadDetails would build for this row after a save and reload.
                    string key = string.Format("{0}{1}{2}", "Body", "Contains", txtBodyExact.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (txtBodyNone.Text.Trim() != "")
                {
                    string[] words = txtBodyNone.Text.Trim().Split(';');

                    foreach (string w in words)
                    {
                        ListViewItem newitem = new ListViewItem("Body");
                        newitem.SubItems.Add("Contains");
                        newitem.SubItems.Add(w);
                        // Only none-of words get exclude True; a word already added as an include
                        // Body row is not added again as an exclude row.
                        newitem.SubItems.Add("True");
                        string key = string.Format("{0}{1}{2}", "Body", "Contains", w);
                        newitem.Name = key;
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button7_Click", ex.Message);
            }

        }

        /// <summary>
        /// Removes the selected lvBasic rows highest index first, as button4_Click does, but
        /// without a try block for each index. An error therefore ends the loop, leaves the other
        /// selected rows in place, and is logged by the outer catch.
        /// </summary>
        private void btnBodyRemove_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    ListViewItem selectedItem = lvBasic.Items[int.Parse(item.ToString())];
                    lvBasic.Items.Remove(selectedItem);

                    // Removing row i selects row i-1, and removing row 0 selects the new first row
                    // when one remains.
                    if (int.Parse(item.ToString()) != 0)
                    {
                        lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                        lvBasic.Select();
                    }
                    else if (lvBasic.Items.Count > 0)
                    {
                        lvBasic.Items[0].Selected = true;
                        lvBasic.Select();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnBodyRemove_Click", ex.Message);
            }
        }

        /// <summary>
        /// Adds a From/Equals row with exclude False for each user selected in lstRecipientUsers.
        /// Selected rows are first copied into SelectedUsers objects, and then each user's name
        /// becomes a row's value. The key From + Equals + name skips a user who already has a From
        /// row with either flag.
        /// </summary>
        private void button5_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedUsers = new List<SelectedUsers>();

                // ToList runs the query once before the loop, so each row's Selected state is read
                // a single time.
                var selUser = from ListViewItem row in lstRecipientUsers.Items
                              where row.Selected == true

                              select row;

                foreach (ListViewItem item1 in selUser.ToList())
                {
                    
                        try
                        {
                            SelectedUsers user = new SelectedUsers();
                            // Name and email start as empty strings and are replaced only by
                            // non-empty texts. A row with no text therefore gives a From condition
                            // with an empty value and the key "FromEquals".
                            user.name = string.Empty;
                            user.email = string.Empty;

                            if (item1.Text != null && item1.Text != string.Empty)
                            {
                                user.name = item1.Text;
                            }

                            if (item1.SubItems[0].Text != null && item1.SubItems[0].Text != string.Empty)
                            {
                                user.email = item1.SubItems[0].Text;
                            }


                            selectedUsers.Add(user);
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnRecipientCc_Click_result", ex.Message);
                        }
                    
                }
                
                // Rows are built in selection order, and only the user's name goes into the value
                // column.
                foreach (var user in selectedUsers)
                {
                        try
                        {
                            ListViewItem newitem1 = new ListViewItem("From");
                            newitem1.SubItems.Add("Equals");
                            newitem1.SubItems.Add(user.name);
                            newitem1.SubItems.Add("False");
                            string keyitem1 = string.Format("{0}{1}{2}", "From", "Equals", user.name);
                            newitem1.Name = keyitem1;

                            if (!lvBasic.Items.ContainsKey(keyitem1))
                            {
                                lvBasic.Items.Add(newitem1);
                            }
                        }
                        catch (Exception ex)
                        {
                            // An error for one user is logged, and the loop goes on with the next
                            // user.
                            Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button5_Click_fromRecipients", ex.Message);
                        }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button5_Click", ex.Message);
            }
        }

        /// <summary>
        /// The From tab's Remove. It deletes selected rows of the shared lvBasic, highest index
        /// first, with a try block for each index so one failure does not stop the rest.
        /// </summary>
        private void button6_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    try
                    {
                        int index = int.Parse(item.ToString());

                        // The index comes from the copied list, so it stays valid while later,
                        // lower indices are handled.
                        ListViewItem selectedItem = lvBasic.Items[index];
                        lvBasic.Items.Remove(selectedItem);

                        if (int.Parse(item.ToString()) != 0)
                        {
                            lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                            lvBasic.Select();
                        }
                        else if (lvBasic.Items.Count > 0)
                        {
                            lvBasic.Items[0].Selected = true;
                            lvBasic.Select();
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button6_Click_lvSelectedItems", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button6_Click", ex.Message);
            }
        }

        /// <summary>
        /// Same as button5_Click except that the rows carry exclude True. The key leaves out the
        /// flag, so a user already added as an include From row is not added again as an exclude
        /// row.
        /// </summary>
        private void btnAddFromExclude_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedUsers = new List<SelectedUsers>();

                var selUser = from ListViewItem row in lstRecipientUsers.Items
                              where row.Selected == true

                              select row;

                foreach (ListViewItem item1 in selUser.ToList())
                {

                    try
                    {
                        SelectedUsers user = new SelectedUsers();
                        user.name = string.Empty;
                        user.email = string.Empty;

                        if (item1.Text != null && item1.Text != string.Empty)
                        {
                            user.name = item1.Text;
                        }

                        if (item1.SubItems[0].Text != null && item1.SubItems[0].Text != string.Empty)
                        {
                            user.email = item1.SubItems[0].Text;
                        }


                        selectedUsers.Add(user);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnRecipientCc_Click_result", ex.Message);
                    }

                }



                foreach (var user in selectedUsers)
                {
                    try
                    {
                            ListViewItem newitem1 = new ListViewItem("From");
                            newitem1.SubItems.Add("Equals");
                            newitem1.SubItems.Add(user.name);
                            // This "True" is what bool.Parse in btnSave_CLick turns into exclude =
                            // true for the saved item condition.
                            newitem1.SubItems.Add("True");
                            string keyitem1 = string.Format("{0}{1}{2}", "From", "Equals", user.name);
                            newitem1.Name = keyitem1;

                            if (!lvBasic.Items.ContainsKey(keyitem1))
                            {
                                lvBasic.Items.Add(newitem1);
                            }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button5_Click_fromRecipients", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button5_Click", ex.Message);
            }
        }

        /// <summary>
        /// Adds a To/Equals row with exclude False for each user selected in lvToCcUsers. The
        /// row-building loop below has no try block for each user, so an error stops it, and the
        /// outer catch logs it.
        /// </summary>
        private void btnToCcAdd_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedUsers = new List<SelectedUsers>();

                var selUser = from ListViewItem row in lvToCcUsers.Items
                              where row.Selected == true

                              select row;

                foreach (ListViewItem item1 in selUser.ToList())
                {

                    try
                    {
                        SelectedUsers user = new SelectedUsers();
                        user.name = string.Empty;
                        user.email = string.Empty;

                        if (item1.Text != null && item1.Text != string.Empty)
                        {
                            user.name = item1.Text;
                        }

                        if (item1.SubItems[0].Text != null && item1.SubItems[0].Text != string.Empty)
                        {
                            user.email = item1.SubItems[0].Text;
                        }


                        selectedUsers.Add(user);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnRecipientCc_Click_result", ex.Message);
                    }

                }

                foreach (var user in selectedUsers)
                {
                    ListViewItem newitem1 = new ListViewItem("To");
                    newitem1.SubItems.Add("Equals");
                    newitem1.SubItems.Add(user.name);
                    newitem1.SubItems.Add("False");
                    // The key To + Equals + name cannot match a From or Cc row for the same user,
                    // because the field name leads the key.
                    string keyitem1 = string.Format("{0}{1}{2}", "To", "Equals", user.name);
                    newitem1.Name = keyitem1;

                    if (!lvBasic.Items.ContainsKey(keyitem1))
                    {
                        lvBasic.Items.Add(newitem1);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button7_Click_1", ex.Message);
            }
        }

        /// <summary>
        /// The To tab's Remove. It deletes selected rows of the shared lvBasic, highest index
        /// first, without a try block for each index, so an error ends the loop.
        /// </summary>
        private void btnToCcRemove_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    ListViewItem selectedItem = lvBasic.Items[int.Parse(item.ToString())];
                    lvBasic.Items.Remove(selectedItem);

                    if (int.Parse(item.ToString()) != 0)
                    {
                        lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                        lvBasic.Select();
                    }
                    else if (lvBasic.Items.Count > 0)
                    {
                        lvBasic.Items[0].Selected = true;
                        lvBasic.Select();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button8_Click", ex.Message);
            }
        }

        /// <summary>
        /// Same as btnToCcAdd_Click but with exclude True. A user who already has an include To row
        /// is not added again, because the key leaves out the flag.
        /// </summary>
        private void btnAddToExclude_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedUsers = new List<SelectedUsers>();

                var selUser = from ListViewItem row in lvToCcUsers.Items
                              where row.Selected == true

                              select row;

                foreach (ListViewItem item1 in selUser.ToList())
                {

                    try
                    {
                        SelectedUsers user = new SelectedUsers();
                        user.name = string.Empty;
                        user.email = string.Empty;

                        if (item1.Text != null && item1.Text != string.Empty)
                        {
                            user.name = item1.Text;
                        }

                        if (item1.SubItems[0].Text != null && item1.SubItems[0].Text != string.Empty)
                        {
                            user.email = item1.SubItems[0].Text;
                        }


                        selectedUsers.Add(user);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnRecipientCc_Click_result", ex.Message);
                    }

                }

                foreach (var user in selectedUsers)
                {
                        ListViewItem newitem1 = new ListViewItem("To");
                        newitem1.SubItems.Add("Equals");
                        newitem1.SubItems.Add(user.name);
                        newitem1.SubItems.Add("True");
                        string keyitem1 = string.Format("{0}{1}{2}", "To", "Equals", user.name);
                        newitem1.Name = keyitem1;

                        if (!lvBasic.Items.ContainsKey(keyitem1))
                        {
                            lvBasic.Items.Add(newitem1);
                        }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button7_Click_1", ex.Message);
            }

        }

        /// <summary>
        /// Adds a Cc/Equals row with exclude False for each user selected in lvCcOnly. The rows are
        /// built the same way as on the To tab, with only the name in the value.
        /// </summary>
        private void btnAddCC_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedUsers = new List<SelectedUsers>();

                var selUser = from ListViewItem row in lvCcOnly.Items
                              where row.Selected == true

                              select row;

                foreach (ListViewItem item1 in selUser.ToList())
                {

                    try
                    {
                        SelectedUsers user = new SelectedUsers();
                        user.name = string.Empty;
                        user.email = string.Empty;

                        if (item1.Text != null && item1.Text != string.Empty)
                        {
                            user.name = item1.Text;
                        }

                        if (item1.SubItems[0].Text != null && item1.SubItems[0].Text != string.Empty)
                        {
                            user.email = item1.SubItems[0].Text;
                        }


                        selectedUsers.Add(user);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnRecipientCc_Click_result", ex.Message);
                    }

                }

                foreach (var user in selectedUsers)
                {
                    ListViewItem newitem1 = new ListViewItem("Cc");
                    newitem1.SubItems.Add("Equals");
                    newitem1.SubItems.Add(user.name);
                    newitem1.SubItems.Add("False");
                    string keyitem1 = string.Format("{0}{1}{2}", "Cc", "Equals", user.name);
                    newitem1.Name = keyitem1;

                    if (!lvBasic.Items.ContainsKey(keyitem1))
                    {
                        lvBasic.Items.Add(newitem1);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button7_Click_1", ex.Message);
            }
        }

        /// <summary>
        /// The Cc tab's Remove. It deletes selected rows of the shared lvBasic, highest index
        /// first, and stops at the first error.
        /// </summary>
        private void btnRemoveCc_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    ListViewItem selectedItem = lvBasic.Items[int.Parse(item.ToString())];
                    lvBasic.Items.Remove(selectedItem);

                    if (int.Parse(item.ToString()) != 0)
                    {
                        lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                        lvBasic.Select();
                    }
                    else if (lvBasic.Items.Count > 0)
                    {
                        lvBasic.Items[0].Selected = true;
                        lvBasic.Select();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button8_Click", ex.Message);
            }
        }

        /// <summary>
        /// Same as btnAddCC_Click but with exclude True. The key Cc + Equals + name blocks a user
        /// who already has an include Cc row.
        /// </summary>
        private void btnAddCcExclude_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedUsers = new List<SelectedUsers>();

                var selUser = from ListViewItem row in lvCcOnly.Items
                              where row.Selected == true

                              select row;

                foreach (ListViewItem item1 in selUser.ToList())
                {

                    try
                    {
                        SelectedUsers user = new SelectedUsers();
                        user.name = string.Empty;
                        user.email = string.Empty;

                        if (item1.Text != null && item1.Text != string.Empty)
                        {
                            user.name = item1.Text;
                        }

                        if (item1.SubItems[0].Text != null && item1.SubItems[0].Text != string.Empty)
                        {
                            user.email = item1.SubItems[0].Text;
                        }


                        selectedUsers.Add(user);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnRecipientCc_Click_result", ex.Message);
                    }

                }

                foreach (var user in selectedUsers)
                {
                        ListViewItem newitem1 = new ListViewItem("Cc");
                        newitem1.SubItems.Add("Equals");
                        newitem1.SubItems.Add(user.name);
                        newitem1.SubItems.Add("True");
                        string keyitem1 = string.Format("{0}{1}{2}", "Cc", "Equals", user.name);
                        newitem1.Name = keyitem1;

                        if (!lvBasic.Items.ContainsKey(keyitem1))
                        {
                            lvBasic.Items.Add(newitem1);
                        }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button7_Click_1", ex.Message);
            }
        }

        /// <summary>
        /// Enables the category list only while its box is checked; the designer starts the list
        /// disabled. btnAddHeaders_Click also requires the box to be checked, so a category picked
        /// before unchecking is ignored.
        /// </summary>
        private void chkCategories_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkCategories.Checked == true)
                {
                    drpCategories.Enabled = true;
                }
                else
                {
                    drpCategories.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkCategories_CheckedChanged()", ex.Message);
            }
        }

        /// <summary>
        /// Same enable rule for the read/unread list, which starts disabled and counts only while
        /// its box is checked.
        /// </summary>
        private void chkOnlyItemsThatAre_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkOnlyItemsThatAre.Checked == true)
                {
                    drpReadUnread.Enabled = true;
                }
                else
                {
                    drpReadUnread.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkOnlyItemsThatAre_CheckedChanged()", ex.Message);
            }
        }

        /// <summary>
        /// Same enable rule for the attachments list, which starts disabled and counts only while
        /// its box is checked.
        /// </summary>
        private void chkItemsWith_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkItemsWith.Checked == true)
                {
                    drpHasAttachments.Enabled = true;
                }
                else
                {
                    drpHasAttachments.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkItemsWith_CheckedChanged()", ex.Message);
            }
        }

        /// <summary>
        /// Same enable rule for the importance list, which starts disabled and counts only while
        /// its box is checked.
        /// </summary>
        private void chkImportance_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkImportance.Checked == true)
                {
                    drpImportance.Enabled = true;
                }
                else
                {
                    drpImportance.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "chkImportance_CheckedChanged()", ex.Message);
            }
        }

        /// <summary>
        /// Enables the size inputs the chosen comparison needs. Index 0 (doesn't matter) disables
        /// both boxes and the "and" label, and index 2 (between) enables all three. Every other
        /// index (equals, less than, less than or equal, greater than, greater than or equal)
        /// enables only the From box, so greater than (index 5) takes one number.
        /// </summary>
        private void drpMoreSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Everything is disabled first, and the branches below enable only what the chosen
                // index needs.
                label4.Enabled = false;
                txtFromSize.Enabled = false;
                txtToSize.Enabled = false;

                if (drpMoreSize.SelectedIndex == 0)
                {
                    label4.Enabled = false;
                    txtFromSize.Enabled = false;
                    txtToSize.Enabled = false;
                }
                else if (drpMoreSize.SelectedIndex == 2)
                {
                    label4.Enabled = true;
                    txtFromSize.Enabled = true;
                    txtToSize.Enabled = true;
                }
                else
                {
                    label4.Enabled = false;
                    txtFromSize.Enabled = true;
                    txtToSize.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "drpMoreSize_SelectedIndexChanged()", ex.Message);
            }
        }

        /// <summary>
        /// Discards any typed character that is neither numeric nor a control character, so letters
        /// and punctuation are blocked while Backspace still works. Char.IsNumber also accepts
        /// numeric characters beyond the ASCII digits, such as superscript digits.
        /// </summary>
        private void txtFromSize_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                if (!Char.IsNumber(e.KeyChar) && !Char.IsControl(e.KeyChar))
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "txtFromSize_KeyPress()", ex.Message);
            }
        }

        /// <summary>
        /// Same key filter for the upper size bound, which only the between comparison uses.
        /// </summary>
        private void txtToSize_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                if (!Char.IsNumber(e.KeyChar) && !Char.IsControl(e.KeyChar))
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "txtToSize_KeyPress()", ex.Message);
            }
        }

        /// <summary>
        /// Item Count uses the numeric operator panel. Each property handler hides both operator
        /// panels first, then shows and docks the one for its property only if its own button is
        /// now checked.
        /// </summary>
        void rdbItemCount_CheckedChanged(object sender, EventArgs e)
        {
            pnlFolderString.Visible = false;
            pnlFolderCount.Visible = false;
            if (rdbItemCount.Checked == true)
            {
                pnlFolderCount.Visible = true;
                pnlFolderCount.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// Folder Count shares pnlFolderCount with Item Count, because both compare numbers.
        /// </summary>
        void rdbFolderCOunt_CheckedChanged(object sender, EventArgs e)
        {
            pnlFolderString.Visible = false;
            pnlFolderCount.Visible = false;
            
            if (rdbFolderCOunt.Checked == true)
            {
                pnlFolderCount.Visible = true;
                pnlFolderCount.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// Display Name uses the string panel with =, != and Contains. Docking it to fill panel4 is
        /// again what reveals all three of its buttons.
        /// </summary>
        void rdbDisplayName_CheckedChanged(object sender, EventArgs e)
        {
            pnlFolderString.Visible = false;
            pnlFolderCount.Visible = false;
            if (rdbDisplayName.Checked == true)
            {
                pnlFolderString.Visible = true;
                pnlFolderString.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// Adds one folder condition from the chosen property, operator and trimmed value. The row
        /// and key are built first but added only when all three are non-empty and the key is new;
        /// Display Name, Contains and Inbox give the key "Display NameContainsInbox". The value is
        /// taken as free text, even for the count properties.
        /// </summary>
        void btnFolderAdd_Click(object sender, EventArgs e)
        {
            string property = GetPropertyTypeForFolder();
            string condition = GetConditionFormFolder();
            ListViewItem newitem = new ListViewItem(property);
            newitem.SubItems.Add(condition);
            newitem.SubItems.Add(txtFolderSearchValue.Text.Trim());
            string key = string.Format("{0}{1}{2}", property, condition, txtFolderSearchValue.Text.Trim());
            newitem.Name = key;
            if (property != string.Empty && condition != string.Empty && txtFolderSearchValue.Text.Trim() != string.Empty)
            {
                if (!lstFolderSearch.Items.ContainsKey(key))
                {
                    lstFolderSearch.Items.Add(newitem);
                }
            }
        }

        /// <summary>
        /// Deletes the selected lstFolderSearch row and selects a neighbouring row. The designer
        /// turns MultiSelect off, so at most one index is removed per click.
        /// </summary>
        private void btnFolderRemove_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lstFolderSearch.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    try
                    {
                        ListViewItem selectedItem = lstFolderSearch.Items[int.Parse(item.ToString())];
                        lstFolderSearch.Items.Remove(selectedItem);

                        // Removing row i selects row i-1, and removing row 0 selects the new first
                        // row when rows remain.
                        if (int.Parse(item.ToString()) != 0)
                        {
                            lstFolderSearch.Items[int.Parse(item.ToString()) - 1].Selected = true;
                            lstFolderSearch.Select();
                        }
                        else if (lstFolderSearch.Items.Count > 0)
                        {
                            lstFolderSearch.Items[0].Selected = true;
                            lstFolderSearch.Select();
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button8_Click", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "button8_Click", ex.Message);
            }
        }

        /// <summary>
        /// Returns the caption of the checked property button: Display Name, Folder Count or Item
        /// Count. Item Count is the fallback when neither of the other two is checked, so the
        /// result is never empty.
        /// </summary>
        private string GetPropertyTypeForFolder()
        {
            if (rdbDisplayName.Checked == true)
            {
                return rdbDisplayName.Text;
            }
            else if (rdbFolderCOunt.Checked == true)
            {
                return rdbFolderCOunt.Text;
            }
            else
            {
                return rdbItemCount.Text;
            }
        }

        /// <summary>
        /// Maps the checked operator button to a symbol. Display Name reads the string panel (=, !=
        /// or Contains), and both count properties read the numeric panel (=, &gt;, &gt;=, &lt;,
        /// &lt;= or !=). Each panel keeps its own checked button while hidden, so Item Count with
        /// Greater than checked gives "&gt;". If no button in the panel is checked, the empty
        /// result makes btnFolderAdd_Click add nothing.
        /// </summary>
        private string GetConditionFormFolder()
        {
            string condition = string.Empty;
            if (rdbDisplayName.Checked == true)
            {
                if (rdbStringFolderEquals.Checked == true)
                {
                    condition = "=";
                }
                else if (rdbstringFolderNotEquals.Checked == true)
                {
                    condition = "!=";
                }
                else if (rdbstringFolderContains.Checked == true)
                {
                    condition = "Contains";
                }
            }
            else
            {
                if (rdbintFolderEquals.Checked == true)
                {
                    condition = "=";
                }
                else if (rdbintFOldergreaterthan.Checked == true)
                {
                    condition = ">";
                }
                else if (rdbintfoldergtequals.Checked == true)
                {
                    condition = ">=";
                }
                else if (rdbintfolderlessthan.Checked == true)
                {
                    condition = "<";
                }
                else if (rdbintfolderltequals.Checked == true)
                {
                    condition = "<=";
                }
                else if (rdbintfoldernotequals.Checked == true)
                {
                    condition = "!=";
                }
            }

            return condition;
        }

        /// <summary>
        /// Enables the date pickers only for conditions that need a typed date. Indices 7 to 10
        /// (On, On or after, On or before, Between) enable the first picker, and Between (10) also
        /// enables the second and relabels the value as From. Indices 0 to 6 leave both pickers
        /// disabled, because btnAdvancedAdd_Click works those dates out itself.
        /// </summary>
        private void drpDateRangeConditions_SelectedIndexChanged(object sender, EventArgs e)
        {
            dateTimePicker1.Enabled = false;
            dateTimePicker2.Enabled = false;
            lblValue.Text = "Value";
            if (drpDateRangeConditions.SelectedIndex == 7 || drpDateRangeConditions.SelectedIndex == 8 || drpDateRangeConditions.SelectedIndex == 9 || drpDateRangeConditions.SelectedIndex == 10)
            {
                dateTimePicker1.Enabled = true;
            }

            if (drpDateRangeConditions.SelectedIndex == 10)
            {
                dateTimePicker2.Enabled = true;
                lblValue.Text = "From";
            }
        }

        /// <summary>
        /// Adds one date row with exclude False for each checked date field; all the rows share the
        /// same condition and date text. The condition is the combo's caption, and the value is a
        /// single date or a "from to" range. Dates are worked out at click time and formatted as
        /// short dates in the current culture. Nothing is added when no field is checked.
        /// </summary>
        private void btnAdvancedAdd_Click(object sender, EventArgs e)
        {
            try
            {
                // Fields come back in the order Received, Modified, Created, Sent, and their rows
                // are added in that order.
                List<CheckBox> items = GetCheckedReceivedSendItemModified();

                foreach (var item in items)
                {

                    string property = item.Text;
                    string value = drpDateRangeConditions.Text.Trim();
                    ListViewItem newitem = new ListViewItem(property);
                    newitem.SubItems.Add(value);

                    string displayvalue = string.Empty;
                    // The property is a checkbox caption and the value a combo entry. The
                    // constructor selects index 0, so the combo text is not empty after a normal
                    // start.
                    if (property != string.Empty && value != string.Empty)
                    {
                        if (value.ToLower() == "yesterday")
                        {
                            // Yesterday is Now minus one day; only the date part is shown.
                            DateTime newdate = DateTime.Now.AddDays(-1);
                            displayvalue = newdate.ToShortDateString();
                        }
                        else if (value.ToLower() == "today")
                        {
                            displayvalue = DateTime.Now.ToShortDateString();
                        }
                        else if (value.ToLower() == "in the last 7 days")
                        {
                            // The range runs from seven days ago through today, so on the 20th it
                            // shows the 13th to the 20th, eight calendar dates counted
                            // inclusively.
                            DateTime newdate = DateTime.Now.AddDays(-7);
                            displayvalue = string.Format("{0} to {1}", newdate.ToShortDateString(), DateTime.Now.ToShortDateString());
                        }
                        else if (value.ToLower() == "last week")
                        {
                            // Steps back from today to the most recent Sunday, which is today
                            // itself on a Sunday. The range then runs from the Sunday before that
                            // to the Saturday just before it. If the 14th is a Wednesday, dt
                            // becomes Sunday the 11th and the range is the 4th to the 10th.
                            System.DayOfWeek startOfWeek = System.DayOfWeek.Sunday;
                            DateTime dt = DateTime.Today;
                            while (dt.DayOfWeek != startOfWeek)
                            {
                                dt = dt.AddDays(-1);
                            }
                            DateTime lastWeek = dt.AddDays(-7);
                            DateTime thisStartWeek = dt.AddDays(-1);

                            displayvalue = string.Format("{0} to {1}", lastWeek.ToShortDateString(), thisStartWeek.ToShortDateString());

                        }
                        else if (value.ToLower() == "this week")
                        {
                            // The range runs from the most recent Sunday to six days later. For
                            // Wednesday the 14th that is the 11th to the 17th, so days still ahead
                            // in the week are included.
                            System.DayOfWeek startOfWeek = System.DayOfWeek.Sunday;
                            DateTime dt = DateTime.Today;
                            while (dt.DayOfWeek != startOfWeek)
                            {
                                dt = dt.AddDays(-1);
                            }
                            DateTime endOfWeek = dt.AddDays(6);

                            displayvalue = string.Format("{0} to {1}", dt.ToShortDateString(), endOfWeek.ToShortDateString());
                        }
                        else if (value.ToLower() == "last month")
                        {
                            // The range runs from the first of last month to the day before this
                            // month's first, so month lengths and leap years need no special case.
                            // AddMonths(-1) from a January 1st also moves back into December of
                            // the previous year.
                            DateTime d = DateTime.Today;
                            DateTime thismonthstart = new DateTime(d.Year, d.Month, 1);
                            DateTime lastmonthstart = thismonthstart.AddMonths(-1);
                            DateTime lastmonthlast = thismonthstart.AddDays(-1);

                            displayvalue = string.Format("{0} to {1}", lastmonthstart.ToShortDateString(), lastmonthlast.ToShortDateString());
                        }
                        else if (value.ToLower() == "this month")
                        {
                            // The range runs from the first to the last day of the current month.
                            // DaysInMonth supplies the last day, for example 30 for a 30-day month
                            // or 29 for a leap-year February.
                            DateTime thismonthstart = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
                            DateTime thismonthlast = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month));

                            displayvalue = string.Format("{0} to {1}", thismonthstart.ToShortDateString(), thismonthlast.ToShortDateString());
                        }
                        else if (value.ToLower() == "on" || value.ToLower() == "on or before" || value.Trim().ToLower() == "on or after")
                        {
                            // On, On or before and On or after all store only the first picker's
                            // date. The condition column keeps the wording that says how that date
                            // applies.
                            displayvalue = dateTimePicker1.Value.ToShortDateString();
                        }
                        else if (value.ToLower() == "between")
                        {
                            // Between shows the first picker's date, then the second's, joined by
                            // " to ".
                            displayvalue = string.Format("{0} to {1}", dateTimePicker1.Value.ToShortDateString(), dateTimePicker2.Value.ToShortDateString());
                        }


                        newitem.SubItems.Add(displayvalue);
                        newitem.SubItems.Add("False");
                        // The key joins field, condition and date text, such as Received + Today +
                        // the short date. The same relative choice picked on another day therefore
                        // makes a new key and a new row.
                        string key = string.Format("{0}{1}{2}", item.Text, value, displayvalue);
                        newitem.Name = key;
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                        // The first row is selected and the list focused after every field. The
                        // list cannot be empty here, because a row was either just added or
                        // already had this key.
                        lvBasic.Items[0].Selected = true;
                        lvBasic.Select();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnAdvancedAdd_Click", ex.Message);
            }
        }

        /// <summary>
        /// The Date Range tab's Remove. It deletes selected lvBasic rows highest index first, with
        /// a try block for each index so one failure does not stop the rest.
        /// </summary>
        private void btnAdvancedRemove_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                   try
                   {
                        int index = int.Parse(item.ToString());

                        ListViewItem selectedItem = lvBasic.Items[index];
                        lvBasic.Items.Remove(selectedItem);

                        if (int.Parse(item.ToString()) != 0)
                        {
                            lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                            lvBasic.Select();
                        }
                        else if (lvBasic.Items.Count > 0)
                        {
                            lvBasic.Items[0].Selected = true;
                            lvBasic.Select();
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnAdvancedRemove_Click_lvselecteditems", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnAdvancedRemove_Click", ex.Message);
            }
        }

        /// <summary>
        /// Same as btnAdvancedAdd_Click except that the rows carry exclude True. The flag is not in
        /// the key, so a field and date already added as an include row is not added again as an
        /// exclude row.
        /// </summary>
        private void btnAddDateRabgeExclude_Click(object sender, EventArgs e)
        {
            try
            {
                List<CheckBox> items = GetCheckedReceivedSendItemModified();

                foreach (var item in items)
                {

                    string property = item.Text;
                    string value = drpDateRangeConditions.Text.Trim();
                    ListViewItem newitem = new ListViewItem(property);
                    newitem.SubItems.Add(value);

                    string displayvalue = string.Empty;
                    if (property != string.Empty && value != string.Empty)
                    {
                        if (value.ToLower() == "yesterday")
                        {
                            DateTime newdate = DateTime.Now.AddDays(-1);
                            displayvalue = newdate.ToShortDateString();
                        }
                        else if (value.ToLower() == "today")
                        {
                            displayvalue = DateTime.Now.ToShortDateString();
                        }
                        else if (value.ToLower() == "in the last 7 days")
                        {
                            DateTime newdate = DateTime.Now.AddDays(-7);
                            displayvalue = string.Format("{0} to {1}", newdate.ToShortDateString(), DateTime.Now.ToShortDateString());
                        }
                        else if (value.ToLower() == "last week")
                        {
                            System.DayOfWeek startOfWeek = System.DayOfWeek.Sunday;
                            DateTime dt = DateTime.Today;
                            while (dt.DayOfWeek != startOfWeek)
                            {
                                dt = dt.AddDays(-1);
                            }
                            DateTime lastWeek = dt.AddDays(-7);
                            DateTime thisStartWeek = dt.AddDays(-1);

                            displayvalue = string.Format("{0} to {1}", lastWeek.ToShortDateString(), thisStartWeek.ToShortDateString());

                        }
                        else if (value.ToLower() == "this week")
                        {
                            System.DayOfWeek startOfWeek = System.DayOfWeek.Sunday;
                            DateTime dt = DateTime.Today;
                            while (dt.DayOfWeek != startOfWeek)
                            {
                                dt = dt.AddDays(-1);
                            }
                            DateTime endOfWeek = dt.AddDays(6);

                            displayvalue = string.Format("{0} to {1}", dt.ToShortDateString(), endOfWeek.ToShortDateString());
                        }
                        else if (value.ToLower() == "last month")
                        {
                            DateTime d = DateTime.Today;
                            DateTime thismonthstart = new DateTime(d.Year, d.Month, 1);
                            DateTime lastmonthstart = thismonthstart.AddMonths(-1);
                            DateTime lastmonthlast = thismonthstart.AddDays(-1);

                            displayvalue = string.Format("{0} to {1}", lastmonthstart.ToShortDateString(), lastmonthlast.ToShortDateString());
                        }
                        else if (value.ToLower() == "this month")
                        {
                            DateTime thismonthstart = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
                            DateTime thismonthlast = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month));

                            displayvalue = string.Format("{0} to {1}", thismonthstart.ToShortDateString(), thismonthlast.ToShortDateString());
                        }
                        else if (value.ToLower() == "on" || value.ToLower() == "on or before" || value.Trim().ToLower() == "on or after")
                        {
                            displayvalue = dateTimePicker1.Value.ToShortDateString();
                        }
                        else if (value.ToLower() == "between")
                        {
                            displayvalue = string.Format("{0} to {1}", dateTimePicker1.Value.ToShortDateString(), dateTimePicker2.Value.ToShortDateString());
                        }


                        newitem.SubItems.Add(displayvalue);
                        // The only difference from btnAdvancedAdd_Click: this "True" makes Save
                        // write the condition with exclude = true.
                        newitem.SubItems.Add("True");
                        string key = string.Format("{0}{1}{2}", item.Text, value, displayvalue);
                        newitem.Name = key;
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                        lvBasic.Items[0].Selected = true;
                        lvBasic.Select();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeConnector", "btnAdvancedAdd_Click", ex.Message);
            }
        }


        /// <summary>
        /// Adds include rows from the Headers tab. Categories, read state, attachments and
        /// importance each add one row when their box is checked and an entry is picked, and a Size
        /// row follows when a size comparison is set. These combos are drop-down lists, so their
        /// Text stays empty until an entry is chosen, which the empty checks catch.
        /// </summary>
        private void btnAddHeaders_Click(object sender, EventArgs e)
        {
            try
            {
                if (drpCategories.Text.Trim() != string.Empty && chkCategories.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("Categories");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpCategories.Text.Trim());
                    newitem.SubItems.Add("False");
                    string key = string.Format("{0}{1}{2}", "Categories", "Equals", drpCategories.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpReadUnread.Text.Trim() != string.Empty && chkOnlyItemsThatAre.Checked == true)
                {
                    // The field name "Read Or Unread" holds a space, so its key is "Read Or
                    // UnreadEqualsread" or "Read Or UnreadEqualsunread".
                    ListViewItem newitem = new ListViewItem("Read Or Unread");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpReadUnread.Text.Trim());
                    newitem.SubItems.Add("False");
                    string key = string.Format("{0}{1}{2}", "Read Or Unread", "Equals", drpReadUnread.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpHasAttachments.Text.Trim() != string.Empty && chkItemsWith.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("HasAttachments");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpHasAttachments.Text.Trim());
                    newitem.SubItems.Add("False");
                    string key = string.Format("{0}{1}{2}", "HasAttachments", "Equals", drpHasAttachments.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpImportance.Text.Trim() != string.Empty && chkImportance.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("Importance");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpImportance.Text.Trim());
                    newitem.SubItems.Add("False");
                    string key = string.Format("{0}{1}{2}", "Importance", "Equals", drpImportance.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                // Any choice other than doesn't matter leads here, and the comparison text, such
                // as "less than", goes into the condition column.
                if (drpMoreSize.Text.Trim().ToLower() != "doesn't matter")
                {
                    ListViewItem newitem = new ListViewItem("Size");
                    newitem.SubItems.Add(drpMoreSize.Text.Trim());

                    string key = string.Empty;
                    // Between needs both boxes. 10 and 20 give the value "10 to 20" and the key
                    // "Sizebetween10to20", and an empty box means no Size row.
                    if (drpMoreSize.Text.Trim() == "between")
                    {
                        if (txtFromSize.Text.Trim() != string.Empty && txtToSize.Text.Trim() != string.Empty)
                        {
                            key = string.Format("{0}{1}{2}to{3}", "Size", drpMoreSize.Text.Trim(), txtFromSize.Text.Trim(), txtToSize.Text.Trim());
                            newitem.Name = key;
                            newitem.SubItems.Add(string.Format("{0} to {1}", txtFromSize.Text.Trim(), txtToSize.Text.Trim()));
                            newitem.SubItems.Add("False");
                            if (!lvBasic.Items.ContainsKey(key))
                            {
                                lvBasic.Items.Add(newitem);
                            }
                        }
                    }
                    else if (txtFromSize.Text.Trim() != string.Empty && drpMoreSize.Text.Trim() != "between")
                    {
                        // Single-value comparisons use only the From box. Greater than with 500
                        // gives the key "Sizegreater than500" and the value "500", and an empty
                        // From box adds nothing.
                        key = string.Format("{0}{1}{2}", "Size", drpMoreSize.Text.Trim(), txtFromSize.Text.Trim());
                        newitem.Name = key;
                        newitem.SubItems.Add(txtFromSize.Text.Trim());
                        newitem.SubItems.Add("False");
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                    }
                }
                // Selects the first row and focuses lvBasic after the additions, as the other Add
                // handlers do.
                lvBasic.Items[0].Selected = true;
                lvBasic.Select();
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "button1_Click()", ex.Message);
            }
        }

        /// <summary>
        /// Same as btnAddHeaders_Click except that every row carries exclude True. Keys leave out
        /// the flag, so a header value already added as an include row is not added again.
        /// </summary>
        private void btnAddHeadersExclude_Click(object sender, EventArgs e)
        {
            try
            {
                if (drpCategories.Text.Trim() != string.Empty && chkCategories.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("Categories");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpCategories.Text.Trim());
                    newitem.SubItems.Add("True");
                    string key = string.Format("{0}{1}{2}", "Categories", "Equals", drpCategories.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpReadUnread.Text.Trim() != string.Empty && chkOnlyItemsThatAre.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("Read Or Unread");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpReadUnread.Text.Trim());
                    newitem.SubItems.Add("True");
                    string key = string.Format("{0}{1}{2}", "Read Or Unread", "Equals", drpReadUnread.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpHasAttachments.Text.Trim() != string.Empty && chkItemsWith.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("HasAttachments");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpHasAttachments.Text.Trim());
                    newitem.SubItems.Add("True");
                    string key = string.Format("{0}{1}{2}", "HasAttachments", "Equals", drpHasAttachments.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpImportance.Text.Trim() != string.Empty && chkImportance.Checked == true)
                {
                    ListViewItem newitem = new ListViewItem("Importance");
                    newitem.SubItems.Add("Equals");
                    newitem.SubItems.Add(drpImportance.Text.Trim());
                    newitem.SubItems.Add("True");
                    string key = string.Format("{0}{1}{2}", "Importance", "Equals", drpImportance.Text.Trim());
                    newitem.Name = key;
                    if (!lvBasic.Items.ContainsKey(key))
                    {
                        lvBasic.Items.Add(newitem);
                    }
                }

                if (drpMoreSize.Text.Trim().ToLower() != "doesn't matter")
                {
                    ListViewItem newitem = new ListViewItem("Size");
                    newitem.SubItems.Add(drpMoreSize.Text.Trim());

                    string key = string.Empty;
                    if (drpMoreSize.Text.Trim() == "between")
                    {
                        if (txtFromSize.Text.Trim() != string.Empty && txtToSize.Text.Trim() != string.Empty)
                        {
                            // Between still needs both size boxes; the exclude row's key matches
                            // the include row's key for the same bounds.
                            key = string.Format("{0}{1}{2}to{3}", "Size", drpMoreSize.Text.Trim(), txtFromSize.Text.Trim(), txtToSize.Text.Trim());
                            newitem.Name = key;
                            newitem.SubItems.Add(string.Format("{0} to {1}", txtFromSize.Text.Trim(), txtToSize.Text.Trim()));
                            newitem.SubItems.Add("True");
                            if (!lvBasic.Items.ContainsKey(key))
                            {
                                lvBasic.Items.Add(newitem);
                            }
                        }
                    }
                    else if (txtFromSize.Text.Trim() != string.Empty && drpMoreSize.Text.Trim() != "between")
                    {
                        key = string.Format("{0}{1}{2}", "Size", drpMoreSize.Text.Trim(), txtFromSize.Text.Trim());
                        newitem.Name = key;
                        newitem.SubItems.Add(txtFromSize.Text.Trim());
                        newitem.SubItems.Add("True");
                        if (!lvBasic.Items.ContainsKey(key))
                        {
                            lvBasic.Items.Add(newitem);
                        }
                    }
                }
                lvBasic.Items[0].Selected = true;
                lvBasic.Select();
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "button1_Click()", ex.Message);
            }
        }

        /// <summary>
        /// The Headers tab's Remove. It deletes selected lvBasic rows highest index first, without
        /// a try block for each index, so an error ends the loop.
        /// </summary>
        private void btnRemoveHeaders_Click(object sender, EventArgs e)
        {
            try
            {
                ListView.SelectedIndexCollection selectedidex = lvBasic.SelectedIndices;

                foreach (var item in selectedidex.Cast<int>().OrderByDescending(i => i).ToList())
                {
                    ListViewItem selectedItem = lvBasic.Items[int.Parse(item.ToString())];
                    lvBasic.Items.Remove(selectedItem);

                    if (int.Parse(item.ToString()) != 0)
                    {
                        lvBasic.Items[int.Parse(item.ToString()) - 1].Selected = true;
                        lvBasic.Select();
                    }
                    else if (lvBasic.Items.Count > 0)
                    {
                        lvBasic.Items[0].Selected = true;
                        lvBasic.Select();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Common.Logger.LogManager.GetInstance().WriteToLog("ExchangeCOnnector", "button2_Click()", ex.Message);
            }
        }

        /// <summary>
        /// Collects the checked date-field boxes in the fixed order Received, Modified, Created,
        /// Sent, which differs from their top-to-bottom order on screen (Received, Sent, Created,
        /// Modified). The Add handlers use each box's caption as the row's field name.
        /// </summary>
        private List<CheckBox> GetCheckedReceivedSendItemModified()
        {
            List<CheckBox> items = new List<CheckBox>();

            if (chkItemReceived.Checked == true)
            {
                items.Add(chkItemReceived);
            }
            if (chkItemModified.Checked == true)
            {
                items.Add(chkItemModified);
            }
            if (chkItemCreated.Checked == true)
            {
                items.Add(chkItemCreated);
            }
            if (chkItemSent.Checked == true)
            {
                items.Add(chkItemSent);
            }
            return items;
        }
    }
}
