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
                    V1If3.SelectedIndex = 0;
                    break;
                case "overwrite the existing list item":
                    V1If3.SelectedIndex = 1;
                    break;
                case "update the existing list item":
                    V1If3.SelectedIndex = 2;
                    break;
                case "add as new list item":
                    V1If3.SelectedIndex = 3;
                    break;
                default:
                    V1If3.SelectedIndex = 4;
                    break;
            }
        }

        private void LoadRecurrenceSettings(GetScheduleDetails schedules)
        {
            int index = pc.Items.IndexOf(schedules.ScheduleType);
            pc.SelectedIndex = index;
            oy.Visible = false;
            os.Visible = false;
            ol.Visible = false;
            oj.Visible = false;
            AiZokZ.Visible = false;
            pg.Text = schedules.TaskName;
            oe.Checked = true;
            aRtfPZ.Enabled = true;
            of.Enabled = true;
            T0rKR.Value = DateTime.Parse(schedules.StartTime);
            switch (schedules.ScheduleType)
            {
                case "Daily":
                    oy.Visible = true;
                    oy.Dock = DockStyle.Fill;
                    oy.BringToFront();
                    oz.Value = decimal.Parse(schedules.DaysInterval);
                    break;
                case "Monthly":
                    os.Visible = true;
                    os.Dock = DockStyle.Fill;
                    os.BringToFront();
                    monthNames = schedules.SelectedMonths;
                    if (schedules.OptDayChecked.ToLower() == "false")
                    {
                        ou.Checked = true;
                        ov.Text = schedules.WeekPart;
                        ox.Text = schedules.WeekDays;
                        SelectMonths publishSelectedMonths = new SelectMonths(schedules.SelectedMonths);
                    }
                    else
                        ow.Value = decimal.Parse(schedules.DayOfMonth);
                    break;
                case "Weekly":
                    oq.Checked = false;
                    ArHZx.Checked = false;
                    oo.Checked = false;
                    yXepuZ.Checked = false;
                    op.Checked = false;
                    vWG0nZ.Checked = false;
                    UlUCKZ.Checked = false;
                    string[] words = null;
                    words = Strings.Split(schedules.SelectedWeekDays, " | ");
                    int k = 0;
                    for (k = 0; k <= Information.UBound(words, 1); k++)
                    {
                        switch ((words[k]).ToString())
                        {
                            case "MONDAY":
                                oq.Checked = true;
                                break;
                            case "TUESDAY":
                                ArHZx.Checked = true;
                                break;
                            case "WEDNESDAY":
                                oo.Checked = true;
                                break;
                            case "THURSDAY":
                                yXepuZ.Checked = true;
                                break;
                            case "FRIDAY":
                                op.Checked = true;
                                break;
                            case "SATURDAY":
                                vWG0nZ.Checked = true;
                                break;
                            case "SUNDAY":
                                UlUCKZ.Checked = true;
                                break;
                        }
                    }
                    ol.Visible = true;
                    ol.Dock = DockStyle.Fill;
                    ol.BringToFront();
                    om.Value = decimal.Parse(schedules.WeeksInterval);
                    break;
                case "Once":
                    oj.Visible = true;
                    oj.Dock = DockStyle.Fill;
                    oj.BringToFront();
                    flb9MZ.Value = DateTime.Parse(schedules.StartDate);
                    break;
                case "When idle":
                    AiZokZ.Visible = true;
                    AiZokZ.Dock = DockStyle.Fill;
                    AiZokZ.BringToFront();
                    Bki0lZ.Value = decimal.Parse(schedules.IdleInterval);
                    break;
                case "At System startup":
                    break;
                case "At Logon":
                    break;
                default:
                    oy.Visible = true;
                    oy.Dock = DockStyle.Fill;
                    oy.BringToFront();
                    oz.Value = decimal.Parse(schedules.DaysInterval);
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

                    ti0Mn.Rows.Add();
                    var mapping1 = mapping[i];
                    var cboCmbSrcCol = (DataGridViewComboBoxCell)(ti0Mn.Rows[i].Cells[0]);
                    foreach (var itms in cboCmbSrcCol.Items)
                    {
                        object objitms = itms;
                        lstsrc.Add(objitms.ToString());

                    }
                    if (lstsrc.Contains(mapping1.listColumn))
                    {
                        cboCmbSrcCol.Value = mapping1.listColumn;
                    }

                    var cboCmbDstCol = (DataGridViewComboBoxCell)(ti0Mn.Rows[i].Cells[1]);
                    foreach (var itms in cboCmbDstCol.Items)
                    {
                        object objitms = itms;
                        lstdst.Add(objitms.ToString());

                    }
                    if (lstdst.Contains(mapping1.dbColumn))
                    {
                        cboCmbDstCol.Value = mapping1.dbColumn;
                    }
                    var ChkCmbSrcCol = (DataGridViewCheckBoxCell)(ti0Mn.Rows[i].Cells[2]);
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
                if (ri.Checked)
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", driver, qj.Text.Trim(), W90IGZ.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", driver, qj.Text.Trim(), W90IGZ.Text.Trim(), su3w1.Text, rf.Text.Trim());
                    displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", driver, qj.Text.Trim(), W90IGZ.Text.Trim(), su3w1.Text);

                }

            }
             else if (driver.ToLower().Contains("sql anywhere"))
            {
                if (ri.Checked)
                {
                    connString = string.Format("Driver={0};DatabaseName={1};EngineName={2};Trusted_Connection=yes;LINKs=tcpip(host={3})", driver, W90IGZ.Text.Trim(), qj.Text.Trim(), se.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};DatabaseName={1};EngineName={2};uid={3};pwd={4};LINKs=tcpip(host={5})", driver, W90IGZ.Text.Trim(), qj.Text.Trim(), su3w1.Text.Trim(), rf.Text.Trim(), se.Text.Trim());

                    displayConnString = string.Format("Driver={0};DatabaseName={1};EngineName={2};uid={3};LINKs=tcpip(host={4})", driver, W90IGZ.Text.Trim(), qj.Text.Trim(), su3w1.Text.Trim(), se.Text.Trim());

                }

            }
            else if (driver.ToLower().Contains("mysql odbc"))
            {
                connString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; PWD={4}; Option=3", driver, qj.Text.Trim(), W90IGZ.Text.Trim(), su3w1.Text.Trim(), rf.Text.Trim());
                displayConnString = string.Format("Driver={0}; Server={1}; Database={2}; User={3}; Option=3", driver, qj.Text.Trim(), W90IGZ.Text.Trim(), su3w1.Text.Trim());

            }
            else if (driver.ToLower().Contains("oracle"))
            {
                if (ri.Checked)
                {
                    connString = string.Format("Driver={0};Server={1};Trusted_Connection=yes;", driver, qj.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};Server={1};UID={2};PWD={3};", driver, qj.Text.Trim(), su3w1.Text, rf.Text.Trim());
                    displayConnString = string.Format("Driver={0};Server={1};UID={2};", driver, qj.Text.Trim(), su3w1.Text);

                }

            }
            else if (driver.ToLower().Contains("*.mdb") || driver.ToLower().Contains("*.accdb") || driver.ToLower().Contains("*.db") || driver.ToLower().Contains("*.dbf"))
            {
                connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", driver, qj.Text.Trim());
                displayConnString = connString;
            }
            else if (driver.ToLower().Contains("*.xls") || driver.ToLower().Contains("*.xlsx") || driver.ToLower().Contains("*.xlsm"))
            {
                connString = string.Format("Driver={0};DBQ={1};UID=;PWD=;", driver, qj.Text.Trim());
                displayConnString = connString;
            }
            else if (driver.ToLower().Contains("*.csv"))
            {
                connString = string.Format("Driver={{{0}}};DBQ={1};UID=;PWD=;", driver, Path.GetDirectoryName( qj.Text.Trim()));
                displayConnString = connString;
            }
            else
            {
                if (ri.Checked)
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};Trusted_Connection=yes;", driver, qj.Text.Trim(), W90IGZ.Text.Trim());
                    displayConnString = connString;
                }
                else
                {
                    connString = string.Format("Driver={0};Server={1};Database={2};UID={3};PWD={4};", driver, qj.Text.Trim(), W90IGZ.Text.Trim(), su3w1.Text, rf.Text.Trim());
                    displayConnString = string.Format("Driver={0};Server={1};Database={2};UID={3};", driver, qj.Text.Trim(), W90IGZ.Text.Trim(), su3w1.Text);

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
            HUnUx.Visible = false;
            HUnUX.Visible = false;
            aHVBgZ.Visible = false;
            se.Visible = false;
            if (rt.Text.ToLower().Contains("*.xls") || rt.Text.ToLower().Contains("*.xlsx"))
            {

                HUnUx.Visible = false;
                HUnUX.Visible = false;
                bV2XuZ.Visible = true;
                qk.Text = "Browse:";
                qk.Visible = true;
                qj.Visible = true;
            }
            else if (rt.Text.ToLower().Contains("*.csv"))
            {
                HUnUx.Visible = false;
                HUnUX.Visible = false;
                bV2XuZ.Visible = true;
                qk.Text = "Browse:";
                qk.Visible = true;
                qj.Visible = true;
            }
            else if (rt.Text.ToLower().Contains("*.mdb") || rt.Text.ToLower().Contains("*.accdb") || rt.Text.ToLower().Contains("*.dbf") || rt.Text.ToLower().Contains("*.db"))
            {

                HUnUx.Visible = false;
                HUnUX.Visible = false;
                bV2XuZ.Visible = true;
                qk.Text = "Browse:";
                qk.Visible = true;
                qj.Visible = true;
            }
           else if (rt.Text.ToLower().Contains("oracle"))
            {
                HUnUx.Visible = true;
                HUnUX.Visible = true;
                bV2XuZ.Visible = false;
                qk.Text = "Server name:";
                HUnUX.Visible = false;
            }
            else if (rt.Text.ToLower().Contains("sql anywhere"))
            {
                HUnUx.Visible = true;
                HUnUX.Visible = true;
                bV2XuZ.Visible = false;
                qk.Text = "Server name:";
                aHVBgZ.Visible = true;
                se.Visible = true;

            }
            else
            {

                HUnUx.Visible = true;
                HUnUX.Visible = true;
                bV2XuZ.Visible = false;
                qk.Text = "Server name:";
            }
        }


        private void rdWAuth_CheckedChanged(object sender, EventArgs e)
        {
            rb.Enabled = true;
            rc.Enabled = true;
            ra.Enabled = true;
            if (qz.SelectedIndex == 3)
            {
                rb.Enabled = false;
                rc.Enabled = false;
                ra.Enabled = false;
            }
        }

        private void rdSqlAuth_CheckedChanged(object sender, EventArgs e)
        {
            iQYILZ.Enabled = true;
            qs.Enabled = true;
            qr.Enabled = true;
            if (qp.SelectedIndex == 3)
            {
                iQYILZ.Enabled = false;
                qs.Enabled = false;
                qr.Enabled = false;
            }
        }

        private void chkautosrcmappings_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ti0Mn.DataSource = null;
                int n = 0;
                if (qh.Checked)
                {
                    if (yW8wx.Checked)
                    {
                        DataGridViewComboBoxCell cmdsrcCol = (DataGridViewComboBoxCell)ti0Mn[1, 0];
                        DataGridViewComboBoxCell cmddstCol = (DataGridViewComboBoxCell)ti0Mn[0, 0];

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

                                    ti0Mn.Rows.Add();
                                    cmdsrcCol = (DataGridViewComboBoxCell)ti0Mn[1, n];
                                    cmddstCol = (DataGridViewComboBoxCell)ti0Mn[0, n];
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
                        ti0Mn.Rows.Clear();
                    }


                }
                else
                {
                    if (yW8wx.Checked)
                    {
                        DataGridViewComboBoxCell cmdsrcCol = (DataGridViewComboBoxCell)ti0Mn[2, 0];
                        DataGridViewComboBoxCell cmddstCol = (DataGridViewComboBoxCell)ti0Mn[1, 0];
                        DataGridViewTextBoxCell txtdstCol = (DataGridViewTextBoxCell)ti0Mn[0, 0];
                        foreach (var itms in cmdsrcCol.Items)
                        {
                            var s = itms;
                            try
                            {
                                var WordS = s.ToString().Split('(')[0].Trim();
                                var WordN = s.ToString().Split('(')[1].Trim().TrimEnd(')');
                                ti0Mn.Rows.Add();
                                cmdsrcCol = (DataGridViewComboBoxCell)ti0Mn[2, n];
                                cmddstCol = (DataGridViewComboBoxCell)ti0Mn[1, n];
                                txtdstCol = (DataGridViewTextBoxCell)ti0Mn[0, n];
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
                        ti0Mn.Rows.Clear();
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
            if (LdOQr.SelectedIndex == 4)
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
            qb.Enabled = false;
            if (pt.Checked)
            {
                qb.Enabled = true;
            }
        }

        private void chkauth_CheckedChanged(object sender, EventArgs e)
        {
            pu.Enabled = false;
            if (tVjtMZ.Checked)
            {
                pu.Enabled = true;
            }
        }

        private void btnBrosw_Click(object sender, EventArgs e)
        {
            ConnectionString("");
        }
    }
}
