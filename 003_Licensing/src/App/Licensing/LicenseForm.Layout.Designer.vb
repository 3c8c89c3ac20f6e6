Namespace App.Licensing
Partial Class LicenseForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Me.CopyrightLabel = New System.Windows.Forms.Label()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ProductBannerLabel = New System.Windows.Forms.Label()
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.PurchaseLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.AgreementLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.LicenseAgreementButton = New System.Windows.Forms.Button()
        Me.RequestLicenseButton = New System.Windows.Forms.Button()
        Me.ProgramFolderLabel = New System.Windows.Forms.Label()
        Me.AppDataFolderLabel = New System.Windows.Forms.Label()
        Me.ProgramFolderTextBox = New System.Windows.Forms.TextBox()
        Me.AppDataFolderTextBox = New System.Windows.Forms.TextBox()
        Me.ChangeAppDataFolderButton = New System.Windows.Forms.Button()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.ModulesLabel = New System.Windows.Forms.Label()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.ExpirationPanel = New System.Windows.Forms.Panel()
        Me.LogTextBox = New System.Windows.Forms.RichTextBox()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.MaintenanceStatusTextBox = New System.Windows.Forms.TextBox()
        Me.ServerTextBox = New System.Windows.Forms.TextBox()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.SearchLabel = New System.Windows.Forms.Label()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.EmailLabel = New System.Windows.Forms.Label()
        Me.PhoneTextBox = New System.Windows.Forms.TextBox()
        Me.PhoneLabel = New System.Windows.Forms.Label()
        Me.AddressTextBox = New System.Windows.Forms.TextBox()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.OptionOneRadio = New System.Windows.Forms.RadioButton()
        Me.OptionTwoRadio = New System.Windows.Forms.RadioButton()
        Me.NotesLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.LicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.LicenseTypeLabel = New System.Windows.Forms.Label()
        Me.LicensedToTextBox = New System.Windows.Forms.TextBox()
        Me.LicensedToLabel = New System.Windows.Forms.Label()
        Me.NfrConsultingLicensePanel = New System.Windows.Forms.Panel()
        Me.NfrValidDetailsPanel = New System.Windows.Forms.Panel()
        Me.NfrcRemainingDaysLabel = New System.Windows.Forms.Label()
        Me.NfrcRemainingDaysTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcValidToLabel = New System.Windows.Forms.Label()
        Me.NfrcValidToTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcValidFromLabel = New System.Windows.Forms.Label()
        Me.NfrcValidFromTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcLicensedToLabel = New System.Windows.Forms.Label()
        Me.NfrcLicensedToTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcLicenseTypeLabel = New System.Windows.Forms.Label()
        Me.NfrcLicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcExpiresOnTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcExpiresOnLabel = New System.Windows.Forms.Label()
        Me.NfrcDescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.NfrcDescriptionLabel = New System.Windows.Forms.Label()
        Me.EvaluationPanel = New System.Windows.Forms.Panel()
        Me.EvalDescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.CurrentDayTextBox = New System.Windows.Forms.TextBox()
        Me.CurrentDayLabel = New System.Windows.Forms.Label()
        Me.EvalDurationTextBox = New System.Windows.Forms.TextBox()
        Me.EvalDurationLabel = New System.Windows.Forms.Label()
        Me.EvalRemainingDaysTextBox = New System.Windows.Forms.TextBox()
        Me.EvalRemainingDaysLabel = New System.Windows.Forms.Label()
        Me.EvalDescriptionLabel = New System.Windows.Forms.Label()
        Me.EvalLicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.EvalLicenseTypeLabel = New System.Windows.Forms.Label()
        Me.SecondTabPage = New System.Windows.Forms.TabPage()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.ActionsGroup = New System.Windows.Forms.GroupBox()
        Me.SidePanel = New System.Windows.Forms.Panel()
        Me.SingleMaintenanceStatusTextBox = New System.Windows.Forms.TextBox()
        Me.SingleMaintenanceStatusLabel = New System.Windows.Forms.Label()
        Me.StateTextBox = New System.Windows.Forms.TextBox()
        Me.CityTextBox = New System.Windows.Forms.TextBox()
        Me.CityLabel = New System.Windows.Forms.Label()
        Me.ZipTextBox = New System.Windows.Forms.TextBox()
        Me.ZipLabel = New System.Windows.Forms.Label()
        Me.RegionTextBox = New System.Windows.Forms.TextBox()
        Me.RegionLabel = New System.Windows.Forms.Label()
        Me.LimitTextBox = New System.Windows.Forms.TextBox()
        Me.LimitLabel = New System.Windows.Forms.Label()
        Me.ModeTwoRadio = New System.Windows.Forms.RadioButton()
        Me.ModeOneRadio = New System.Windows.Forms.RadioButton()
        Me.ModeLabel = New System.Windows.Forms.Label()
        Me.KeyLabel = New System.Windows.Forms.Label()
        Me.KeyTextBox = New System.Windows.Forms.TextBox()
        Me.TokenLabel = New System.Windows.Forms.Label()
        Me.TokenTextBox = New System.Windows.Forms.TextBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.WarningTextBox = New System.Windows.Forms.TextBox()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.ErrorTextBox = New System.Windows.Forms.TextBox()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.ProgressTextBox = New System.Windows.Forms.TextBox()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.NoteHintLabel = New System.Windows.Forms.Label()
        Me.CountryTextBox = New System.Windows.Forms.TextBox()
        Me.CountryLabel = New System.Windows.Forms.Label()
        Me.SingleExpirationPanel = New System.Windows.Forms.Panel()
        Me.OutputTextBox = New System.Windows.Forms.RichTextBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.SingleNfrValidDetailsPanel = New System.Windows.Forms.Panel()
        Me.ChecksumTextBox = New System.Windows.Forms.TextBox()
        Me.LinkTextBox = New System.Windows.Forms.TextBox()
        Me.SignatureLabel = New System.Windows.Forms.Label()
        Me.ContactTextBox = New System.Windows.Forms.TextBox()
        Me.ExtraLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcValidFromLabel = New System.Windows.Forms.Label()
        Me.LicenseTextBox = New System.Windows.Forms.TextBox()
        Me.AuthorTextBox = New System.Windows.Forms.TextBox()
        Me.HashTextBox = New System.Windows.Forms.TextBox()
        Me.SignatureTextBox = New System.Windows.Forms.TextBox()
        Me.ChecksumLabel = New System.Windows.Forms.Label()
        Me.HashLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcLicensedToLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcLicenseTypeLabel = New System.Windows.Forms.Label()
        Me.ComputerNameLabel = New System.Windows.Forms.Label()
        Me.FullComputerNameLabel = New System.Windows.Forms.Label()
        Me.ComputerNameTextBox = New System.Windows.Forms.TextBox()
        Me.FullComputerNameTextBox = New System.Windows.Forms.TextBox()
        Me.ProductPictureBox = New System.Windows.Forms.PictureBox()
        Me.ProductBannerTextBox = New System.Windows.Forms.TextBox()
        Me.UpgradeButton = New System.Windows.Forms.Button()
        Me.SupportLabel = New System.Windows.Forms.Label()
        Me.WebLabel = New System.Windows.Forms.Label()
        Me.MainTabs.SuspendLayout()
        Me.FirstTabPage.SuspendLayout()
        Me.ExpirationPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.NfrConsultingLicensePanel.SuspendLayout()
        Me.NfrValidDetailsPanel.SuspendLayout()
        Me.EvaluationPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.ActionsGroup.SuspendLayout()
        Me.SidePanel.SuspendLayout()
        Me.InfoPanel.SuspendLayout()
        Me.SingleExpirationPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SingleNfrValidDetailsPanel.SuspendLayout()
        CType(Me.ProductPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCopyRight
        '
        Me.CopyrightLabel.AutoSize = True
        Me.CopyrightLabel.Location = New System.Drawing.Point(7, 45)
        Me.CopyrightLabel.Name = "lblCopyRight"
        Me.CopyrightLabel.Size = New System.Drawing.Size(433, 13)
        Me.CopyrightLabel.TabIndex = 2
        Me.CopyrightLabel.Text = "Copyright © 2013-2015 Pelvera Software Systems Privated Limited. All Rights Reserve" & _
    "d. " & vbCrLf
        '
        'GroupBox1
        '
        Me.OptionsGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptionsGroup.Location = New System.Drawing.Point(0, 105)
        Me.OptionsGroup.Name = "GroupBox1"
        Me.OptionsGroup.Size = New System.Drawing.Size(547, 3)
        Me.OptionsGroup.TabIndex = 2
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "GroupBox1"
        '
        'lblProductBanner
        '
        Me.ProductBannerLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductBannerLabel.Location = New System.Drawing.Point(1, 2)
        Me.ProductBannerLabel.Name = "lblProductBanner"
        Me.ProductBannerLabel.Size = New System.Drawing.Size(447, 47)
        Me.ProductBannerLabel.TabIndex = 0
        Me.ProductBannerLabel.Visible = False
        '
        'cmdRegister
        '
        Me.RegisterButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RegisterButton.Location = New System.Drawing.Point(142, 418)
        Me.RegisterButton.Name = "cmdRegister"
        Me.RegisterButton.Size = New System.Drawing.Size(124, 23)
        Me.RegisterButton.TabIndex = 16
        Me.RegisterButton.Tag = "http://www.pelvera.com"
        Me.RegisterButton.Text = "&Register license key..."
        '
        'cmdClose
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CancelButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelButton.Location = New System.Drawing.Point(468, 418)
        Me.CancelButton.Name = "cmdClose"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "&Close"
        '
        'lblPurchaseLink
        '
        Me.PurchaseLinkLabel.AutoSize = True
        Me.PurchaseLinkLabel.Location = New System.Drawing.Point(185, 66)
        Me.PurchaseLinkLabel.Name = "lblPurchaseLink"
        Me.PurchaseLinkLabel.Size = New System.Drawing.Size(90, 13)
        Me.PurchaseLinkLabel.TabIndex = 13
        Me.PurchaseLinkLabel.TabStop = True
        Me.PurchaseLinkLabel.Text = "www.pelvera.com"
        '
        'linkAgreement
        '
        Me.AgreementLinkLabel.AutoSize = True
        Me.AgreementLinkLabel.Location = New System.Drawing.Point(7, 86)
        Me.AgreementLinkLabel.Name = "linkAgreement"
        Me.AgreementLinkLabel.Size = New System.Drawing.Size(123, 13)
        Me.AgreementLinkLabel.TabIndex = 3
        Me.AgreementLinkLabel.TabStop = True
        Me.AgreementLinkLabel.Text = "View License Agreement"
        '
        'cmdLicenseAgreement
        '
        Me.LicenseAgreementButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LicenseAgreementButton.Location = New System.Drawing.Point(301, 418)
        Me.LicenseAgreementButton.Name = "cmdLicenseAgreement"
        Me.LicenseAgreementButton.Size = New System.Drawing.Size(140, 23)
        Me.LicenseAgreementButton.TabIndex = 11
        Me.LicenseAgreementButton.Text = "&License Agreement..."
        Me.LicenseAgreementButton.Visible = False
        '
        'btnGetLicense
        '
        Me.RequestLicenseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RequestLicenseButton.Location = New System.Drawing.Point(7, 418)
        Me.RequestLicenseButton.Name = "btnGetLicense"
        Me.RequestLicenseButton.Size = New System.Drawing.Size(126, 23)
        Me.RequestLicenseButton.TabIndex = 15
        Me.RequestLicenseButton.Text = "Re&quest license key..."
        Me.RequestLicenseButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.ProgramFolderLabel.AutoSize = True
        Me.ProgramFolderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramFolderLabel.Location = New System.Drawing.Point(7, 159)
        Me.ProgramFolderLabel.Name = "Label1"
        Me.ProgramFolderLabel.Size = New System.Drawing.Size(97, 13)
        Me.ProgramFolderLabel.TabIndex = 8
        Me.ProgramFolderLabel.Text = "Program Folder:"
        '
        'Label2
        '
        Me.AppDataFolderLabel.AutoSize = True
        Me.AppDataFolderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppDataFolderLabel.Location = New System.Drawing.Point(7, 183)
        Me.AppDataFolderLabel.Name = "Label2"
        Me.AppDataFolderLabel.Size = New System.Drawing.Size(141, 13)
        Me.AppDataFolderLabel.TabIndex = 10
        Me.AppDataFolderLabel.Text = "Application Data Folder:"
        '
        'ProgramFilesBox
        '
        Me.ProgramFolderTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProgramFolderTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgramFolderTextBox.Location = New System.Drawing.Point(105, 159)
        Me.ProgramFolderTextBox.Name = "ProgramFilesBox"
        Me.ProgramFolderTextBox.ReadOnly = True
        Me.ProgramFolderTextBox.Size = New System.Drawing.Size(438, 14)
        Me.ProgramFolderTextBox.TabIndex = 9
        '
        'ProgramDataTextBox
        '
        Me.AppDataFolderTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.AppDataFolderTextBox.Location = New System.Drawing.Point(150, 180)
        Me.AppDataFolderTextBox.Name = "ProgramDataTextBox"
        Me.AppDataFolderTextBox.ReadOnly = True
        Me.AppDataFolderTextBox.Size = New System.Drawing.Size(345, 21)
        Me.AppDataFolderTextBox.TabIndex = 11
        '
        'cmdChangeAppDataFolder
        '
        Me.ChangeAppDataFolderButton.Location = New System.Drawing.Point(501, 180)
        Me.ChangeAppDataFolderButton.Name = "cmdChangeAppDataFolder"
        Me.ChangeAppDataFolderButton.Size = New System.Drawing.Size(42, 23)
        Me.ChangeAppDataFolderButton.TabIndex = 12
        Me.ChangeAppDataFolderButton.Text = "..."
        Me.ChangeAppDataFolderButton.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.HelpToolTip.IsBalloon = True
        '
        'lblModules
        '
        Me.ModulesLabel.AutoSize = True
        Me.ModulesLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModulesLabel.Location = New System.Drawing.Point(7, 209)
        Me.ModulesLabel.Name = "lblModules"
        Me.ModulesLabel.Size = New System.Drawing.Size(60, 13)
        Me.ModulesLabel.TabIndex = 18
        Me.ModulesLabel.Text = "Modules :"
        '
        'tabModules
        '
        Me.MainTabs.Controls.Add(Me.FirstTabPage)
        Me.MainTabs.Controls.Add(Me.SecondTabPage)
        Me.MainTabs.Location = New System.Drawing.Point(3, 3)
        Me.MainTabs.Name = "tabModules"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(527, 176)
        Me.MainTabs.TabIndex = 20
        '
        'TabPage1
        '
        Me.FirstTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.FirstTabPage.Controls.Add(Me.ExpirationPanel)
        Me.FirstTabPage.Controls.Add(Me.ContentPanel)
        Me.FirstTabPage.Controls.Add(Me.NfrConsultingLicensePanel)
        Me.FirstTabPage.Controls.Add(Me.EvaluationPanel)
        Me.FirstTabPage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FirstTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FirstTabPage.Name = "TabPage1"
        Me.FirstTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.FirstTabPage.Size = New System.Drawing.Size(519, 150)
        Me.FirstTabPage.TabIndex = 0
        Me.FirstTabPage.Text = "TabPage1"
        '
        'pnlExpiration
        '
        Me.ExpirationPanel.AutoScroll = True
        Me.ExpirationPanel.Controls.Add(Me.LogTextBox)
        Me.ExpirationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpirationPanel.Location = New System.Drawing.Point(3, 3)
        Me.ExpirationPanel.Name = "pnlExpiration"
        Me.ExpirationPanel.Size = New System.Drawing.Size(513, 144)
        Me.ExpirationPanel.TabIndex = 22
        '
        'txtLicenseInfo
        '
        Me.LogTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.LogTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LogTextBox.Location = New System.Drawing.Point(3, 4)
        Me.LogTextBox.Name = "txtLicenseInfo"
        Me.LogTextBox.ReadOnly = True
        Me.LogTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.LogTextBox.Size = New System.Drawing.Size(494, 140)
        Me.LogTextBox.TabIndex = 24
        Me.LogTextBox.Text = ""
        '
        'PnlLicenseDetails
        '
        Me.ContentPanel.AutoScroll = True
        Me.ContentPanel.Controls.Add(Me.MaintenanceStatusTextBox)
        Me.ContentPanel.Controls.Add(Me.ServerTextBox)
        Me.ContentPanel.Controls.Add(Me.SearchTextBox)
        Me.ContentPanel.Controls.Add(Me.SearchLabel)
        Me.ContentPanel.Controls.Add(Me.EmailTextBox)
        Me.ContentPanel.Controls.Add(Me.EmailLabel)
        Me.ContentPanel.Controls.Add(Me.PhoneTextBox)
        Me.ContentPanel.Controls.Add(Me.PhoneLabel)
        Me.ContentPanel.Controls.Add(Me.AddressTextBox)
        Me.ContentPanel.Controls.Add(Me.AddressLabel)
        Me.ContentPanel.Controls.Add(Me.OptionOneRadio)
        Me.ContentPanel.Controls.Add(Me.OptionTwoRadio)
        Me.ContentPanel.Controls.Add(Me.NotesLabel)
        Me.ContentPanel.Controls.Add(Me.DescriptionLabel)
        Me.ContentPanel.Controls.Add(Me.LicenseTypeTextBox)
        Me.ContentPanel.Controls.Add(Me.LicenseTypeLabel)
        Me.ContentPanel.Controls.Add(Me.LicensedToTextBox)
        Me.ContentPanel.Controls.Add(Me.LicensedToLabel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(3, 3)
        Me.ContentPanel.Name = "PnlLicenseDetails"
        Me.ContentPanel.Size = New System.Drawing.Size(513, 144)
        Me.ContentPanel.TabIndex = 2
        '
        'txtMaintenanceStatus
        '
        Me.MaintenanceStatusTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.MaintenanceStatusTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MaintenanceStatusTextBox.Location = New System.Drawing.Point(114, 109)
        Me.MaintenanceStatusTextBox.Name = "txtMaintenanceStatus"
        Me.MaintenanceStatusTextBox.ReadOnly = True
        Me.MaintenanceStatusTextBox.Size = New System.Drawing.Size(100, 14)
        Me.MaintenanceStatusTextBox.TabIndex = 7
        Me.MaintenanceStatusTextBox.Text = "Purchased"
        '
        'txtDescription
        '
        Me.ServerTextBox.AcceptsReturn = True
        Me.ServerTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ServerTextBox.Location = New System.Drawing.Point(114, 57)
        Me.ServerTextBox.Multiline = True
        Me.ServerTextBox.Name = "txtDescription"
        Me.ServerTextBox.ReadOnly = True
        Me.ServerTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ServerTextBox.Size = New System.Drawing.Size(383, 43)
        Me.ServerTextBox.TabIndex = 5
        '
        'txtExpiresOn
        '
        Me.SearchTextBox.Location = New System.Drawing.Point(114, 132)
        Me.SearchTextBox.Name = "txtExpiresOn"
        Me.SearchTextBox.ReadOnly = True
        Me.SearchTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SearchTextBox.TabIndex = 9
        '
        'lblExpiresOn
        '
        Me.SearchLabel.AutoSize = True
        Me.SearchLabel.Location = New System.Drawing.Point(7, 135)
        Me.SearchLabel.Name = "lblExpiresOn"
        Me.SearchLabel.Size = New System.Drawing.Size(63, 13)
        Me.SearchLabel.TabIndex = 8
        Me.SearchLabel.Text = "Expires On:"
        '
        'txtRemainingDays
        '
        Me.EmailTextBox.Location = New System.Drawing.Point(112, 210)
        Me.EmailTextBox.Name = "txtRemainingDays"
        Me.EmailTextBox.ReadOnly = True
        Me.EmailTextBox.Size = New System.Drawing.Size(383, 21)
        Me.EmailTextBox.TabIndex = 14
        Me.EmailTextBox.Visible = False
        '
        'lblRemainingDays
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Location = New System.Drawing.Point(7, 213)
        Me.EmailLabel.Name = "lblRemainingDays"
        Me.EmailLabel.Size = New System.Drawing.Size(87, 13)
        Me.EmailLabel.TabIndex = 13
        Me.EmailLabel.Text = "Remaining Days:"
        Me.EmailLabel.Visible = False
        '
        'txtValidTo
        '
        Me.PhoneTextBox.Location = New System.Drawing.Point(112, 182)
        Me.PhoneTextBox.Name = "txtValidTo"
        Me.PhoneTextBox.ReadOnly = True
        Me.PhoneTextBox.Size = New System.Drawing.Size(383, 21)
        Me.PhoneTextBox.TabIndex = 12
        Me.PhoneTextBox.Visible = False
        '
        'lblValidTo
        '
        Me.PhoneLabel.AutoSize = True
        Me.PhoneLabel.Location = New System.Drawing.Point(7, 182)
        Me.PhoneLabel.Name = "lblValidTo"
        Me.PhoneLabel.Size = New System.Drawing.Size(48, 13)
        Me.PhoneLabel.TabIndex = 11
        Me.PhoneLabel.Text = "Valid To:"
        Me.PhoneLabel.Visible = False
        '
        'txtValidFrom
        '
        Me.AddressTextBox.Location = New System.Drawing.Point(114, 155)
        Me.AddressTextBox.Name = "txtValidFrom"
        Me.AddressTextBox.ReadOnly = True
        Me.AddressTextBox.Size = New System.Drawing.Size(383, 21)
        Me.AddressTextBox.TabIndex = 11
        Me.AddressTextBox.Visible = False
        '
        'lblValidFrom
        '
        Me.AddressLabel.AutoSize = True
        Me.AddressLabel.Location = New System.Drawing.Point(7, 155)
        Me.AddressLabel.Name = "lblValidFrom"
        Me.AddressLabel.Size = New System.Drawing.Size(60, 13)
        Me.AddressLabel.TabIndex = 10
        Me.AddressLabel.Text = "Valid From:"
        Me.AddressLabel.Visible = False
        '
        'rdoNo
        '
        Me.OptionOneRadio.AutoSize = True
        Me.OptionOneRadio.Enabled = False
        Me.OptionOneRadio.Location = New System.Drawing.Point(162, 126)
        Me.OptionOneRadio.Name = "rdoNo"
        Me.OptionOneRadio.Size = New System.Drawing.Size(38, 17)
        Me.OptionOneRadio.TabIndex = 19
        Me.OptionOneRadio.TabStop = True
        Me.OptionOneRadio.Text = "No"
        Me.OptionOneRadio.UseVisualStyleBackColor = True
        Me.OptionOneRadio.Visible = False
        '
        'rdoYes
        '
        Me.OptionTwoRadio.AutoSize = True
        Me.OptionTwoRadio.Enabled = False
        Me.OptionTwoRadio.Location = New System.Drawing.Point(112, 126)
        Me.OptionTwoRadio.Name = "rdoYes"
        Me.OptionTwoRadio.Size = New System.Drawing.Size(42, 17)
        Me.OptionTwoRadio.TabIndex = 18
        Me.OptionTwoRadio.TabStop = True
        Me.OptionTwoRadio.Text = "Yes"
        Me.OptionTwoRadio.UseVisualStyleBackColor = True
        Me.OptionTwoRadio.Visible = False
        '
        'lblSubscriptionOrMaintenance
        '
        Me.NotesLabel.AutoSize = True
        Me.NotesLabel.Location = New System.Drawing.Point(7, 97)
        Me.NotesLabel.Name = "lblSubscriptionOrMaintenance"
        Me.NotesLabel.Size = New System.Drawing.Size(105, 13)
        Me.NotesLabel.TabIndex = 6
        Me.NotesLabel.Text = "Maintenance Active:"
        '
        'lblDescription
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(7, 60)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(102, 13)
        Me.DescriptionLabel.TabIndex = 4
        Me.DescriptionLabel.Text = "License Description:"
        '
        'txtLicenseType
        '
        Me.LicenseTypeTextBox.Location = New System.Drawing.Point(114, 30)
        Me.LicenseTypeTextBox.Name = "txtLicenseType"
        Me.LicenseTypeTextBox.ReadOnly = True
        Me.LicenseTypeTextBox.Size = New System.Drawing.Size(383, 21)
        Me.LicenseTypeTextBox.TabIndex = 3
        '
        'lblLicenseType
        '
        Me.LicenseTypeLabel.AutoSize = True
        Me.LicenseTypeLabel.Location = New System.Drawing.Point(7, 33)
        Me.LicenseTypeLabel.Name = "lblLicenseType"
        Me.LicenseTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.LicenseTypeLabel.TabIndex = 2
        Me.LicenseTypeLabel.Text = "License Type:"
        '
        'txtLicensedto
        '
        Me.LicensedToTextBox.Location = New System.Drawing.Point(114, 3)
        Me.LicensedToTextBox.Name = "txtLicensedto"
        Me.LicensedToTextBox.ReadOnly = True
        Me.LicensedToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.LicensedToTextBox.TabIndex = 1
        '
        'lblLicensedto
        '
        Me.LicensedToLabel.AutoSize = True
        Me.LicensedToLabel.Location = New System.Drawing.Point(7, 6)
        Me.LicensedToLabel.Name = "lblLicensedto"
        Me.LicensedToLabel.Size = New System.Drawing.Size(67, 13)
        Me.LicensedToLabel.TabIndex = 0
        Me.LicensedToLabel.Text = "Licensed To:"
        '
        'PnlNFRConsultingLicenseDetails
        '
        Me.NfrConsultingLicensePanel.AutoScroll = True
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrValidDetailsPanel)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcLicensedToLabel)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcLicensedToTextBox)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcLicenseTypeLabel)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcLicenseTypeTextBox)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcExpiresOnTextBox)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcExpiresOnLabel)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcDescriptionTextBox)
        Me.NfrConsultingLicensePanel.Controls.Add(Me.NfrcDescriptionLabel)
        Me.NfrConsultingLicensePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NfrConsultingLicensePanel.Location = New System.Drawing.Point(3, 3)
        Me.NfrConsultingLicensePanel.Name = "PnlNFRConsultingLicenseDetails"
        Me.NfrConsultingLicensePanel.Size = New System.Drawing.Size(513, 144)
        Me.NfrConsultingLicensePanel.TabIndex = 18
        '
        'PnlNFRValidDetails
        '
        Me.NfrValidDetailsPanel.Controls.Add(Me.NfrcRemainingDaysLabel)
        Me.NfrValidDetailsPanel.Controls.Add(Me.NfrcRemainingDaysTextBox)
        Me.NfrValidDetailsPanel.Controls.Add(Me.NfrcValidToLabel)
        Me.NfrValidDetailsPanel.Controls.Add(Me.NfrcValidToTextBox)
        Me.NfrValidDetailsPanel.Controls.Add(Me.NfrcValidFromLabel)
        Me.NfrValidDetailsPanel.Controls.Add(Me.NfrcValidFromTextBox)
        Me.NfrValidDetailsPanel.Location = New System.Drawing.Point(7, 102)
        Me.NfrValidDetailsPanel.Name = "PnlNFRValidDetails"
        Me.NfrValidDetailsPanel.Size = New System.Drawing.Size(488, 91)
        Me.NfrValidDetailsPanel.TabIndex = 14
        '
        'lblNFRCRemainingDays
        '
        Me.NfrcRemainingDaysLabel.AutoSize = True
        Me.NfrcRemainingDaysLabel.Location = New System.Drawing.Point(1, 63)
        Me.NfrcRemainingDaysLabel.Name = "lblNFRCRemainingDays"
        Me.NfrcRemainingDaysLabel.Size = New System.Drawing.Size(87, 13)
        Me.NfrcRemainingDaysLabel.TabIndex = 10
        Me.NfrcRemainingDaysLabel.Text = "Remaining Days:"
        '
        'txtNFRCRemainingDays
        '
        Me.NfrcRemainingDaysTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NfrcRemainingDaysTextBox.Location = New System.Drawing.Point(104, 63)
        Me.NfrcRemainingDaysTextBox.Name = "txtNFRCRemainingDays"
        Me.NfrcRemainingDaysTextBox.ReadOnly = True
        Me.NfrcRemainingDaysTextBox.Size = New System.Drawing.Size(85, 14)
        Me.NfrcRemainingDaysTextBox.TabIndex = 11
        '
        'lblNFRCValidTo
        '
        Me.NfrcValidToLabel.AutoSize = True
        Me.NfrcValidToLabel.Location = New System.Drawing.Point(1, 33)
        Me.NfrcValidToLabel.Name = "lblNFRCValidTo"
        Me.NfrcValidToLabel.Size = New System.Drawing.Size(48, 13)
        Me.NfrcValidToLabel.TabIndex = 8
        Me.NfrcValidToLabel.Text = "Valid To:"
        '
        'txtNFRCValidTo
        '
        Me.NfrcValidToTextBox.Location = New System.Drawing.Point(104, 31)
        Me.NfrcValidToTextBox.Name = "txtNFRCValidTo"
        Me.NfrcValidToTextBox.ReadOnly = True
        Me.NfrcValidToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.NfrcValidToTextBox.TabIndex = 9
        '
        'lblNFRCValidFrom
        '
        Me.NfrcValidFromLabel.AutoSize = True
        Me.NfrcValidFromLabel.Location = New System.Drawing.Point(1, 7)
        Me.NfrcValidFromLabel.Name = "lblNFRCValidFrom"
        Me.NfrcValidFromLabel.Size = New System.Drawing.Size(60, 13)
        Me.NfrcValidFromLabel.TabIndex = 6
        Me.NfrcValidFromLabel.Text = "Valid From:"
        '
        'txtNFRCValidFrom
        '
        Me.NfrcValidFromTextBox.Location = New System.Drawing.Point(104, 4)
        Me.NfrcValidFromTextBox.Name = "txtNFRCValidFrom"
        Me.NfrcValidFromTextBox.ReadOnly = True
        Me.NfrcValidFromTextBox.Size = New System.Drawing.Size(383, 21)
        Me.NfrcValidFromTextBox.TabIndex = 7
        '
        'lblNFRCLicenseto
        '
        Me.NfrcLicensedToLabel.AutoSize = True
        Me.NfrcLicensedToLabel.Location = New System.Drawing.Point(7, 6)
        Me.NfrcLicensedToLabel.Name = "lblNFRCLicenseto"
        Me.NfrcLicensedToLabel.Size = New System.Drawing.Size(67, 13)
        Me.NfrcLicensedToLabel.TabIndex = 0
        Me.NfrcLicensedToLabel.Text = "Licensed To:"
        '
        'txtNFRCLicenseto
        '
        Me.NfrcLicensedToTextBox.Location = New System.Drawing.Point(112, 3)
        Me.NfrcLicensedToTextBox.Name = "txtNFRCLicenseto"
        Me.NfrcLicensedToTextBox.ReadOnly = True
        Me.NfrcLicensedToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.NfrcLicensedToTextBox.TabIndex = 1
        '
        'lblNFRCLicenseType
        '
        Me.NfrcLicenseTypeLabel.AutoSize = True
        Me.NfrcLicenseTypeLabel.Location = New System.Drawing.Point(7, 33)
        Me.NfrcLicenseTypeLabel.Name = "lblNFRCLicenseType"
        Me.NfrcLicenseTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.NfrcLicenseTypeLabel.TabIndex = 2
        Me.NfrcLicenseTypeLabel.Text = "License Type:"
        '
        'txtNFRCLicenseType
        '
        Me.NfrcLicenseTypeTextBox.Location = New System.Drawing.Point(112, 30)
        Me.NfrcLicenseTypeTextBox.Name = "txtNFRCLicenseType"
        Me.NfrcLicenseTypeTextBox.ReadOnly = True
        Me.NfrcLicenseTypeTextBox.Size = New System.Drawing.Size(383, 21)
        Me.NfrcLicenseTypeTextBox.TabIndex = 3
        '
        'txtNFRCExpiresOn
        '
        Me.NfrcExpiresOnTextBox.Location = New System.Drawing.Point(112, 98)
        Me.NfrcExpiresOnTextBox.Multiline = True
        Me.NfrcExpiresOnTextBox.Name = "txtNFRCExpiresOn"
        Me.NfrcExpiresOnTextBox.ReadOnly = True
        Me.NfrcExpiresOnTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.NfrcExpiresOnTextBox.Size = New System.Drawing.Size(383, 29)
        Me.NfrcExpiresOnTextBox.TabIndex = 3
        Me.NfrcExpiresOnTextBox.Visible = False
        '
        'lblNFRCExpiresOn
        '
        Me.NfrcExpiresOnLabel.AutoSize = True
        Me.NfrcExpiresOnLabel.Location = New System.Drawing.Point(10, 101)
        Me.NfrcExpiresOnLabel.Name = "lblNFRCExpiresOn"
        Me.NfrcExpiresOnLabel.Size = New System.Drawing.Size(63, 13)
        Me.NfrcExpiresOnLabel.TabIndex = 2
        Me.NfrcExpiresOnLabel.Text = "Expires On:"
        Me.NfrcExpiresOnLabel.Visible = False
        '
        'txtNFRCDescription
        '
        Me.NfrcDescriptionTextBox.AcceptsReturn = True
        Me.NfrcDescriptionTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.NfrcDescriptionTextBox.Location = New System.Drawing.Point(112, 55)
        Me.NfrcDescriptionTextBox.Multiline = True
        Me.NfrcDescriptionTextBox.Name = "txtNFRCDescription"
        Me.NfrcDescriptionTextBox.ReadOnly = True
        Me.NfrcDescriptionTextBox.Size = New System.Drawing.Size(383, 43)
        Me.NfrcDescriptionTextBox.TabIndex = 5
        '
        'lblNFRCDescription
        '
        Me.NfrcDescriptionLabel.AutoSize = True
        Me.NfrcDescriptionLabel.Location = New System.Drawing.Point(7, 58)
        Me.NfrcDescriptionLabel.Name = "lblNFRCDescription"
        Me.NfrcDescriptionLabel.Size = New System.Drawing.Size(102, 13)
        Me.NfrcDescriptionLabel.TabIndex = 4
        Me.NfrcDescriptionLabel.Text = "License Description:"
        '
        'pnlEvaluation
        '
        Me.EvaluationPanel.AutoScroll = True
        Me.EvaluationPanel.Controls.Add(Me.EvalDescriptionTextBox)
        Me.EvaluationPanel.Controls.Add(Me.CurrentDayTextBox)
        Me.EvaluationPanel.Controls.Add(Me.CurrentDayLabel)
        Me.EvaluationPanel.Controls.Add(Me.EvalDurationTextBox)
        Me.EvaluationPanel.Controls.Add(Me.EvalDurationLabel)
        Me.EvaluationPanel.Controls.Add(Me.EvalRemainingDaysTextBox)
        Me.EvaluationPanel.Controls.Add(Me.EvalRemainingDaysLabel)
        Me.EvaluationPanel.Controls.Add(Me.EvalDescriptionLabel)
        Me.EvaluationPanel.Controls.Add(Me.EvalLicenseTypeTextBox)
        Me.EvaluationPanel.Controls.Add(Me.EvalLicenseTypeLabel)
        Me.EvaluationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EvaluationPanel.Location = New System.Drawing.Point(3, 3)
        Me.EvaluationPanel.Name = "pnlEvaluation"
        Me.EvaluationPanel.Size = New System.Drawing.Size(513, 144)
        Me.EvaluationPanel.TabIndex = 22
        '
        'txtEvalDescription
        '
        Me.EvalDescriptionTextBox.AcceptsReturn = True
        Me.EvalDescriptionTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.EvalDescriptionTextBox.Location = New System.Drawing.Point(114, 30)
        Me.EvalDescriptionTextBox.Multiline = True
        Me.EvalDescriptionTextBox.Name = "txtEvalDescription"
        Me.EvalDescriptionTextBox.ReadOnly = True
        Me.EvalDescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.EvalDescriptionTextBox.Size = New System.Drawing.Size(383, 43)
        Me.EvalDescriptionTextBox.TabIndex = 3
        '
        'txtCurrentDay
        '
        Me.CurrentDayTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CurrentDayTextBox.Location = New System.Drawing.Point(114, 87)
        Me.CurrentDayTextBox.Name = "txtCurrentDay"
        Me.CurrentDayTextBox.ReadOnly = True
        Me.CurrentDayTextBox.Size = New System.Drawing.Size(85, 14)
        Me.CurrentDayTextBox.TabIndex = 5
        '
        'lblCurrentDay
        '
        Me.CurrentDayLabel.AutoSize = True
        Me.CurrentDayLabel.Location = New System.Drawing.Point(7, 87)
        Me.CurrentDayLabel.Name = "lblCurrentDay"
        Me.CurrentDayLabel.Size = New System.Drawing.Size(84, 13)
        Me.CurrentDayLabel.TabIndex = 4
        Me.CurrentDayLabel.Text = "You are on day:"
        '
        'txtEvalDuration
        '
        Me.EvalDurationTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EvalDurationTextBox.Location = New System.Drawing.Point(114, 81)
        Me.EvalDurationTextBox.Name = "txtEvalDuration"
        Me.EvalDurationTextBox.ReadOnly = True
        Me.EvalDurationTextBox.Size = New System.Drawing.Size(85, 14)
        Me.EvalDurationTextBox.TabIndex = 16
        Me.EvalDurationTextBox.Visible = False
        '
        'lblEvalDuration
        '
        Me.EvalDurationLabel.AutoSize = True
        Me.EvalDurationLabel.Location = New System.Drawing.Point(8, 79)
        Me.EvalDurationLabel.Name = "lblEvalDuration"
        Me.EvalDurationLabel.Size = New System.Drawing.Size(52, 13)
        Me.EvalDurationLabel.TabIndex = 15
        Me.EvalDurationLabel.Text = "Duration:"
        Me.EvalDurationLabel.Visible = False
        '
        'txtEvalRemainingDays
        '
        Me.EvalRemainingDaysTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EvalRemainingDaysTextBox.Location = New System.Drawing.Point(114, 110)
        Me.EvalRemainingDaysTextBox.Name = "txtEvalRemainingDays"
        Me.EvalRemainingDaysTextBox.ReadOnly = True
        Me.EvalRemainingDaysTextBox.Size = New System.Drawing.Size(85, 14)
        Me.EvalRemainingDaysTextBox.TabIndex = 7
        '
        'lblEvalRemainingDays
        '
        Me.EvalRemainingDaysLabel.AutoSize = True
        Me.EvalRemainingDaysLabel.Location = New System.Drawing.Point(8, 109)
        Me.EvalRemainingDaysLabel.Name = "lblEvalRemainingDays"
        Me.EvalRemainingDaysLabel.Size = New System.Drawing.Size(87, 13)
        Me.EvalRemainingDaysLabel.TabIndex = 6
        Me.EvalRemainingDaysLabel.Text = "Remaining Days:"
        '
        'lblEvalDescription
        '
        Me.EvalDescriptionLabel.AutoSize = True
        Me.EvalDescriptionLabel.Location = New System.Drawing.Point(8, 33)
        Me.EvalDescriptionLabel.Name = "lblEvalDescription"
        Me.EvalDescriptionLabel.Size = New System.Drawing.Size(102, 13)
        Me.EvalDescriptionLabel.TabIndex = 2
        Me.EvalDescriptionLabel.Text = "License Description:"
        '
        'txtEvalLicenseType
        '
        Me.EvalLicenseTypeTextBox.Location = New System.Drawing.Point(114, 4)
        Me.EvalLicenseTypeTextBox.Name = "txtEvalLicenseType"
        Me.EvalLicenseTypeTextBox.ReadOnly = True
        Me.EvalLicenseTypeTextBox.Size = New System.Drawing.Size(383, 21)
        Me.EvalLicenseTypeTextBox.TabIndex = 1
        '
        'lblEvalLicenseType
        '
        Me.EvalLicenseTypeLabel.AutoSize = True
        Me.EvalLicenseTypeLabel.Location = New System.Drawing.Point(8, 7)
        Me.EvalLicenseTypeLabel.Name = "lblEvalLicenseType"
        Me.EvalLicenseTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.EvalLicenseTypeLabel.TabIndex = 0
        Me.EvalLicenseTypeLabel.Text = "License Type:"
        '
        'TabPage2
        '
        Me.SecondTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.SecondTabPage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SecondTabPage.Name = "TabPage2"
        Me.SecondTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SecondTabPage.Size = New System.Drawing.Size(519, 150)
        Me.SecondTabPage.TabIndex = 1
        Me.SecondTabPage.Text = "TabPage2"
        '
        'pnlModules
        '
        Me.TopPanel.Controls.Add(Me.MainTabs)
        Me.TopPanel.Location = New System.Drawing.Point(7, 225)
        Me.TopPanel.Name = "pnlModules"
        Me.TopPanel.Size = New System.Drawing.Size(536, 185)
        Me.TopPanel.TabIndex = 13
        '
        'pnlNonModules
        '
        Me.ListPanel.Controls.Add(Me.ActionsGroup)
        Me.ListPanel.Location = New System.Drawing.Point(7, 225)
        Me.ListPanel.Name = "pnlNonModules"
        Me.ListPanel.Size = New System.Drawing.Size(536, 185)
        Me.ListPanel.TabIndex = 14
        '
        'grpSingle
        '
        Me.ActionsGroup.Controls.Add(Me.SidePanel)
        Me.ActionsGroup.Controls.Add(Me.InfoPanel)
        Me.ActionsGroup.Controls.Add(Me.SingleExpirationPanel)
        Me.ActionsGroup.Controls.Add(Me.ActionPanel)
        Me.ActionsGroup.Location = New System.Drawing.Point(3, 0)
        Me.ActionsGroup.Name = "grpSingle"
        Me.ActionsGroup.Size = New System.Drawing.Size(520, 185)
        Me.ActionsGroup.TabIndex = 1
        Me.ActionsGroup.TabStop = False
        '
        'PnlSingleLicenseDetails
        '
        Me.SidePanel.AutoScroll = True
        Me.SidePanel.Controls.Add(Me.SingleMaintenanceStatusTextBox)
        Me.SidePanel.Controls.Add(Me.SingleMaintenanceStatusLabel)
        Me.SidePanel.Controls.Add(Me.StateTextBox)
        Me.SidePanel.Controls.Add(Me.CityTextBox)
        Me.SidePanel.Controls.Add(Me.CityLabel)
        Me.SidePanel.Controls.Add(Me.ZipTextBox)
        Me.SidePanel.Controls.Add(Me.ZipLabel)
        Me.SidePanel.Controls.Add(Me.RegionTextBox)
        Me.SidePanel.Controls.Add(Me.RegionLabel)
        Me.SidePanel.Controls.Add(Me.LimitTextBox)
        Me.SidePanel.Controls.Add(Me.LimitLabel)
        Me.SidePanel.Controls.Add(Me.ModeTwoRadio)
        Me.SidePanel.Controls.Add(Me.ModeOneRadio)
        Me.SidePanel.Controls.Add(Me.ModeLabel)
        Me.SidePanel.Controls.Add(Me.KeyLabel)
        Me.SidePanel.Controls.Add(Me.KeyTextBox)
        Me.SidePanel.Controls.Add(Me.TokenLabel)
        Me.SidePanel.Controls.Add(Me.TokenTextBox)
        Me.SidePanel.Controls.Add(Me.ServerLabel)
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SidePanel.Location = New System.Drawing.Point(3, 17)
        Me.SidePanel.Name = "PnlSingleLicenseDetails"
        Me.SidePanel.Size = New System.Drawing.Size(514, 165)
        Me.SidePanel.TabIndex = 0
        '
        'txtSingleMaintanenceStatus
        '
        Me.SingleMaintenanceStatusTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.SingleMaintenanceStatusTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SingleMaintenanceStatusTextBox.Location = New System.Drawing.Point(114, 109)
        Me.SingleMaintenanceStatusTextBox.Name = "txtSingleMaintanenceStatus"
        Me.SingleMaintenanceStatusTextBox.ReadOnly = True
        Me.SingleMaintenanceStatusTextBox.Size = New System.Drawing.Size(100, 14)
        Me.SingleMaintenanceStatusTextBox.TabIndex = 7
        Me.SingleMaintenanceStatusTextBox.Text = "Purchased"
        '
        'lblSingleMaintanenceStatus
        '
        Me.SingleMaintenanceStatusLabel.AutoSize = True
        Me.SingleMaintenanceStatusLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SingleMaintenanceStatusLabel.ForeColor = System.Drawing.Color.Black
        Me.SingleMaintenanceStatusLabel.Location = New System.Drawing.Point(107, 109)
        Me.SingleMaintenanceStatusLabel.Name = "lblSingleMaintanenceStatus"
        Me.SingleMaintenanceStatusLabel.Size = New System.Drawing.Size(57, 13)
        Me.SingleMaintenanceStatusLabel.TabIndex = 7
        Me.SingleMaintenanceStatusLabel.Text = "Purchased"
        Me.SingleMaintenanceStatusLabel.Visible = False
        '
        'txtSingleDescription
        '
        Me.StateTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.StateTextBox.Location = New System.Drawing.Point(114, 57)
        Me.StateTextBox.Multiline = True
        Me.StateTextBox.Name = "txtSingleDescription"
        Me.StateTextBox.ReadOnly = True
        Me.StateTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.StateTextBox.Size = New System.Drawing.Size(383, 43)
        Me.StateTextBox.TabIndex = 5
        '
        'txtSingleExpiresOn
        '
        Me.CityTextBox.Location = New System.Drawing.Point(114, 132)
        Me.CityTextBox.Name = "txtSingleExpiresOn"
        Me.CityTextBox.ReadOnly = True
        Me.CityTextBox.Size = New System.Drawing.Size(383, 21)
        Me.CityTextBox.TabIndex = 9
        '
        'lblSingleExpiresOn
        '
        Me.CityLabel.AutoSize = True
        Me.CityLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CityLabel.Location = New System.Drawing.Point(7, 135)
        Me.CityLabel.Name = "lblSingleExpiresOn"
        Me.CityLabel.Size = New System.Drawing.Size(63, 13)
        Me.CityLabel.TabIndex = 8
        Me.CityLabel.Text = "Expires On:"
        '
        'txtSingleRemainingDays
        '
        Me.ZipTextBox.Location = New System.Drawing.Point(112, 210)
        Me.ZipTextBox.Name = "txtSingleRemainingDays"
        Me.ZipTextBox.ReadOnly = True
        Me.ZipTextBox.Size = New System.Drawing.Size(383, 21)
        Me.ZipTextBox.TabIndex = 13
        Me.ZipTextBox.Visible = False
        '
        'lblSingleRemainingDays
        '
        Me.ZipLabel.AutoSize = True
        Me.ZipLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ZipLabel.Location = New System.Drawing.Point(7, 213)
        Me.ZipLabel.Name = "lblSingleRemainingDays"
        Me.ZipLabel.Size = New System.Drawing.Size(87, 13)
        Me.ZipLabel.TabIndex = 12
        Me.ZipLabel.Text = "Remaining Days:"
        Me.ZipLabel.Visible = False
        '
        'txtSingleValidTo
        '
        Me.RegionTextBox.Location = New System.Drawing.Point(112, 182)
        Me.RegionTextBox.Name = "txtSingleValidTo"
        Me.RegionTextBox.ReadOnly = True
        Me.RegionTextBox.Size = New System.Drawing.Size(383, 21)
        Me.RegionTextBox.TabIndex = 11
        Me.RegionTextBox.Visible = False
        '
        'lblSingleValidTo
        '
        Me.RegionLabel.AutoSize = True
        Me.RegionLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RegionLabel.Location = New System.Drawing.Point(7, 182)
        Me.RegionLabel.Name = "lblSingleValidTo"
        Me.RegionLabel.Size = New System.Drawing.Size(48, 13)
        Me.RegionLabel.TabIndex = 10
        Me.RegionLabel.Text = "Valid To:"
        Me.RegionLabel.Visible = False
        '
        'txtSingleValidFrom
        '
        Me.LimitTextBox.Location = New System.Drawing.Point(112, 155)
        Me.LimitTextBox.Name = "txtSingleValidFrom"
        Me.LimitTextBox.ReadOnly = True
        Me.LimitTextBox.Size = New System.Drawing.Size(383, 21)
        Me.LimitTextBox.TabIndex = 10
        Me.LimitTextBox.Visible = False
        '
        'lblSingleValidFrom
        '
        Me.LimitLabel.AutoSize = True
        Me.LimitLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LimitLabel.Location = New System.Drawing.Point(7, 155)
        Me.LimitLabel.Name = "lblSingleValidFrom"
        Me.LimitLabel.Size = New System.Drawing.Size(60, 13)
        Me.LimitLabel.TabIndex = 9
        Me.LimitLabel.Text = "Valid From:"
        Me.LimitLabel.Visible = False
        '
        'rdoSingleNO
        '
        Me.ModeTwoRadio.AutoSize = True
        Me.ModeTwoRadio.Enabled = False
        Me.ModeTwoRadio.Location = New System.Drawing.Point(162, 126)
        Me.ModeTwoRadio.Name = "rdoSingleNO"
        Me.ModeTwoRadio.Size = New System.Drawing.Size(38, 17)
        Me.ModeTwoRadio.TabIndex = 18
        Me.ModeTwoRadio.TabStop = True
        Me.ModeTwoRadio.Text = "No"
        Me.ModeTwoRadio.UseVisualStyleBackColor = True
        Me.ModeTwoRadio.Visible = False
        '
        'rdoSingleYes
        '
        Me.ModeOneRadio.AutoSize = True
        Me.ModeOneRadio.Enabled = False
        Me.ModeOneRadio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeOneRadio.Location = New System.Drawing.Point(112, 126)
        Me.ModeOneRadio.Name = "rdoSingleYes"
        Me.ModeOneRadio.Size = New System.Drawing.Size(42, 17)
        Me.ModeOneRadio.TabIndex = 15
        Me.ModeOneRadio.TabStop = True
        Me.ModeOneRadio.Text = "Yes"
        Me.ModeOneRadio.UseVisualStyleBackColor = True
        Me.ModeOneRadio.Visible = False
        '
        'lblSingleSubscriptionOrMaintenance
        '
        Me.ModeLabel.AutoSize = True
        Me.ModeLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeLabel.Location = New System.Drawing.Point(7, 97)
        Me.ModeLabel.Name = "lblSingleSubscriptionOrMaintenance"
        Me.ModeLabel.Size = New System.Drawing.Size(105, 13)
        Me.ModeLabel.TabIndex = 6
        Me.ModeLabel.Text = "Maintenance Active:"
        '
        'lblSingleDescription
        '
        Me.KeyLabel.AutoSize = True
        Me.KeyLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.KeyLabel.Location = New System.Drawing.Point(7, 60)
        Me.KeyLabel.Name = "lblSingleDescription"
        Me.KeyLabel.Size = New System.Drawing.Size(102, 13)
        Me.KeyLabel.TabIndex = 4
        Me.KeyLabel.Text = "License Description:"
        '
        'txtSingleLicenseType
        '
        Me.KeyTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.KeyTextBox.Location = New System.Drawing.Point(114, 30)
        Me.KeyTextBox.Name = "txtSingleLicenseType"
        Me.KeyTextBox.ReadOnly = True
        Me.KeyTextBox.Size = New System.Drawing.Size(383, 21)
        Me.KeyTextBox.TabIndex = 3
        '
        'lblSingleLicenseType
        '
        Me.TokenLabel.AutoSize = True
        Me.TokenLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TokenLabel.Location = New System.Drawing.Point(7, 33)
        Me.TokenLabel.Name = "lblSingleLicenseType"
        Me.TokenLabel.Size = New System.Drawing.Size(73, 13)
        Me.TokenLabel.TabIndex = 2
        Me.TokenLabel.Text = "License Type:"
        '
        'txtSingleLicensedto
        '
        Me.TokenTextBox.Location = New System.Drawing.Point(114, 3)
        Me.TokenTextBox.Name = "txtSingleLicensedto"
        Me.TokenTextBox.ReadOnly = True
        Me.TokenTextBox.Size = New System.Drawing.Size(383, 21)
        Me.TokenTextBox.TabIndex = 1
        '
        'lblSingleLicensedto
        '
        Me.ServerLabel.AutoSize = True
        Me.ServerLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ServerLabel.Location = New System.Drawing.Point(7, 6)
        Me.ServerLabel.Name = "lblSingleLicensedto"
        Me.ServerLabel.Size = New System.Drawing.Size(67, 13)
        Me.ServerLabel.TabIndex = 0
        Me.ServerLabel.Text = "Licensed To:"
        '
        'pnlSingleEvaluation
        '
        Me.InfoPanel.AutoScroll = True
        Me.InfoPanel.Controls.Add(Me.InfoTextBox)
        Me.InfoPanel.Controls.Add(Me.WarningTextBox)
        Me.InfoPanel.Controls.Add(Me.WarningLabel)
        Me.InfoPanel.Controls.Add(Me.ErrorTextBox)
        Me.InfoPanel.Controls.Add(Me.ErrorLabel)
        Me.InfoPanel.Controls.Add(Me.ProgressTextBox)
        Me.InfoPanel.Controls.Add(Me.ProgressLabel)
        Me.InfoPanel.Controls.Add(Me.NoteHintLabel)
        Me.InfoPanel.Controls.Add(Me.CountryTextBox)
        Me.InfoPanel.Controls.Add(Me.CountryLabel)
        Me.InfoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoPanel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InfoPanel.Location = New System.Drawing.Point(3, 17)
        Me.InfoPanel.Name = "pnlSingleEvaluation"
        Me.InfoPanel.Size = New System.Drawing.Size(514, 165)
        Me.InfoPanel.TabIndex = 17
        '
        'txtSingleEvalDescription
        '
        Me.InfoTextBox.Location = New System.Drawing.Point(114, 30)
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.Name = "txtSingleEvalDescription"
        Me.InfoTextBox.ReadOnly = True
        Me.InfoTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.InfoTextBox.Size = New System.Drawing.Size(383, 43)
        Me.InfoTextBox.TabIndex = 3
        '
        'txtSingleCurrentDay
        '
        Me.WarningTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.WarningTextBox.Location = New System.Drawing.Point(114, 87)
        Me.WarningTextBox.Name = "txtSingleCurrentDay"
        Me.WarningTextBox.ReadOnly = True
        Me.WarningTextBox.Size = New System.Drawing.Size(85, 14)
        Me.WarningTextBox.TabIndex = 5
        '
        'lblSingleCurrentDay
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WarningLabel.Location = New System.Drawing.Point(7, 87)
        Me.WarningLabel.Name = "lblSingleCurrentDay"
        Me.WarningLabel.Size = New System.Drawing.Size(84, 13)
        Me.WarningLabel.TabIndex = 4
        Me.WarningLabel.Text = "You are on day:"
        '
        'txtSingleEvalDuration
        '
        Me.ErrorTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ErrorTextBox.Location = New System.Drawing.Point(107, 85)
        Me.ErrorTextBox.Name = "txtSingleEvalDuration"
        Me.ErrorTextBox.ReadOnly = True
        Me.ErrorTextBox.Size = New System.Drawing.Size(85, 14)
        Me.ErrorTextBox.TabIndex = 6
        Me.ErrorTextBox.Visible = False
        '
        'lblSingleEvalDuration
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ErrorLabel.Location = New System.Drawing.Point(8, 85)
        Me.ErrorLabel.Name = "lblSingleEvalDuration"
        Me.ErrorLabel.Size = New System.Drawing.Size(52, 13)
        Me.ErrorLabel.TabIndex = 5
        Me.ErrorLabel.Text = "Duration:"
        Me.ErrorLabel.Visible = False
        '
        'txtSingleEvalRemainingDays
        '
        Me.ProgressTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgressTextBox.Location = New System.Drawing.Point(114, 110)
        Me.ProgressTextBox.Name = "txtSingleEvalRemainingDays"
        Me.ProgressTextBox.ReadOnly = True
        Me.ProgressTextBox.Size = New System.Drawing.Size(85, 14)
        Me.ProgressTextBox.TabIndex = 7
        '
        'lblSingleEvalRemainingDays
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ProgressLabel.Location = New System.Drawing.Point(8, 109)
        Me.ProgressLabel.Name = "lblSingleEvalRemainingDays"
        Me.ProgressLabel.Size = New System.Drawing.Size(87, 13)
        Me.ProgressLabel.TabIndex = 6
        Me.ProgressLabel.Text = "Remaining Days:"
        '
        'lblSingleEvalDescription
        '
        Me.NoteHintLabel.AutoSize = True
        Me.NoteHintLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NoteHintLabel.Location = New System.Drawing.Point(8, 33)
        Me.NoteHintLabel.Name = "lblSingleEvalDescription"
        Me.NoteHintLabel.Size = New System.Drawing.Size(102, 13)
        Me.NoteHintLabel.TabIndex = 2
        Me.NoteHintLabel.Text = "License Description:"
        '
        'txtSingleEvalLicenseType
        '
        Me.CountryTextBox.Location = New System.Drawing.Point(114, 4)
        Me.CountryTextBox.Name = "txtSingleEvalLicenseType"
        Me.CountryTextBox.ReadOnly = True
        Me.CountryTextBox.Size = New System.Drawing.Size(383, 21)
        Me.CountryTextBox.TabIndex = 1
        '
        'lblSingleEvalLicenseType
        '
        Me.CountryLabel.AutoSize = True
        Me.CountryLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CountryLabel.Location = New System.Drawing.Point(8, 7)
        Me.CountryLabel.Name = "lblSingleEvalLicenseType"
        Me.CountryLabel.Size = New System.Drawing.Size(73, 13)
        Me.CountryLabel.TabIndex = 0
        Me.CountryLabel.Text = "License Type:"
        '
        'pnlSingleExpiration
        '
        Me.SingleExpirationPanel.AutoScroll = True
        Me.SingleExpirationPanel.Controls.Add(Me.OutputTextBox)
        Me.SingleExpirationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleExpirationPanel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleExpirationPanel.Location = New System.Drawing.Point(3, 17)
        Me.SingleExpirationPanel.Name = "pnlSingleExpiration"
        Me.SingleExpirationPanel.Size = New System.Drawing.Size(514, 165)
        Me.SingleExpirationPanel.TabIndex = 18
        '
        'txtSingleLicenseInfo
        '
        Me.OutputTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.OutputTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.OutputTextBox.Location = New System.Drawing.Point(3, 4)
        Me.OutputTextBox.Name = "txtSingleLicenseInfo"
        Me.OutputTextBox.ReadOnly = True
        Me.OutputTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.OutputTextBox.Size = New System.Drawing.Size(506, 142)
        Me.OutputTextBox.TabIndex = 0
        Me.OutputTextBox.Text = ""
        '
        'PnlSingleNFRConsultingLicenseDetails
        '
        Me.ActionPanel.AutoScroll = True
        Me.ActionPanel.Controls.Add(Me.SingleNfrValidDetailsPanel)
        Me.ActionPanel.Controls.Add(Me.LicenseTextBox)
        Me.ActionPanel.Controls.Add(Me.AuthorTextBox)
        Me.ActionPanel.Controls.Add(Me.HashTextBox)
        Me.ActionPanel.Controls.Add(Me.SignatureTextBox)
        Me.ActionPanel.Controls.Add(Me.ChecksumLabel)
        Me.ActionPanel.Controls.Add(Me.HashLabel)
        Me.ActionPanel.Controls.Add(Me.SingleNfrcLicensedToLabel)
        Me.ActionPanel.Controls.Add(Me.SingleNfrcLicenseTypeLabel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActionPanel.Location = New System.Drawing.Point(3, 17)
        Me.ActionPanel.Name = "PnlSingleNFRConsultingLicenseDetails"
        Me.ActionPanel.Size = New System.Drawing.Size(514, 165)
        Me.ActionPanel.TabIndex = 17
        '
        'PnlSingleNFRValidDetails
        '
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.ChecksumTextBox)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.LinkTextBox)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SignatureLabel)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.ContactTextBox)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.ExtraLabel)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcValidFromLabel)
        Me.SingleNfrValidDetailsPanel.Location = New System.Drawing.Point(7, 102)
        Me.SingleNfrValidDetailsPanel.Name = "PnlSingleNFRValidDetails"
        Me.SingleNfrValidDetailsPanel.Size = New System.Drawing.Size(488, 85)
        Me.SingleNfrValidDetailsPanel.TabIndex = 14
        '
        'txtSingleNFRCValidFrom
        '
        Me.ChecksumTextBox.Location = New System.Drawing.Point(104, 4)
        Me.ChecksumTextBox.Name = "txtSingleNFRCValidFrom"
        Me.ChecksumTextBox.ReadOnly = True
        Me.ChecksumTextBox.Size = New System.Drawing.Size(383, 21)
        Me.ChecksumTextBox.TabIndex = 7
        '
        'txtSingleNFRCRemainingDays
        '
        Me.LinkTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LinkTextBox.Location = New System.Drawing.Point(104, 63)
        Me.LinkTextBox.Name = "txtSingleNFRCRemainingDays"
        Me.LinkTextBox.ReadOnly = True
        Me.LinkTextBox.Size = New System.Drawing.Size(85, 14)
        Me.LinkTextBox.TabIndex = 11
        '
        'lblSingleNFRCRemainingDays
        '
        Me.SignatureLabel.AutoSize = True
        Me.SignatureLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SignatureLabel.Location = New System.Drawing.Point(1, 63)
        Me.SignatureLabel.Name = "lblSingleNFRCRemainingDays"
        Me.SignatureLabel.Size = New System.Drawing.Size(87, 13)
        Me.SignatureLabel.TabIndex = 10
        Me.SignatureLabel.Text = "Remaining Days:"
        '
        'txtSingleNFRCValidTo
        '
        Me.ContactTextBox.Location = New System.Drawing.Point(104, 31)
        Me.ContactTextBox.Name = "txtSingleNFRCValidTo"
        Me.ContactTextBox.ReadOnly = True
        Me.ContactTextBox.Size = New System.Drawing.Size(383, 21)
        Me.ContactTextBox.TabIndex = 9
        '
        'lblSingleNFRCValidTo
        '
        Me.ExtraLabel.AutoSize = True
        Me.ExtraLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExtraLabel.Location = New System.Drawing.Point(1, 33)
        Me.ExtraLabel.Name = "lblSingleNFRCValidTo"
        Me.ExtraLabel.Size = New System.Drawing.Size(48, 13)
        Me.ExtraLabel.TabIndex = 8
        Me.ExtraLabel.Text = "Valid To:"
        '
        'lblSingleNFRCValidFrom
        '
        Me.SingleNfrcValidFromLabel.AutoSize = True
        Me.SingleNfrcValidFromLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcValidFromLabel.Location = New System.Drawing.Point(1, 7)
        Me.SingleNfrcValidFromLabel.Name = "lblSingleNFRCValidFrom"
        Me.SingleNfrcValidFromLabel.Size = New System.Drawing.Size(60, 13)
        Me.SingleNfrcValidFromLabel.TabIndex = 6
        Me.SingleNfrcValidFromLabel.Text = "Valid From:"
        '
        'txtSingleNFRCDescription
        '
        Me.LicenseTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseTextBox.Location = New System.Drawing.Point(112, 55)
        Me.LicenseTextBox.Multiline = True
        Me.LicenseTextBox.Name = "txtSingleNFRCDescription"
        Me.LicenseTextBox.ReadOnly = True
        Me.LicenseTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LicenseTextBox.Size = New System.Drawing.Size(383, 43)
        Me.LicenseTextBox.TabIndex = 5
        '
        'txtSingleNFRCExpriesOn
        '
        Me.AuthorTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.AuthorTextBox.Location = New System.Drawing.Point(112, 98)
        Me.AuthorTextBox.Multiline = True
        Me.AuthorTextBox.Name = "txtSingleNFRCExpriesOn"
        Me.AuthorTextBox.ReadOnly = True
        Me.AuthorTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.AuthorTextBox.Size = New System.Drawing.Size(300, 29)
        Me.AuthorTextBox.TabIndex = 12
        Me.AuthorTextBox.Visible = False
        '
        'txtSingleNFRCLicensedTo
        '
        Me.HashTextBox.Location = New System.Drawing.Point(112, 3)
        Me.HashTextBox.Name = "txtSingleNFRCLicensedTo"
        Me.HashTextBox.ReadOnly = True
        Me.HashTextBox.Size = New System.Drawing.Size(383, 21)
        Me.HashTextBox.TabIndex = 1
        '
        'txtSingleNFRCLicenseType
        '
        Me.SignatureTextBox.Location = New System.Drawing.Point(112, 30)
        Me.SignatureTextBox.Name = "txtSingleNFRCLicenseType"
        Me.SignatureTextBox.ReadOnly = True
        Me.SignatureTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SignatureTextBox.TabIndex = 3
        '
        'lblSingleNFRCDescription
        '
        Me.ChecksumLabel.AutoSize = True
        Me.ChecksumLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ChecksumLabel.Location = New System.Drawing.Point(7, 58)
        Me.ChecksumLabel.Name = "lblSingleNFRCDescription"
        Me.ChecksumLabel.Size = New System.Drawing.Size(102, 13)
        Me.ChecksumLabel.TabIndex = 4
        Me.ChecksumLabel.Text = "License Description:"
        '
        'lblSingleNFRCExpriesOn
        '
        Me.HashLabel.AutoSize = True
        Me.HashLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HashLabel.Location = New System.Drawing.Point(10, 101)
        Me.HashLabel.Name = "lblSingleNFRCExpriesOn"
        Me.HashLabel.Size = New System.Drawing.Size(63, 13)
        Me.HashLabel.TabIndex = 5
        Me.HashLabel.Text = "Expires On:"
        Me.HashLabel.Visible = False
        '
        'lblSingleNFRCLicensedTo
        '
        Me.SingleNfrcLicensedToLabel.AutoSize = True
        Me.SingleNfrcLicensedToLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcLicensedToLabel.Location = New System.Drawing.Point(7, 6)
        Me.SingleNfrcLicensedToLabel.Name = "lblSingleNFRCLicensedTo"
        Me.SingleNfrcLicensedToLabel.Size = New System.Drawing.Size(67, 13)
        Me.SingleNfrcLicensedToLabel.TabIndex = 0
        Me.SingleNfrcLicensedToLabel.Text = "Licensed To:"
        '
        'lblSingleNFRCLicenseType
        '
        Me.SingleNfrcLicenseTypeLabel.AutoSize = True
        Me.SingleNfrcLicenseTypeLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcLicenseTypeLabel.Location = New System.Drawing.Point(7, 33)
        Me.SingleNfrcLicenseTypeLabel.Name = "lblSingleNFRCLicenseType"
        Me.SingleNfrcLicenseTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.SingleNfrcLicenseTypeLabel.TabIndex = 2
        Me.SingleNfrcLicenseTypeLabel.Text = "License Type:"
        '
        'lblComputerName
        '
        Me.ComputerNameLabel.AutoSize = True
        Me.ComputerNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComputerNameLabel.Location = New System.Drawing.Point(7, 114)
        Me.ComputerNameLabel.Name = "lblComputerName"
        Me.ComputerNameLabel.Size = New System.Drawing.Size(101, 13)
        Me.ComputerNameLabel.TabIndex = 4
        Me.ComputerNameLabel.Text = "Computer Name:"
        '
        'lblFullComputerName
        '
        Me.FullComputerNameLabel.AutoSize = True
        Me.FullComputerNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FullComputerNameLabel.Location = New System.Drawing.Point(7, 136)
        Me.FullComputerNameLabel.Name = "lblFullComputerName"
        Me.FullComputerNameLabel.Size = New System.Drawing.Size(123, 13)
        Me.FullComputerNameLabel.TabIndex = 6
        Me.FullComputerNameLabel.Text = "Full Computer Name:"
        '
        'txtComputerName
        '
        Me.ComputerNameTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ComputerNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ComputerNameTextBox.Location = New System.Drawing.Point(108, 114)
        Me.ComputerNameTextBox.Name = "txtComputerName"
        Me.ComputerNameTextBox.ReadOnly = True
        Me.ComputerNameTextBox.Size = New System.Drawing.Size(415, 14)
        Me.ComputerNameTextBox.TabIndex = 5
        '
        'txtFullComputerName
        '
        Me.FullComputerNameTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.FullComputerNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FullComputerNameTextBox.Location = New System.Drawing.Point(131, 136)
        Me.FullComputerNameTextBox.Name = "txtFullComputerName"
        Me.FullComputerNameTextBox.ReadOnly = True
        Me.FullComputerNameTextBox.Size = New System.Drawing.Size(396, 14)
        Me.FullComputerNameTextBox.TabIndex = 7
        '
        'PictureBox1
        '
        Me.ProductPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.ProductPictureBox.Location = New System.Drawing.Point(450, 4)
        Me.ProductPictureBox.Name = "PictureBox1"
        Me.ProductPictureBox.Size = New System.Drawing.Size(96, 96)
        Me.ProductPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ProductPictureBox.TabIndex = 28
        Me.ProductPictureBox.TabStop = False
        '
        'txtProductBanner
        '
        Me.ProductBannerTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProductBannerTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProductBannerTextBox.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductBannerTextBox.Location = New System.Drawing.Point(7, 4)
        Me.ProductBannerTextBox.Multiline = True
        Me.ProductBannerTextBox.Name = "txtProductBanner"
        Me.ProductBannerTextBox.ReadOnly = True
        Me.ProductBannerTextBox.Size = New System.Drawing.Size(437, 27)
        Me.ProductBannerTextBox.TabIndex = 1
        '
        'cmdUpgrade
        '
        Me.UpgradeButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UpgradeButton.Location = New System.Drawing.Point(447, 418)
        Me.UpgradeButton.Name = "cmdUpgrade"
        Me.UpgradeButton.Size = New System.Drawing.Size(75, 23)
        Me.UpgradeButton.TabIndex = 30
        Me.UpgradeButton.Tag = "http://www.pelvera.com"
        Me.UpgradeButton.Text = "&Upgrade..."
        Me.UpgradeButton.Visible = False
        '
        'lblSupport
        '
        Me.SupportLabel.AutoSize = True
        Me.SupportLabel.Location = New System.Drawing.Point(7, 66)
        Me.SupportLabel.Name = "lblSupport"
        Me.SupportLabel.Size = New System.Drawing.Size(140, 13)
        Me.SupportLabel.TabIndex = 31
        Me.SupportLabel.Text = "Email: support@pelvera.com"
        '
        'Label3
        '
        Me.WebLabel.AutoSize = True
        Me.WebLabel.Location = New System.Drawing.Point(153, 66)
        Me.WebLabel.Name = "Label3"
        Me.WebLabel.Size = New System.Drawing.Size(33, 13)
        Me.WebLabel.TabIndex = 32
        Me.WebLabel.Text = "Web:"
        '
        'AboutDialog
        '
        Me.AcceptButton = Me.CancelButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(549, 447)
        Me.Controls.Add(Me.ListPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.WebLabel)
        Me.Controls.Add(Me.SupportLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.AgreementLinkLabel)
        Me.Controls.Add(Me.PurchaseLinkLabel)
        Me.Controls.Add(Me.UpgradeButton)
        Me.Controls.Add(Me.CopyrightLabel)
        Me.Controls.Add(Me.LicenseAgreementButton)
        Me.Controls.Add(Me.RequestLicenseButton)
        Me.Controls.Add(Me.ProductBannerTextBox)
        Me.Controls.Add(Me.RegisterButton)
        Me.Controls.Add(Me.ProductPictureBox)
        Me.Controls.Add(Me.FullComputerNameTextBox)
        Me.Controls.Add(Me.ComputerNameTextBox)
        Me.Controls.Add(Me.FullComputerNameLabel)
        Me.Controls.Add(Me.ComputerNameLabel)
        Me.Controls.Add(Me.ChangeAppDataFolderButton)
        Me.Controls.Add(Me.AppDataFolderTextBox)
        Me.Controls.Add(Me.ProgramFolderTextBox)
        Me.Controls.Add(Me.AppDataFolderLabel)
        Me.Controls.Add(Me.ModulesLabel)
        Me.Controls.Add(Me.ProgramFolderLabel)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.ProductBannerLabel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AboutDialog"
        Me.MainTabs.ResumeLayout(False)
        Me.FirstTabPage.ResumeLayout(False)
        Me.ExpirationPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        Me.NfrConsultingLicensePanel.ResumeLayout(False)
        Me.NfrConsultingLicensePanel.PerformLayout()
        Me.NfrValidDetailsPanel.ResumeLayout(False)
        Me.NfrValidDetailsPanel.PerformLayout()
        Me.EvaluationPanel.ResumeLayout(False)
        Me.EvaluationPanel.PerformLayout()
        Me.TopPanel.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.ActionsGroup.ResumeLayout(False)
        Me.SidePanel.ResumeLayout(False)
        Me.SidePanel.PerformLayout()
        Me.InfoPanel.ResumeLayout(False)
        Me.InfoPanel.PerformLayout()
        Me.SingleExpirationPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.SingleNfrValidDetailsPanel.ResumeLayout(False)
        Me.SingleNfrValidDetailsPanel.PerformLayout()
        CType(Me.ProductPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
