namespace ExternalConnector
{
   
    using System;
    using System.Collections.Generic;
    using Microsoft.Win32;
    using Microsoft.VisualBasic;
    using System.IO;
    using System.Windows.Forms;
    using System.Xml.Linq;
    public partial class frmSPDetails : System.Windows.Forms.Form
    {

        private void SelectItem(string opt)
        {
            string w = opt.ToLower();
            switch (w)
            {
                case "skip the list item if already exists":
                    cmbOverwriteCondition.SelectedIndex = 0;
                    break;
                case "overwrite the existing list item":
                    cmbOverwriteCondition.SelectedIndex = 1;
                    break;
                case "update the existing list item":
                    cmbOverwriteCondition.SelectedIndex = 2;
                    break;
                case "add as new list item":
                    cmbOverwriteCondition.SelectedIndex = 3;
                    break;
                default:
                    cmbOverwriteCondition.SelectedIndex = 4;
                    break;
            }
        }

        private void LoadRecurrenceSettings(GetScheduleDetails schedules)
        {
            int index = cboScheduleType.Items.IndexOf(schedules.ScheduleType);
            cboScheduleType.SelectedIndex = index;
            pnlTaskDaily.Visible = false;
            pnlTaskMonthly.Visible = false;
            pnlTaskWeekly.Visible = false;
            pnlTaskOnce.Visible = false;
            idleSettings.Visible = false;
            txtTaskName.Text = schedules.TaskName;
            ScheduleRadioButton.Checked = true;
            pnlScheduleSettings.Enabled = true;
            pnlScheduleSettings.Enabled = true;
            TimeTextBox.Value = DateTime.Parse(schedules.StartTime);
            switch (schedules.ScheduleType)
            {
                case "Daily":
                    pnlTaskDaily.Visible = true;
                    pnlTaskDaily.Dock = DockStyle.Fill;
                    pnlTaskDaily.BringToFront();
                    numDaysInterval.Value = decimal.Parse(schedules.DaysInterval);
                    break;
                case "Monthly":
                    pnlTaskMonthly.Visible = true;
                    pnlTaskMonthly.Dock = DockStyle.Fill;
                    pnlTaskMonthly.BringToFront();
                    monthNames = schedules.SelectedMonths;
                    if (schedules.OptDayChecked.ToLower() == "false")
                    {
                        rdbDayOfWeek.Checked = true;
                        cmbWeekPart.Text = schedules.WeekPart;
                        cmbWeekDay.Text = schedules.WeekDays;
                        SelectMonths publishSelectedMonths = new SelectMonths(schedules.SelectedMonths);
                    }
                    else
                        numDayOfMonth.Value = decimal.Parse(schedules.DayOfMonth);
                    break;
                case "Weekly":
                    chkMonday.Checked = false;
                    chkTuesday.Checked = false;
                    chkWednesday.Checked = false;
                    chkThursday.Checked = false;
                    chkFriday.Checked = false;
                    chkSaturday.Checked = false;
                    chkSunday.Checked = false;
                    string[] words = null;
                    words = Strings.Split(schedules.SelectedWeekDays, " | ");
                    int k = 0;
                    for (k = 0; k <= Information.UBound(words, 1); k++)
                    {
                        switch ((words[k]).ToString())
                        {
                            case "MONDAY":
                                chkMonday.Checked = true;
                                break;
                            case "TUESDAY":
                                chkTuesday.Checked = true;
                                break;
                            case "WEDNESDAY":
                                chkWednesday.Checked = true;
                                break;
                            case "THURSDAY":
                                chkThursday.Checked = true;
                                break;
                            case "FRIDAY":
                                chkFriday.Checked = true;
                                break;
                            case "SATURDAY":
                                chkSaturday.Checked = true;
                                break;
                            case "SUNDAY":
                                chkSunday.Checked = true;
                                break;
                        }
                    }
                    pnlTaskWeekly.Visible = true;
                    pnlTaskWeekly.Dock = DockStyle.Fill;
                    pnlTaskWeekly.BringToFront();
                    numWeeksInterval.Value = decimal.Parse(schedules.WeeksInterval);
                    break;
                case "Once":
                    pnlTaskOnce.Visible = true;
                    pnlTaskOnce.Dock = DockStyle.Fill;
                    pnlTaskOnce.BringToFront();
                    DateTextBox.Value = DateTime.Parse(schedules.StartDate);
                    break;
                case "When idle":
                    idleSettings.Visible = true;
                    idleSettings.Dock = DockStyle.Fill;
                    idleSettings.BringToFront();
                    numIdleMinutes.Value = decimal.Parse(schedules.IdleInterval);
                    break;
                case "At System startup":
                    break;
                case "At Logon":
                    break;
                default:
                    pnlTaskDaily.Visible = true;
                    pnlTaskDaily.Dock = DockStyle.Fill;
                    pnlTaskDaily.BringToFront();
                    numDaysInterval.Value = decimal.Parse(schedules.DaysInterval);
                    break;
            }
        }
       



        private List<ColumnMapping> mappingDetails(string taskName)
        {
            List<ColumnMapping> mapping = new List<ColumnMapping>();
            try
            {
                string pth = string.Empty;
                if (nodeIndex == 0)
                {

                    string FolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(FolderPath))
                    {
                        Directory.CreateDirectory(FolderPath);
                    }
                    string filepathXM = string.Format("{0}\\settings.xml", FolderPath);
                    if (!File.Exists(filepathXM))
                    {
                        pth = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "TaskSettings", taskName, "Mappings");
                    }
                    else
                    {
                        XDocument settingsDocument1 = XDocument.Load(filepathXM);
                        IEnumerable<XElement> appdataFolders1 = settingsDocument1.Descendants("AppdataFolder");
                        foreach (XElement appdataf1 in appdataFolders1)
                        {
                            XElement appdataFolder1 = appdataf1;
                            try
                            {
                                pth = string.Format(@"{0}\{1}\{2}\{3}.xml", appdataFolder1.Element("Location").Value, "TaskSettings", taskName, "Mappings");
                            }
                            catch (Exception ex2)
                            {
                                ExceptionViewer.WriteErrorLog(ex2);
                                LogHelper.Instance.WriteToLog("frmSPDetails", "AppDataFolderRead", ex2.Message);
                            }
                        }
                    }
                }
                else
                {

                    string FolderPath = string.Format(@"{0}\{1}\{2}\{3}\{4}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config");
                    if (!Directory.Exists(FolderPath))
                    {
                        Directory.CreateDirectory(FolderPath);
                    }
                    string filepathXM = string.Format("{0}\\settings.xml", FolderPath);
                    if (!File.Exists(filepathXM))
                    {
                        pth = string.Format(@"{0}\{1}\{2}\{3}\{4}.xml", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ExternalDataConnector2x", "RunnowTasks", taskName, "Mappings");
                    }
                    else
                    {
                        XDocument settingsDocument = XDocument.Load(filepathXM);
                        IEnumerable<XElement> appdataFolders = settingsDocument.Descendants("AppdataFolder");
                        foreach (XElement appdataf in appdataFolders)
                        {
                            XElement appdataFolder = appdataf;
                            try
                            {
                                pth = string.Format(@"{0}\{1}\{2}\{3}.xml", appdataFolder.Element("Location").Value, "RunnowTasks", taskName, "Mappings");
                            }
                            catch (Exception ex2)
                            {
                                ExceptionViewer.WriteErrorLog(ex2);
                                LogHelper.Instance.WriteToLog("frmSPDetails", "AppDataFolderRead", ex2.Message);
                            }
                        }
                    }
                }
              
                

                XDocument load = XDocument.Load(pth);
                IEnumerable<XElement> root = load.Descendants("Column");
                foreach (XElement child in root)
                {
                    ColumnMapping Maps = new ColumnMapping();
                    Maps.listColumn = child.Element("listColumn").Value;
                    Maps.fldType = child.Element("listColumn").Value.Split(new char[] { '(' })[1].Trim();
                    Maps.dbColumn = child.Element("dbColumn").Value;
                    Maps.refColumn = child.Element("refColumn").Value;
                    mapping.Add(Maps);
                }


                List<string> lstsrc = new List<string>();
                List<string> lstdst = new List<string>();

                for (int i = 0; i <= mapping.Count - 1; i++)
                {
                    lstsrc = new List<string>();
                    lstdst = new List<string>();

                    gridColumnMapping.Rows.Add();
                    var mapping1 = mapping[i];
                    var cboCmbSrcCol = (DataGridViewComboBoxCell)(gridColumnMapping.Rows[i].Cells[0]);
                    foreach (var itms in cboCmbSrcCol.Items)
                    {
                        object objitms = itms;
                        lstsrc.Add(objitms.ToString());

                    }
                    if (lstsrc.Contains(mapping1.listColumn))
                    {
                        cboCmbSrcCol.Value = mapping1.listColumn;
                    }

                    var cboCmbDstCol = (DataGridViewComboBoxCell)(gridColumnMapping.Rows[i].Cells[1]);
                    foreach (var itms in cboCmbDstCol.Items)
                    {
                        object objitms = itms;
                        lstdst.Add(objitms.ToString());

                    }
                    if (lstdst.Contains(mapping1.dbColumn))
                    {
                        cboCmbDstCol.Value = mapping1.dbColumn;
                    }
                    var ChkCmbSrcCol = (DataGridViewCheckBoxCell)(gridColumnMapping.Rows[i].Cells[2]);
                    ChkCmbSrcCol.Value = bool.Parse(mapping1.refColumn);

                }

            }
            catch (Exception ex)
            {
                ExceptionViewer.WriteErrorLog(ex);
                LogHelper.Instance.WriteToLog("frmSPDetails()", "mappingDetails()", ex.Message);
            }
            return mapping;
        }



        private static string[] GetOdbcDriverNames()
        {
            string[] valueNames = null;
            try
            {
                using (RegistryKey regHklm = Microsoft.Win32.Registry.LocalMachine)
                {
                    using (RegistryKey regDrivers = regHklm.OpenSubKey(@"SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"))
                    {
                        if (regDrivers != null)
                        {
                           valueNames = regDrivers.GetValueNames();
                            
                        }
                    }
                }
                
            }
            catch (Exception ex)
            {
                ExceptionViewer.WriteErrorLog(ex);
                LogHelper.Instance.WriteToLog("frmSPDetails", "GetOdbcDriverNames()", ex.Message);
            }
            return valueNames;
        }


        private string connectionstringBldr(string driver)
        {
            if (driver.ToLower().Contains("sql server"))
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text, txtDatabasePassword.Text.Trim());
                    displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text);

                }

            }
             else if (driver.ToLower().Contains("sql anywhere"))
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    connString = string.Format("Driver={0};DatabaseName={1};EngineName={2};Trusted_Connection=yes;LINKs=tcpip(host={3})", driver, cmbDatabaseName.Text.Trim(), txtServerName.Text.Trim(), txtSAPHost.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};DatabaseName={1};EngineName={2};uid={3};pwd={4};LINKs=tcpip(host={5})", driver, cmbDatabaseName.Text.Trim(), txtServerName.Text.Trim(), cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim(), txtSAPHost.Text.Trim());

                    displayConnString = string.Format("Driver={0};DatabaseName={1};EngineName={2};uid={3};LINKs=tcpip(host={4})", driver, cmbDatabaseName.Text.Trim(), txtServerName.Text.Trim(), cmbDatabaseUserName.Text.Trim(), txtSAPHost.Text.Trim());

                }

            }
            else if (driver.ToLower().Contains("mysql odbc"))
            {
                connString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text.Trim(), txtDatabasePassword.Text.Trim());
                displayConnString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; Option=3", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text.Trim());

            }
            else if (driver.ToLower().Contains("oracle"))
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    connString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", driver, txtServerName.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", driver, txtServerName.Text.Trim(), cmbDatabaseUserName.Text, txtDatabasePassword.Text.Trim());
                    displayConnString = string.Format("Driver={0};Server={1};UID={2};", driver, txtServerName.Text.Trim(), cmbDatabaseUserName.Text);

                }

            }
            else if (driver.ToLower().Contains("*.mdb") || driver.ToLower().Contains("*.accdb") || driver.ToLower().Contains("*.db") || driver.ToLower().Contains("*.dbf"))
            {
                connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", driver, txtServerName.Text.Trim());
                displayConnString = connString;
            }
            else if (driver.ToLower().Contains("*.xls") || driver.ToLower().Contains("*.xlsx") || driver.ToLower().Contains("*.xlsm"))
            {
                connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", driver, txtServerName.Text.Trim());
                displayConnString = connString;
            }
            else if (driver.ToLower().Contains("*.csv"))
            {
                connString = string.Format("Driver={{{0}}};DBQ={1};UID=;PWD=;", driver, Path.GetDirectoryName( txtServerName.Text.Trim()));
                displayConnString = connString;
            }
            else
            {
                if (rdbWindowsAuthentication.Checked)
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text, txtDatabasePassword.Text.Trim());
                    displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", driver, txtServerName.Text.Trim(), cmbDatabaseName.Text.Trim(), cmbDatabaseUserName.Text);

                }

            }
            return connString;
        }

        private void cmbDriver_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetVisibility();
            
        }

        private void SetVisibility()
        {
            grpDatabaseAuthentication.Visible = false;
            grpDatabase.Visible = false;
            lblSAPHost.Visible = false;
            txtSAPHost.Visible = false;
            if (cboODBCDriver.Text.ToLower().Contains("*.xls") || cboODBCDriver.Text.ToLower().Contains("*.xlsx"))
            {

                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Browse:";
                lblServerName.Visible = true;
                txtServerName.Visible = true;
            }
            else if (cboODBCDriver.Text.ToLower().Contains("*.csv"))
            {
                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Browse:";
                lblServerName.Visible = true;
                txtServerName.Visible = true;
            }
            else if (cboODBCDriver.Text.ToLower().Contains("*.mdb") || cboODBCDriver.Text.ToLower().Contains("*.accdb") || cboODBCDriver.Text.ToLower().Contains("*.dbf") || cboODBCDriver.Text.ToLower().Contains("*.db"))
            {

                grpDatabaseAuthentication.Visible = false;
                grpDatabase.Visible = false;
                btnBrowseFile.Visible = true;
                lblServerName.Text = "Browse:";
                lblServerName.Visible = true;
                txtServerName.Visible = true;
            }
           else if (cboODBCDriver.Text.ToLower().Contains("oracle"))
            {
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
                grpDatabase.Visible = false;
            }
            else if (cboODBCDriver.Text.ToLower().Contains("sql anywhere"))
            {
                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
                lblSAPHost.Visible = true;
                txtSAPHost.Visible = true;

            }
            else
            {

                grpDatabaseAuthentication.Visible = true;
                grpDatabase.Visible = true;
                btnBrowseFile.Visible = false;
                lblServerName.Text = "Server name:";
            }
        }


        private void rdWAuth_CheckedChanged(object sender, EventArgs e)
        {
            cmbSourceUserName.Enabled = true;
            txtSourcePassword.Enabled = true;
            btnSourceProfiles.Enabled = true;
            if (cmbSourceAuthentication.SelectedIndex == 3)
            {
                cmbSourceUserName.Enabled = false;
                txtSourcePassword.Enabled = false;
                btnSourceProfiles.Enabled = false;
            }
        }

        private void rdSqlAuth_CheckedChanged(object sender, EventArgs e)
        {
            cmbSharePointUserName.Enabled = true;
            txtSharePointPassword.Enabled = true;
            btnSharePointProfiles.Enabled = true;
            if (cmbSharePointAuthentication.SelectedIndex == 3)
            {
                cmbSharePointUserName.Enabled = false;
                txtSharePointPassword.Enabled = false;
                btnSharePointProfiles.Enabled = false;
            }
        }

        private void chkautosrcmappings_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                gridColumnMapping.DataSource = null;
                int n = 0;
                if (rdbExistingList.Checked)
                {
                    if (chkMapSameNameColumns.Checked)
                    {
                        DataGridViewComboBoxCell cmdsrcCol = (DataGridViewComboBoxCell)gridColumnMapping[1, 0];
                        DataGridViewComboBoxCell cmddstCol = (DataGridViewComboBoxCell)gridColumnMapping[0, 0];

                        List<string> lstdg = new List<string>();
                        foreach (var itms in cmddstCol.Items)
                        {
                            try
                            {
                                var WordS = itms.ToString().Split('(')[0].Trim();
                                lstdg.Add(WordS.ToLower());
                            }
                            catch (Exception ex)
                            {
                                ExceptionViewer.WriteErrorLog(ex);
                                LogHelper.Instance.WriteToLog("frmspdetails", "chkautosrcmappings_checked", ex.Message);
                            }
                        }
                        foreach (var itms in cmdsrcCol.Items)
                        {
                            var s = itms;
                            try
                            {
                                var WordS = s.ToString().Split('(')[0].Trim();
                                var srcindexOf = lstdg.IndexOf(WordS.ToLower());
                                if (srcindexOf != -1)
                                {

                                    gridColumnMapping.Rows.Add();
                                    cmdsrcCol = (DataGridViewComboBoxCell)gridColumnMapping[1, n];
                                    cmddstCol = (DataGridViewComboBoxCell)gridColumnMapping[0, n];
                                    cmdsrcCol.Value = s;
                                    cmddstCol.Value = cmddstCol.Items[srcindexOf].ToString();
                                    n++;
                                }
                            }
                            catch (Exception ex)
                            {
                                ExceptionViewer.WriteErrorLog(ex);
                                LogHelper.Instance.WriteToLog("frmspdetails", "chkautosrcmappings_checked", ex.Message);
                            }
                        }
                    }
                    else
                    {
                        gridColumnMapping.Rows.Clear();
                    }


                }
                else
                {
                    if (chkMapSameNameColumns.Checked)
                    {
                        DataGridViewComboBoxCell cmdsrcCol = (DataGridViewComboBoxCell)gridColumnMapping[2, 0];
                        DataGridViewComboBoxCell cmddstCol = (DataGridViewComboBoxCell)gridColumnMapping[1, 0];
                        DataGridViewTextBoxCell txtdstCol = (DataGridViewTextBoxCell)gridColumnMapping[0, 0];
                        foreach (var itms in cmdsrcCol.Items)
                        {
                            var s = itms;
                            try
                            {
                                var WordS = s.ToString().Split('(')[0].Trim();
                                var WordN = s.ToString().Split('(')[1].Trim().TrimEnd(')');
                                gridColumnMapping.Rows.Add();
                                cmdsrcCol = (DataGridViewComboBoxCell)gridColumnMapping[2, n];
                                cmddstCol = (DataGridViewComboBoxCell)gridColumnMapping[1, n];
                                txtdstCol = (DataGridViewTextBoxCell)gridColumnMapping[0, n];
                                cmdsrcCol.Value = s;
                                cmddstCol.Value = typecast(WordN);
                                txtdstCol.Value = WordS;
                                n++;
                            }
                            catch (Exception ex)
                            {
                                ExceptionViewer.WriteErrorLog(ex);
                                LogHelper.Instance.WriteToLog("frmspdetails", "chkautosrcmappings_checked", ex.Message);
                            }


                        }


                    }
                    else
                    {
                        gridColumnMapping.Rows.Clear();
                    }
                }


            }
            catch (Exception ex)
            {
                ExceptionViewer.WriteErrorLog(ex);
                LogHelper.Instance.WriteToLog("frmSPDetails", "chkAutoSrcMappings_Checked", ex.Message);
            }


        }
        private string typecast(string srcCol)
        {
            if (cboSourceType.SelectedIndex == 4)
            {
                switch (srcCol.ToLower())
                {
                    case "text":
                        return "Single line of text";                       
                    case "note":
                        return "Multiple line of text";
                    case "number":
                        return "Number";
                    case "datetime":
                        return "Date and Time";
                    case "boolean":
                        return "Yes/No";
                    case "user":
                        return "Person or Group";                        
                    default:
                        return "Single line of text";
                }


            }
            else
            {
                if (srcCol.ToLower().Contains("varchar"))
                {
                    return "Single line of text";
                }
                else if (srcCol.ToLower().Contains("int"))
                {
                    return "Number";
                }
                else if (srcCol.ToLower().Contains("datetime"))
                {
                    return "Date and Time";
                }
                else if (srcCol.ToLower().Contains("bit"))
                {
                    return "Yes/No";
                }
                else
                {
                    return "Single line of text";
                }
            }

        }

        private void chkssl_CheckedChanged(object sender, EventArgs e)
        {
            grpDestinationList.Enabled = false;
            if (chkDestination.Checked)
            {
                grpDestinationList.Enabled = true;
            }
        }

        private void chkauth_CheckedChanged(object sender, EventArgs e)
        {
            pnlPublish.Enabled = false;
            if (chkPublish.Checked)
            {
                pnlPublish.Enabled = true;
            }
        }

        private void btnBrosw_Click(object sender, EventArgs e)
        {
            ConnectionString("");
        }
    }
}
