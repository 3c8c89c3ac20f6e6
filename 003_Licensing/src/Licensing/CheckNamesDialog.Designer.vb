Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckNamesDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CheckNamesDialog))
        Me.RecipientTree = New System.Windows.Forms.TreeView
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ChangeToOption = New System.Windows.Forms.RadioButton
        Me.DeleteOption = New System.Windows.Forms.RadioButton
        Me.PromptLabel = New System.Windows.Forms.Label
        Me.IconList = New System.Windows.Forms.ImageList(Me.components)
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.PropertiesButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tvwUser
        '
        Me.RecipientTree.FullRowSelect = True
        Me.RecipientTree.HideSelection = False
        Me.RecipientTree.ItemHeight = 18
        Me.RecipientTree.Location = New System.Drawing.Point(39, 110)
        Me.RecipientTree.Name = "tvwUser"
        Me.RecipientTree.ShowLines = False
        Me.RecipientTree.ShowPlusMinus = False
        Me.RecipientTree.ShowRootLines = False
        Me.RecipientTree.Size = New System.Drawing.Size(374, 145)
        Me.RecipientTree.TabIndex = 4
        '
        'Cancel_Button
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(419, 77)
        Me.CancelButton.Name = "Cancel_Button"
        Me.CancelButton.Size = New System.Drawing.Size(99, 26)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OkButton.Location = New System.Drawing.Point(419, 45)
        Me.OkButton.Name = "OK_Button"
        Me.OkButton.Size = New System.Drawing.Size(99, 26)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "OK"
        '
        'optChangeTo
        '
        Me.ChangeToOption.AutoSize = True
        Me.ChangeToOption.Checked = True
        Me.ChangeToOption.Location = New System.Drawing.Point(25, 87)
        Me.ChangeToOption.Name = "optChangeTo"
        Me.ChangeToOption.Size = New System.Drawing.Size(74, 17)
        Me.ChangeToOption.TabIndex = 3
        Me.ChangeToOption.TabStop = True
        Me.ChangeToOption.Text = "Change to"
        Me.ChangeToOption.UseVisualStyleBackColor = True
        '
        'optDeleteThisList
        '
        Me.DeleteOption.AutoSize = True
        Me.DeleteOption.Location = New System.Drawing.Point(25, 64)
        Me.DeleteOption.Name = "optDeleteThisList"
        Me.DeleteOption.Size = New System.Drawing.Size(174, 17)
        Me.DeleteOption.TabIndex = 2
        Me.DeleteOption.Text = "Delete this recipient from the list"
        Me.DeleteOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.PromptLabel.AutoSize = True
        Me.PromptLabel.Location = New System.Drawing.Point(4, 42)
        Me.PromptLabel.Name = "Label1"
        Me.PromptLabel.Size = New System.Drawing.Size(82, 13)
        Me.PromptLabel.TabIndex = 1
        Me.PromptLabel.Text = "Do you want to:"
        '
        'ImageList1
        '
        Me.IconList.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconList.Images.SetKeyName(0, "Contact")
        Me.IconList.Images.SetKeyName(1, "User")
        Me.IconList.Images.SetKeyName(2, "Group")
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(4, 15)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(298, 13)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Admin Report Kit for Exchange Server Founds more than one "
        '
        'PropertiesButton
        '
        Me.PropertiesButton.Image = CType(resources.GetObject("PropertiesButton.Image"), System.Drawing.Image)
        Me.PropertiesButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PropertiesButton.Location = New System.Drawing.Point(419, 110)
        Me.PropertiesButton.Name = "PropertiesButton"
        Me.PropertiesButton.Size = New System.Drawing.Size(99, 26)
        Me.PropertiesButton.TabIndex = 7
        Me.PropertiesButton.Text = "Properties..."
        Me.PropertiesButton.UseVisualStyleBackColor = True
        '
        'CheckNamesDialog
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(522, 267)
        Me.Controls.Add(Me.RecipientTree)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ChangeToOption)
        Me.Controls.Add(Me.DeleteOption)
        Me.Controls.Add(Me.PromptLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.PropertiesButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckNamesDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check Names"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RecipientTree As System.Windows.Forms.TreeView
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ChangeToOption As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteOption As System.Windows.Forms.RadioButton
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PropertiesButton As System.Windows.Forms.Button

End Class
End Namespace
