Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ActivationForm
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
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
    Public _toolTip As System.Windows.Forms.ToolTip
    Public WithEvents CancelCommand As System.Windows.Forms.Button
    Public WithEvents SecondTextBox As System.Windows.Forms.TextBox
    Public WithEvents ActivateInfoTextBox As System.Windows.Forms.TextBox
    Public WithEvents PurchaseButton As System.Windows.Forms.Button
    Public WithEvents FilePathTextBox As System.Windows.Forms.TextBox
    Public WithEvents ApplyButton As System.Windows.Forms.Button
    Public WithEvents BrowseButton As System.Windows.Forms.Button
    Public WithEvents PidTextBox As System.Windows.Forms.TextBox
    Public WithEvents LicenseKeyTextBox As System.Windows.Forms.TextBox
    Public WithEvents CursorIconPictureBox As System.Windows.Forms.PictureBox
    Public WithEvents LicenseKeyLabel As System.Windows.Forms.Label
    Public WithEvents PidLabel As System.Windows.Forms.Label
    Public WithEvents RegisterDescLabel As System.Windows.Forms.Label
    Public WithEvents FilePathLabel As System.Windows.Forms.Label
    Public WithEvents ProductIdLabel As System.Windows.Forms.Label
    Public WithEvents SampleKeyLinkLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivationForm))
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CancelCommand = New System.Windows.Forms.Button
        Me.SecondTextBox = New System.Windows.Forms.TextBox
        Me.ActivateInfoTextBox = New System.Windows.Forms.TextBox
        Me.PurchaseButton = New System.Windows.Forms.Button
        Me.FilePathTextBox = New System.Windows.Forms.TextBox
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.PidTextBox = New System.Windows.Forms.TextBox
        Me.LicenseKeyTextBox = New System.Windows.Forms.TextBox
        Me.CursorIconPictureBox = New System.Windows.Forms.PictureBox
        Me.LicenseKeyLabel = New System.Windows.Forms.Label
        Me.PidLabel = New System.Windows.Forms.Label
        Me.RegisterDescLabel = New System.Windows.Forms.Label
        Me.FilePathLabel = New System.Windows.Forms.Label
        Me.ProductIdLabel = New System.Windows.Forms.Label
        Me.SampleKeyLinkLabel = New System.Windows.Forms.Label
        Me.LicenseTypeTextBox = New System.Windows.Forms.TextBox
        CType(Me.CursorIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.CancelCommand.BackColor = System.Drawing.SystemColors.Control
        Me.CancelCommand.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelCommand.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCommand.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelCommand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelCommand.Location = New System.Drawing.Point(347, 228)
        Me.CancelCommand.Name = "cmdCancel"
        Me.CancelCommand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelCommand.Size = New System.Drawing.Size(67, 24)
        Me.CancelCommand.TabIndex = 4
        Me.CancelCommand.Text = "&Cancel"
        Me.CancelCommand.UseVisualStyleBackColor = False
        '
        'txtSecond
        '
        Me.SecondTextBox.AcceptsReturn = True
        Me.SecondTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SecondTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SecondTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondTextBox.Location = New System.Drawing.Point(131, 155)
        Me.SecondTextBox.MaxLength = 6
        Me.SecondTextBox.Name = "txtSecond"
        Me.SecondTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondTextBox.Size = New System.Drawing.Size(99, 20)
        Me.SecondTextBox.TabIndex = 9
        Me.SecondTextBox.Visible = False
        '
        'txtActivateInfo
        '
        Me.ActivateInfoTextBox.AcceptsReturn = True
        Me.ActivateInfoTextBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ActivateInfoTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ActivateInfoTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivateInfoTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ActivateInfoTextBox.Location = New System.Drawing.Point(123, 195)
        Me.ActivateInfoTextBox.MaxLength = 0
        Me.ActivateInfoTextBox.Multiline = True
        Me.ActivateInfoTextBox.Name = "txtActivateInfo"
        Me.ActivateInfoTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActivateInfoTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ActivateInfoTextBox.Size = New System.Drawing.Size(443, 19)
        Me.ActivateInfoTextBox.TabIndex = 8
        Me.ActivateInfoTextBox.TabStop = False
        Me.ActivateInfoTextBox.Visible = False
        '
        'cmdPurchase
        '
        Me.PurchaseButton.BackColor = System.Drawing.SystemColors.Control
        Me.PurchaseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PurchaseButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PurchaseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PurchaseButton.Location = New System.Drawing.Point(355, 219)
        Me.PurchaseButton.Name = "cmdPurchase"
        Me.PurchaseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PurchaseButton.Size = New System.Drawing.Size(65, 24)
        Me.PurchaseButton.TabIndex = 7
        Me.PurchaseButton.Text = "Purchase"
        Me.PurchaseButton.UseVisualStyleBackColor = False
        Me.PurchaseButton.Visible = False
        '
        'txtFilePath
        '
        Me.FilePathTextBox.AcceptsReturn = True
        Me.FilePathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilePathTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilePathTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FilePathTextBox.Location = New System.Drawing.Point(27, 113)
        Me.FilePathTextBox.MaxLength = 0
        Me.FilePathTextBox.Name = "txtFilePath"
        Me.FilePathTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilePathTextBox.Size = New System.Drawing.Size(293, 20)
        Me.FilePathTextBox.TabIndex = 6
        Me.FilePathTextBox.Visible = False
        '
        'cmdOk
        '
        Me.ApplyButton.BackColor = System.Drawing.SystemColors.Control
        Me.ApplyButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ApplyButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ApplyButton.Location = New System.Drawing.Point(275, 228)
        Me.ApplyButton.Name = "cmdOk"
        Me.ApplyButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ApplyButton.Size = New System.Drawing.Size(67, 24)
        Me.ApplyButton.TabIndex = 5
        Me.ApplyButton.Text = "&Apply"
        Me.ApplyButton.UseVisualStyleBackColor = False
        '
        'cmdBrowseFilePath
        '
        Me.BrowseButton.BackColor = System.Drawing.SystemColors.Control
        Me.BrowseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.BrowseButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BrowseButton.Location = New System.Drawing.Point(251, 107)
        Me.BrowseButton.Name = "cmdBrowseFilePath"
        Me.BrowseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BrowseButton.Size = New System.Drawing.Size(67, 25)
        Me.BrowseButton.TabIndex = 3
        Me.BrowseButton.Text = "&Browse..."
        Me.BrowseButton.UseVisualStyleBackColor = False
        Me.BrowseButton.Visible = False
        '
        'txtPID
        '
        Me.PidTextBox.AcceptsReturn = True
        Me.PidTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.PidTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PidTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PidTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PidTextBox.Location = New System.Drawing.Point(75, 203)
        Me.PidTextBox.MaxLength = 0
        Me.PidTextBox.Name = "txtPID"
        Me.PidTextBox.ReadOnly = True
        Me.PidTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PidTextBox.Size = New System.Drawing.Size(97, 20)
        Me.PidTextBox.TabIndex = 2
        Me.PidTextBox.Visible = False
        '
        'txtFirst
        '
        Me.LicenseKeyTextBox.AcceptsReturn = True
        Me.LicenseKeyTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.LicenseKeyTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LicenseKeyTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseKeyTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LicenseKeyTextBox.Location = New System.Drawing.Point(6, 72)
        Me.LicenseKeyTextBox.MaxLength = 0
        Me.LicenseKeyTextBox.Multiline = True
        Me.LicenseKeyTextBox.Name = "txtFirst"
        Me.LicenseKeyTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LicenseKeyTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LicenseKeyTextBox.Size = New System.Drawing.Size(413, 145)
        Me.LicenseKeyTextBox.TabIndex = 1
        '
        'pbCursorIcon
        '
        Me.CursorIconPictureBox.BackColor = System.Drawing.SystemColors.Control
        Me.CursorIconPictureBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.CursorIconPictureBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CursorIconPictureBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CursorIconPictureBox.Image = CType(resources.GetObject("pbCursorIcon.Image"), System.Drawing.Image)
        Me.CursorIconPictureBox.Location = New System.Drawing.Point(3, 163)
        Me.CursorIconPictureBox.Name = "pbCursorIcon"
        Me.CursorIconPictureBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CursorIconPictureBox.Size = New System.Drawing.Size(27, 33)
        Me.CursorIconPictureBox.TabIndex = 0
        Me.CursorIconPictureBox.TabStop = False
        Me.CursorIconPictureBox.Visible = False
        '
        'lblPassword
        '
        Me.LicenseKeyLabel.AutoSize = True
        Me.LicenseKeyLabel.BackColor = System.Drawing.Color.Transparent
        Me.LicenseKeyLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LicenseKeyLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseKeyLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LicenseKeyLabel.Location = New System.Drawing.Point(3, 75)
        Me.LicenseKeyLabel.Name = "lblPassword"
        Me.LicenseKeyLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LicenseKeyLabel.Size = New System.Drawing.Size(73, 14)
        Me.LicenseKeyLabel.TabIndex = 16
        Me.LicenseKeyLabel.Text = "License Key: "
        Me.LicenseKeyLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LicenseKeyLabel.Visible = False
        '
        'lblPID
        '
        Me.PidLabel.AutoSize = True
        Me.PidLabel.BackColor = System.Drawing.Color.Transparent
        Me.PidLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PidLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PidLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PidLabel.Location = New System.Drawing.Point(67, 256)
        Me.PidLabel.Name = "lblPID"
        Me.PidLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PidLabel.Size = New System.Drawing.Size(0, 14)
        Me.PidLabel.TabIndex = 15
        '
        'lblRegisterDesc
        '
        Me.RegisterDescLabel.BackColor = System.Drawing.Color.Transparent
        Me.RegisterDescLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.RegisterDescLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegisterDescLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RegisterDescLabel.Location = New System.Drawing.Point(3, 36)
        Me.RegisterDescLabel.Name = "lblRegisterDesc"
        Me.RegisterDescLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RegisterDescLabel.Size = New System.Drawing.Size(417, 17)
        Me.RegisterDescLabel.TabIndex = 14
        Me.RegisterDescLabel.Text = "To register the software, enter or browse a valid path that contains the license " & _
            "file."
        '
        'lblFilePath
        '
        Me.FilePathLabel.BackColor = System.Drawing.Color.Transparent
        Me.FilePathLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilePathLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilePathLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FilePathLabel.Location = New System.Drawing.Point(-56, 108)
        Me.FilePathLabel.Name = "lblFilePath"
        Me.FilePathLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilePathLabel.Size = New System.Drawing.Size(81, 17)
        Me.FilePathLabel.TabIndex = 13
        Me.FilePathLabel.Text = "License file path: "
        Me.FilePathLabel.Visible = False
        '
        'lblProductID
        '
        Me.ProductIdLabel.AutoSize = True
        Me.ProductIdLabel.BackColor = System.Drawing.Color.Transparent
        Me.ProductIdLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProductIdLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductIdLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProductIdLabel.Location = New System.Drawing.Point(-5, 203)
        Me.ProductIdLabel.Name = "lblProductID"
        Me.ProductIdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProductIdLabel.Size = New System.Drawing.Size(70, 14)
        Me.ProductIdLabel.TabIndex = 11
        Me.ProductIdLabel.Text = "Activation ID:"
        Me.ProductIdLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ProductIdLabel.Visible = False
        '
        'lblSampleLicenseKey
        '
        Me.SampleKeyLinkLabel.AutoSize = True
        Me.SampleKeyLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.SampleKeyLinkLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SampleKeyLinkLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SampleKeyLinkLabel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.SampleKeyLinkLabel.Location = New System.Drawing.Point(161, 53)
        Me.SampleKeyLinkLabel.Name = "lblSampleLicenseKey"
        Me.SampleKeyLinkLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SampleKeyLinkLabel.Size = New System.Drawing.Size(69, 14)
        Me.SampleKeyLinkLabel.TabIndex = 10
        Me.SampleKeyLinkLabel.Text = "See example"
        Me.SampleKeyLinkLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtLicenseType
        '
        Me.LicenseTypeTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseTypeTextBox.Location = New System.Drawing.Point(6, 5)
        Me.LicenseTypeTextBox.Multiline = True
        Me.LicenseTypeTextBox.Name = "txtLicenseType"
        Me.LicenseTypeTextBox.ReadOnly = True
        Me.LicenseTypeTextBox.Size = New System.Drawing.Size(411, 28)
        Me.LicenseTypeTextBox.TabIndex = 17
        '
        'frmPassword
        '
        Me.AcceptButton = Me.ApplyButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CancelCommand
        Me.ClientSize = New System.Drawing.Size(428, 254)
        Me.ControlBox = False
        Me.Controls.Add(Me.LicenseTypeTextBox)
        Me.Controls.Add(Me.CancelCommand)
        Me.Controls.Add(Me.SecondTextBox)
        Me.Controls.Add(Me.ActivateInfoTextBox)
        Me.Controls.Add(Me.PurchaseButton)
        Me.Controls.Add(Me.FilePathTextBox)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.PidTextBox)
        Me.Controls.Add(Me.LicenseKeyTextBox)
        Me.Controls.Add(Me.CursorIconPictureBox)
        Me.Controls.Add(Me.LicenseKeyLabel)
        Me.Controls.Add(Me.PidLabel)
        Me.Controls.Add(Me.RegisterDescLabel)
        Me.Controls.Add(Me.FilePathLabel)
        Me.Controls.Add(Me.ProductIdLabel)
        Me.Controls.Add(Me.SampleKeyLinkLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activate Full Version"
        CType(Me.CursorIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LicenseTypeTextBox As System.Windows.Forms.TextBox
#End Region 
End Class
End Namespace
