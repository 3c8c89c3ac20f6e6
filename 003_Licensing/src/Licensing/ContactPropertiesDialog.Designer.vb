Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactPropertiesDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContactPropertiesDialog))
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelActionButton = New System.Windows.Forms.Button
        Me.DetailTabs = New System.Windows.Forms.TabControl
        Me.DetailsTab = New System.Windows.Forms.TabPage
        Me.CompanyTextBox = New System.Windows.Forms.TextBox
        Me.CompanyLabel = New System.Windows.Forms.Label
        Me.NameGroupBox = New System.Windows.Forms.GroupBox
        Me.WebpageTextBox = New System.Windows.Forms.TextBox
        Me.TelephoneTextBox = New System.Windows.Forms.TextBox
        Me.AliasTextBox = New System.Windows.Forms.TextBox
        Me.EmailTextBox = New System.Windows.Forms.TextBox
        Me.InitialsTextBox = New System.Windows.Forms.TextBox
        Me.DepartmentTextBox = New System.Windows.Forms.TextBox
        Me.TitleTextBox = New System.Windows.Forms.TextBox
        Me.DisplayNameTextBox = New System.Windows.Forms.TextBox
        Me.LastNameTextBox = New System.Windows.Forms.TextBox
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox
        Me.WebpageLabel = New System.Windows.Forms.Label
        Me.CompanyGroupBox = New System.Windows.Forms.GroupBox
        Me.TelephoneLabel = New System.Windows.Forms.Label
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.DepartmentLabel = New System.Windows.Forms.Label
        Me.EmailLabel = New System.Windows.Forms.Label
        Me.AliasLabel = New System.Windows.Forms.Label
        Me.LastNameLabel = New System.Windows.Forms.Label
        Me.DisplayNameLabel = New System.Windows.Forms.Label
        Me.InitialsLabel = New System.Windows.Forms.Label
        Me.FirstNameLabel = New System.Windows.Forms.Label
        Me.ButtonLayout.SuspendLayout()
        Me.DetailTabs.SuspendLayout()
        Me.DetailsTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonLayout.ColumnCount = 2
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonLayout.Controls.Add(Me.OkButton, 0, 0)
        Me.ButtonLayout.Controls.Add(Me.CancelActionButton, 1, 0)
        Me.ButtonLayout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLayout.Location = New System.Drawing.Point(350, 306)
        Me.ButtonLayout.Name = "TableLayoutPanel1"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(146, 29)
        Me.ButtonLayout.TabIndex = 0
        '
        'OkButton
        '
        Me.OkButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OkButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(3, 3)
        Me.OkButton.Name = "OK_Button"
        Me.OkButton.Size = New System.Drawing.Size(67, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        '
        'CancelActionButton
        '
        Me.CancelActionButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelActionButton.Location = New System.Drawing.Point(76, 3)
        Me.CancelActionButton.Name = "Cancel_Button"
        Me.CancelActionButton.Size = New System.Drawing.Size(67, 23)
        Me.CancelActionButton.TabIndex = 1
        Me.CancelActionButton.Text = "Cancel"
        '
        'TabControl1
        '
        Me.DetailTabs.Controls.Add(Me.DetailsTab)
        Me.DetailTabs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailTabs.Location = New System.Drawing.Point(6, 9)
        Me.DetailTabs.Multiline = True
        Me.DetailTabs.Name = "TabControl1"
        Me.DetailTabs.SelectedIndex = 0
        Me.DetailTabs.Size = New System.Drawing.Size(487, 291)
        Me.DetailTabs.TabIndex = 1
        '
        'TabPage1
        '
        Me.DetailsTab.BackColor = System.Drawing.SystemColors.Window
        Me.DetailsTab.Controls.Add(Me.CompanyTextBox)
        Me.DetailsTab.Controls.Add(Me.CompanyLabel)
        Me.DetailsTab.Controls.Add(Me.NameGroupBox)
        Me.DetailsTab.Controls.Add(Me.WebpageTextBox)
        Me.DetailsTab.Controls.Add(Me.TelephoneTextBox)
        Me.DetailsTab.Controls.Add(Me.AliasTextBox)
        Me.DetailsTab.Controls.Add(Me.EmailTextBox)
        Me.DetailsTab.Controls.Add(Me.InitialsTextBox)
        Me.DetailsTab.Controls.Add(Me.DepartmentTextBox)
        Me.DetailsTab.Controls.Add(Me.TitleTextBox)
        Me.DetailsTab.Controls.Add(Me.DisplayNameTextBox)
        Me.DetailsTab.Controls.Add(Me.LastNameTextBox)
        Me.DetailsTab.Controls.Add(Me.FirstNameTextBox)
        Me.DetailsTab.Controls.Add(Me.WebpageLabel)
        Me.DetailsTab.Controls.Add(Me.CompanyGroupBox)
        Me.DetailsTab.Controls.Add(Me.TelephoneLabel)
        Me.DetailsTab.Controls.Add(Me.TitleLabel)
        Me.DetailsTab.Controls.Add(Me.DepartmentLabel)
        Me.DetailsTab.Controls.Add(Me.EmailLabel)
        Me.DetailsTab.Controls.Add(Me.AliasLabel)
        Me.DetailsTab.Controls.Add(Me.LastNameLabel)
        Me.DetailsTab.Controls.Add(Me.DisplayNameLabel)
        Me.DetailsTab.Controls.Add(Me.InitialsLabel)
        Me.DetailsTab.Controls.Add(Me.FirstNameLabel)
        Me.DetailsTab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailsTab.Location = New System.Drawing.Point(4, 22)
        Me.DetailsTab.Name = "TabPage1"
        Me.DetailsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DetailsTab.Size = New System.Drawing.Size(479, 265)
        Me.DetailsTab.TabIndex = 0
        Me.DetailsTab.Text = "Details"
        '
        'txtCompany
        '
        Me.CompanyTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CompanyTextBox.Location = New System.Drawing.Point(108, 127)
        Me.CompanyTextBox.Name = "txtCompany"
        Me.CompanyTextBox.ReadOnly = True
        Me.CompanyTextBox.Size = New System.Drawing.Size(161, 14)
        Me.CompanyTextBox.TabIndex = 31
        Me.CompanyTextBox.Text = "Test"
        '
        'lblCompany
        '
        Me.CompanyLabel.AutoSize = True
        Me.CompanyLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompanyLabel.Location = New System.Drawing.Point(17, 127)
        Me.CompanyLabel.Name = "lblCompany"
        Me.CompanyLabel.Size = New System.Drawing.Size(63, 13)
        Me.CompanyLabel.TabIndex = 30
        Me.CompanyLabel.Text = "Company:"
        '
        'GroupBox2
        '
        Me.NameGroupBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameGroupBox.Location = New System.Drawing.Point(20, 84)
        Me.NameGroupBox.Name = "GroupBox2"
        Me.NameGroupBox.Size = New System.Drawing.Size(433, 2)
        Me.NameGroupBox.TabIndex = 10
        Me.NameGroupBox.TabStop = False
        '
        'txtWebpage
        '
        Me.WebpageTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.WebpageTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.WebpageTextBox.Location = New System.Drawing.Point(110, 237)
        Me.WebpageTextBox.Name = "txtWebpage"
        Me.WebpageTextBox.ReadOnly = True
        Me.WebpageTextBox.Size = New System.Drawing.Size(115, 14)
        Me.WebpageTextBox.TabIndex = 29
        Me.WebpageTextBox.Text = "Test"
        '
        'txtTelephone
        '
        Me.TelephoneTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.TelephoneTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TelephoneTextBox.Location = New System.Drawing.Point(353, 176)
        Me.TelephoneTextBox.Name = "txtTelephone"
        Me.TelephoneTextBox.ReadOnly = True
        Me.TelephoneTextBox.Size = New System.Drawing.Size(120, 14)
        Me.TelephoneTextBox.TabIndex = 28
        Me.TelephoneTextBox.Text = "Test"
        '
        'txtAlias
        '
        Me.AliasTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.AliasTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.AliasTextBox.Location = New System.Drawing.Point(108, 175)
        Me.AliasTextBox.Name = "txtAlias"
        Me.AliasTextBox.ReadOnly = True
        Me.AliasTextBox.Size = New System.Drawing.Size(139, 14)
        Me.AliasTextBox.TabIndex = 27
        Me.AliasTextBox.Text = "Test"
        '
        'txtEmail
        '
        Me.EmailTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EmailTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EmailTextBox.Location = New System.Drawing.Point(108, 205)
        Me.EmailTextBox.Name = "txtEmail"
        Me.EmailTextBox.ReadOnly = True
        Me.EmailTextBox.Size = New System.Drawing.Size(161, 14)
        Me.EmailTextBox.TabIndex = 26
        Me.EmailTextBox.Text = "Test"
        '
        'txtInitials
        '
        Me.InitialsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.InitialsTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.InitialsTextBox.Location = New System.Drawing.Point(353, 14)
        Me.InitialsTextBox.Name = "txtInitials"
        Me.InitialsTextBox.ReadOnly = True
        Me.InitialsTextBox.Size = New System.Drawing.Size(100, 14)
        Me.InitialsTextBox.TabIndex = 25
        Me.InitialsTextBox.Text = "Test"
        '
        'txtDepartment
        '
        Me.DepartmentTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DepartmentTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DepartmentTextBox.Location = New System.Drawing.Point(353, 98)
        Me.DepartmentTextBox.Name = "txtDepartment"
        Me.DepartmentTextBox.ReadOnly = True
        Me.DepartmentTextBox.Size = New System.Drawing.Size(115, 14)
        Me.DepartmentTextBox.TabIndex = 24
        Me.DepartmentTextBox.Text = "Test"
        '
        'txtTitle
        '
        Me.TitleTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.TitleTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TitleTextBox.Location = New System.Drawing.Point(108, 98)
        Me.TitleTextBox.Name = "txtTitle"
        Me.TitleTextBox.ReadOnly = True
        Me.TitleTextBox.Size = New System.Drawing.Size(139, 14)
        Me.TitleTextBox.TabIndex = 23
        Me.TitleTextBox.Text = "Test"
        '
        'txtDisplayName
        '
        Me.DisplayNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DisplayNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DisplayNameTextBox.Location = New System.Drawing.Point(108, 64)
        Me.DisplayNameTextBox.Name = "txtDisplayName"
        Me.DisplayNameTextBox.ReadOnly = True
        Me.DisplayNameTextBox.Size = New System.Drawing.Size(161, 14)
        Me.DisplayNameTextBox.TabIndex = 22
        Me.DisplayNameTextBox.Text = "Test"
        '
        'txtLastNAme
        '
        Me.LastNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.LastNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LastNameTextBox.Location = New System.Drawing.Point(108, 37)
        Me.LastNameTextBox.Name = "txtLastNAme"
        Me.LastNameTextBox.ReadOnly = True
        Me.LastNameTextBox.Size = New System.Drawing.Size(161, 14)
        Me.LastNameTextBox.TabIndex = 21
        Me.LastNameTextBox.Text = "Test"
        '
        'txtFirstName
        '
        Me.FirstNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FirstNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FirstNameTextBox.Location = New System.Drawing.Point(108, 12)
        Me.FirstNameTextBox.Name = "txtFirstName"
        Me.FirstNameTextBox.ReadOnly = True
        Me.FirstNameTextBox.Size = New System.Drawing.Size(139, 14)
        Me.FirstNameTextBox.TabIndex = 20
        Me.FirstNameTextBox.Text = "Test"
        '
        'lblWebpage
        '
        Me.WebpageLabel.AutoSize = True
        Me.WebpageLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebpageLabel.Location = New System.Drawing.Point(16, 237)
        Me.WebpageLabel.Name = "lblWebpage"
        Me.WebpageLabel.Size = New System.Drawing.Size(63, 13)
        Me.WebpageLabel.TabIndex = 18
        Me.WebpageLabel.Text = "Webpage:"
        '
        'GroupBox1
        '
        Me.CompanyGroupBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompanyGroupBox.Location = New System.Drawing.Point(20, 161)
        Me.CompanyGroupBox.Name = "GroupBox1"
        Me.CompanyGroupBox.Size = New System.Drawing.Size(433, 2)
        Me.CompanyGroupBox.TabIndex = 9
        Me.CompanyGroupBox.TabStop = False
        '
        'lblTelephone
        '
        Me.TelephoneLabel.AutoSize = True
        Me.TelephoneLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelephoneLabel.Location = New System.Drawing.Point(253, 176)
        Me.TelephoneLabel.Name = "lblTelephone"
        Me.TelephoneLabel.Size = New System.Drawing.Size(94, 13)
        Me.TelephoneLabel.TabIndex = 8
        Me.TelephoneLabel.Text = "Mobile number:"
        '
        'lblTitle
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(17, 97)
        Me.TitleLabel.Name = "lblTitle"
        Me.TitleLabel.Size = New System.Drawing.Size(35, 13)
        Me.TitleLabel.TabIndex = 7
        Me.TitleLabel.Text = "Title:"
        '
        'lblDepartment
        '
        Me.DepartmentLabel.AutoSize = True
        Me.DepartmentLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DepartmentLabel.Location = New System.Drawing.Point(253, 97)
        Me.DepartmentLabel.Name = "lblDepartment"
        Me.DepartmentLabel.Size = New System.Drawing.Size(79, 13)
        Me.DepartmentLabel.TabIndex = 6
        Me.DepartmentLabel.Text = "Department:"
        '
        'lblEmail
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailLabel.Location = New System.Drawing.Point(16, 206)
        Me.EmailLabel.Name = "lblEmail"
        Me.EmailLabel.Size = New System.Drawing.Size(45, 13)
        Me.EmailLabel.TabIndex = 5
        Me.EmailLabel.Text = "E-mail:"
        '
        'lblAlias
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AliasLabel.Location = New System.Drawing.Point(16, 175)
        Me.AliasLabel.Name = "lblAlias"
        Me.AliasLabel.Size = New System.Drawing.Size(37, 13)
        Me.AliasLabel.TabIndex = 4
        Me.AliasLabel.Text = "Alias:"
        '
        'lblLastName
        '
        Me.LastNameLabel.AutoSize = True
        Me.LastNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastNameLabel.Location = New System.Drawing.Point(17, 38)
        Me.LastNameLabel.Name = "lblLastName"
        Me.LastNameLabel.Size = New System.Drawing.Size(69, 13)
        Me.LastNameLabel.TabIndex = 3
        Me.LastNameLabel.Text = "Last Name:"
        '
        'lblDisplayName
        '
        Me.DisplayNameLabel.AutoSize = True
        Me.DisplayNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayNameLabel.Location = New System.Drawing.Point(16, 64)
        Me.DisplayNameLabel.Name = "lblDisplayName"
        Me.DisplayNameLabel.Size = New System.Drawing.Size(86, 13)
        Me.DisplayNameLabel.TabIndex = 2
        Me.DisplayNameLabel.Text = "Display Name:"
        '
        'lblInitials
        '
        Me.InitialsLabel.AutoSize = True
        Me.InitialsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InitialsLabel.Location = New System.Drawing.Point(253, 13)
        Me.InitialsLabel.Name = "lblInitials"
        Me.InitialsLabel.Size = New System.Drawing.Size(49, 13)
        Me.InitialsLabel.TabIndex = 1
        Me.InitialsLabel.Text = "Initials:"
        '
        'lblFirstName
        '
        Me.FirstNameLabel.AutoSize = True
        Me.FirstNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstNameLabel.Location = New System.Drawing.Point(16, 13)
        Me.FirstNameLabel.Name = "lblFirstName"
        Me.FirstNameLabel.Size = New System.Drawing.Size(70, 13)
        Me.FirstNameLabel.TabIndex = 0
        Me.FirstNameLabel.Text = "First Name:"
        '
        'PropertiesWindow
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelActionButton
        Me.ClientSize = New System.Drawing.Size(499, 334)
        Me.Controls.Add(Me.DetailTabs)
        Me.Controls.Add(Me.ButtonLayout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertiesWindow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dialog1"
        Me.ButtonLayout.ResumeLayout(False)
        Me.DetailTabs.ResumeLayout(False)
        Me.DetailsTab.ResumeLayout(False)
        Me.DetailsTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelActionButton As System.Windows.Forms.Button
    Friend WithEvents DetailTabs As System.Windows.Forms.TabControl
    Friend WithEvents DetailsTab As System.Windows.Forms.TabPage
    Friend WithEvents TelephoneLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents DepartmentLabel As System.Windows.Forms.Label
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents LastNameLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents InitialsLabel As System.Windows.Forms.Label
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents WebpageLabel As System.Windows.Forms.Label
    Friend WithEvents InitialsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DepartmentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebpageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TelephoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents NameGroupBox As System.Windows.Forms.GroupBox

End Class
End Namespace
