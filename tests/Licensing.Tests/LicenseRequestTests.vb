Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' The About dialog (ShowLicenseDialog) and its "Request license key" path: LicenseRequestForm
''' hands the filled fields to EmailWindow, which mails them to the SMTP server the user types.
''' </summary>
Public Class LicenseRequestTests

    <Fact>
    Public Sub AboutShowsTheDayAndMailsTheLicenceKeyRequest()
        Dim folder As New TrialFolder()
        Dim manager As LicenseManager = folder.NewManager()
        manager.Evaluate("EDC", "2.0", 1)
        Dim dayShown As String = Nothing
        Dim stage As Integer = 0

        Using sink As New SmtpSink(), driver As New DialogDriver(
            Sub(form)
                Select Case form.GetType().Name
                    Case "LicenseForm"
                        If stage = 0 Then
                            dayShown = DialogDriver.Find(Of TextBox)(form, "txtSingleCurrentDay").Text
                            stage = 1
                            DialogDriver.Click(form, "btnGetLicense")
                        ElseIf stage = 3 Then
                            form.Close()
                        End If
                    Case "LicenseRequestForm"
                        If stage = 1 Then
                            stage = 2
                            DialogDriver.Find(Of TextBox)(form, "txtTransaction").Text = "T-1001"
                            DialogDriver.Find(Of TextBox)(form, "txtContactName").Text = "Ann Example"
                            DialogDriver.Find(Of TextBox)(form, "txtEmail").Text = "ann@example.com"
                            DialogDriver.Find(Of TextBox)(form, "txtPhone").Text = "+1 555 0100"
                            DialogDriver.Find(Of TextBox)(form, "txtCompany").Text = "Example Ltd"
                            DialogDriver.Click(form, "cmdEmail")
                        End If
                    Case "EmailWindow"
                        If stage = 2 Then
                            stage = 3
                            ' Xvfb has no window manager to activate the window; raise what it would.
                            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {EventArgs.Empty})
                            DialogDriver.Find(Of TextBox)(form, "txtSMTPServerName").Text = "localhost"
                            DialogDriver.Find(Of TextBox)(form, "txtFromAddress").Text = "ann@example.com"
                            DialogDriver.Find(Of RichTextBox)(form, "txtToAddress").Text = "licensing@example.com"
                            DialogDriver.Click(form, "cmdSend")
                        End If
                End Select
            End Sub)

            manager.ShowLicenseDialog(Nothing, True, Nothing, "/opt/edc", folder.Path, folder.Path, "ExternalDataConnector2x", False, Nothing, Nothing, Nothing)

            Assert.Equal("1 of 30", dayShown)
            Assert.Empty(driver.Messages)
            Assert.True(sink.WaitForMessage(TimeSpan.FromSeconds(10)))
            Dim mail As String = sink.Messages.Single()
            Assert.Contains("Subject: Request License Key", mail)
            Assert.Contains("licensing@example.com", mail)
            Dim body As String = MailText(mail)
            Assert.Contains("Product Name: External Data Connector for SharePoint v2.0", body)
            Assert.Contains("Transaction#: T-1001", body)
            Assert.Contains("Contact Name: Ann Example", body)
            Assert.Contains("Email: ann@example.com", body)
            Assert.Contains("Phone Number: +1 555 0100", body)
            Assert.Contains("Company Name: Example Ltd", body)
            Assert.Contains("License Type: Evaluation Copy", body)
        End Using
    End Sub

    ''' <summary>The mail's text with its base64 or quoted-printable parts decoded.</summary>
    Private Shared Function MailText(mail As String) As String
        Dim text As New System.Text.StringBuilder(mail)
        For Each part As Match In Regex.Matches(mail, "Content-Transfer-Encoding: base64\r?\n(?:[^\r\n]+\r?\n)*\r?\n((?:[A-Za-z0-9+/=]+\r?\n)+)", RegexOptions.IgnoreCase)
            text.AppendLine(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Regex.Replace(part.Groups(1).Value, "\s", ""))))
        Next
        Dim decoded As String = Regex.Replace(text.ToString(), "=\r?\n", "")
        decoded = Regex.Replace(decoded, "=([0-9A-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
        Return decoded.Replace(vbCr, "")
    End Function

End Class
