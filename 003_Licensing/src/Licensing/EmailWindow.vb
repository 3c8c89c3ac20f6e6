' Lets a user compose and send a license-key request e-mail over SMTP from a dialog. The caller
' sets the contact, transaction, server and address properties, then shows the window. On its
' first activation the window fills the From box from the directory, the To box from
' DefaultToAddress, and a rich-text body from those properties. The Send handler first checks that
' the three required boxes are not blank. It then resolves the From and To entries, keeping text
' with '@' as an address and looking other names up in the directory, and sends a plain-plus-HTML
' message. On success it stores the server and sender back into the properties, sets DialogResult
' to OK and closes; balloon tooltips flag bad input and are cleared when the user clicks or edits
' the inputs.
Imports System.Net.Mail
Imports System.IO
Imports System.DirectoryServices

Namespace Licensing
    ''' <summary>
    ''' Dialog whose public properties serve as input before it is shown and, for SmtpServer and
    ''' FromAddress, as output read back after it closes with DialogResult.OK.
    ''' </summary>
    Friend Class EmailWindow
        Const WINDOW_NAME As String = "E_MailWindow"
        Private Shared s_ServerName As String

        Public Sub New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
        End Sub

        Public WriteOnly Property DisplayServerName() As String
            Set(ByVal Value As String)
                m_DisplayServerName = Value
            End Set
        End Property

        ''' <summary>
        ''' Becomes True on the first Activated event so the boxes and body are filled once; later
        ''' activations, such as focus returning from another window, leave the user's edits alone.
        ''' </summary>
        Private m_Initialized As Boolean
        Private m_SenderName As String
        Private m_DisplayServerName As String
        ''' <summary>
        ''' Title of the validation balloons raised by ValidateInput; it stays Nothing unless the
        ''' caller sets ToolTipTitle.
        ''' </summary>
        Private m_ToolTipTitle As String
        Private m_AdditionalInfo As String
        ''' <summary>
        ''' Shown in the server box on first activation and overwritten with the server actually
        ''' used after a successful send.
        ''' </summary>
        Private m_SmtpServer As String
        ''' <summary>
        ''' If set before the window opens, it is preferred over the directory lookup for the From
        ''' box; after a successful send it holds the resolved sender address.
        ''' </summary>
        Dim m_FromAddress As String
        ''' <summary>
        ''' Copied into the To box on first activation; entries may be addresses or directory names
        ''' separated by ';'.
        ''' </summary>
        Dim m_DefaultToAddress As String
        Dim m_Comment As String
        ''' <summary>
        ''' Transaction, contact, company, license type and computer values are written into the
        ''' body text on first activation, so they must be set before the window is first shown.
        ''' </summary>
        Dim m_TransactionNumber As String
        Dim m_Note As String
        Dim m_ContactName As String
        Dim m_ContactEmail As String
        Dim m_PhoneNumber As String
        Dim m_CompanyName As String
        Dim m_LicenseType As String
        Dim m_ComputerName As String

        ''' <summary>
        ''' Checks only that each box is non-blank after trimming, in the order server, From, To,
        ''' and stops at the first empty one with a balloon on that control; address format is
        ''' checked later by GetFromAddress and GetToAddress.
        ''' </summary>
        Private Function ValidateInput() As Boolean
            If Trim(Me.ServerNameTextBox.Text) = "" Then
                Call ShowToolTip("Enter SMTP server name.", Me.ServerNameTextBox, Me.m_ToolTipTitle, ToolTipIcon.Info)
                Call ShowToolTip("Enter SMTP server name.", Me.ServerNameTextBox, Me.m_ToolTipTitle, ToolTipIcon.Info)
                Return False
            ElseIf FromAddressTextBox.Text.Trim = "" Then
                Call ShowToolTip("Enter a value for From address.", Me.FromAddressTextBox, Me.m_ToolTipTitle, ToolTipIcon.Info)
                Call ShowToolTip("Enter a value for From address.", Me.FromAddressTextBox, Me.m_ToolTipTitle, ToolTipIcon.Info)
                Return False
            ElseIf ToAddressBox.Text.Trim = "" Then
                Call ShowToolTip("Enter a value for To address.", Me.ToAddressBox, Me.m_ToolTipTitle, ToolTipIcon.Info)
                Call ShowToolTip("Enter a value for To address.", Me.ToAddressBox, Me.m_ToolTipTitle, ToolTipIcon.Info)
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Runs validation, resolves the addresses, resolves display names in the To box, sends,
        ''' and closes the dialog only when SendEmail reports success.
        ''' </summary>
        Private Sub SendButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendButton.Click

            Dim strToAddressArray() As String = New String(-1) {} ' Holds e-mail addresses
            Dim strMessage As String
            Dim clsEmailAddress As DirectoryLookup
            Dim ble As Boolean = False
            Dim strMessageBody As String = ""
            Dim strFromAddress As String
            Dim strStatus As String
            Dim SMTPServerName As String
            Dim strToAddress As String
            Dim strSubject As String

            SMTPServerName = String.Empty
            strFromAddress = String.Empty
            strToAddress = String.Empty
            strSubject = String.Empty
            strStatus = String.Empty

            Try
                ' ValidateInput has already shown its own balloon, so the handler just stops.
                If ValidateInput() = False Then
                    Exit Sub
                End If

                SMTPServerName = ServerNameTextBox.Text.Trim()

                ' GetFromAddress shows its own message on failure; clearing the sender here makes
                ' the guard below skip the send.
                If GetFromAddress(FromAddressTextBox, strFromAddress) = False Then
                    strFromAddress = String.Empty
                End If

                ' GetToAddress can return False while still handing back a partial joined list, so
                ' the list is cleared here to block sending to only some of the recipients.
                If GetToAddress(ToAddressBox, strToAddress) = False Then
                    strToAddress = String.Empty
                End If

                strSubject = SubjectTextBox.Text.Trim()

                strMessage = BodyTextBox.Text.Trim()

                'Resolve the display names in the To address box
                clsEmailAddress = New DirectoryLookup
                ' Sending continues only when the display-name lookup's result converts to True.
                If CBool(clsEmailAddress.GetDisplayNames(Me.ToAddressBox)) = True Then

                    If String.IsNullOrEmpty(SMTPServerName) = False Then
                        If String.IsNullOrEmpty(strFromAddress) = False And String.IsNullOrEmpty(strToAddress) = False Then
                            ' The raw From box text is passed as the display name, so a directory
                            ' name typed there becomes the sender's visible name while the
                            ' resolved address is the actual sender.
                            If SendEmail(strFromAddress, strToAddress, strSubject, strMessage, SMTPServerName, "", FromAddressTextBox.Text) = True Then
                                ' Kept so the caller can read the server and sender back through
                                ' SmtpServer and FromAddress after the dialog returns OK.
                                Me.m_SmtpServer = SMTPServerName
                                Me.m_FromAddress = strFromAddress
                                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                                Me.Close()
                            Else
                                If String.IsNullOrEmpty(strStatus) = False Then
                                    System.Windows.Forms.MessageBox.Show(strStatus, "E-mail")
                                End If
                            End If
                        End If
                    End If
                End If

            Catch excError As Exception
                ' Any unexpected failure is logged with the handler's name and shown to the user;
                ' the dialog stays open.
                LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, excError.Message, "E-MailWindow", "cmdSend_Click")
                System.Windows.Forms.MessageBox.Show(excError.Message, LicenseUtilities.ProductName & " - Send", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                clsEmailAddress = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Produces one sender address in strFrom and returns True only when that address is
        ''' non-empty and passes IsValidMailAddress; every failure path shows a message box.
        ''' </summary>
        Private Function GetFromAddress(ByVal txtFrom As System.Windows.Forms.TextBox, ByRef strFrom As String) As Boolean

            Dim bln As Boolean = False

            Try

                If String.IsNullOrEmpty(txtFrom.Text.Trim()) = False Then

                    ' A ';' means more than one sender was typed, which is rejected by emptying
                    ' the result and so leads to the message below.
                    If txtFrom.Text.Contains(";") = True Then
                        strFrom = String.Empty
                    ElseIf txtFrom.Text.Contains("@") Then
                        'If From address contains a '@', treat it as an email address
                        strFrom = txtFrom.Text.Trim()
                    Else
                        'Validate from address
                        Dim clsFromEmailAddress As DirectoryLookup = New DirectoryLookup
                        ' The lookup writes the found address into strFrom by reference; if it
                        ' finds nothing, the validity check below empties the result.
                        clsFromEmailAddress.GetEmailAddressForADObject(txtFrom.Text.Trim(), strFrom)
                    End If

                    'Check whether you have a valid from address like "Someone@someserver.info"
                    If LicenseUtilities.IsValidMailAddress(strFrom) = False Then
                        strFrom = String.Empty
                    End If

                    bln = True
                    ' An empty result at this point covers the semicolon case, a failed lookup and
                    ' an invalid address alike, each giving the same message.
                    If String.IsNullOrEmpty(strFrom) Then
                        System.Windows.Forms.MessageBox.Show("Enter a valid From address in someone@example.com format.", "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bln = False
                    End If

                Else
                    System.Windows.Forms.MessageBox.Show("Enter a value for From address.", "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bln = False
                End If

            Catch excError As Exception
                LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, excError.Message, "E-MailWindow", "GetFromAddress")
                System.Windows.Forms.MessageBox.Show(excError.Message, LicenseUtilities.ProductName & " - GFA", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bln = False
            Finally
                ' Assigning the result in Finally means False is returned even after an exception
                ' has been logged and shown.
                GetFromAddress = bln
            End Try

        End Function

        ''' <summary>
        ''' Splits the To box on ';', resolves each entry to an address, and joins the valid ones
        ''' back with ';' into strTo; it returns False if the box is blank or if any entry ends up
        ''' empty or invalid.
        ''' </summary>
        Private Function GetToAddress(ByVal txtTo As System.Windows.Forms.RichTextBox, ByRef strTo As String) As Boolean

            Dim bln As Boolean = False
            Dim i As Integer
            Dim clsToEmailAddress As DirectoryLookup
            Dim strAddresses() As String = New String(-1) {}
            Dim strMessage As String

            Try

                If String.IsNullOrEmpty(txtTo.Text.Trim()) = False Then

                    'Get all the e-mail addresses separated by the specified separator
                    strAddresses = txtTo.Text.Split(";"c)

                    'Check whether you have a valid to address like "Someone@someserver.info"
                    'And remove if any invalid email addresses are available
                    For i = 0 To strAddresses.GetUpperBound(0)
                        If String.IsNullOrEmpty(strAddresses(i)) = False Then
                            If strAddresses(i).Contains("@") = True Then
                                'If To address contains a '@', treat it as an email address
                                strTo = strAddresses(i).Trim()
                            Else
                                'Validate to address
                                clsToEmailAddress = New DirectoryLookup
                                ' The lookup writes into strTo by reference, which serves as
                                ' scratch space for each entry before the final join resets it.
                                clsToEmailAddress.GetEmailAddressForADObject(strAddresses(i).Trim(), strTo)
                            End If

                            strAddresses(i) = strTo
                        Else
                            strAddresses(i) = String.Empty
                        End If
                        ' Each resolved entry is checked separately, so a single bad entry becomes
                        ' empty and is caught in the join loop below.
                        If LicenseUtilities.IsValidMailAddress(strAddresses(i)) = False Then
                            strAddresses(i) = String.Empty
                        End If
                    Next

                    bln = True
                Else
                    System.Windows.Forms.MessageBox.Show("Enter a value for To address.", "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bln = False
                End If

                ' Reset before joining; for a blank box the array is still empty, so the loop
                ' below does nothing and strTo is returned as "".
                strTo = ""
                'Now loop through and join all the valid addresses
                For i = 0 To strAddresses.GetUpperBound(0)
                    If String.IsNullOrEmpty(strAddresses(i)) = True Then
                        strMessage = "Enter a valid To address in someone@example.com format."
                        Call ShowToolTip(strMessage, Me.ToAddressBox, "E-mail", ToolTipIcon.Info)
                        Call ShowToolTip(strMessage, Me.ToAddressBox, "E-mail", ToolTipIcon.Info)
                        bln = False
                    ElseIf i = 0 Then
                        strTo += strAddresses(i)
                    Else
                        strTo += ";" + strAddresses(i)
                    End If
                Next

            Catch excError As Exception
                LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, excError.Message, "E-MailWindow", "GetToAddress")
                System.Windows.Forms.MessageBox.Show(excError.Message, LicenseUtilities.ProductName & " - GFA", MessageBoxButtons.OK, MessageBoxIcon.Information)
                strTo = ""
            Finally
                GetToAddress = bln
            End Try

        End Function

        ''' <summary>
        ''' Builds a MailMessage with plain and HTML alternative views and sends it through a new
        ''' SmtpClient. It returns True only when Send completes; error text from every catch is
        ''' gathered, returned through strError and shown once more at the end.
        ''' </summary>
        Private Function SendEmail(ByVal strFromAddress As String, ByVal strToAddress As String, ByVal strSubject As String, ByVal strMessage As String, ByVal SMTPServerName As String, Optional ByRef strError As String = "", Optional ByVal strDisplayName As String = "") As Boolean
            Dim clsMailServer As SmtpClient
            Dim strServer As String = ""
            Dim blnResult As Boolean = False
            Dim chrSeparator As Char = ";"c
            Dim strErrorText As String = ""

            Dim clsEmailMessage As MailMessage

            Try
                Dim strHtmlMessage As String
                Dim htmlView As AlternateView
                Dim objImageStream As Stream
                Dim objImageBuffer As MemoryStream
                Dim plainView As AlternateView
                Dim imageBytes As Byte()

                ' An empty server name is replaced with "Default", which is then used as the SMTP
                ' host name.
                If String.IsNullOrEmpty(SMTPServerName) Then SMTPServerName = "Default"
                strServer = SMTPServerName

                If String.IsNullOrEmpty(strServer) = False Then

                    clsEmailMessage = New MailMessage()

                    If String.IsNullOrEmpty(strDisplayName) = False Then
                        ' Without a display name the address itself is used as the visible sender
                        ' name.
                        clsEmailMessage.From = New MailAddress(strFromAddress, strDisplayName)
                    Else
                        clsEmailMessage.From = New MailAddress(strFromAddress, strFromAddress)
                    End If

                    ' Empty pieces from doubled or trailing separators are skipped;
                    ' MailAddressCollection.Add parses each piece and throws on a malformed
                    ' address, which the outer Catch reports.
                    For Each strItem As String In strToAddress.Split(chrSeparator)
                        If String.IsNullOrEmpty(strItem) = False Then
                            clsEmailMessage.To.Add(strItem)
                        End If
                    Next

                    clsEmailMessage.Subject = strSubject

                    'Adding plain text without any formatting
                    plainView = AlternateView.CreateAlternateViewFromString(strMessage, Nothing, System.Net.Mime.MediaTypeNames.Text.Plain)

                    'Replacing the "\n" with "<br />"
                    strHtmlMessage = strMessage.Replace(vbLf, "<br />")

                    'Converting the read text to html data
                    htmlView = AlternateView.CreateAlternateViewFromString(strHtmlMessage, Nothing, System.Net.Mime.MediaTypeNames.Text.Html)

                    'Copying the logo image into a stream
                    objImageBuffer = New MemoryStream()
                    ' Saves the logo picture in its original image format into memory.
                    Me.PelveraLogo.Image.Save(objImageBuffer, Me.PelveraLogo.Image.RawFormat)
                    imageBytes = objImageBuffer.ToArray()
                    objImageStream = New MemoryStream(imageBytes)

                    ' Under the multipart/alternative convention a reader shows the last part it
                    ' supports, so the plain part goes first and the HTML part is preferred where
                    ' it can be displayed.
                    clsEmailMessage.AlternateViews.Add(plainView)
                    clsEmailMessage.AlternateViews.Add(htmlView)


                    clsEmailMessage.Body = strMessage

                    Try

                        ' A fresh client is created for each send, using the given host and the
                        ' client's default port and settings.
                        clsMailServer = New SmtpClient(strServer)
                        clsMailServer.Send(clsEmailMessage)
                        blnResult = True

                        clsEmailMessage.Attachments.Clear()
                        clsMailServer = Nothing

                    Catch eSmtpFailedRecipientsException As System.Net.Mail.SmtpFailedRecipientsException
                        blnResult = False
                        strErrorText = "Failed to deliver message to following recipients."
                        Dim i As Integer
                        ' Example: with two failed recipients, the text becomes the heading line
                        ' followed by each recipient on its own line, and a log entry and message
                        ' box are produced for each one.
                        For i = 0 To eSmtpFailedRecipientsException.InnerExceptions.Length - 1
                            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, eSmtpFailedRecipientsException.Message, "E-MailWindow", "SendEmail-SmtpFailedRecipientsException")
                            System.Windows.Forms.MessageBox.Show(eSmtpFailedRecipientsException.Message, LicenseUtilities.ProductName & " - SMTPFRE", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            strErrorText += vbNewLine + eSmtpFailedRecipientsException.InnerExceptions(i).FailedRecipient
                        Next
                    Catch eSmtpException As SmtpException
                        blnResult = False
                        ' With an inner exception both messages are joined into the error text and
                        ' the failure is logged; without one it is only shown.
                        If Not eSmtpException.InnerException Is Nothing Then
                            strErrorText += eSmtpException.Message & eSmtpException.InnerException.Message
                            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, eSmtpException.Message, "E-MailWindow", "SendEmail-SmtpException")
                            System.Windows.Forms.MessageBox.Show(eSmtpException.Message, LicenseUtilities.ProductName & " - SMTP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            strErrorText += eSmtpException.Message
                            System.Windows.Forms.MessageBox.Show(eSmtpException.Message, LicenseUtilities.ProductName & " - SMTP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Catch objException As Exception
                        blnResult = False
                        strErrorText += objException.Message
                        LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, objException.Message, "E-MailWindow", "SendEmail")
                        System.Windows.Forms.MessageBox.Show(objException.Message, LicenseUtilities.ProductName & " - SM", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                    ' Runs after the inner Try whether or not sending succeeded, releasing the
                    ' image streams before returning.
                    clsEmailMessage.Attachments.Clear()
                    clsMailServer = Nothing
                    objImageStream.Dispose()
                    objImageBuffer.Dispose()

                Else
                    ' Reports a missing server name and returns False without building a message.
                    System.Windows.Forms.MessageBox.Show("SMTP Server name is not set.", LicenseUtilities.ProductName & " - SM", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnResult = False
                End If

            Catch ex As Exception
                blnResult = False
                strErrorText += ex.Message
                LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "E-MailWindow", "SendEmail")
                System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - SM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                strError = strErrorText
            End Try

            ' The gathered error text is shown in one final box, after the per-error boxes raised
            ' in the catches.
            If String.IsNullOrEmpty(strErrorText) = False Then
                System.Windows.Forms.MessageBox.Show(strErrorText, "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return blnResult

        End Function

        ''' <summary>
        ''' Resolves the names typed in the To box through the directory on demand, without sending;
        ''' failures are logged and shown.
        ''' </summary>
        Private Sub CheckNameButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckNameButton.Click
            Dim clsLookup As DirectoryLookup
            Try
                clsLookup = New DirectoryLookup
                clsLookup.GetDisplayNames(Me.ToAddressBox)
                Exit Sub
            Catch excError As Exception
                LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, excError.Message, "E-MailWindow", "CheckNameButton_Click")
                System.Windows.Forms.MessageBox.Show(excError.Message, LicenseUtilities.ProductName & " - CNB", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                clsLookup = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Fills the form once, on the first activation, after the caller has had the chance to set
        ''' every property.
        ''' </summary>
        Private Sub EmailWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

            Dim strMessage As String
            Dim strText As String

            If Me.m_Initialized = False Then

                strMessage = ""
                strText = ""
                Me.m_Initialized = True

                ' Populate the "From" text entry field.
                If String.IsNullOrEmpty(Me.m_FromAddress) = False Then
                    Me.FromAddressTextBox.Text = Me.m_FromAddress
                Else
                    ' The directory lookup returns the user's common name rather than an e-mail
                    ' address; GetFromAddress later resolves it, since it has no '@'. If the
                    ' lookup fails the box is left empty.
                    Me.FromAddressTextBox.Text = CurrentlyLoggedonUserName(System.Environment.UserName)
                End If
                Me.ToAddressBox.Text = Me.m_DefaultToAddress

                'Message body

                Me.BodyTextBox.Clear()
                ' The body starts with a blank line, and each field is written as a bold label
                ' followed by its value in normal text.
                LicenseUtilities.AppendBoldText(vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Product Name: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(LicenseUtilities.ProductName & " v" & LicenseUtilities.ProductVersion & vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Transaction#: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(Me.m_TransactionNumber + vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Contact Name: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(Me.m_ContactName + vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Email: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(Me.m_ContactEmail + vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Phone Number: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(Me.m_PhoneNumber + vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Company Name: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(Me.m_CompanyName + vbCrLf, Me.BodyTextBox)
                LicenseUtilities.AppendBoldText("Full Computer Name: ", Me.BodyTextBox)
                LicenseUtilities.AppendNormalText(Me.m_ComputerName + vbCrLf, Me.BodyTextBox)
                ' The license type line appears only when a type was supplied.
                If String.IsNullOrEmpty(Me.m_LicenseType) = False Then
                    LicenseUtilities.AppendBoldText("License Type: ", Me.BodyTextBox)
                    LicenseUtilities.AppendNormalText(Me.m_LicenseType + vbCrLf, Me.BodyTextBox)
                End If


                'SMTP server
                Me.ServerNameTextBox.Text = Me.m_SmtpServer

                'Subject
                Me.SubjectTextBox.Text = "Request License Key"

            End If

        End Sub

        ''' <summary>
        ''' Sets the title shown on the validation balloons.
        ''' </summary>
        Public WriteOnly Property ToolTipTitle() As String
            Set(ByVal Value As String)
                Me.m_ToolTipTitle = Value
            End Set
        End Property

        Public WriteOnly Property AdditionalInfo() As String
            Set(ByVal Value As String)
                Me.m_AdditionalInfo = Value
            End Set
        End Property

        Public WriteOnly Property SenderName() As String
            Set(ByVal Value As String)
                Me.m_SenderName = Value
            End Set
        End Property

        ''' <summary>
        ''' After a successful send this holds the server the message went through, ready for the
        ''' next open.
        ''' </summary>
        Public Property SmtpServer() As String
            Get
                Return Me.m_SmtpServer
            End Get
            Set(ByVal Value As String)
                Me.m_SmtpServer = Value
            End Set
        End Property

        ''' <summary>
        ''' After a successful send this holds the resolved sender address rather than the raw text
        ''' typed in the From box.
        ''' </summary>
        Public Property FromAddress() As String
            Get
                Return Me.m_FromAddress
            End Get
            Set(ByVal Value As String)
                Me.m_FromAddress = Value
            End Set
        End Property

        Public Property DefaultToAddress() As String
            Get
                Return Me.m_DefaultToAddress
            End Get
            Set(ByVal value As String)
                Me.m_DefaultToAddress = value
            End Set
        End Property

        Public Property TransactionNumber() As String
            Get
                Return Me.m_TransactionNumber
            End Get
            Set(ByVal Value As String)
                Me.m_TransactionNumber = Value
            End Set
        End Property

        Public Property Note() As String
            Get
                Return Me.m_Note
            End Get
            Set(ByVal Value As String)
                Me.m_Note = Value
            End Set
        End Property

        Public Property ContactName() As String
            Get
                Return Me.m_ContactName
            End Get
            Set(ByVal Value As String)
                Me.m_ContactName = Value
            End Set
        End Property

        Public Property ContactEmail() As String
            Get
                Return Me.m_ContactEmail
            End Get
            Set(ByVal Value As String)
                Me.m_ContactEmail = Value
            End Set
        End Property

        Public Property PhoneNumber() As String
            Get
                Return Me.m_PhoneNumber
            End Get
            Set(ByVal Value As String)
                Me.m_PhoneNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Shadows hides the inherited read-only CompanyName, so only code holding an EmailWindow
        ''' reference reaches this value; a reference typed as the base form still gets the
        ''' inherited one.
        ''' </summary>
        Public Shadows Property CompanyName() As String
            Get
                Return Me.m_CompanyName
            End Get
            Set(ByVal Value As String)
                Me.m_CompanyName = Value
            End Set
        End Property

        Public Property LicenseType() As String
            Get
                Return Me.m_LicenseType
            End Get
            Set(ByVal Value As String)
                Me.m_LicenseType = Value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.m_Comment
            End Get
            Set(ByVal Value As String)
                Me.m_Comment = Value
            End Set
        End Property

        Public Property ComputerName() As String
            Get
                Return Me.m_ComputerName
            End Get
            Set(ByVal Value As String)
                Me.m_ComputerName = Value
            End Set
        End Property

        ''' <summary>
        ''' Finds the directory common name of the account whose sAMAccountName matches strUserID.
        ''' It reads the default naming context from RootDSE, searches that domain's subtree for
        ''' person/user objects, and returns an empty string when nothing matches or any step
        ''' throws.
        ''' </summary>
        Private Function CurrentlyLoggedonUserName(ByVal strUserID As String) As String
            Dim strUserName As String = String.Empty
            Dim strLdapPath As String = String.Empty
            Dim strNamingContext As String = String.Empty
            Dim objEntry As DirectoryEntry
            Dim objSearcher As DirectorySearcher
            Dim objResults As SearchResultCollection = Nothing
            Dim objResult As SearchResult

            Try
                objEntry = Nothing
                objSearcher = Nothing
                ' Binds with the current process credentials, as no user name or password is
                ' given.
                If LicenseUtilities.TryOpenDirectoryEntry("LDAP://RootDSE", String.Empty, String.Empty, System.DirectoryServices.AuthenticationTypes.Secure, objEntry) = True Then
                    strNamingContext = objEntry.Properties("defaultNamingContext")(0).ToString()
                    If String.IsNullOrEmpty(strNamingContext) = False Then
                        strLdapPath = "LDAP://" & strNamingContext
                        ' The RootDSE entry is closed before the variable is reused, so Finally
                        ' only has to close the domain entry.
                        objEntry.Close()
                        objEntry = Nothing
                    End If
                    If LicenseUtilities.TryOpenDirectoryEntry(strLdapPath, String.Empty, String.Empty, System.DirectoryServices.AuthenticationTypes.Secure, objEntry) = True Then
                        ' Only cn and sAMAccountName are requested, and the account name is placed
                        ' directly into the LDAP filter.
                        If LicenseUtilities.TryCreateDirectorySearcher(objEntry, SearchScope.Subtree, New String() {"cn", "sAMAccountName"}, "(&(ObjectCategory=person)(objectclass=user)(sAMAccountName=" & strUserID & "))", objSearcher) = True Then
                            objResults = objSearcher.FindAll()
                            If objResults.Count > 0 Then
                                ' When several entries match, the cn of the last one wins.
                                For Each objResult In objResults
                                    strUserName = objResult.Properties("cn")(0).ToString()
                                Next
                            End If

                        End If
                    End If

                End If
            Catch objException As Exception
                LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, objException.Message, "E-MailWindow", "CurrentlyLoggedonUserName")
                strUserName = String.Empty
            Finally
                ' Releases the results, the searcher and the entry, and assigns the result even
                ' after a logged exception.
                If objResults IsNot Nothing Then objResults.Dispose()
                If objSearcher IsNot Nothing Then objSearcher.Dispose()
                If objEntry IsNot Nothing Then objEntry.Close()
                CurrentlyLoggedonUserName = strUserName
            End Try

        End Function

        ''' <summary>
        ''' The menu item reuses the button's handler so both follow the same lookup and error path.
        ''' </summary>
        Private Sub CheckNamesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckNamesMenuItem.Click
            CheckNameButton_Click(Me.CheckNameButton, New System.EventArgs)
        End Sub

        ''' <summary>
        ''' Once the box is emptied, the caret formatting is reset so new typing does not take on
        ''' any font or color left there earlier.
        ''' </summary>
        Private Sub ToAddressBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToAddressBox.TextChanged
            If Me.ToAddressBox.Text.Length = 0 Then

                Me.ToAddressBox.SelectionFont = New Font(Control.DefaultFont, FontStyle.Regular)
                Me.ToAddressBox.SelectionColor = SystemColors.WindowText


            End If
        End Sub


        ''' <summary>
        ''' Opens the directory address book with this form as the owner; the chosen entries go into
        ''' the To box.
        ''' </summary>
        Private Sub AddressBookButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressBookButton.Click
            Dim clsAddressBook As DirectoryLookup
            clsAddressBook = New DirectoryLookup
            clsAddressBook.ShowAddressBook(Me.ToAddressBox, Me)
            clsAddressBook = Nothing
        End Sub


        ''' <summary>
        ''' Shows a balloon tooltip with the message at the given control; it stays up until it is
        ''' removed by the mouse-down or change handlers below.
        ''' </summary>
        Private Sub ShowToolTip(ByVal strToolTipMessage As String, ByRef objWindow As IWin32Window, Optional ByVal strTitle As String = "", _
                            Optional ByRef objIcon As ToolTipIcon = ToolTipIcon.None)
            With Me.Tooltips
                .ToolTipTitle = strTitle
                .ToolTipIcon = objIcon
                .ShowAlways = False
                .IsBalloon = True
                .BackColor = System.Drawing.Color.AliceBlue
                .Show(strToolTipMessage, objWindow)
            End With
        End Sub

        ''' <summary>
        ''' Any open balloon is removed as soon as the user clicks into one of the checked inputs.
        ''' </summary>
        Private Sub InputBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FromAddressTextBox.MouseDown, ToAddressBox.MouseDown, ServerNameTextBox.MouseDown
            Me.Tooltips.RemoveAll()
        End Sub


        ''' <summary>
        ''' Balloons are also cleared when the From or server text changes, or when the To box
        ''' passes validation.
        ''' </summary>
        Private Sub InputBox_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromAddressTextBox.TextChanged, ToAddressBox.Validated, ServerNameTextBox.TextChanged
            Me.Tooltips.RemoveAll()
        End Sub
    End Class
End Namespace
