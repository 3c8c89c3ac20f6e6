Imports Licensing

Namespace App.Licensing
''' <summary>
''' "Request license key" form opened from the About dialog: collects the purchase and contact
''' details a licence key is issued for and hands them to EmailWindow, which mails the request.
''' </summary>
Public Class LicenseRequestForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TransactionTextBox As TextBox
    Friend WithEvents ContactTextBox As TextBox
    Friend WithEvents EmailTextBox As TextBox
    Friend WithEvents PhoneTextBox As TextBox
    Friend WithEvents CompanyTextBox As TextBox
    Friend WithEvents ComputerNameTextBox As TextBox
    Friend WithEvents LicenseTypeTextBox As TextBox
    Friend WithEvents EmailButton As Button
    Friend WithEvents CancelCommandButton As Button

    Public Sub New()
        InitializeComponent()
        ComputerNameTextBox.Text = LicenseUtilities.GetComputerName(LicenseUtilities.ComputerNameKind.FullyQualifiedName)
        LicenseTypeTextBox.Text = LicenseUtilities.CurrentLicenseType
    End Sub

    Private Sub InitializeComponent()
        Dim captions() As String = {"&Transaction#:", "Contact &name:", "&E-mail:", "&Phone number:", "C&ompany name:", "Full &computer name:", "&License type:"}
        Dim names() As String = {"txtTransaction", "txtContactName", "txtEmail", "txtPhone", "txtCompany", "txtComputerName", "txtLicenseType"}
        Dim boxes() As TextBox
        Me.TransactionTextBox = New TextBox
        Me.ContactTextBox = New TextBox
        Me.EmailTextBox = New TextBox
        Me.PhoneTextBox = New TextBox
        Me.CompanyTextBox = New TextBox
        Me.ComputerNameTextBox = New TextBox
        Me.LicenseTypeTextBox = New TextBox
        Me.EmailButton = New Button
        Me.CancelCommandButton = New Button
        boxes = New TextBox() {TransactionTextBox, ContactTextBox, EmailTextBox, PhoneTextBox, CompanyTextBox, ComputerNameTextBox, LicenseTypeTextBox}
        Me.SuspendLayout()
        For i As Integer = 0 To boxes.Length - 1
            Dim caption As New Label
            caption.Text = captions(i)
            caption.Location = New Point(12, 15 + i * 28)
            caption.Size = New Size(120, 20)
            boxes(i).Location = New Point(135, 12 + i * 28)
            boxes(i).Size = New Size(250, 20)
            boxes(i).TabIndex = i
            boxes(i).Name = names(i)
            Me.Controls.Add(caption)
            Me.Controls.Add(boxes(i))
        Next
        Me.EmailButton.Name = "cmdEmail"
        Me.EmailButton.Text = "&E-mail..."
        Me.EmailButton.Location = New Point(229, 215)
        Me.EmailButton.TabIndex = 7
        Me.CancelCommandButton.Text = "Cancel"
        Me.CancelCommandButton.DialogResult = DialogResult.Cancel
        Me.CancelCommandButton.Location = New Point(310, 215)
        Me.CancelCommandButton.TabIndex = 8
        Me.Controls.Add(Me.EmailButton)
        Me.Controls.Add(Me.CancelCommandButton)
        Me.AcceptButton = Me.EmailButton
        Me.CancelButton = Me.CancelCommandButton
        Me.ClientSize = New Size(400, 250)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Request License Key"
        Me.ResumeLayout(False)
    End Sub

    Private Sub EmailButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EmailButton.Click
        Dim mail As New EmailWindow()
        mail.TransactionNumber = TransactionTextBox.Text
        mail.ContactName = ContactTextBox.Text
        mail.ContactEmail = EmailTextBox.Text
        mail.PhoneNumber = PhoneTextBox.Text
        mail.CompanyName = CompanyTextBox.Text
        mail.ComputerName = ComputerNameTextBox.Text
        mail.LicenseType = LicenseTypeTextBox.Text
        If mail.ShowDialog(Me) = DialogResult.OK Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
End Class
End Namespace
