/*
 * Modal dialog that collects an authentication type, a user name and a password for publishing,
 * and returns them through the authSettings property. The constructor fills the user list from
 * ProfileManager, works out the error-log folder from settings.xml or a fallback, and configures
 * ErrorLogger. In edit mode it also preloads the saved auth type and credential from a
 * task-properties XML file. Picking a stored profile fills in its password, the browse button
 * opens ManagedProfiles and reloads the list, and OK stores a newly typed password as a profile
 * before closing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Security;
using System.Security.Cryptography.X509Certificates;
using System.Net;
namespace ExternalConnector
{
	/// <summary>
	/// Dialog that collects the SharePoint credentials used for publishing.
	/// </summary>
	public class PublishUrl : System.Windows.Forms.Form
	{
        private IContainer components = null;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        /// <summary>
        /// Editable combo: the user can type any name or pick one of the stored profile names
        /// loaded from ProfileManager.
        /// </summary>
        private System.Windows.Forms.ComboBox drpUserName;
        private System.Windows.Forms.Button btnDestSrcBrowse;
        private System.Windows.Forms.Label lblUsernamedesc;
        /// <summary>
        /// Its starting text "StoredCredentials" works as a marker. When the trimmed password
        /// equals it exactly, BtnOk_Click keeps the stored credential and saves no new profile.
        /// </summary>
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.Label lblPassword;
        private System.Windows.Forms.Label lblUserName;
        private System.Windows.Forms.Label lblAuthType;
        /// <summary>
        /// Item order matters: SelectedIndex is stored as AuthType and read back from
        /// PublishAuthType, and index 3 disables credential entry.
        /// </summary>
        private System.Windows.Forms.ComboBox drpAuthType;
        #region dispose

        /// <summary>
        /// Releases the designer container only on explicit disposal (disposing true), then lets
        /// Form release its own resources and child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #region InitializeComponent
        
        /// <summary>
		/// This function to draw form.
		/// </summary>
        private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PublishUrl));
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
            this.drpUserName = new System.Windows.Forms.ComboBox();
            this.btnDestSrcBrowse = new System.Windows.Forms.Button();
            this.lblUsernamedesc = new System.Windows.Forms.Label();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.lblPassword = new System.Windows.Forms.Label();
            this.lblUserName = new System.Windows.Forms.Label();
            this.lblAuthType = new System.Windows.Forms.Label();
            this.drpAuthType = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// btnOk
			//
            this.btnOK.Location = new System.Drawing.Point(266, 118);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 23);
			this.btnOK.TabIndex = 6;
			this.btnOK.Text = "&OK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.BtnOk_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(347, 118);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 7;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // drpUserName
            // 
            this.drpUserName.FormattingEnabled = true;
            this.drpUserName.Location = new System.Drawing.Point(88, 40);
            this.drpUserName.Name = "drpUserName";
            this.drpUserName.Size = new System.Drawing.Size(278, 21);
            this.drpUserName.TabIndex = 27;
            this.drpUserName.SelectedIndexChanged += new System.EventHandler(this.drpUserName_SelectedIndexChanged);
            this.drpUserName.KeyDown += new System.Windows.Forms.KeyEventHandler(Ctrl_A_KeyDown_formAllControls);
            // 
            // btnDestSrcBrowse
            // 
            this.btnDestSrcBrowse.Location = new System.Drawing.Point(372, 40);
            this.btnDestSrcBrowse.Name = "btnDestSrcBrowse";
            this.btnDestSrcBrowse.Size = new System.Drawing.Size(50, 21);
            this.btnDestSrcBrowse.TabIndex = 26;
            this.btnDestSrcBrowse.Text = "...";
            this.btnDestSrcBrowse.UseVisualStyleBackColor = true;
            this.btnDestSrcBrowse.Click += new System.EventHandler(this.btnDestSrcBrowse_Click);
            // 
            // lblUsernamedesc
            // 
            this.lblUsernamedesc.AutoSize = true;
            this.lblUsernamedesc.Location = new System.Drawing.Point(99, 65);
            this.lblUsernamedesc.Name = "lblUsernamedesc";
            this.lblUsernamedesc.Size = new System.Drawing.Size(254, 13);
            this.lblUsernamedesc.TabIndex = 25;
            this.lblUsernamedesc.Text = "(johndoe@contoso.com, contoso\\johndoe, johndoe)";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(88, 88);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(334, 20);
            this.txtPassword.TabIndex = 24;
            this.txtPassword.Text = "StoredCredentials";
            // 
            // lblPassword
            //
            this.lblPassword.AutoSize = true;
            this.lblPassword.Location = new System.Drawing.Point(24, 91);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(56, 13);
            this.lblPassword.TabIndex = 23;
            this.lblPassword.Text = "Password:";
            // 
            // lblUserName
            // 
            this.lblUserName.AutoSize = true;
            this.lblUserName.Location = new System.Drawing.Point(19, 43);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(63, 13);
            this.lblUserName.TabIndex = 22;
            this.lblUserName.Text = "User Name:";
            // 
            // lblAuthType
            //
            this.lblAuthType.AutoSize = true;
            this.lblAuthType.Location = new System.Drawing.Point(2, 12);
            this.lblAuthType.Name = "lblAuthType";
            this.lblAuthType.Size = new System.Drawing.Size(78, 13);
            this.lblAuthType.TabIndex = 30;
            this.lblAuthType.Text = "Authentication:";
            // 
            // drpAuthType
            // 
            this.drpAuthType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.drpAuthType.FormattingEnabled = true;
            this.drpAuthType.Items.AddRange(new object[] {
            "Windows Authentication",
            "Forms Authentication",
            "Office 365 Cloud based identity",
            "Federated Authentication"});
            this.drpAuthType.Location = new System.Drawing.Point(88, 9);
            this.drpAuthType.Name = "drpAuthType";
            this.drpAuthType.Size = new System.Drawing.Size(334, 21);
            this.drpAuthType.TabIndex = 31;
            this.drpAuthType.SelectedIndexChanged += new System.EventHandler(this.drpAuthType_SelectedIndexChanged);
			// 
			// PublishUrl
			// 
            this.AcceptButton = this.btnOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(433, 153);
			this.ControlBox = false;
            this.Controls.Add(this.drpAuthType);
            this.Controls.Add(this.lblAuthType);
            this.Controls.Add(this.drpUserName);
            this.Controls.Add(this.btnDestSrcBrowse);
            this.Controls.Add(this.lblUsernamedesc);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.lblPassword);
            this.Controls.Add(this.lblUserName);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PublishUrl";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "SharePoint Credentials";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
        /// <summary>
        /// Assigned only by BtnOk_Click or the public setter, so it stays null after Cancel unless
        /// a caller set it.
        /// </summary>
        private PublishAuthTypes authSettings_;
        /// <summary>
        /// Authentication settings chosen in this dialog
        /// </summary>
        public PublishAuthTypes authSettings
        {
            get { return authSettings_; }
            set { authSettings_ = value; }
        }
        /// <summary>
        /// taskProperties is passed to XDocument.Load, so it names the task's XML file; it is read
        /// only when isEditMode is true.
        /// </summary>
        public PublishUrl(bool isEditMode, string taskName, string taskProperties)
        {
            InitializeComponent();
            // Selecting index 0 raises drpAuthType_SelectedIndexChanged, which enables the
            // credential controls as the starting state.
            drpAuthType.SelectedIndex = 0;
            try
            {
                ProfileManager p = new ProfileManager();
                String[] profiles = p.GetProfiles();
                this.drpUserName.Items.AddRange(profiles);
                this.drpUserName.Text = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
                string LogFolderLoc = string.Empty;
                // The configuration folder under the machine-wide application-data folder is
                // created if missing, before settings.xml is looked for in it.
                string ApplicationLogFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\" + "Pelvera" + "\\" + "ExternalDataConnector" + "\\" + "2x" + "\\" + "Config";
                if (!System.IO.Directory.Exists(ApplicationLogFolder))
                {
                    System.IO.Directory.CreateDirectory(ApplicationLogFolder);
                }
                string ApplicationSettingsFileNameWithPath = ApplicationLogFolder + "\\" + "settings.xml";
                // Without settings.xml the log root falls back to a folder under the shared
                // documents folder.
                if (!System.IO.File.Exists(ApplicationSettingsFileNameWithPath))
                {
                    LogFolderLoc = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments) + "\\" + "ExternalDataConnector2x";
                }
                else
                {
                    System.Xml.Linq.XDocument xRead = System.Xml.Linq.XDocument.Load(ApplicationSettingsFileNameWithPath);
                    var xreadElements = from xmlElements in xRead.Descendants("AppdataFolder")
                                        select xmlElements;
                    // Every AppdataFolder element is visited, and each successful read overwrites
                    // LogFolderLoc, so the last readable Location wins. An element without
                    // Location throws, is logged, and does not stop the loop.
                    foreach (var xreadItems in xreadElements)
                    {
                        try
                        {
                            LogFolderLoc = string.Format("{0}", ((System.Xml.Linq.XElement)(xreadItems)).Element("Location").Value);
                        }
                        catch (Exception ex)
                        {
                            ErrorLogger.GetInstance().WriteToLog("PublishUrl", "AppDataFolderRead", ex.Message);
                        }
                    }
                }
                // An empty result, from an empty Location or from no AppdataFolder element, falls
                // back to ConnectorParent.AppDataPath().
                if (string.IsNullOrEmpty(LogFolderLoc))
                {
                    LogFolderLoc = ConnectorParent.AppDataPath();
                }
                if (!System.IO.Directory.Exists(LogFolderLoc))
                {
                    System.IO.Directory.CreateDirectory(LogFolderLoc);
                }
                // Logger setup comes after the folder is resolved because both ErrorLogPath and
                // the report error path are built from LogFolderLoc.
                ErrorLogger.Initialize(default(Pelvera.Windows.Application.Logging.LogFileType));
                ErrorLogger.GetInstance().ProductLongName = "External Data Connector for SharePoint";
                ErrorLogger.GetInstance().ProductName = "ExternalDataConnector";
                ErrorLogger.GetInstance().GatewaySignalName = "External Data Connector Gateway";
                ErrorLogger.GetInstance().ProductVersion = Product.Version;
                ErrorLogger.GetInstance().ErrorLogPath = LogFolderLoc + "\\ErrorLog";
                Pelvera.ReportServices.mGlob.ErrLogFilePath = LogFolderLoc + "\\ErrorLog";
                //If Edit Mode then  Fill the Username and Password
                if (isEditMode == true)
                {
                    try
                    {
                        System.Xml.Linq.XDocument xRead = System.Xml.Linq.XDocument.Load(taskProperties);
                        var xreadElements = from xmlElements in xRead.Descendants("TaskProperties")
                                            select xmlElements;
                        GetXmlDetails xf = new GetXmlDetails();
                        // Each TaskProperties element overwrites the controls, so the last one
                        // wins. For example, a PublishAuthType of "2" selects the third auth
                        // entry, and PublishUsername is looked up as a profile name to fetch the
                        // saved user name and password.
                        foreach (var xreadItems in xreadElements)
                        {
                            // A missing element, a failed credential lookup, or a non-numeric or
                            // out-of-range index throws into the catch below. Any controls that
                            // element had not yet set keep their earlier values.
                            xf.PublishAuthType = ((System.Xml.Linq.XElement)(xreadItems)).Element("PublishAuthType").Value;
                            xf.PublishUserName = ((System.Xml.Linq.XElement)(xreadItems)).Element("PublishUsername").Value;
                            ProfileManager p1 = new ProfileManager();
                            NetworkCredential n = (System.Net.NetworkCredential)p1.GetNetworkCredential(xf.PublishUserName);
                            this.drpAuthType.SelectedIndex = int.Parse(xf.PublishAuthType);
                            this.drpUserName.Text = n.UserName;
                            this.txtPassword.Text = n.Password;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().WriteToLog("PublishUrl", "PublishUrl_EditMode()", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure outside the edit-mode block is only logged, so the dialog still opens
                // with whatever was set up before it.
                ErrorLogger.GetInstance().WriteToLog("PublishUrl", "PublishUrl()", ex.Message);
            }
           
        }
        public DataTable filteredTable = new DataTable();
        public UInt32 columnReferenceIndex = 1;
        public UInt32 rowReferenceIndex = 1;
        #region buttonOperation
        /// <summary>
        /// This function hanldles OK button operations.
        /// </summary>
        private void BtnOk_Click(Object sender, EventArgs e)
        {
            // The wait cursor is restored at the end in both branches.
            this.Cursor = Cursors.WaitCursor;
            // Both fields must be non-empty; otherwise a warning is shown and the dialog stays
            // open for correction.
            if (this.drpUserName.Text != "" && this.txtPassword.Text != "")
            {
                // A new settings object is built on each successful OK, so the caller reads the
                // values current at closing.
                this.authSettings = new PublishAuthTypes();
                authSettings.AuthType = drpAuthType.SelectedIndex;
                authSettings.UserName = this.drpUserName.Text;
                authSettings.PassWord = this.txtPassword.Text.Trim();
                ProfileManager p = new ProfileManager();
                // Any other text counts as a newly entered password and is stored under the typed
                // user name through AddProfile. The marker keeps the stored credential, and the
                // marker text itself is what goes into PassWord.
                if (this.txtPassword.Text.Trim() != "StoredCredentials")
                {
                    p.AddProfile(drpUserName.Text, txtPassword.Text.Trim());
                    authSettings.PublishWndCredType = "Entered";
                }
                else
                {
                    authSettings.PublishWndCredType = "Default";
                }
                Close();
            }
            else
            {
                MessageBox.Show("User Name and Password cannot be empty", "PublishUrl", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            this.Cursor = Cursors.Default;
        }
        /// <summary>
        /// This function hanldles cancel button operations.
        /// </summary>
        private void BtnCancel_Click(Object sender, EventArgs e)
        {
            // Closes without touching authSettings, so it keeps its previous value.
            Close();
        }
        #endregion
        #region buttonOperations

        /// <summary>
        /// Manage Profiles 
        /// </summary>
        private void btnDestSrcBrowse_Click(object sender, EventArgs e)
        {
            // ShowDialog blocks until the profile manager closes. The list is rebuilt afterwards
            // because profiles may have been added or removed there.
            using (ManagedProfiles profile = new ManagedProfiles())
            {
                profile.ShowDialog();
            }
            // Clearing first stops AddRange from duplicating entries already in the list.
            this.drpUserName.Items.Clear();
            ProfileManager p = new ProfileManager();
            String[] profiles = p.GetProfiles();
            this.drpUserName.Items.AddRange(profiles);
            this.Refresh();
        }
        #endregion
        #region combobox Action
        /// <summary>
        /// Stored Profile selection - Fill the Username and Password
        /// </summary>
        private void drpUserName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ProfileManager p = new ProfileManager();
            // The selected text is the profile key. The credential's UserName replaces it in the
            // box and its password replaces the marker text, so a later OK saves it again as an
            // entered profile.
            if (!string.IsNullOrEmpty(this.drpUserName.Text))
            {
                NetworkCredential n = (System.Net.NetworkCredential)p.GetNetworkCredential(this.drpUserName.Text);
                this.drpUserName.Text = n.UserName;
                this.txtPassword.Text = n.Password;
            }
        }
        /// <summary>
        /// Autenthication type
        /// </summary>
        private void drpAuthType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Controls are re-enabled first so that moving away from index 3 restores them.
            drpUserName.Enabled = true;
            txtPassword.Enabled = true;
            btnDestSrcBrowse.Enabled = true;
            // Index 3 is the fourth item, Federated Authentication, for which the name, password
            // and profile browsing are disabled.
            if (drpAuthType.SelectedIndex == 3)
            {
                drpUserName.Enabled = false;
                txtPassword.Enabled = false;
                btnDestSrcBrowse.Enabled = false;
            }
        }
        /// <summary>
        /// Closes the combobox drop-down when a key is pressed.
        /// </summary>
        private void Ctrl_A_KeyDown_formAllControls(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // The handler is attached only to drpUserName; for any other sender the cast fails
                // and the empty catch swallows the error.
                if (((System.Windows.Forms.ComboBox)(sender)).DroppedDown)
                    ((ComboBox)(sender)).DroppedDown = false;
            }
            catch
            { }
        }
        #endregion
	}
}
