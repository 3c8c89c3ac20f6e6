Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindNamesDialog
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FindNamesDialog))
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.LblFindNames = New System.Windows.Forms.Label
        Me.LblDisplayName = New System.Windows.Forms.Label
        Me.LblLastName = New System.Windows.Forms.Label
        Me.LblTitle = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.TxtDisplayName = New System.Windows.Forms.TextBox
        Me.TxtLastName = New System.Windows.Forms.TextBox
        Me.TxtTitle = New System.Windows.Forms.TextBox
        Me.TxtCompany = New System.Windows.Forms.TextBox
        Me.TxtOffice = New System.Windows.Forms.TextBox
        Me.TxtFirstName = New System.Windows.Forms.TextBox
        Me.TxtAlias = New System.Windows.Forms.TextBox
        Me.TxtDepartment = New System.Windows.Forms.TextBox
        Me.TxtCity = New System.Windows.Forms.TextBox
        Me.CboFindNamesin = New System.Windows.Forms.ComboBox
        Me.LvwRecipients = New System.Windows.Forms.ListView
        Me.Label3 = New System.Windows.Forms.Label
        Me.CmdFind = New System.Windows.Forms.Button
        Me.CmdClose = New System.Windows.Forms.Button
        Me.CmdProperties = New System.Windows.Forms.Button
        Me.CmdTo = New System.Windows.Forms.Button
        Me.CmdCC = New System.Windows.Forms.Button
        Me.CmdBCC = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LblNoentries = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button3
        '
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Button3.Location = New System.Drawing.Point(641, 175)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(147, 29)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(640, 227)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(90, 26)
        Me.Button4.TabIndex = 8
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'LblFindNames
        '
        Me.LblFindNames.AutoSize = True
        Me.LblFindNames.Location = New System.Drawing.Point(2, 15)
        Me.LblFindNames.Name = "lblFindNames"
        Me.LblFindNames.Size = New System.Drawing.Size(77, 13)
        Me.LblFindNames.TabIndex = 9
        Me.LblFindNames.Text = "Find Na&mes in:"
        Me.LblFindNames.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblDisplayName
        '
        Me.LblDisplayName.AutoSize = True
        Me.LblDisplayName.Location = New System.Drawing.Point(7, 47)
        Me.LblDisplayName.Name = "lblDisplayName"
        Me.LblDisplayName.Size = New System.Drawing.Size(72, 13)
        Me.LblDisplayName.TabIndex = 11
        Me.LblDisplayName.Text = "&Display Name"
        Me.LblDisplayName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblLastName
        '
        Me.LblLastName.AutoSize = True
        Me.LblLastName.Location = New System.Drawing.Point(21, 78)
        Me.LblLastName.Name = "lblLastName"
        Me.LblLastName.Size = New System.Drawing.Size(58, 13)
        Me.LblLastName.TabIndex = 13
        Me.LblLastName.Text = "&Last Name"
        Me.LblLastName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblTitle
        '
        Me.LblTitle.AutoSize = True
        Me.LblTitle.Location = New System.Drawing.Point(52, 106)
        Me.LblTitle.Name = "lblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(27, 13)
        Me.LblTitle.TabIndex = 15
        Me.LblTitle.Text = "&Title"
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 131)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "&Company"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(44, 161)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "&Office"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(266, 77)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "First &name"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(292, 104)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "&Alias"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(260, 129)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(62, 13)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "De&partment"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(297, 155)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 13)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "C&ity"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtDisplayName
        '
        Me.TxtDisplayName.Location = New System.Drawing.Point(82, 44)
        Me.TxtDisplayName.Name = "txtDisplayName"
        Me.TxtDisplayName.Size = New System.Drawing.Size(406, 20)
        Me.TxtDisplayName.TabIndex = 12
        '
        'TxtLastName
        '
        Me.TxtLastName.Location = New System.Drawing.Point(82, 75)
        Me.TxtLastName.Name = "txtLastName"
        Me.TxtLastName.Size = New System.Drawing.Size(166, 20)
        Me.TxtLastName.TabIndex = 14
        '
        'TxtTitle
        '
        Me.TxtTitle.Location = New System.Drawing.Point(82, 102)
        Me.TxtTitle.Name = "txtTitle"
        Me.TxtTitle.Size = New System.Drawing.Size(166, 20)
        Me.TxtTitle.TabIndex = 16
        '
        'TxtCompany
        '
        Me.TxtCompany.Location = New System.Drawing.Point(82, 128)
        Me.TxtCompany.Name = "txtCompany"
        Me.TxtCompany.Size = New System.Drawing.Size(166, 20)
        Me.TxtCompany.TabIndex = 18
        '
        'TxtOffice
        '
        Me.TxtOffice.Location = New System.Drawing.Point(82, 157)
        Me.TxtOffice.Name = "txtOffice"
        Me.TxtOffice.Size = New System.Drawing.Size(166, 20)
        Me.TxtOffice.TabIndex = 20
        '
        'TxtFirstName
        '
        Me.TxtFirstName.Location = New System.Drawing.Point(324, 74)
        Me.TxtFirstName.Name = "txtFirstName"
        Me.TxtFirstName.Size = New System.Drawing.Size(164, 20)
        Me.TxtFirstName.TabIndex = 22
        '
        'TxtAlias
        '
        Me.TxtAlias.Location = New System.Drawing.Point(324, 100)
        Me.TxtAlias.Name = "txtAlias"
        Me.TxtAlias.Size = New System.Drawing.Size(164, 20)
        Me.TxtAlias.TabIndex = 24
        '
        'TxtDepartment
        '
        Me.TxtDepartment.Location = New System.Drawing.Point(324, 126)
        Me.TxtDepartment.Name = "txtDepartment"
        Me.TxtDepartment.Size = New System.Drawing.Size(164, 20)
        Me.TxtDepartment.TabIndex = 26
        '
        'TxtCity
        '
        Me.TxtCity.Location = New System.Drawing.Point(324, 152)
        Me.TxtCity.Name = "txtCity"
        Me.TxtCity.Size = New System.Drawing.Size(164, 20)
        Me.TxtCity.TabIndex = 28
        '
        'CboFindNamesin
        '
        Me.CboFindNamesin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFindNamesin.FormattingEnabled = True
        Me.CboFindNamesin.Location = New System.Drawing.Point(82, 12)
        Me.CboFindNamesin.Name = "cboFindNamesin"
        Me.CboFindNamesin.Size = New System.Drawing.Size(406, 21)
        Me.CboFindNamesin.TabIndex = 10
        '
        'LvwRecipients
        '
        Me.LvwRecipients.Location = New System.Drawing.Point(15, 207)
        Me.LvwRecipients.Name = "lvwRecipients"
        Me.LvwRecipients.Size = New System.Drawing.Size(473, 198)
        Me.LvwRecipients.TabIndex = 31
        Me.LvwRecipients.UseCompatibleStateImageBehavior = False
        Me.LvwRecipients.View = System.Windows.Forms.View.Details
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(44, 430)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Add recipient to..."
        '
        'CmdFind
        '
        Me.CmdFind.Location = New System.Drawing.Point(449, 178)
        Me.CmdFind.Name = "cmdFind"
        Me.CmdFind.Size = New System.Drawing.Size(39, 23)
        Me.CmdFind.TabIndex = 33
        Me.CmdFind.Text = "&Find"
        Me.CmdFind.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdClose.Location = New System.Drawing.Point(440, 424)
        Me.CmdClose.Name = "cmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(48, 23)
        Me.CmdClose.TabIndex = 34
        Me.CmdClose.Text = "Close"
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'CmdProperties
        '
        Me.CmdProperties.Location = New System.Drawing.Point(359, 425)
        Me.CmdProperties.Name = "cmdProperties"
        Me.CmdProperties.Size = New System.Drawing.Size(75, 23)
        Me.CmdProperties.TabIndex = 35
        Me.CmdProperties.Text = "Properties..."
        Me.CmdProperties.UseVisualStyleBackColor = True
        '
        'CmdTo
        '
        Me.CmdTo.Location = New System.Drawing.Point(144, 424)
        Me.CmdTo.Name = "cmdTo"
        Me.CmdTo.Size = New System.Drawing.Size(48, 23)
        Me.CmdTo.TabIndex = 37
        Me.CmdTo.Text = "To"
        Me.CmdTo.UseVisualStyleBackColor = True
        '
        'CmdCC
        '
        Me.CmdCC.Location = New System.Drawing.Point(198, 424)
        Me.CmdCC.Name = "cmdCC"
        Me.CmdCC.Size = New System.Drawing.Size(48, 23)
        Me.CmdCC.TabIndex = 38
        Me.CmdCC.Text = "Cc"
        Me.CmdCC.UseVisualStyleBackColor = True
        '
        'CmdBCC
        '
        Me.CmdBCC.AutoSize = True
        Me.CmdBCC.Location = New System.Drawing.Point(252, 424)
        Me.CmdBCC.Name = "cmdBCC"
        Me.CmdBCC.Size = New System.Drawing.Size(48, 23)
        Me.CmdBCC.TabIndex = 39
        Me.CmdBCC.Text = "Bcc"
        Me.CmdBCC.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "contact")
        Me.ImageList1.Images.SetKeyName(1, "user")
        Me.ImageList1.Images.SetKeyName(2, "group")
        '
        'LblNoentries
        '
        Me.LblNoentries.AutoSize = True
        Me.LblNoentries.BackColor = System.Drawing.SystemColors.Window
        Me.LblNoentries.Location = New System.Drawing.Point(195, 280)
        Me.LblNoentries.Name = "lblNoentries"
        Me.LblNoentries.Size = New System.Drawing.Size(114, 13)
        Me.LblNoentries.TabIndex = 41
        Me.LblNoentries.Text = "No entries were found."
        '
        'FindNamesDialog
        '
        Me.AcceptButton = Me.CmdFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdClose
        Me.ClientSize = New System.Drawing.Size(500, 459)
        Me.Controls.Add(Me.LblNoentries)
        Me.Controls.Add(Me.CmdBCC)
        Me.Controls.Add(Me.CmdCC)
        Me.Controls.Add(Me.CmdTo)
        Me.Controls.Add(Me.CmdProperties)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdFind)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LvwRecipients)
        Me.Controls.Add(Me.CboFindNamesin)
        Me.Controls.Add(Me.TxtCity)
        Me.Controls.Add(Me.TxtDepartment)
        Me.Controls.Add(Me.TxtAlias)
        Me.Controls.Add(Me.TxtFirstName)
        Me.Controls.Add(Me.TxtOffice)
        Me.Controls.Add(Me.TxtCompany)
        Me.Controls.Add(Me.TxtTitle)
        Me.Controls.Add(Me.TxtLastName)
        Me.Controls.Add(Me.TxtDisplayName)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.LblLastName)
        Me.Controls.Add(Me.LblDisplayName)
        Me.Controls.Add(Me.LblFindNames)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FindNamesDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Names"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents LblFindNames As System.Windows.Forms.Label
    Friend WithEvents LblDisplayName As System.Windows.Forms.Label
    Friend WithEvents LblLastName As System.Windows.Forms.Label
    Friend WithEvents LblTitle As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TxtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents TxtLastName As System.Windows.Forms.TextBox
    Friend WithEvents TxtTitle As System.Windows.Forms.TextBox
    Friend WithEvents TxtCompany As System.Windows.Forms.TextBox
    Friend WithEvents TxtOffice As System.Windows.Forms.TextBox
    Friend WithEvents TxtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents TxtAlias As System.Windows.Forms.TextBox
    Friend WithEvents TxtDepartment As System.Windows.Forms.TextBox
    Friend WithEvents TxtCity As System.Windows.Forms.TextBox
    Friend WithEvents CboFindNamesin As System.Windows.Forms.ComboBox
    Friend WithEvents LvwRecipients As System.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CmdFind As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents CmdProperties As System.Windows.Forms.Button
    Friend WithEvents CmdTo As System.Windows.Forms.Button
    Friend WithEvents CmdCC As System.Windows.Forms.Button
    Friend WithEvents CmdBCC As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LblNoentries As System.Windows.Forms.Label
End Class
End Namespace
