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
        Me.LicenseInfoTextBox = New System.Windows.Forms.RichTextBox()
        Me.LicenseDetailsPanel = New System.Windows.Forms.Panel()
        Me.MaintenanceStatusTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.ExpiresOnTextBox = New System.Windows.Forms.TextBox()
        Me.ExpiresOnLabel = New System.Windows.Forms.Label()
        Me.RemainingDaysTextBox = New System.Windows.Forms.TextBox()
        Me.RemainingDaysLabel = New System.Windows.Forms.Label()
        Me.ValidToTextBox = New System.Windows.Forms.TextBox()
        Me.ValidToLabel = New System.Windows.Forms.Label()
        Me.ValidFromTextBox = New System.Windows.Forms.TextBox()
        Me.ValidFromLabel = New System.Windows.Forms.Label()
        Me.MaintenanceNoRadio = New System.Windows.Forms.RadioButton()
        Me.MaintenanceYesRadio = New System.Windows.Forms.RadioButton()
        Me.SubscriptionOrMaintenanceLabel = New System.Windows.Forms.Label()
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
        Me.ModulesPanel = New System.Windows.Forms.Panel()
        Me.NonModulesPanel = New System.Windows.Forms.Panel()
        Me.SingleGroup = New System.Windows.Forms.GroupBox()
        Me.SingleLicenseDetailsPanel = New System.Windows.Forms.Panel()
        Me.SingleMaintenanceStatusTextBox = New System.Windows.Forms.TextBox()
        Me.SingleMaintenanceStatusLabel = New System.Windows.Forms.Label()
        Me.SingleDescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.SingleExpiresOnTextBox = New System.Windows.Forms.TextBox()
        Me.SingleExpiresOnLabel = New System.Windows.Forms.Label()
        Me.SingleRemainingDaysTextBox = New System.Windows.Forms.TextBox()
        Me.SingleRemainingDaysLabel = New System.Windows.Forms.Label()
        Me.SingleValidToTextBox = New System.Windows.Forms.TextBox()
        Me.SingleValidToLabel = New System.Windows.Forms.Label()
        Me.SingleValidFromTextBox = New System.Windows.Forms.TextBox()
        Me.SingleValidFromLabel = New System.Windows.Forms.Label()
        Me.SingleMaintenanceNoRadio = New System.Windows.Forms.RadioButton()
        Me.SingleMaintenanceYesRadio = New System.Windows.Forms.RadioButton()
        Me.SingleSubscriptionOrMaintenanceLabel = New System.Windows.Forms.Label()
        Me.SingleDescriptionLabel = New System.Windows.Forms.Label()
        Me.SingleLicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.SingleLicenseTypeLabel = New System.Windows.Forms.Label()
        Me.SingleLicensedToTextBox = New System.Windows.Forms.TextBox()
        Me.SingleLicensedToLabel = New System.Windows.Forms.Label()
        Me.SingleEvaluationPanel = New System.Windows.Forms.Panel()
        Me.SingleEvalDescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.SingleCurrentDayTextBox = New System.Windows.Forms.TextBox()
        Me.SingleCurrentDayLabel = New System.Windows.Forms.Label()
        Me.SingleEvalDurationTextBox = New System.Windows.Forms.TextBox()
        Me.SingleEvalDurationLabel = New System.Windows.Forms.Label()
        Me.SingleEvalRemainingDaysTextBox = New System.Windows.Forms.TextBox()
        Me.SingleEvalRemainingDaysLabel = New System.Windows.Forms.Label()
        Me.SingleEvalDescriptionLabel = New System.Windows.Forms.Label()
        Me.SingleEvalLicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.SingleEvalLicenseTypeLabel = New System.Windows.Forms.Label()
        Me.SingleExpirationPanel = New System.Windows.Forms.Panel()
        Me.SingleLicenseInfoTextBox = New System.Windows.Forms.RichTextBox()
        Me.SingleNfrConsultingLicensePanel = New System.Windows.Forms.Panel()
        Me.SingleNfrValidDetailsPanel = New System.Windows.Forms.Panel()
        Me.SingleNfrcValidFromTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcRemainingDaysTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcRemainingDaysLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcValidToTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcValidToLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcValidFromLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcDescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcExpiresOnTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcLicensedToTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcLicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.SingleNfrcDescriptionLabel = New System.Windows.Forms.Label()
        Me.SingleNfrcExpiresOnLabel = New System.Windows.Forms.Label()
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
        Me.LicenseDetailsPanel.SuspendLayout()
        Me.NfrConsultingLicensePanel.SuspendLayout()
        Me.NfrValidDetailsPanel.SuspendLayout()
        Me.EvaluationPanel.SuspendLayout()
        Me.ModulesPanel.SuspendLayout()
        Me.NonModulesPanel.SuspendLayout()
        Me.SingleGroup.SuspendLayout()
        Me.SingleLicenseDetailsPanel.SuspendLayout()
        Me.SingleEvaluationPanel.SuspendLayout()
        Me.SingleExpirationPanel.SuspendLayout()
        Me.SingleNfrConsultingLicensePanel.SuspendLayout()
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
        Me.FirstTabPage.Controls.Add(Me.LicenseDetailsPanel)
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
        Me.ExpirationPanel.Controls.Add(Me.LicenseInfoTextBox)
        Me.ExpirationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpirationPanel.Location = New System.Drawing.Point(3, 3)
        Me.ExpirationPanel.Name = "pnlExpiration"
        Me.ExpirationPanel.Size = New System.Drawing.Size(513, 144)
        Me.ExpirationPanel.TabIndex = 22
        '
        'txtLicenseInfo
        '
        Me.LicenseInfoTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseInfoTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseInfoTextBox.Location = New System.Drawing.Point(3, 4)
        Me.LicenseInfoTextBox.Name = "txtLicenseInfo"
        Me.LicenseInfoTextBox.ReadOnly = True
        Me.LicenseInfoTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.LicenseInfoTextBox.Size = New System.Drawing.Size(494, 140)
        Me.LicenseInfoTextBox.TabIndex = 24
        Me.LicenseInfoTextBox.Text = ""
        '
        'PnlLicenseDetails
        '
        Me.LicenseDetailsPanel.AutoScroll = True
        Me.LicenseDetailsPanel.Controls.Add(Me.MaintenanceStatusTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.DescriptionTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.ExpiresOnTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.ExpiresOnLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.RemainingDaysTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.RemainingDaysLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.ValidToTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.ValidToLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.ValidFromTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.ValidFromLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.MaintenanceNoRadio)
        Me.LicenseDetailsPanel.Controls.Add(Me.MaintenanceYesRadio)
        Me.LicenseDetailsPanel.Controls.Add(Me.SubscriptionOrMaintenanceLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.DescriptionLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.LicenseTypeTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.LicenseTypeLabel)
        Me.LicenseDetailsPanel.Controls.Add(Me.LicensedToTextBox)
        Me.LicenseDetailsPanel.Controls.Add(Me.LicensedToLabel)
        Me.LicenseDetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LicenseDetailsPanel.Location = New System.Drawing.Point(3, 3)
        Me.LicenseDetailsPanel.Name = "PnlLicenseDetails"
        Me.LicenseDetailsPanel.Size = New System.Drawing.Size(513, 144)
        Me.LicenseDetailsPanel.TabIndex = 2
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
        Me.DescriptionTextBox.AcceptsReturn = True
        Me.DescriptionTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.DescriptionTextBox.Location = New System.Drawing.Point(114, 57)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "txtDescription"
        Me.DescriptionTextBox.ReadOnly = True
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescriptionTextBox.Size = New System.Drawing.Size(383, 43)
        Me.DescriptionTextBox.TabIndex = 5
        '
        'txtExpiresOn
        '
        Me.ExpiresOnTextBox.Location = New System.Drawing.Point(114, 132)
        Me.ExpiresOnTextBox.Name = "txtExpiresOn"
        Me.ExpiresOnTextBox.ReadOnly = True
        Me.ExpiresOnTextBox.Size = New System.Drawing.Size(383, 21)
        Me.ExpiresOnTextBox.TabIndex = 9
        '
        'lblExpiresOn
        '
        Me.ExpiresOnLabel.AutoSize = True
        Me.ExpiresOnLabel.Location = New System.Drawing.Point(7, 135)
        Me.ExpiresOnLabel.Name = "lblExpiresOn"
        Me.ExpiresOnLabel.Size = New System.Drawing.Size(63, 13)
        Me.ExpiresOnLabel.TabIndex = 8
        Me.ExpiresOnLabel.Text = "Expires On:"
        '
        'txtRemainingDays
        '
        Me.RemainingDaysTextBox.Location = New System.Drawing.Point(112, 210)
        Me.RemainingDaysTextBox.Name = "txtRemainingDays"
        Me.RemainingDaysTextBox.ReadOnly = True
        Me.RemainingDaysTextBox.Size = New System.Drawing.Size(383, 21)
        Me.RemainingDaysTextBox.TabIndex = 14
        Me.RemainingDaysTextBox.Visible = False
        '
        'lblRemainingDays
        '
        Me.RemainingDaysLabel.AutoSize = True
        Me.RemainingDaysLabel.Location = New System.Drawing.Point(7, 213)
        Me.RemainingDaysLabel.Name = "lblRemainingDays"
        Me.RemainingDaysLabel.Size = New System.Drawing.Size(87, 13)
        Me.RemainingDaysLabel.TabIndex = 13
        Me.RemainingDaysLabel.Text = "Remaining Days:"
        Me.RemainingDaysLabel.Visible = False
        '
        'txtValidTo
        '
        Me.ValidToTextBox.Location = New System.Drawing.Point(112, 182)
        Me.ValidToTextBox.Name = "txtValidTo"
        Me.ValidToTextBox.ReadOnly = True
        Me.ValidToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.ValidToTextBox.TabIndex = 12
        Me.ValidToTextBox.Visible = False
        '
        'lblValidTo
        '
        Me.ValidToLabel.AutoSize = True
        Me.ValidToLabel.Location = New System.Drawing.Point(7, 182)
        Me.ValidToLabel.Name = "lblValidTo"
        Me.ValidToLabel.Size = New System.Drawing.Size(48, 13)
        Me.ValidToLabel.TabIndex = 11
        Me.ValidToLabel.Text = "Valid To:"
        Me.ValidToLabel.Visible = False
        '
        'txtValidFrom
        '
        Me.ValidFromTextBox.Location = New System.Drawing.Point(114, 155)
        Me.ValidFromTextBox.Name = "txtValidFrom"
        Me.ValidFromTextBox.ReadOnly = True
        Me.ValidFromTextBox.Size = New System.Drawing.Size(383, 21)
        Me.ValidFromTextBox.TabIndex = 11
        Me.ValidFromTextBox.Visible = False
        '
        'lblValidFrom
        '
        Me.ValidFromLabel.AutoSize = True
        Me.ValidFromLabel.Location = New System.Drawing.Point(7, 155)
        Me.ValidFromLabel.Name = "lblValidFrom"
        Me.ValidFromLabel.Size = New System.Drawing.Size(60, 13)
        Me.ValidFromLabel.TabIndex = 10
        Me.ValidFromLabel.Text = "Valid From:"
        Me.ValidFromLabel.Visible = False
        '
        'rdoNo
        '
        Me.MaintenanceNoRadio.AutoSize = True
        Me.MaintenanceNoRadio.Enabled = False
        Me.MaintenanceNoRadio.Location = New System.Drawing.Point(162, 126)
        Me.MaintenanceNoRadio.Name = "rdoNo"
        Me.MaintenanceNoRadio.Size = New System.Drawing.Size(38, 17)
        Me.MaintenanceNoRadio.TabIndex = 19
        Me.MaintenanceNoRadio.TabStop = True
        Me.MaintenanceNoRadio.Text = "No"
        Me.MaintenanceNoRadio.UseVisualStyleBackColor = True
        Me.MaintenanceNoRadio.Visible = False
        '
        'rdoYes
        '
        Me.MaintenanceYesRadio.AutoSize = True
        Me.MaintenanceYesRadio.Enabled = False
        Me.MaintenanceYesRadio.Location = New System.Drawing.Point(112, 126)
        Me.MaintenanceYesRadio.Name = "rdoYes"
        Me.MaintenanceYesRadio.Size = New System.Drawing.Size(42, 17)
        Me.MaintenanceYesRadio.TabIndex = 18
        Me.MaintenanceYesRadio.TabStop = True
        Me.MaintenanceYesRadio.Text = "Yes"
        Me.MaintenanceYesRadio.UseVisualStyleBackColor = True
        Me.MaintenanceYesRadio.Visible = False
        '
        'lblSubscriptionOrMaintenance
        '
        Me.SubscriptionOrMaintenanceLabel.AutoSize = True
        Me.SubscriptionOrMaintenanceLabel.Location = New System.Drawing.Point(7, 97)
        Me.SubscriptionOrMaintenanceLabel.Name = "lblSubscriptionOrMaintenance"
        Me.SubscriptionOrMaintenanceLabel.Size = New System.Drawing.Size(105, 13)
        Me.SubscriptionOrMaintenanceLabel.TabIndex = 6
        Me.SubscriptionOrMaintenanceLabel.Text = "Maintenance Active:"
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
        Me.ModulesPanel.Controls.Add(Me.MainTabs)
        Me.ModulesPanel.Location = New System.Drawing.Point(7, 225)
        Me.ModulesPanel.Name = "pnlModules"
        Me.ModulesPanel.Size = New System.Drawing.Size(536, 185)
        Me.ModulesPanel.TabIndex = 13
        '
        'pnlNonModules
        '
        Me.NonModulesPanel.Controls.Add(Me.SingleGroup)
        Me.NonModulesPanel.Location = New System.Drawing.Point(7, 225)
        Me.NonModulesPanel.Name = "pnlNonModules"
        Me.NonModulesPanel.Size = New System.Drawing.Size(536, 185)
        Me.NonModulesPanel.TabIndex = 14
        '
        'grpSingle
        '
        Me.SingleGroup.Controls.Add(Me.SingleLicenseDetailsPanel)
        Me.SingleGroup.Controls.Add(Me.SingleEvaluationPanel)
        Me.SingleGroup.Controls.Add(Me.SingleExpirationPanel)
        Me.SingleGroup.Controls.Add(Me.SingleNfrConsultingLicensePanel)
        Me.SingleGroup.Location = New System.Drawing.Point(3, 0)
        Me.SingleGroup.Name = "grpSingle"
        Me.SingleGroup.Size = New System.Drawing.Size(520, 185)
        Me.SingleGroup.TabIndex = 1
        Me.SingleGroup.TabStop = False
        '
        'PnlSingleLicenseDetails
        '
        Me.SingleLicenseDetailsPanel.AutoScroll = True
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleMaintenanceStatusTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleMaintenanceStatusLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleDescriptionTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleExpiresOnTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleExpiresOnLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleRemainingDaysTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleRemainingDaysLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleValidToTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleValidToLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleValidFromTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleValidFromLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleMaintenanceNoRadio)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleMaintenanceYesRadio)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleSubscriptionOrMaintenanceLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleDescriptionLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleLicenseTypeTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleLicenseTypeLabel)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleLicensedToTextBox)
        Me.SingleLicenseDetailsPanel.Controls.Add(Me.SingleLicensedToLabel)
        Me.SingleLicenseDetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleLicenseDetailsPanel.Location = New System.Drawing.Point(3, 17)
        Me.SingleLicenseDetailsPanel.Name = "PnlSingleLicenseDetails"
        Me.SingleLicenseDetailsPanel.Size = New System.Drawing.Size(514, 165)
        Me.SingleLicenseDetailsPanel.TabIndex = 0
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
        Me.SingleDescriptionTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.SingleDescriptionTextBox.Location = New System.Drawing.Point(114, 57)
        Me.SingleDescriptionTextBox.Multiline = True
        Me.SingleDescriptionTextBox.Name = "txtSingleDescription"
        Me.SingleDescriptionTextBox.ReadOnly = True
        Me.SingleDescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SingleDescriptionTextBox.Size = New System.Drawing.Size(383, 43)
        Me.SingleDescriptionTextBox.TabIndex = 5
        '
        'txtSingleExpiresOn
        '
        Me.SingleExpiresOnTextBox.Location = New System.Drawing.Point(114, 132)
        Me.SingleExpiresOnTextBox.Name = "txtSingleExpiresOn"
        Me.SingleExpiresOnTextBox.ReadOnly = True
        Me.SingleExpiresOnTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleExpiresOnTextBox.TabIndex = 9
        '
        'lblSingleExpiresOn
        '
        Me.SingleExpiresOnLabel.AutoSize = True
        Me.SingleExpiresOnLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleExpiresOnLabel.Location = New System.Drawing.Point(7, 135)
        Me.SingleExpiresOnLabel.Name = "lblSingleExpiresOn"
        Me.SingleExpiresOnLabel.Size = New System.Drawing.Size(63, 13)
        Me.SingleExpiresOnLabel.TabIndex = 8
        Me.SingleExpiresOnLabel.Text = "Expires On:"
        '
        'txtSingleRemainingDays
        '
        Me.SingleRemainingDaysTextBox.Location = New System.Drawing.Point(112, 210)
        Me.SingleRemainingDaysTextBox.Name = "txtSingleRemainingDays"
        Me.SingleRemainingDaysTextBox.ReadOnly = True
        Me.SingleRemainingDaysTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleRemainingDaysTextBox.TabIndex = 13
        Me.SingleRemainingDaysTextBox.Visible = False
        '
        'lblSingleRemainingDays
        '
        Me.SingleRemainingDaysLabel.AutoSize = True
        Me.SingleRemainingDaysLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleRemainingDaysLabel.Location = New System.Drawing.Point(7, 213)
        Me.SingleRemainingDaysLabel.Name = "lblSingleRemainingDays"
        Me.SingleRemainingDaysLabel.Size = New System.Drawing.Size(87, 13)
        Me.SingleRemainingDaysLabel.TabIndex = 12
        Me.SingleRemainingDaysLabel.Text = "Remaining Days:"
        Me.SingleRemainingDaysLabel.Visible = False
        '
        'txtSingleValidTo
        '
        Me.SingleValidToTextBox.Location = New System.Drawing.Point(112, 182)
        Me.SingleValidToTextBox.Name = "txtSingleValidTo"
        Me.SingleValidToTextBox.ReadOnly = True
        Me.SingleValidToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleValidToTextBox.TabIndex = 11
        Me.SingleValidToTextBox.Visible = False
        '
        'lblSingleValidTo
        '
        Me.SingleValidToLabel.AutoSize = True
        Me.SingleValidToLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleValidToLabel.Location = New System.Drawing.Point(7, 182)
        Me.SingleValidToLabel.Name = "lblSingleValidTo"
        Me.SingleValidToLabel.Size = New System.Drawing.Size(48, 13)
        Me.SingleValidToLabel.TabIndex = 10
        Me.SingleValidToLabel.Text = "Valid To:"
        Me.SingleValidToLabel.Visible = False
        '
        'txtSingleValidFrom
        '
        Me.SingleValidFromTextBox.Location = New System.Drawing.Point(112, 155)
        Me.SingleValidFromTextBox.Name = "txtSingleValidFrom"
        Me.SingleValidFromTextBox.ReadOnly = True
        Me.SingleValidFromTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleValidFromTextBox.TabIndex = 10
        Me.SingleValidFromTextBox.Visible = False
        '
        'lblSingleValidFrom
        '
        Me.SingleValidFromLabel.AutoSize = True
        Me.SingleValidFromLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleValidFromLabel.Location = New System.Drawing.Point(7, 155)
        Me.SingleValidFromLabel.Name = "lblSingleValidFrom"
        Me.SingleValidFromLabel.Size = New System.Drawing.Size(60, 13)
        Me.SingleValidFromLabel.TabIndex = 9
        Me.SingleValidFromLabel.Text = "Valid From:"
        Me.SingleValidFromLabel.Visible = False
        '
        'rdoSingleNO
        '
        Me.SingleMaintenanceNoRadio.AutoSize = True
        Me.SingleMaintenanceNoRadio.Enabled = False
        Me.SingleMaintenanceNoRadio.Location = New System.Drawing.Point(162, 126)
        Me.SingleMaintenanceNoRadio.Name = "rdoSingleNO"
        Me.SingleMaintenanceNoRadio.Size = New System.Drawing.Size(38, 17)
        Me.SingleMaintenanceNoRadio.TabIndex = 18
        Me.SingleMaintenanceNoRadio.TabStop = True
        Me.SingleMaintenanceNoRadio.Text = "No"
        Me.SingleMaintenanceNoRadio.UseVisualStyleBackColor = True
        Me.SingleMaintenanceNoRadio.Visible = False
        '
        'rdoSingleYes
        '
        Me.SingleMaintenanceYesRadio.AutoSize = True
        Me.SingleMaintenanceYesRadio.Enabled = False
        Me.SingleMaintenanceYesRadio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleMaintenanceYesRadio.Location = New System.Drawing.Point(112, 126)
        Me.SingleMaintenanceYesRadio.Name = "rdoSingleYes"
        Me.SingleMaintenanceYesRadio.Size = New System.Drawing.Size(42, 17)
        Me.SingleMaintenanceYesRadio.TabIndex = 15
        Me.SingleMaintenanceYesRadio.TabStop = True
        Me.SingleMaintenanceYesRadio.Text = "Yes"
        Me.SingleMaintenanceYesRadio.UseVisualStyleBackColor = True
        Me.SingleMaintenanceYesRadio.Visible = False
        '
        'lblSingleSubscriptionOrMaintenance
        '
        Me.SingleSubscriptionOrMaintenanceLabel.AutoSize = True
        Me.SingleSubscriptionOrMaintenanceLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleSubscriptionOrMaintenanceLabel.Location = New System.Drawing.Point(7, 97)
        Me.SingleSubscriptionOrMaintenanceLabel.Name = "lblSingleSubscriptionOrMaintenance"
        Me.SingleSubscriptionOrMaintenanceLabel.Size = New System.Drawing.Size(105, 13)
        Me.SingleSubscriptionOrMaintenanceLabel.TabIndex = 6
        Me.SingleSubscriptionOrMaintenanceLabel.Text = "Maintenance Active:"
        '
        'lblSingleDescription
        '
        Me.SingleDescriptionLabel.AutoSize = True
        Me.SingleDescriptionLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleDescriptionLabel.Location = New System.Drawing.Point(7, 60)
        Me.SingleDescriptionLabel.Name = "lblSingleDescription"
        Me.SingleDescriptionLabel.Size = New System.Drawing.Size(102, 13)
        Me.SingleDescriptionLabel.TabIndex = 4
        Me.SingleDescriptionLabel.Text = "License Description:"
        '
        'txtSingleLicenseType
        '
        Me.SingleLicenseTypeTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.SingleLicenseTypeTextBox.Location = New System.Drawing.Point(114, 30)
        Me.SingleLicenseTypeTextBox.Name = "txtSingleLicenseType"
        Me.SingleLicenseTypeTextBox.ReadOnly = True
        Me.SingleLicenseTypeTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleLicenseTypeTextBox.TabIndex = 3
        '
        'lblSingleLicenseType
        '
        Me.SingleLicenseTypeLabel.AutoSize = True
        Me.SingleLicenseTypeLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleLicenseTypeLabel.Location = New System.Drawing.Point(7, 33)
        Me.SingleLicenseTypeLabel.Name = "lblSingleLicenseType"
        Me.SingleLicenseTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.SingleLicenseTypeLabel.TabIndex = 2
        Me.SingleLicenseTypeLabel.Text = "License Type:"
        '
        'txtSingleLicensedto
        '
        Me.SingleLicensedToTextBox.Location = New System.Drawing.Point(114, 3)
        Me.SingleLicensedToTextBox.Name = "txtSingleLicensedto"
        Me.SingleLicensedToTextBox.ReadOnly = True
        Me.SingleLicensedToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleLicensedToTextBox.TabIndex = 1
        '
        'lblSingleLicensedto
        '
        Me.SingleLicensedToLabel.AutoSize = True
        Me.SingleLicensedToLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleLicensedToLabel.Location = New System.Drawing.Point(7, 6)
        Me.SingleLicensedToLabel.Name = "lblSingleLicensedto"
        Me.SingleLicensedToLabel.Size = New System.Drawing.Size(67, 13)
        Me.SingleLicensedToLabel.TabIndex = 0
        Me.SingleLicensedToLabel.Text = "Licensed To:"
        '
        'pnlSingleEvaluation
        '
        Me.SingleEvaluationPanel.AutoScroll = True
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalDescriptionTextBox)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleCurrentDayTextBox)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleCurrentDayLabel)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalDurationTextBox)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalDurationLabel)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalRemainingDaysTextBox)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalRemainingDaysLabel)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalDescriptionLabel)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalLicenseTypeTextBox)
        Me.SingleEvaluationPanel.Controls.Add(Me.SingleEvalLicenseTypeLabel)
        Me.SingleEvaluationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleEvaluationPanel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleEvaluationPanel.Location = New System.Drawing.Point(3, 17)
        Me.SingleEvaluationPanel.Name = "pnlSingleEvaluation"
        Me.SingleEvaluationPanel.Size = New System.Drawing.Size(514, 165)
        Me.SingleEvaluationPanel.TabIndex = 17
        '
        'txtSingleEvalDescription
        '
        Me.SingleEvalDescriptionTextBox.Location = New System.Drawing.Point(114, 30)
        Me.SingleEvalDescriptionTextBox.Multiline = True
        Me.SingleEvalDescriptionTextBox.Name = "txtSingleEvalDescription"
        Me.SingleEvalDescriptionTextBox.ReadOnly = True
        Me.SingleEvalDescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SingleEvalDescriptionTextBox.Size = New System.Drawing.Size(383, 43)
        Me.SingleEvalDescriptionTextBox.TabIndex = 3
        '
        'txtSingleCurrentDay
        '
        Me.SingleCurrentDayTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SingleCurrentDayTextBox.Location = New System.Drawing.Point(114, 87)
        Me.SingleCurrentDayTextBox.Name = "txtSingleCurrentDay"
        Me.SingleCurrentDayTextBox.ReadOnly = True
        Me.SingleCurrentDayTextBox.Size = New System.Drawing.Size(85, 14)
        Me.SingleCurrentDayTextBox.TabIndex = 5
        '
        'lblSingleCurrentDay
        '
        Me.SingleCurrentDayLabel.AutoSize = True
        Me.SingleCurrentDayLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleCurrentDayLabel.Location = New System.Drawing.Point(7, 87)
        Me.SingleCurrentDayLabel.Name = "lblSingleCurrentDay"
        Me.SingleCurrentDayLabel.Size = New System.Drawing.Size(84, 13)
        Me.SingleCurrentDayLabel.TabIndex = 4
        Me.SingleCurrentDayLabel.Text = "You are on day:"
        '
        'txtSingleEvalDuration
        '
        Me.SingleEvalDurationTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SingleEvalDurationTextBox.Location = New System.Drawing.Point(107, 85)
        Me.SingleEvalDurationTextBox.Name = "txtSingleEvalDuration"
        Me.SingleEvalDurationTextBox.ReadOnly = True
        Me.SingleEvalDurationTextBox.Size = New System.Drawing.Size(85, 14)
        Me.SingleEvalDurationTextBox.TabIndex = 6
        Me.SingleEvalDurationTextBox.Visible = False
        '
        'lblSingleEvalDuration
        '
        Me.SingleEvalDurationLabel.AutoSize = True
        Me.SingleEvalDurationLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleEvalDurationLabel.Location = New System.Drawing.Point(8, 85)
        Me.SingleEvalDurationLabel.Name = "lblSingleEvalDuration"
        Me.SingleEvalDurationLabel.Size = New System.Drawing.Size(52, 13)
        Me.SingleEvalDurationLabel.TabIndex = 5
        Me.SingleEvalDurationLabel.Text = "Duration:"
        Me.SingleEvalDurationLabel.Visible = False
        '
        'txtSingleEvalRemainingDays
        '
        Me.SingleEvalRemainingDaysTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SingleEvalRemainingDaysTextBox.Location = New System.Drawing.Point(114, 110)
        Me.SingleEvalRemainingDaysTextBox.Name = "txtSingleEvalRemainingDays"
        Me.SingleEvalRemainingDaysTextBox.ReadOnly = True
        Me.SingleEvalRemainingDaysTextBox.Size = New System.Drawing.Size(85, 14)
        Me.SingleEvalRemainingDaysTextBox.TabIndex = 7
        '
        'lblSingleEvalRemainingDays
        '
        Me.SingleEvalRemainingDaysLabel.AutoSize = True
        Me.SingleEvalRemainingDaysLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleEvalRemainingDaysLabel.Location = New System.Drawing.Point(8, 109)
        Me.SingleEvalRemainingDaysLabel.Name = "lblSingleEvalRemainingDays"
        Me.SingleEvalRemainingDaysLabel.Size = New System.Drawing.Size(87, 13)
        Me.SingleEvalRemainingDaysLabel.TabIndex = 6
        Me.SingleEvalRemainingDaysLabel.Text = "Remaining Days:"
        '
        'lblSingleEvalDescription
        '
        Me.SingleEvalDescriptionLabel.AutoSize = True
        Me.SingleEvalDescriptionLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleEvalDescriptionLabel.Location = New System.Drawing.Point(8, 33)
        Me.SingleEvalDescriptionLabel.Name = "lblSingleEvalDescription"
        Me.SingleEvalDescriptionLabel.Size = New System.Drawing.Size(102, 13)
        Me.SingleEvalDescriptionLabel.TabIndex = 2
        Me.SingleEvalDescriptionLabel.Text = "License Description:"
        '
        'txtSingleEvalLicenseType
        '
        Me.SingleEvalLicenseTypeTextBox.Location = New System.Drawing.Point(114, 4)
        Me.SingleEvalLicenseTypeTextBox.Name = "txtSingleEvalLicenseType"
        Me.SingleEvalLicenseTypeTextBox.ReadOnly = True
        Me.SingleEvalLicenseTypeTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleEvalLicenseTypeTextBox.TabIndex = 1
        '
        'lblSingleEvalLicenseType
        '
        Me.SingleEvalLicenseTypeLabel.AutoSize = True
        Me.SingleEvalLicenseTypeLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleEvalLicenseTypeLabel.Location = New System.Drawing.Point(8, 7)
        Me.SingleEvalLicenseTypeLabel.Name = "lblSingleEvalLicenseType"
        Me.SingleEvalLicenseTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.SingleEvalLicenseTypeLabel.TabIndex = 0
        Me.SingleEvalLicenseTypeLabel.Text = "License Type:"
        '
        'pnlSingleExpiration
        '
        Me.SingleExpirationPanel.AutoScroll = True
        Me.SingleExpirationPanel.Controls.Add(Me.SingleLicenseInfoTextBox)
        Me.SingleExpirationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleExpirationPanel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleExpirationPanel.Location = New System.Drawing.Point(3, 17)
        Me.SingleExpirationPanel.Name = "pnlSingleExpiration"
        Me.SingleExpirationPanel.Size = New System.Drawing.Size(514, 165)
        Me.SingleExpirationPanel.TabIndex = 18
        '
        'txtSingleLicenseInfo
        '
        Me.SingleLicenseInfoTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.SingleLicenseInfoTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SingleLicenseInfoTextBox.Location = New System.Drawing.Point(3, 4)
        Me.SingleLicenseInfoTextBox.Name = "txtSingleLicenseInfo"
        Me.SingleLicenseInfoTextBox.ReadOnly = True
        Me.SingleLicenseInfoTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.SingleLicenseInfoTextBox.Size = New System.Drawing.Size(506, 142)
        Me.SingleLicenseInfoTextBox.TabIndex = 0
        Me.SingleLicenseInfoTextBox.Text = ""
        '
        'PnlSingleNFRConsultingLicenseDetails
        '
        Me.SingleNfrConsultingLicensePanel.AutoScroll = True
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrValidDetailsPanel)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcDescriptionTextBox)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcExpiresOnTextBox)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcLicensedToTextBox)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcLicenseTypeTextBox)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcDescriptionLabel)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcExpiresOnLabel)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcLicensedToLabel)
        Me.SingleNfrConsultingLicensePanel.Controls.Add(Me.SingleNfrcLicenseTypeLabel)
        Me.SingleNfrConsultingLicensePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleNfrConsultingLicensePanel.Location = New System.Drawing.Point(3, 17)
        Me.SingleNfrConsultingLicensePanel.Name = "PnlSingleNFRConsultingLicenseDetails"
        Me.SingleNfrConsultingLicensePanel.Size = New System.Drawing.Size(514, 165)
        Me.SingleNfrConsultingLicensePanel.TabIndex = 17
        '
        'PnlSingleNFRValidDetails
        '
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcValidFromTextBox)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcRemainingDaysTextBox)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcRemainingDaysLabel)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcValidToTextBox)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcValidToLabel)
        Me.SingleNfrValidDetailsPanel.Controls.Add(Me.SingleNfrcValidFromLabel)
        Me.SingleNfrValidDetailsPanel.Location = New System.Drawing.Point(7, 102)
        Me.SingleNfrValidDetailsPanel.Name = "PnlSingleNFRValidDetails"
        Me.SingleNfrValidDetailsPanel.Size = New System.Drawing.Size(488, 85)
        Me.SingleNfrValidDetailsPanel.TabIndex = 14
        '
        'txtSingleNFRCValidFrom
        '
        Me.SingleNfrcValidFromTextBox.Location = New System.Drawing.Point(104, 4)
        Me.SingleNfrcValidFromTextBox.Name = "txtSingleNFRCValidFrom"
        Me.SingleNfrcValidFromTextBox.ReadOnly = True
        Me.SingleNfrcValidFromTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleNfrcValidFromTextBox.TabIndex = 7
        '
        'txtSingleNFRCRemainingDays
        '
        Me.SingleNfrcRemainingDaysTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SingleNfrcRemainingDaysTextBox.Location = New System.Drawing.Point(104, 63)
        Me.SingleNfrcRemainingDaysTextBox.Name = "txtSingleNFRCRemainingDays"
        Me.SingleNfrcRemainingDaysTextBox.ReadOnly = True
        Me.SingleNfrcRemainingDaysTextBox.Size = New System.Drawing.Size(85, 14)
        Me.SingleNfrcRemainingDaysTextBox.TabIndex = 11
        '
        'lblSingleNFRCRemainingDays
        '
        Me.SingleNfrcRemainingDaysLabel.AutoSize = True
        Me.SingleNfrcRemainingDaysLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcRemainingDaysLabel.Location = New System.Drawing.Point(1, 63)
        Me.SingleNfrcRemainingDaysLabel.Name = "lblSingleNFRCRemainingDays"
        Me.SingleNfrcRemainingDaysLabel.Size = New System.Drawing.Size(87, 13)
        Me.SingleNfrcRemainingDaysLabel.TabIndex = 10
        Me.SingleNfrcRemainingDaysLabel.Text = "Remaining Days:"
        '
        'txtSingleNFRCValidTo
        '
        Me.SingleNfrcValidToTextBox.Location = New System.Drawing.Point(104, 31)
        Me.SingleNfrcValidToTextBox.Name = "txtSingleNFRCValidTo"
        Me.SingleNfrcValidToTextBox.ReadOnly = True
        Me.SingleNfrcValidToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleNfrcValidToTextBox.TabIndex = 9
        '
        'lblSingleNFRCValidTo
        '
        Me.SingleNfrcValidToLabel.AutoSize = True
        Me.SingleNfrcValidToLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcValidToLabel.Location = New System.Drawing.Point(1, 33)
        Me.SingleNfrcValidToLabel.Name = "lblSingleNFRCValidTo"
        Me.SingleNfrcValidToLabel.Size = New System.Drawing.Size(48, 13)
        Me.SingleNfrcValidToLabel.TabIndex = 8
        Me.SingleNfrcValidToLabel.Text = "Valid To:"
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
        Me.SingleNfrcDescriptionTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.SingleNfrcDescriptionTextBox.Location = New System.Drawing.Point(112, 55)
        Me.SingleNfrcDescriptionTextBox.Multiline = True
        Me.SingleNfrcDescriptionTextBox.Name = "txtSingleNFRCDescription"
        Me.SingleNfrcDescriptionTextBox.ReadOnly = True
        Me.SingleNfrcDescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SingleNfrcDescriptionTextBox.Size = New System.Drawing.Size(383, 43)
        Me.SingleNfrcDescriptionTextBox.TabIndex = 5
        '
        'txtSingleNFRCExpriesOn
        '
        Me.SingleNfrcExpiresOnTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.SingleNfrcExpiresOnTextBox.Location = New System.Drawing.Point(112, 98)
        Me.SingleNfrcExpiresOnTextBox.Multiline = True
        Me.SingleNfrcExpiresOnTextBox.Name = "txtSingleNFRCExpriesOn"
        Me.SingleNfrcExpiresOnTextBox.ReadOnly = True
        Me.SingleNfrcExpiresOnTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SingleNfrcExpiresOnTextBox.Size = New System.Drawing.Size(300, 29)
        Me.SingleNfrcExpiresOnTextBox.TabIndex = 12
        Me.SingleNfrcExpiresOnTextBox.Visible = False
        '
        'txtSingleNFRCLicensedTo
        '
        Me.SingleNfrcLicensedToTextBox.Location = New System.Drawing.Point(112, 3)
        Me.SingleNfrcLicensedToTextBox.Name = "txtSingleNFRCLicensedTo"
        Me.SingleNfrcLicensedToTextBox.ReadOnly = True
        Me.SingleNfrcLicensedToTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleNfrcLicensedToTextBox.TabIndex = 1
        '
        'txtSingleNFRCLicenseType
        '
        Me.SingleNfrcLicenseTypeTextBox.Location = New System.Drawing.Point(112, 30)
        Me.SingleNfrcLicenseTypeTextBox.Name = "txtSingleNFRCLicenseType"
        Me.SingleNfrcLicenseTypeTextBox.ReadOnly = True
        Me.SingleNfrcLicenseTypeTextBox.Size = New System.Drawing.Size(383, 21)
        Me.SingleNfrcLicenseTypeTextBox.TabIndex = 3
        '
        'lblSingleNFRCDescription
        '
        Me.SingleNfrcDescriptionLabel.AutoSize = True
        Me.SingleNfrcDescriptionLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcDescriptionLabel.Location = New System.Drawing.Point(7, 58)
        Me.SingleNfrcDescriptionLabel.Name = "lblSingleNFRCDescription"
        Me.SingleNfrcDescriptionLabel.Size = New System.Drawing.Size(102, 13)
        Me.SingleNfrcDescriptionLabel.TabIndex = 4
        Me.SingleNfrcDescriptionLabel.Text = "License Description:"
        '
        'lblSingleNFRCExpriesOn
        '
        Me.SingleNfrcExpiresOnLabel.AutoSize = True
        Me.SingleNfrcExpiresOnLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SingleNfrcExpiresOnLabel.Location = New System.Drawing.Point(10, 101)
        Me.SingleNfrcExpiresOnLabel.Name = "lblSingleNFRCExpriesOn"
        Me.SingleNfrcExpiresOnLabel.Size = New System.Drawing.Size(63, 13)
        Me.SingleNfrcExpiresOnLabel.TabIndex = 5
        Me.SingleNfrcExpiresOnLabel.Text = "Expires On:"
        Me.SingleNfrcExpiresOnLabel.Visible = False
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
        Me.Controls.Add(Me.NonModulesPanel)
        Me.Controls.Add(Me.ModulesPanel)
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
        Me.LicenseDetailsPanel.ResumeLayout(False)
        Me.LicenseDetailsPanel.PerformLayout()
        Me.NfrConsultingLicensePanel.ResumeLayout(False)
        Me.NfrConsultingLicensePanel.PerformLayout()
        Me.NfrValidDetailsPanel.ResumeLayout(False)
        Me.NfrValidDetailsPanel.PerformLayout()
        Me.EvaluationPanel.ResumeLayout(False)
        Me.EvaluationPanel.PerformLayout()
        Me.ModulesPanel.ResumeLayout(False)
        Me.NonModulesPanel.ResumeLayout(False)
        Me.SingleGroup.ResumeLayout(False)
        Me.SingleLicenseDetailsPanel.ResumeLayout(False)
        Me.SingleLicenseDetailsPanel.PerformLayout()
        Me.SingleEvaluationPanel.ResumeLayout(False)
        Me.SingleEvaluationPanel.PerformLayout()
        Me.SingleExpirationPanel.ResumeLayout(False)
        Me.SingleNfrConsultingLicensePanel.ResumeLayout(False)
        Me.SingleNfrConsultingLicensePanel.PerformLayout()
        Me.SingleNfrValidDetailsPanel.ResumeLayout(False)
        Me.SingleNfrValidDetailsPanel.PerformLayout()
        CType(Me.ProductPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
