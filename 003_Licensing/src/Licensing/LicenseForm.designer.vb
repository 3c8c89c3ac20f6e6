Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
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
	Public HelpToolTip As System.Windows.Forms.ToolTip
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents LicenseBox As System.Windows.Forms.TextBox
	Public WithEvents SampleKeyImage As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Dim resources As System.Resources.ResourceManager
resources = New System.Resources.ResourceManager(GetType(LicenseForm))
Me.components = New System.ComponentModel.Container
Me.HelpToolTip = New System.Windows.Forms.ToolTip(components)
Me.CloseButton = New System.Windows.Forms.Button
Me.LicenseBox = New System.Windows.Forms.TextBox
Me.SampleKeyImage = New System.Windows.Forms.PictureBox
Me.SuspendLayout()
Me.HelpToolTip.Active = True
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
Me.Text = "License Agreement"
Me.ClientSize = New System.Drawing.Size(493, 311)
Me.Location = New System.Drawing.Point(3, 22)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.ShowInTaskbar = False
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Control
Me.ControlBox = True
Me.Enabled = True
Me.KeyPreview = False
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.HelpButton = False
Me.WindowState = System.Windows.Forms.FormWindowState.Normal
Me.Name = "frmLicense"
Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.CancelButton = Me.CloseButton
Me.CloseButton.Text = "&Close"
Me.CloseButton.Size = New System.Drawing.Size(74, 24)
Me.CloseButton.Location = New System.Drawing.Point(415, 283)
Me.CloseButton.TabIndex = 1
Me.CloseButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
Me.CloseButton.CausesValidation = True
Me.CloseButton.Enabled = True
Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CloseButton.TabStop = True
Me.CloseButton.Name = "cmdClose"
Me.LicenseBox.AutoSize = False
Me.LicenseBox.BackColor = System.Drawing.Color.White
Me.LicenseBox.Size = New System.Drawing.Size(487, 273)
Me.LicenseBox.Location = New System.Drawing.Point(4, 4)
Me.LicenseBox.Multiline = True
Me.LicenseBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.LicenseBox.TabIndex = 0
Me.LicenseBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LicenseBox.AcceptsReturn = True
Me.LicenseBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
Me.LicenseBox.CausesValidation = True
Me.LicenseBox.Enabled = True
Me.LicenseBox.ForeColor = System.Drawing.SystemColors.WindowText
Me.LicenseBox.HideSelection = True
Me.LicenseBox.ReadOnly = False
Me.LicenseBox.MaxLength = 0
Me.LicenseBox.Cursor = System.Windows.Forms.Cursors.IBeam
Me.LicenseBox.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LicenseBox.TabStop = True
Me.LicenseBox.Visible = True
Me.LicenseBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me.LicenseBox.Name = "tbLicense"
Me.SampleKeyImage.Size = New System.Drawing.Size(394, 198)
Me.SampleKeyImage.Location = New System.Drawing.Point(8, 280)
Me.SampleKeyImage.Image = CType(resources.GetObject("imgSampleLicenseKey.Image"), System.Drawing.Image)
Me.SampleKeyImage.Visible = False
Me.SampleKeyImage.Enabled = True
Me.SampleKeyImage.Cursor = System.Windows.Forms.Cursors.Default
Me.SampleKeyImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
Me.SampleKeyImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.SampleKeyImage.Name = "imgSampleLicenseKey"
Me.Controls.Add(CloseButton)
Me.Controls.Add(LicenseBox)
Me.Controls.Add(SampleKeyImage)
Me.ResumeLayout(False)
Me.PerformLayout()
End Sub
#End Region 
End Class
End Namespace
