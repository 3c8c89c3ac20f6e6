Option Strict Off
Option Explicit On
Namespace App.Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmInstallNew
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
	Public WithEvents ActivationIdTextBox As System.Windows.Forms.TextBox
	Public WithEvents LicenseButton As System.Windows.Forms.Button
	Public WithEvents ActivateFullVersionButton As System.Windows.Forms.Button
	Public WithEvents PurchaseButton As System.Windows.Forms.Button
	Public WithEvents LicenseAgreementLabel As System.Windows.Forms.Label
	Public WithEvents InfoGroupBox As System.Windows.Forms.GroupBox
	Public WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents DecorPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents CancelCommandButton As System.Windows.Forms.Button
	Public WithEvents OkButton As System.Windows.Forms.Button
	Public WithEvents ActivationIdLabel As System.Windows.Forms.Label
	Public WithEvents ContentsLabel As System.Windows.Forms.Label
	Public WithEvents TitleLabel1 As System.Windows.Forms.Label
	Public WithEvents CopyrightLabel As System.Windows.Forms.Label
	Public WithEvents TitleLabel2 As System.Windows.Forms.Label
	Public WithEvents TitleLabel3 As System.Windows.Forms.Label
	Public WithEvents ShapeBox As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInstallNew))
        Me.components = New System.ComponentModel.Container
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(components)
        Me.ActivationIdTextBox = New System.Windows.Forms.TextBox
        Me.InfoGroupBox = New System.Windows.Forms.GroupBox
        Me.LicenseButton = New System.Windows.Forms.Button
        Me.ActivateFullVersionButton = New System.Windows.Forms.Button
        Me.PurchaseButton = New System.Windows.Forms.Button
        Me.LicenseAgreementLabel = New System.Windows.Forms.Label
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.DecorPictureBox = New System.Windows.Forms.PictureBox
        Me.CancelCommandButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ActivationIdLabel = New System.Windows.Forms.Label
        Me.ContentsLabel = New System.Windows.Forms.Label
        Me.TitleLabel1 = New System.Windows.Forms.Label
        Me.CopyrightLabel = New System.Windows.Forms.Label
        Me.TitleLabel2 = New System.Windows.Forms.Label
        Me.TitleLabel3 = New System.Windows.Forms.Label
        Me.ShapeBox = New System.Windows.Forms.Label
        Me.InfoGroupBox.SuspendLayout()
        Me.SuspendLayout()
        Me.HelpToolTip.Active = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Text = "License"
        Me.ClientSize = New System.Drawing.Size(427, 370)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmInstallNew"
        Me.ActivationIdTextBox.AutoSize = False
        Me.ActivationIdTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ActivationIdTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivationIdTextBox.Size = New System.Drawing.Size(97, 19)
        Me.ActivationIdTextBox.Location = New System.Drawing.Point(88, 78)
        Me.ActivationIdTextBox.ReadOnly = True
        Me.ActivationIdTextBox.TabIndex = 2
        Me.ActivationIdTextBox.AcceptsReturn = True
        Me.ActivationIdTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.ActivationIdTextBox.CausesValidation = True
        Me.ActivationIdTextBox.Enabled = True
        Me.ActivationIdTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ActivationIdTextBox.HideSelection = True
        Me.ActivationIdTextBox.MaxLength = 0
        Me.ActivationIdTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ActivationIdTextBox.Multiline = False
        Me.ActivationIdTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActivationIdTextBox.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.ActivationIdTextBox.TabStop = True
        Me.ActivationIdTextBox.Visible = True
        Me.ActivationIdTextBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ActivationIdTextBox.Name = "txtActivationID"
        Me.InfoGroupBox.Size = New System.Drawing.Size(417, 193)
        Me.InfoGroupBox.Location = New System.Drawing.Point(6, 120)
        Me.InfoGroupBox.TabIndex = 14
        Me.InfoGroupBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.InfoGroupBox.Enabled = True
        Me.InfoGroupBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InfoGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InfoGroupBox.Visible = True
        Me.InfoGroupBox.Name = "frInfo"
        Me.LicenseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LicenseButton.Text = "&License Agreement..."
        Me.LicenseButton.Size = New System.Drawing.Size(113, 24)
        Me.LicenseButton.Location = New System.Drawing.Point(8, 160)
        Me.LicenseButton.TabIndex = 3
        Me.LicenseButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseButton.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseButton.CausesValidation = True
        Me.LicenseButton.Enabled = True
        Me.LicenseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LicenseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.LicenseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LicenseButton.TabStop = True
        Me.LicenseButton.Name = "cmdLicense"
        Me.ActivateFullVersionButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ActivateFullVersionButton.BackColor = System.Drawing.SystemColors.Control
        Me.ActivateFullVersionButton.Text = "&Register..."
        Me.ActivateFullVersionButton.Size = New System.Drawing.Size(113, 24)
        Me.ActivateFullVersionButton.Location = New System.Drawing.Point(296, 160)
        Me.ActivateFullVersionButton.TabIndex = 5
        Me.ActivateFullVersionButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivateFullVersionButton.CausesValidation = True
        Me.ActivateFullVersionButton.Enabled = True
        Me.ActivateFullVersionButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActivateFullVersionButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ActivateFullVersionButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActivateFullVersionButton.TabStop = True
        Me.ActivateFullVersionButton.Name = "cmdActivateFullVersion"
        Me.PurchaseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PurchaseButton.Text = "&Purchase..."
        Me.PurchaseButton.Size = New System.Drawing.Size(113, 24)
        Me.PurchaseButton.Location = New System.Drawing.Point(152, 160)
        Me.PurchaseButton.TabIndex = 4
        Me.PurchaseButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PurchaseButton.BackColor = System.Drawing.SystemColors.Control
        Me.PurchaseButton.CausesValidation = True
        Me.PurchaseButton.Enabled = True
        Me.PurchaseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PurchaseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PurchaseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PurchaseButton.TabStop = True
        Me.PurchaseButton.Name = "cmdPurchase"
        Me.LicenseAgreementLabel.Text = "lblLicenseAgreement"
        Me.LicenseAgreementLabel.Size = New System.Drawing.Size(401, 137)
        Me.LicenseAgreementLabel.Location = New System.Drawing.Point(8, 16)
        Me.LicenseAgreementLabel.TabIndex = 15
        Me.LicenseAgreementLabel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseAgreementLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.LicenseAgreementLabel.BackColor = System.Drawing.Color.Transparent
        Me.LicenseAgreementLabel.Enabled = True
        Me.LicenseAgreementLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LicenseAgreementLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LicenseAgreementLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LicenseAgreementLabel.UseMnemonic = True
        Me.LicenseAgreementLabel.Visible = True
        Me.LicenseAgreementLabel.AutoSize = False
        Me.LicenseAgreementLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseAgreementLabel.Name = "lblLicenseAgreement"
        Me.LogoPictureBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LogoPictureBox.Size = New System.Drawing.Size(67, 67)
        Me.LogoPictureBox.Location = New System.Drawing.Point(8, 8)
        Me.LogoPictureBox.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
        Me.LogoPictureBox.TabIndex = 13
        Me.LogoPictureBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogoPictureBox.Dock = System.Windows.Forms.DockStyle.None
        Me.LogoPictureBox.BackColor = System.Drawing.SystemColors.Control
        Me.LogoPictureBox.CausesValidation = True
        Me.LogoPictureBox.Enabled = True
        Me.LogoPictureBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LogoPictureBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LogoPictureBox.TabStop = True
        Me.LogoPictureBox.Visible = True
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.LogoPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LogoPictureBox.Name = "pbLogo"
        Me.DecorPictureBox.Size = New System.Drawing.Size(419, 249)
        Me.DecorPictureBox.Location = New System.Drawing.Point(449, 273)
        Me.DecorPictureBox.TabIndex = 10
        Me.DecorPictureBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DecorPictureBox.Dock = System.Windows.Forms.DockStyle.None
        Me.DecorPictureBox.BackColor = System.Drawing.SystemColors.Control
        Me.DecorPictureBox.CausesValidation = True
        Me.DecorPictureBox.Enabled = True
        Me.DecorPictureBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DecorPictureBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.DecorPictureBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DecorPictureBox.TabStop = True
        Me.DecorPictureBox.Visible = True
        Me.DecorPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.DecorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DecorPictureBox.Name = "pbporvai"
        Me.CancelCommandButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelCommandButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CancelCommandButton
        Me.CancelCommandButton.Text = "Cancel"
        Me.CancelCommandButton.Size = New System.Drawing.Size(100, 29)
        Me.CancelCommandButton.Location = New System.Drawing.Point(328, 336)
        Me.CancelCommandButton.TabIndex = 1
        Me.CancelCommandButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelCommandButton.CausesValidation = True
        Me.CancelCommandButton.Enabled = True
        Me.CancelCommandButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelCommandButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelCommandButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelCommandButton.TabStop = True
        Me.CancelCommandButton.Name = "cmdCancel"
        Me.OkButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Text = "OK"
        Me.OkButton.Size = New System.Drawing.Size(52, 30)
        Me.OkButton.Location = New System.Drawing.Point(272, 336)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.CausesValidation = True
        Me.OkButton.Enabled = True
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.TabStop = True
        Me.OkButton.Name = "cmdOK"
        Me.ActivationIdLabel.Text = "Activation ID: "
        Me.ActivationIdLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivationIdLabel.Size = New System.Drawing.Size(83, 13)
        Me.ActivationIdLabel.Location = New System.Drawing.Point(8, 80)
        Me.ActivationIdLabel.TabIndex = 11
        Me.ActivationIdLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ActivationIdLabel.BackColor = System.Drawing.Color.Transparent
        Me.ActivationIdLabel.Enabled = True
        Me.ActivationIdLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActivationIdLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ActivationIdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActivationIdLabel.UseMnemonic = True
        Me.ActivationIdLabel.Visible = True
        Me.ActivationIdLabel.AutoSize = True
        Me.ActivationIdLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ActivationIdLabel.Name = "lblActivationID"
        Me.ContentsLabel.Text = "This is an unregistered  copy for evaluation use only. Please remember that if y" & _
            "ou use this software you are required to pay the registration fee, as described " & _
            "in the license agreement."
        Me.ContentsLabel.Size = New System.Drawing.Size(413, 52)
        Me.ContentsLabel.Location = New System.Drawing.Point(8, 128)
        Me.ContentsLabel.TabIndex = 8
        Me.ContentsLabel.Visible = False
        Me.ContentsLabel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContentsLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ContentsLabel.BackColor = System.Drawing.Color.Transparent
        Me.ContentsLabel.Enabled = True
        Me.ContentsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ContentsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ContentsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContentsLabel.UseMnemonic = True
        Me.ContentsLabel.AutoSize = False
        Me.ContentsLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ContentsLabel.Name = "lblContents"
        Me.TitleLabel1.Text = "A R K"
        Me.TitleLabel1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel1.ForeColor = System.Drawing.Color.Black
        Me.TitleLabel1.Size = New System.Drawing.Size(39, 18)
        Me.TitleLabel1.Location = New System.Drawing.Point(176, 32)
        Me.TitleLabel1.TabIndex = 7
        Me.TitleLabel1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.TitleLabel1.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel1.Enabled = True
        Me.TitleLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TitleLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TitleLabel1.UseMnemonic = True
        Me.TitleLabel1.Visible = True
        Me.TitleLabel1.AutoSize = True
        Me.TitleLabel1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TitleLabel1.Name = "lblTitle1"
        Me.CopyrightLabel.Text = "Copyright © 1998 Northwind Labs"
        Me.CopyrightLabel.Size = New System.Drawing.Size(205, 13)
        Me.CopyrightLabel.Location = New System.Drawing.Point(16, 328)
        Me.CopyrightLabel.TabIndex = 6
        Me.CopyrightLabel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CopyrightLabel.BackColor = System.Drawing.Color.Transparent
        Me.CopyrightLabel.Enabled = True
        Me.CopyrightLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CopyrightLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CopyrightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CopyrightLabel.UseMnemonic = True
        Me.CopyrightLabel.Visible = True
        Me.CopyrightLabel.AutoSize = True
        Me.CopyrightLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CopyrightLabel.Name = "lblCopyright"
        Me.TitleLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.TitleLabel2.Text = "A R K"
        Me.TitleLabel2.Font = New System.Drawing.Font("Times New Roman", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel2.ForeColor = System.Drawing.Color.FromArgb(128, 128, 128)
        Me.TitleLabel2.Size = New System.Drawing.Size(67, 26)
        Me.TitleLabel2.Location = New System.Drawing.Point(177, 47)
        Me.TitleLabel2.TabIndex = 9
        Me.TitleLabel2.Visible = False
        Me.TitleLabel2.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel2.Enabled = True
        Me.TitleLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.TitleLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TitleLabel2.UseMnemonic = True
        Me.TitleLabel2.AutoSize = True
        Me.TitleLabel2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TitleLabel2.Name = "lblTitle2"
        Me.TitleLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.TitleLabel3.Text = "A R K"
        Me.TitleLabel3.Font = New System.Drawing.Font("Times New Roman", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel3.ForeColor = System.Drawing.Color.White
        Me.TitleLabel3.Size = New System.Drawing.Size(67, 26)
        Me.TitleLabel3.Location = New System.Drawing.Point(181, 75)
        Me.TitleLabel3.TabIndex = 12
        Me.TitleLabel3.Visible = False
        Me.TitleLabel3.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel3.Enabled = True
        Me.TitleLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TitleLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TitleLabel3.UseMnemonic = True
        Me.TitleLabel3.AutoSize = True
        Me.TitleLabel3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TitleLabel3.Name = "lblTitle3"
        Me.ShapeBox.Size = New System.Drawing.Size(346, 82)
        Me.ShapeBox.Location = New System.Drawing.Point(304, 24)
        Me.ShapeBox.Visible = False
        Me.ShapeBox.BackColor = System.Drawing.Color.Transparent
        Me.ShapeBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeBox.Name = "shpBox"
        Me.Controls.Add(ActivationIdTextBox)
        Me.Controls.Add(InfoGroupBox)
        Me.Controls.Add(LogoPictureBox)
        Me.Controls.Add(DecorPictureBox)
        Me.Controls.Add(CancelCommandButton)
        Me.Controls.Add(OkButton)
        Me.Controls.Add(ActivationIdLabel)
        Me.Controls.Add(ContentsLabel)
        Me.Controls.Add(TitleLabel1)
        Me.Controls.Add(CopyrightLabel)
        Me.Controls.Add(TitleLabel2)
        Me.Controls.Add(TitleLabel3)
        Me.Controls.Add(ShapeBox)
        Me.InfoGroupBox.Controls.Add(LicenseButton)
        Me.InfoGroupBox.Controls.Add(ActivateFullVersionButton)
        Me.InfoGroupBox.Controls.Add(PurchaseButton)
        Me.InfoGroupBox.Controls.Add(LicenseAgreementLabel)
        Me.InfoGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
End Namespace
