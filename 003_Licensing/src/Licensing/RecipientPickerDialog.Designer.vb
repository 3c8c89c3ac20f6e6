Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecipientPickerDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecipientPickerDialog))
        Me.RecipientsListView = New System.Windows.Forms.ListView()
        Me.ProgressLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.SelectedObjectLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.Toolbar = New System.Windows.Forms.ToolStrip()
        Me.SearchLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SearchTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.FindNowButton = New System.Windows.Forms.ToolStripButton()
        Me.ClearButton = New System.Windows.Forms.ToolStripButton()
        Me.PreviewPicture = New System.Windows.Forms.PictureBox()
        Me.ReportImages = New System.Windows.Forms.ImageList(Me.components)
        Me.NoDataLabel = New System.Windows.Forms.Label()
        Me.LayoutPanel.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.DescriptionPanel.SuspendLayout()
        Me.Toolbar.SuspendLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RecipientsListView
        '
        Me.RecipientsListView.FullRowSelect = True
        Me.RecipientsListView.HideSelection = False
        Me.RecipientsListView.Location = New System.Drawing.Point(4, 82)
        Me.RecipientsListView.Name = "RecipientsListview"
        Me.RecipientsListView.Size = New System.Drawing.Size(503, 194)
        Me.RecipientsListView.TabIndex = 12
        Me.RecipientsListView.UseCompatibleStateImageBehavior = False
        Me.RecipientsListView.View = System.Windows.Forms.View.Details
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = False
        Me.ProgressLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(210, 17)
        Me.ProgressLabel.Spring = True
        Me.ProgressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.DescriptionLabel.Location = New System.Drawing.Point(67, 9)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(426, 32)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Select the desired recipient objects for which report has to be generated."
        '
        'SelectedObjectLabel
        '
        Me.SelectedObjectLabel.AutoSize = False
        Me.SelectedObjectLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SelectedObjectLabel.Name = "SelectedObjectLabel"
        Me.SelectedObjectLabel.Size = New System.Drawing.Size(180, 17)
        Me.SelectedObjectLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LayoutPanel
        '
        Me.LayoutPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayoutPanel.ColumnCount = 2
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel.Controls.Add(Me.OkButton, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.CancelButton, 1, 0)
        Me.LayoutPanel.Location = New System.Drawing.Point(358, 283)
        Me.LayoutPanel.Name = "TableLayoutPanel1"
        Me.LayoutPanel.RowCount = 1
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel.Size = New System.Drawing.Size(146, 29)
        Me.LayoutPanel.TabIndex = 10
        '
        'OkButton
        '
        Me.OkButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OkButton.Location = New System.Drawing.Point(3, 3)
        Me.OkButton.Name = "OK_Button"
        Me.OkButton.Size = New System.Drawing.Size(67, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(76, 3)
        Me.CancelButton.Name = "Cancel_Button"
        Me.CancelButton.Size = New System.Drawing.Size(67, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectedObjectLabel, Me.ProgressLabel, Me.ProgressBar})
        Me.StatusBar.Location = New System.Drawing.Point(0, 315)
        Me.StatusBar.Name = "StatusStrip1"
        Me.StatusBar.Size = New System.Drawing.Size(507, 22)
        Me.StatusBar.SizingGrip = False
        Me.StatusBar.TabIndex = 13
        Me.StatusBar.Text = "StatusStrip1"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.BackColor = System.Drawing.SystemColors.Window
        Me.DescriptionPanel.BackgroundImage = CType(resources.GetObject("DescriptionPanel.BackgroundImage"), System.Drawing.Image)
        Me.DescriptionPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.DescriptionPanel.Controls.Add(Me.OptionsGroup)
        Me.DescriptionPanel.Controls.Add(Me.Toolbar)
        Me.DescriptionPanel.Controls.Add(Me.PreviewPicture)
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(507, 76)
        Me.DescriptionPanel.TabIndex = 11
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OptionsGroup.Location = New System.Drawing.Point(0, 49)
        Me.OptionsGroup.Name = "GroupBox1"
        Me.OptionsGroup.Size = New System.Drawing.Size(507, 2)
        Me.OptionsGroup.TabIndex = 3
        Me.OptionsGroup.TabStop = False
        '
        'Toolbar
        '
        Me.Toolbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SearchLabel, Me.SearchTextBox, Me.FindNowButton, Me.ClearButton})
        Me.Toolbar.Location = New System.Drawing.Point(0, 51)
        Me.Toolbar.Name = "ToolStrip1"
        Me.Toolbar.Size = New System.Drawing.Size(507, 25)
        Me.Toolbar.TabIndex = 2
        Me.Toolbar.Text = "ToolStrip1"
        '
        'SearchLabel
        '
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.Size = New System.Drawing.Size(44, 22)
        Me.SearchLabel.Text = "&Search:"
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Name = "SearchTextbox"
        Me.SearchTextBox.Size = New System.Drawing.Size(100, 25)
        '
        'FindNowButton
        '
        Me.FindNowButton.Image = CType(resources.GetObject("FindNowButton.Image"), System.Drawing.Image)
        Me.FindNowButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FindNowButton.Name = "FindNowButton"
        Me.FindNowButton.Size = New System.Drawing.Size(71, 22)
        Me.FindNowButton.Text = "Fi&nd Now"
        '
        'ClearButton
        '
        Me.ClearButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ClearButton.Image = CType(resources.GetObject("ClearButton.Image"), System.Drawing.Image)
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(36, 22)
        Me.ClearButton.Text = "Cl&ear"
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PreviewPicture.Location = New System.Drawing.Point(4, 1)
        Me.PreviewPicture.Name = "PictureBox1"
        Me.PreviewPicture.Size = New System.Drawing.Size(59, 47)
        Me.PreviewPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PreviewPicture.TabIndex = 1
        Me.PreviewPicture.TabStop = False
        '
        'ReportImages
        '
        Me.ReportImages.ImageStream = CType(resources.GetObject("imgListReports.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ReportImages.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ReportImages.Images.SetKeyName(0, "SiteConnector")
        Me.ReportImages.Images.SetKeyName(1, "Check_CR")
        Me.ReportImages.Images.SetKeyName(2, "Uncheck_CR")
        Me.ReportImages.Images.SetKeyName(3, "AdminGroup")
        Me.ReportImages.Images.SetKeyName(4, "Policies")
        Me.ReportImages.Images.SetKeyName(5, "AddressList")
        Me.ReportImages.Images.SetKeyName(6, "Contact_old")
        Me.ReportImages.Images.SetKeyName(7, "Mailbox-Enabled User_old")
        Me.ReportImages.Images.SetKeyName(8, "Mail-Enabled User_old")
        Me.ReportImages.Images.SetKeyName(9, "Mail-Enabled Group_old")
        Me.ReportImages.Images.SetKeyName(10, "Report")
        Me.ReportImages.Images.SetKeyName(11, "CReport1")
        Me.ReportImages.Images.SetKeyName(12, "CReport")
        Me.ReportImages.Images.SetKeyName(13, "Uncheck")
        Me.ReportImages.Images.SetKeyName(14, "Check")
        Me.ReportImages.Images.SetKeyName(15, "Favorites")
        Me.ReportImages.Images.SetKeyName(16, "InformationStore")
        Me.ReportImages.Images.SetKeyName(17, "PublicIS")
        Me.ReportImages.Images.SetKeyName(18, "SA")
        Me.ReportImages.Images.SetKeyName(19, "MTA")
        Me.ReportImages.Images.SetKeyName(20, "Connector")
        Me.ReportImages.Images.SetKeyName(21, "Newsfeed")
        Me.ReportImages.Images.SetKeyName(22, "Server")
        Me.ReportImages.Images.SetKeyName(23, "Site")
        Me.ReportImages.Images.SetKeyName(24, "Configuration")
        Me.ReportImages.Images.SetKeyName(25, "Mail-Enabled User")
        Me.ReportImages.Images.SetKeyName(26, "Mail-Enabled Group")
        Me.ReportImages.Images.SetKeyName(27, "Contact")
        Me.ReportImages.Images.SetKeyName(28, "Mailbox-Enabled User")
        Me.ReportImages.Images.SetKeyName(29, "Public Folder")
        Me.ReportImages.Images.SetKeyName(30, "Servers")
        Me.ReportImages.Images.SetKeyName(31, "Connections")
        Me.ReportImages.Images.SetKeyName(32, "CR")
        Me.ReportImages.Images.SetKeyName(33, "DL")
        Me.ReportImages.Images.SetKeyName(34, "MB")
        Me.ReportImages.Images.SetKeyName(35, "Organization")
        Me.ReportImages.Images.SetKeyName(36, "Protocols")
        Me.ReportImages.Images.SetKeyName(37, "Recipients")
        '
        'NoDataLabel
        '
        Me.NoDataLabel.BackColor = System.Drawing.SystemColors.Window
        Me.NoDataLabel.Location = New System.Drawing.Point(158, 113)
        Me.NoDataLabel.Name = "NoDataLabel"
        Me.NoDataLabel.Size = New System.Drawing.Size(162, 18)
        Me.NoDataLabel.TabIndex = 14
        Me.NoDataLabel.Text = "There are no objects to select."
        Me.NoDataLabel.Visible = False
        '
        'RecipientPickerDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 337)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.LayoutPanel)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.RecipientsListView)
        Me.Controls.Add(Me.NoDataLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RecipientPickerDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Recipient Picker"
        Me.LayoutPanel.ResumeLayout(False)
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.DescriptionPanel.ResumeLayout(False)
        Me.DescriptionPanel.PerformLayout()
        Me.Toolbar.ResumeLayout(False)
        Me.Toolbar.PerformLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RecipientsListView As System.Windows.Forms.ListView
    Friend WithEvents ProgressLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedObjectLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Public WithEvents ReportImages As System.Windows.Forms.ImageList
    Friend WithEvents Toolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents SearchLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SearchTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents FindNowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NoDataLabel As System.Windows.Forms.Label
End Class
End Namespace
