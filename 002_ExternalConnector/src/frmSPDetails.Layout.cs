/*
 * Layout of the "Data source to SharePoint list" wizard (the form had none): seven pages in a
 * WizardTabControl (0 data source, 1 destination site, 2 list and publish options, 3 query,
 * 4 file contents, 5 column mapping, 6 name and trigger) and the Back/Next/Finish/Cancel buttons.
 * Each control is created once; the names other pieces of the class give the same control are
 * properties that point at it.
 */
namespace ExternalConnector
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    public partial class frmSPDetails
    {
        #region Controls declared here
        private Label nw, nx, ru, qk, aHVBgZ, H5dqoZ, H65UrZ;
        private Panel pnlSourceTop, pnlSourceBody, itXElZ, Ux3Xs, pnlODBC, HUnUx, of, pu;
        private GroupBox HUnUX, ol, os, oj, AiZokZ;
        private ComboBox rt, W90IGZ, rj, qe, py, ox, cboTaskFrequency, cboTaskJobDuration;
        private TextBox qj, se, rf, AX6cAZ, rc, tltru, qs, qf, qa, px, rz, txtdbtype, txt_query, txt_stp, sb, pe, pf, rx, txtExportType, txtTaskJobDuration, txtTaskOnceYear;
        private Button bV2XuZ, btnDbProfiles, ra, btnSrcLists, qr, BtnPreview, btnQueryBuilder, btnSelMonths;
        private RadioButton ri, SGg0YZ, qh, qg, rr, optstoreproc, ot, ou;
        private CheckBox chkIsSourceList, pt, qw, tVjtMZ, sa, yW8wx, UlUCKZ, oq, ArHZx, oo, yXepuZ, op, vWG0nZ, chkTaskAdvOptions;
        private Label lbl_Conn_string;
        private NumericUpDown oz, om, ow, Bki0lZ;
        #endregion

        #region Other names of the same controls
        // Data source (page 0)
        private ComboBox LdOQr { get { return cboSourceType; } }
        private ComboBox cmb_databasename { get { return cboSourceType; } }
        private ComboBox drpDatabases { get { return cboSourceType; } }
        private ComboBox cbDataBase { get { return cboSourceType; } }
        private ComboBox cboSource { get { return cboSourceType; } }
        private ComboBox cboDataSource { get { return cboSourceType; } }
        private ComboBox txt_Dsource { get { return rt; } }
        private ComboBox txtOdbcName { get { return rt; } }
        private ComboBox txtODBCdsnname { get { return rt; } }
        private ComboBox cboODBCDriver { get { return rt; } }
        private ComboBox cboProvider { get { return rt; } }
        private Panel pnlODBC2 { get { return HUnUx; } }
        private TextBox txt_servername { get { return qj; } }
        private TextBox txtDBServer { get { return qj; } }
        private TextBox txtDataSource { get { return qj; } }
        private TextBox txtServerName { get { return qj; } }
        private TextBox txtDbServername { get { return qj; } }
        private TextBox tbxHost { get { return se; } }
        private TextBox txtSAPHost { get { return se; } }
        private RadioButton rbWindowsAuthentication { get { return ri; } }
        private RadioButton rdbWindowsAuthentication { get { return ri; } }
        private RadioButton rbIntegrated { get { return ri; } }
        private RadioButton rdbtnWindowsAuth { get { return ri; } }
        private RadioButton winAuthen { get { return ri; } }
        private RadioButton rbSQLAuthentication { get { return SGg0YZ; } }
        private RadioButton rdbSQLAuthentication { get { return SGg0YZ; } }
        private RadioButton rbCredentials { get { return SGg0YZ; } }
        private RadioButton rdbtnSQLAuth { get { return SGg0YZ; } }
        private RadioButton txtsqlauth { get { return SGg0YZ; } }
        private ComboBox su3w1 { get { return cbMapping; } }
        private ComboBox txt_username { get { return cbMapping; } }
        private ComboBox txtDBUserName { get { return cbMapping; } }
        private ComboBox txtSqlUserName { get { return cbMapping; } }
        private ComboBox cboDBUserName { get { return cbMapping; } }
        private TextBox rtf_password { get { return rf; } }
        private TextBox txtDBPassword { get { return rf; } }
        private TextBox txtPassword { get { return rf; } }
        private TextBox txtDbPassword { get { return rf; } }
        private ComboBox txt_dbname { get { return W90IGZ; } }
        private ComboBox txtDBCatalog { get { return W90IGZ; } }
        private ComboBox txtDatabase { get { return W90IGZ; } }
        private ComboBox txtDbName { get { return W90IGZ; } }
        private ComboBox drpDataBaseName { get { return W90IGZ; } }
        private OpenFileDialog nY1ZQ { get { return openFileDialog1; } }
        // Source SharePoint list (page 0, provider 4)
        private TextBox txtSrcSiteColl { get { return AX6cAZ; } }
        private TextBox txtSPURL { get { return AX6cAZ; } }
        private TextBox txtSiteUrlSource { get { return AX6cAZ; } }
        private TextBox txtsrc_Url { get { return AX6cAZ; } }
        private TextBox txtSrcSPUrl { get { return AX6cAZ; } }
        private TextBox txtSrcSiteURL { get { return AX6cAZ; } }
        private ComboBox qz { get { return comboBox5; } }
        private ComboBox drpSPAuthentication { get { return comboBox5; } }
        private ComboBox cbAuth { get { return comboBox5; } }
        private ComboBox cbosrc_AuthType { get { return comboBox5; } }
        private ComboBox cmbSrcAuthentication { get { return comboBox5; } }
        private ComboBox rdbSrcOffice { get { return comboBox5; } }
        private ComboBox rb { get { return cscDataRetrParam; } }
        private ComboBox txtSPUserName { get { return cscDataRetrParam; } }
        private ComboBox txtUserNameSrc { get { return cscDataRetrParam; } }
        private ComboBox txtDbUserName { get { return cscDataRetrParam; } }
        private ComboBox cboSrcUserName { get { return cscDataRetrParam; } }
        private ComboBox txtSrcUserName { get { return cscDataRetrParam; } }
        private TextBox txtSPPassword { get { return rc; } }
        private TextBox txtPasswordSrc { get { return rc; } }
        private TextBox txtSrcSPPassword { get { return rc; } }
        private TextBox txtSrcPassword { get { return rc; } }
        private ComboBox txtSrcSiteList { get { return rj; } }
        private ComboBox drpList { get { return rj; } }
        private ComboBox cbSource { get { return rj; } }
        private ComboBox lstBxSpList { get { return rj; } }
        private ComboBox drpSrcListCollection { get { return rj; } }
        // Destination site (page 1)
        private TextBox txtSPSiteUrl { get { return tltru; } }
        private TextBox txtSiteUrl { get { return tltru; } }
        private TextBox txtUrl { get { return tltru; } }
        private TextBox txtDestinationUrl { get { return tltru; } }
        private ComboBox qp { get { return comboBox1; } }
        private ComboBox cmboAuthType { get { return comboBox1; } }
        private ComboBox drpSPAuthenticationWeb { get { return comboBox1; } }
        private ComboBox cboSpAuthenticationType { get { return comboBox1; } }
        private ComboBox cmbDestSpAuthType { get { return comboBox1; } }
        private ComboBox iQYILZ { get { return cbDataLoadParam; } }
        private ComboBox txtUser { get { return cbDataLoadParam; } }
        private ComboBox txtSPUserNameWeb { get { return cbDataLoadParam; } }
        private ComboBox txtUserName { get { return cbDataLoadParam; } }
        private ComboBox txtuserName { get { return cbDataLoadParam; } }
        private ComboBox cboUserName { get { return cbDataLoadParam; } }
        private TextBox txtpwd { get { return qs; } }
        private TextBox txtSPPasswordWeb { get { return qs; } }
        private TextBox cbCredentials { get { return qs; } }
        private TextBox cboCredentialType { get { return qs; } }
        private TextBox txtDestWndPassword { get { return qs; } }
        // List and publish options (page 2)
        private CheckBox radionextNlist { get { return pt; } }
        private CheckBox rdbtnSPList { get { return pt; } }
        private CheckBox rdbtnDestination { get { return pt; } }
        private GroupBox qb { get { return groupBox8; } }
        private RadioButton dr_lstUpdate { get { return qh; } }
        private RadioButton rbExisting { get { return qh; } }
        private RadioButton rdbExistingList { get { return qh; } }
        private RadioButton rdbtnCreateNewList { get { return qh; } }
        private RadioButton cbNew { get { return qh; } }
        private ComboBox drpListNames { get { return qe; } }
        private ComboBox cbDes { get { return qe; } }
        private ComboBox drpSPList { get { return qe; } }
        private ComboBox cbxExistingList { get { return qe; } }
        private RadioButton chkDestNewList { get { return qg; } }
        private RadioButton cbRego { get { return qg; } }
        private RadioButton rdbtnAddList { get { return qg; } }
        private TextBox txtNewListName { get { return qf; } }
        private TextBox txtListName { get { return qf; } }
        private TextBox tbxCreateNewList { get { return qf; } }
        private ComboBox qc { get { return cboTargetType; } }
        private ComboBox cmbListTemplates { get { return cboTargetType; } }
        private ComboBox cbListTemplates { get { return cboTargetType; } }
        private ComboBox V1If3 { get { return comboBox6; } }
        private ComboBox cbOverwrite { get { return comboBox6; } }
        private ComboBox cbxWriteCondition { get { return comboBox6; } }
        private CheckBox cbAutoSync { get { return qw; } }
        private CheckBox chkAutoSync { get { return qw; } }
        private CheckBox chkNextExstList { get { return tVjtMZ; } }
        private CheckBox rdbtnFileShare { get { return tVjtMZ; } }
        private CheckBox rdbtnPublish { get { return tVjtMZ; } }
        private Panel groupBox13 { get { return pu; } }
        private TextBox txtSite { get { return qa; } }
        private TextBox txtPublishUrll { get { return qa; } }
        private TextBox txtpubDesurl { get { return qa; } }
        private ComboBox txtNextExstList { get { return py; } }
        private ComboBox cbPublishListName { get { return py; } }
        private ComboBox cmbpubTaskname { get { return py; } }
        private TextBox txtsiteFile { get { return px; } }
        private TextBox txtPublishDocName { get { return px; } }
        private TextBox txtPublishFileName { get { return px; } }
        private ComboBox pw { get { return cbohtmlTableIndex; } }
        private ComboBox cbPublishFileFormat { get { return cbohtmlTableIndex; } }
        private ComboBox cmbPublishFileFormat { get { return cbohtmlTableIndex; } }
        private ComboBox pv { get { return cbotblIndex; } }
        private ComboBox cbPublishingOverwriteCondition { get { return cbotblIndex; } }
        private ComboBox cmbPublishOverWriteCond { get { return cbotblIndex; } }
        private CheckBox chkPublishFile { get { return sa; } }
        private CheckBox cbExportOldData { get { return sa; } }
        private CheckBox chkExport { get { return sa; } }
        private TextBox txtsitePath { get { return rz; } }
        private TextBox tbxExportPath { get { return rz; } }
        private TextBox txtExportPath { get { return rz; } }
        // Query (page 3)
        private TextBox txt_ConnectionString { get { return txtdbtype; } }
        private Label txtConString { get { return lbl_Conn_string; } }
        private RadioButton optquery { get { return rr; } }
        private RadioButton rdbTableOrView { get { return rr; } }
        private RadioButton rbQuery { get { return rr; } }
        private RadioButton rdbtnManual { get { return rr; } }
        private RadioButton raManual { get { return rr; } }
        private TextBox hFj3oZ { get { return txt_query; } }
        private TextBox txtQuery { get { return txt_query; } }
        private TextBox tbxManual { get { return txt_query; } }
        private TextBox txtSelectQuery { get { return txt_query; } }
        private TextBox txtTableOrView { get { return txt_query; } }
        private RadioButton ro { get { return optstoreproc; } }
        private RadioButton rdbtnQueryBuilder { get { return optstoreproc; } }
        private RadioButton CBuilder { get { return optstoreproc; } }
        private TextBox Bz5b4Z { get { return txt_stp; } }
        private TextBox txtSource { get { return txt_stp; } }
        private TextBox txtQueryBuilder { get { return txt_stp; } }
        private TextBox txtSourceQueryStep3 { get { return txt_stp; } }
        private TextBox txtDBQuery { get { return txt_stp; } }
        // Column mapping (page 5)
        private DataGridView ti0Mn { get { return oneClickDataGrid1; } }
        private DataGridView dataGridView_ColumnMappings { get { return oneClickDataGrid1; } }
        private DataGridView dgSPDetails { get { return oneClickDataGrid1; } }
        private DataGridView grdViewMappings { get { return oneClickDataGrid1; } }
        private DataGridView colMapGridVw { get { return oneClickDataGrid1; } }
        private CheckBox chkUseCredentials { get { return yW8wx; } }
        // Name and trigger (page 6)
        private TextBox pg { get { return txtTaskName; } }
        private TextBox tbxConnectionName { get { return txtTaskName; } }
        private TextBox tbxDescription { get { return sb; } }
        private TextBox rtbDescription { get { return sb; } }
        private TextBox txtdest_Username { get { return pe; } }
        private TextBox txtsrc_Username { get { return pf; } }
        private TextBox tbxCompleteAction { get { return rx; } }
        private TextBox cmbCompleteAction { get { return rx; } }
        private RadioButton radNoneSchedule { get { return TempRadioButton; } }
        private RadioButton oe { get { return ScheduleRadioButton; } }
        private Panel aRtfPZ { get { return of; } }
        private ComboBox pc { get { return cboScheduleType; } }
        private DateTimePicker T0rKR { get { return TimeTextBox; } }
        private DateTimePicker flb9MZ { get { return DateTextBox; } }
        private GroupBox oy { get { return xmlNodePanel; } }
        private GroupBox pnlTaskDaily { get { return xmlNodePanel; } }
        private ComboBox ov { get { return cscTblType; } }
        private GroupBox pnlTaskWeekly { get { return ol; } }
        private GroupBox pnlTaskMonthly { get { return os; } }
        private GroupBox pnlTaskOnce { get { return oj; } }
        private GroupBox pnlTaskWhileIdle { get { return AiZokZ; } }
        private CheckBox chkTaskWeeklySunday { get { return UlUCKZ; } }
        private CheckBox chkTaskWeeklyMonday { get { return oq; } }
        private CheckBox chkTaskWeeklyTuesday { get { return ArHZx; } }
        private CheckBox chkTaskWeeklyWednesday { get { return oo; } }
        private CheckBox chkTaskWeeklyThursday { get { return yXepuZ; } }
        private CheckBox chkTaskWeeklyFriday { get { return op; } }
        private CheckBox chkTaskWeeklySaturday { get { return vWG0nZ; } }
        // Frame
        private ErrorProvider ep { get { return errorProvider1; } }
        private TabControl cmbTaskType { get { return wizardTab; } }
        #endregion

        private void initializeDialog()
        {
            components = new System.ComponentModel.Container();
            errorProvider1 = new ErrorProvider(components);
            openFileDialog1 = new OpenFileDialog();
            SuspendLayout();
            Text = "Connection Wizard - Data source to SharePoint list";
            ClientSize = new Size(760, 560);
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;

            panel1 = new Panel { Dock = DockStyle.Top, Height = 56, BackColor = Color.White };
            nw = Lbl(panel1, "", 10, 8, 720);
            nw.Font = new Font(Font, FontStyle.Bold);
            nx = Lbl(panel1, "", 24, 30, 720);
            panel2 = new Panel { Dock = DockStyle.Bottom, Height = 44 };
            btnBack = Btn(panel2, "< Back", 400, 10, BackIconButton_Click);
            btnNext = Btn(panel2, "Next >", 490, 10, btnNext_Click);
            btnFinish = Btn(panel2, "Finish", 580, 10, btnFinish_Click);
            btnCancelWizard = Btn(panel2, "Cancel", 670, 10, btnCancelWizard_Click);
            wizardTab = new WizardTabControl { Dock = DockStyle.Fill };
            tabPage1 = new TabPage("Data source");
            tabPage2 = new TabPage("Destination site");
            tabPage3 = new TabPage("List and publish options");
            tabPage4 = new TabPage("Query");
            tabPage5 = new TabPage("File contents");
            tabPage6 = new TabPage("Column mapping");
            tabPage7 = new TabPage("Name and trigger");
            wizardTab.TabPages.AddRange(new[] { tabPage1, tabPage2, tabPage3, tabPage4, tabPage5, tabPage6, tabPage7 });
            Controls.Add(wizardTab);
            Controls.Add(panel2);
            Controls.Add(panel1);

            // Page 0: the data source. itXElZ holds a database or file source, Ux3Xs a SharePoint list.
            pnlSourceTop = new Panel { Dock = DockStyle.Top, Height = 40 };
            Lbl(pnlSourceTop, "Data source:", 10, 12, 120);
            cboSourceType = Cbo(pnlSourceTop, 140, 8, 300, "SQL Server", "Oracle", "CSV file (*.csv)", "Excel workbook (*.xlsx)", "SharePoint list", "ODBC data source", "Outlook data file (*.pst)");
            pnlSourceBody = new Panel { Dock = DockStyle.Fill };
            tabPage1.Controls.Add(pnlSourceBody);
            tabPage1.Controls.Add(pnlSourceTop);
            itXElZ = new Panel();
            pnlODBC = new Panel { Location = new Point(0, 0), Size = new Size(740, 30) };
            ru = Lbl(pnlODBC, "ODBC driver:", 10, 6, 120);
            rt = Cbo(pnlODBC, 140, 2, 300);
            itXElZ.Controls.Add(pnlODBC);
            qk = Lbl(itXElZ, "Server name:", 10, 38, 120);
            qj = Txt(itXElZ, 140, 34, 440);
            bV2XuZ = Btn(itXElZ, "Browse...", 590, 33, btnFileNamePath_Click);
            aHVBgZ = Lbl(itXElZ, "Host:", 10, 68, 120);
            se = Txt(itXElZ, 140, 64, 300);
            HUnUx = new Panel { Location = new Point(0, 94), Size = new Size(740, 110) };
            ri = Rdo(HUnUx, "Windows authentication", 140, 2, 200);
            SGg0YZ = Rdo(HUnUx, "SQL authentication", 350, 2, 200);
            Lbl(HUnUx, "User name:", 10, 34, 120);
            cbMapping = Cbo(HUnUx, 140, 30, 300);
            cbMapping.DropDownStyle = ComboBoxStyle.DropDown;
            btnDbProfiles = Btn(HUnUx, "Profiles...", 450, 29, btnProfmanager_Click);
            Lbl(HUnUx, "Password:", 10, 66, 120);
            rf = Txt(HUnUx, 140, 62, 300);
            rf.PasswordChar = '*';
            itXElZ.Controls.Add(HUnUx);
            HUnUX = new GroupBox { Text = "Connect to a database", Location = new Point(10, 206), Size = new Size(720, 60) };
            H5dqoZ = Lbl(HUnUX, "Select or enter a database name", 10, 26, 200);
            W90IGZ = Cbo(HUnUX, 220, 22, 300);
            W90IGZ.DropDownStyle = ComboBoxStyle.DropDown;
            itXElZ.Controls.Add(HUnUX);
            chkIsSourceList = Chk(itXElZ, "PST: by export type:", 10, 278, 130);
            txtExportType = Txt(itXElZ, 140, 276, 200);
            Ux3Xs = new Panel();
            Lbl(Ux3Xs, "Site URL:", 10, 8, 120);
            AX6cAZ = Txt(Ux3Xs, 140, 4, 440);
            Lbl(Ux3Xs, "Authentication:", 10, 40, 120);
            comboBox5 = Cbo(Ux3Xs, 140, 36, 300, AuthTypes());
            Lbl(Ux3Xs, "User name:", 10, 72, 120);
            cscDataRetrParam = Cbo(Ux3Xs, 140, 68, 300);
            cscDataRetrParam.DropDownStyle = ComboBoxStyle.DropDown;
            ra = Btn(Ux3Xs, "Profiles...", 450, 67, btnSourceBrowse_Click);
            Lbl(Ux3Xs, "Password:", 10, 104, 120);
            rc = Txt(Ux3Xs, 140, 100, 300);
            rc.PasswordChar = '*';
            btnSrcLists = Btn(Ux3Xs, "Lists", 450, 131, (s, e) => LoadSPLists(string.Empty));
            Lbl(Ux3Xs, "List:", 10, 136, 120);
            rj = Cbo(Ux3Xs, 140, 132, 300);
            pnlSourceBody.Controls.Add(itXElZ);
            pnlSourceBody.Controls.Add(Ux3Xs);

            // Page 1: the destination site.
            Lbl(tabPage2, "Site URL:", 10, 14, 120);
            tltru = Txt(tabPage2, 140, 10, 440);
            Lbl(tabPage2, "Authentication:", 10, 46, 120);
            comboBox1 = Cbo(tabPage2, 140, 42, 300, AuthTypes());
            Lbl(tabPage2, "User name:", 10, 78, 120);
            cbDataLoadParam = Cbo(tabPage2, 140, 74, 300);
            cbDataLoadParam.DropDownStyle = ComboBoxStyle.DropDown;
            qr = Btn(tabPage2, "Profiles...", 450, 73, btnManageProfile_Click);
            Lbl(tabPage2, "Password:", 10, 110, 120);
            qs = Txt(tabPage2, 140, 106, 300);
            qs.PasswordChar = '*';

            // Page 2: the destination list, publishing and export.
            pt = Chk(tabPage3, "Add the items to a SharePoint list", 10, 8, 400);
            groupBox8 = new GroupBox { Text = "Destination list", Location = new Point(10, 32), Size = new Size(720, 150) };
            tabPage3.Controls.Add(groupBox8);
            qh = Rdo(groupBox8, "Existing list:", 10, 22, 120);
            qe = Cbo(groupBox8, 140, 20, 300);
            qg = Rdo(groupBox8, "New list:", 10, 52, 120);
            qf = Txt(groupBox8, 140, 50, 300);
            Lbl(groupBox8, "Template:", 450, 54, 70);
            cboTargetType = Cbo(groupBox8, 520, 50, 180, "GenericList", "Announcements", "Contacts", "Tasks");
            Lbl(groupBox8, "If the item exists:", 10, 86, 120);
            comboBox6 = Cbo(groupBox8, 140, 82, 300, "Skip the list item if already exists", "Overwrite the existing list item", "Update the existing list item", "Add as new list item", "");
            qw = Chk(groupBox8, "Keep the list in step with the source (AutoSync)", 140, 114, 400);
            tVjtMZ = Chk(tabPage3, "Publish the data as a file to a document library", 10, 190, 400);
            pu = new Panel { Location = new Point(10, 214), Size = new Size(720, 90), Enabled = false };
            tabPage3.Controls.Add(pu);
            Lbl(pu, "Site URL:", 10, 6, 120);
            qa = Txt(pu, 140, 2, 300);
            Lbl(pu, "Library:", 450, 6, 70);
            py = Cbo(pu, 520, 2, 120);
            py.DropDownStyle = ComboBoxStyle.DropDown;
            Btn(pu, "Libraries", 640, 31, (s, e) => PublishDestinationList());
            Lbl(pu, "File name:", 10, 36, 120);
            px = Txt(pu, 140, 32, 300);
            Lbl(pu, "Format:", 450, 36, 70);
            cbohtmlTableIndex = Cbo(pu, 520, 32, 180, ".csv", ".xlsx", ".html");
            Lbl(pu, "If the file exists:", 10, 66, 120);
            cbotblIndex = Cbo(pu, 140, 62, 300, "Skip the file if already exists", "Overwrite the existing file", "Add as new list item", "Add as a new version");
            sa = Chk(tabPage3, "Export the data to a file:", 10, 314, 200);
            rz = Txt(tabPage3, 220, 312, 360);

            // Page 3: the query over the source.
            Lbl(tabPage4, "Data source:", 10, 12, 120);
            txtdbtype = Txt(tabPage4, 140, 8, 300);
            txtdbtype.ReadOnly = true;
            Lbl(tabPage4, "Connection:", 10, 40, 120);
            lbl_Conn_string = Lbl(tabPage4, "", 140, 40, 590);
            lbl_Conn_string.Height = 30;
            rr = Rdo(tabPage4, "Query:", 10, 76, 120);
            txt_query = Txt(tabPage4, 140, 74, 590);
            txt_query.Multiline = true;
            txt_query.Height = 90;
            optstoreproc = Rdo(tabPage4, "Query builder:", 10, 176, 120);
            txt_stp = Txt(tabPage4, 140, 174, 590);
            txt_stp.Multiline = true;
            txt_stp.Height = 90;
            btnQueryBuilder = Btn(tabPage4, "Build...", 140, 272, btnQueryBuilder_Click);
            BtnPreview = Btn(tabPage4, "Preview", 230, 272, BtnPreview_Click);

            // Page 4: the rows of a CSV/XLSX source.
            dataGridView1 = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false };
            tabPage5.Controls.Add(dataGridView1);

            // Page 5: list column <-> source column (+ the key column flag).
            oneClickDataGrid1 = new OneClickDataGrid { Dock = DockStyle.Fill, EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2 };
            tabPage6.Controls.Add(oneClickDataGrid1);
            yW8wx = new CheckBox { Text = "Map the columns of the same name", Dock = DockStyle.Top };
            tabPage6.Controls.Add(yW8wx);

            // Page 6: name, description and trigger.
            Lbl(tabPage7, "Connection name:", 10, 12, 120);
            txtTaskName = Txt(tabPage7, 140, 8, 300);
            Lbl(tabPage7, "Description:", 10, 40, 120);
            sb = Txt(tabPage7, 140, 36, 300);
            Lbl(tabPage7, "Destination user:", 450, 12, 100);
            pe = Txt(tabPage7, 550, 8, 180);
            pe.ReadOnly = true;
            Lbl(tabPage7, "Source user:", 450, 40, 100);
            pf = Txt(tabPage7, 550, 36, 180);
            pf.ReadOnly = true;
            Lbl(tabPage7, "Run when done:", 10, 68, 120);
            rx = Txt(tabPage7, 140, 64, 300);
            grpTaskRunType = new GroupBox { Text = "Start", Location = new Point(10, 94), Size = new Size(720, 46) };
            tabPage7.Controls.Add(grpTaskRunType);
            TempRadioButton = Rdo(grpTaskRunType, "Run now", 130, 18, 120);
            ScheduleRadioButton = Rdo(grpTaskRunType, "Schedule", 260, 18, 120);
            of = new Panel { Location = new Point(10, 146), Size = new Size(720, 190) };
            tabPage7.Controls.Add(of);
            Lbl(of, "Schedule:", 0, 6, 120);
            cboScheduleType = Cbo(of, 130, 2, 180, "Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle");
            Lbl(of, "Start time:", 330, 6, 70);
            TimeTextBox = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "HH:mm", ShowUpDown = true, Location = new Point(410, 2), Width = 90 };
            of.Controls.Add(TimeTextBox);
            Panel recurrence = new Panel { Location = new Point(0, 32), Size = new Size(720, 150) };
            of.Controls.Add(recurrence);
            xmlNodePanel = Grp(recurrence, "Daily");
            Lbl(xmlNodePanel, "Every", 10, 26, 50);
            oz = Num(xmlNodePanel, 60, 22, 1, 365);
            Lbl(xmlNodePanel, "days", 130, 26, 50);
            ol = Grp(recurrence, "Weekly");
            Lbl(ol, "Every", 10, 26, 50);
            om = Num(ol, 60, 22, 1, 52);
            Lbl(ol, "weeks on:", 130, 26, 70);
            UlUCKZ = Chk(ol, "Sunday", 10, 56, 95);
            oq = Chk(ol, "Monday", 105, 56, 95);
            ArHZx = Chk(ol, "Tuesday", 200, 56, 95);
            oo = Chk(ol, "Wednesday", 295, 56, 95);
            yXepuZ = Chk(ol, "Thursday", 390, 56, 95);
            op = Chk(ol, "Friday", 485, 56, 95);
            vWG0nZ = Chk(ol, "Saturday", 580, 56, 95);
            os = Grp(recurrence, "Monthly");
            ot = Rdo(os, "Day", 10, 24, 60);
            ow = Num(os, 80, 22, 1, 31);
            ou = Rdo(os, "The", 10, 56, 60);
            cscTblType = Cbo(os, 80, 54, 100, "First", "Second", "Third", "Fourth", "Last");
            ox = Cbo(os, 190, 54, 110, "Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday");
            H65UrZ = Lbl(os, "of the months chosen:", 310, 58, 140);
            btnSelMonths = Btn(os, "Months...", 460, 53, btnSelMonths_Click);
            oj = Grp(recurrence, "Once");
            Lbl(oj, "Date:", 10, 26, 50);
            DateTextBox = new DateTimePicker { Format = DateTimePickerFormat.Short, Location = new Point(60, 22), Width = 120 };
            oj.Controls.Add(DateTextBox);
            AiZokZ = Grp(recurrence, "When idle");
            Lbl(AiZokZ, "After", 10, 26, 50);
            Bki0lZ = Num(AiZokZ, 60, 22, 1, 999);
            Lbl(AiZokZ, "minutes idle", 130, 26, 100);

            // Controls of other versions of this wizard that its code still sets or reads, with no
            // place on these pages: the navigation's target switches stay off, and the other
            // schedule page's frequency, job duration and year fields are saved by nothing.
            chkTargetDatabase = new CheckBox();
            chkOnlyETL = new CheckBox();
            chkTargetFile = new CheckBox();
            cboTaskFrequency = new ComboBox();
            chkTaskAdvOptions = new CheckBox();
            txtTaskJobDuration = new TextBox();
            cboTaskJobDuration = new ComboBox();
            txtTaskOnceYear = new TextBox();

            // Defaults of a new connection.
            ri.Checked = true;
            pt.Checked = true;
            qh.Checked = true;
            rr.Checked = true;
            TempRadioButton.Checked = true;
            ot.Checked = true;
            ov.Enabled = ox.Enabled = H65UrZ.Enabled = false;
            ov.SelectedIndex = 0;
            ox.SelectedIndex = 0;
            comboBox1.SelectedIndex = 0;

            // The existing handlers.
            Load += SPDetails_Load;
            cboSourceType.SelectedIndexChanged += cbLocation_SelectedIndexChanged;
            rt.SelectedIndexChanged += cmbDriver_SelectedIndexChanged;
            SGg0YZ.CheckedChanged += radMyCredentials_CheckedChanged;
            cbMapping.SelectedIndexChanged += drpSqlUserName_SelectedIndexChanged_1;
            comboBox5.SelectedIndexChanged += rdWAuth_CheckedChanged;
            cscDataRetrParam.SelectedIndexChanged += drpOracleUserName_SelectedIndexChanged;
            comboBox1.SelectedIndexChanged += rdSqlAuth_CheckedChanged;
            cbDataLoadParam.SelectedIndexChanged += drpUserName_SelectedIndexChanged;
            pt.CheckedChanged += chkssl_CheckedChanged;
            tVjtMZ.CheckedChanged += chkauth_CheckedChanged;
            tVjtMZ.CheckedChanged += PublishOption_CheckedChanged;
            qh.CheckedChanged += radIntegratedAuthentication_CheckedChanged;
            yW8wx.CheckedChanged += chkautosrcmappings_CheckedChanged;
            ScheduleRadioButton.CheckedChanged += RadioButton2_CheckedChanged;
            cboScheduleType.SelectedIndexChanged += cboType_SelectedIndexChanged;
            om.KeyPress += nodays_KeyPress;
            Bki0lZ.KeyPress += idle_txt_KeyPress;
            ou.CheckedChanged += RadioOnDay_CheckedChanged;
            chkTaskAdvOptions.CheckedChanged += chkTaskAdvOptions_CheckedChanged;
            txtTaskOnceYear.KeyPress += txtTaskOnceYear_KeyPress;
            txtTaskJobDuration.KeyPress += txtTaskOnceMinutes_KeyPress;
            radIntegratedAuthentication_CheckedChanged(qh, EventArgs.Empty);
            radMyCredentials_CheckedChanged(SGg0YZ, EventArgs.Empty);
            ResumeLayout(false);
        }

        private static string[] AuthTypes()
        {
            return new[] { "Windows Authentication", "Forms Authentication", "Office 365 Cloud based identity", "Federated Authentication" };
        }

        private static Label Lbl(Control parent, string text, int x, int y, int width)
        {
            Label label = new Label { Text = text, Location = new Point(x, y), Size = new Size(width, 18) };
            parent.Controls.Add(label);
            return label;
        }

        private static TextBox Txt(Control parent, int x, int y, int width)
        {
            TextBox box = new TextBox { Location = new Point(x, y), Width = width };
            parent.Controls.Add(box);
            return box;
        }

        private static ComboBox Cbo(Control parent, int x, int y, int width, params string[] items)
        {
            ComboBox box = new ComboBox { Location = new Point(x, y), Width = width, DropDownStyle = ComboBoxStyle.DropDownList };
            box.Items.AddRange(items);
            parent.Controls.Add(box);
            return box;
        }

        private static Button Btn(Control parent, string text, int x, int y, EventHandler click)
        {
            Button button = new Button { Text = text, Location = new Point(x, y), Width = 80 };
            button.Click += click;
            parent.Controls.Add(button);
            return button;
        }

        private static RadioButton Rdo(Control parent, string text, int x, int y, int width)
        {
            RadioButton radio = new RadioButton { Text = text, Location = new Point(x, y), Width = width };
            parent.Controls.Add(radio);
            return radio;
        }

        private static CheckBox Chk(Control parent, string text, int x, int y, int width)
        {
            CheckBox check = new CheckBox { Text = text, Location = new Point(x, y), Width = width };
            parent.Controls.Add(check);
            return check;
        }

        private static NumericUpDown Num(Control parent, int x, int y, int min, int max)
        {
            NumericUpDown number = new NumericUpDown { Location = new Point(x, y), Width = 60, Minimum = min, Maximum = max };
            parent.Controls.Add(number);
            return number;
        }

        private static GroupBox Grp(Control parent, string text)
        {
            GroupBox group = new GroupBox { Text = text, Dock = DockStyle.Fill, Visible = false };
            parent.Controls.Add(group);
            return group;
        }
    }
}
