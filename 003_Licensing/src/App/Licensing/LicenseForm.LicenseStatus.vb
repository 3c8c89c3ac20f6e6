Option Strict Off
Option Explicit On

Imports System.IO
Imports Licensing

Namespace App.Licensing
Partial Public Class LicenseForm
    Inherits System.Windows.Forms.Form

#Region "licenseinfo"
#End Region

#Region "licenseinformation"
#End Region

    ''' <summary>
    ''' Fills the full layout and brings exactly one panel to the front for an empty type, a
    ''' valid-check result or a known licence type. evaluationText is used only for evaluation
    ''' copies.
    ''' </summary>
    Private Sub RefreshLicenseStatus(ByVal evaluationText As String) 'This function will display the license details in the form

        Dim baseFont As Font = LicenseAgreementButton.Font

        Dim boldFont As New Font(baseFont, FontStyle.Bold)
        ' Regular is forced because the expired-maintenance path below can leave this box bold,
        ' and each refresh builds its fonts from whatever the box currently has.
        Dim regularFont As New Font(MaintenanceStatusTextBox.Font, FontStyle.Regular)
        ' Bold variant of the status box's own family and size, used only for the Expired text;
        ' boldFont follows the licence agreement button instead.
        Dim boldRegularFont As New Font(regularFont, FontStyle.Bold)

        Dim remainingDays As Integer
        Dim nfrExpiry As String
        Dim freeExpiry As String
        Dim consultingExpiry As String
        Dim maintenanceExpiry As String
        Dim maintenanceStart As String
        remainingDays = 0
        Try
            ' Cleared first so successive refreshes do not accumulate text; every later write
            ' inserts at the caret through SelectedText.
            LogTextBox.Text = ""

            ' Appending only when the period is missing keeps repeated refreshes from stacking
            ' periods. A Nothing note throws here, before any type check, and ends in the Catch as
            ' an error report.
            If _licenseNote.EndsWith(".") = False Then _licenseNote = _licenseNote & "."
            ' OrElse keeps Trim from running on Nothing.
            If _licenseType Is Nothing OrElse _licenseType.Trim = "" Then

                ExpirationPanel.Visible = True
                ExpirationPanel.BringToFront()

                ' The colour and font set before each SelectedText assignment apply only to the
                ' run inserted by that assignment, so each message part takes the style set just
                ' above it.
                LogTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                LogTextBox.SelectedText = "Unable to retrieve license information from the license files." + Environment.NewLine + Environment.NewLine
                LogTextBox.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@fabrikam.example with the product name and version for more information."

            ElseIf _license.IsLicenseValid Then

                ' This branch is tested before any licence type. Whenever IsLicenseValid is True,
                ' the expired message takes the place of every type-specific panel.
                ExpirationPanel.Visible = True
                ExpirationPanel.BringToFront()
                LogTextBox.Text = ""
                Dim licenseName As String = "Your " & _productName & " has expired."

                LogTextBox.SelectionFont = boldFont
                LogTextBox.SelectionColor = System.Drawing.Color.Red
                LogTextBox.SelectedText = licenseName

                Dim strText As String
                strText = Environment.NewLine & Environment.NewLine & "Please purchase the product to continue using the software by visiting the Fabrikam website." & Environment.NewLine & Environment.NewLine
                strText += "Click 'Register License Key' button to register the product if you have the valid license."

                LogTextBox.SelectionFont = baseFont
                LogTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                LogTextBox.SelectedText = strText

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"


            ElseIf _licenseType = "Multi License" Or _licenseType = "Single License" Or _licenseType = "NFR License" Or _licenseType = "Consulting License" Or _licenseType = "Free License" Then

                ' The NFR, Free and Consulting tests are separate Ifs, but each compares against a
                ' different value, so at most one matches. Single and Multi are reached only
                ' through the ElseIf after Consulting. "=" compares with the default binary
                ' comparison, so the type text must match case exactly.
                If _licenseType = "NFR License" Then
                    NfrConsultingLicensePanel.Visible = True
                    NfrConsultingLicensePanel.BringToFront()

                    If _edition <> "" Then
                        NfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        NfrcLicenseTypeTextBox.Text = _productName
                    End If


                    NfrcLicensedToTextBox.Text = _customerCompany

                    ' When NotifyOnChange is set, an evaluation notice with the activation date
                    ' from _validFrom comes before the note, separated by a blank line.
                    If LicenseUtilities.NotifyOnChange Then
                        NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        NfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    nfrExpiry = ""
                    nfrExpiry = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName)
                    ' The validity and remaining-days rows appear only when the module has a
                    ' subscription expiry; the row captions get the same text on both paths.
                    If Not String.IsNullOrEmpty(nfrExpiry) Then
                        NfrcValidFromLabel.Visible = True
                        NfrcValidFromTextBox.Visible = True
                        NfrcValidToLabel.Visible = True
                        NfrcValidToTextBox.Visible = True
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = True
                        NfrcRemainingDaysTextBox.Visible = True
                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        End If

                        NfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                        NfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)
                    Else
                        NfrcValidFromLabel.Visible = False
                        NfrcValidFromTextBox.Visible = False
                        NfrcValidToLabel.Visible = False
                        NfrcValidToTextBox.Visible = False
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = False
                        NfrcRemainingDaysTextBox.Visible = False
                    End If

                End If

                If _licenseType = "Free License" Then
                    NfrConsultingLicensePanel.Visible = True
                    NfrConsultingLicensePanel.BringToFront()

                    If _edition <> "" Then
                        NfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        NfrcLicenseTypeTextBox.Text = _productName
                    End If

                    NfrcLicensedToTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        NfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    freeExpiry = ""
                    freeExpiry = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName)
                    If Not String.IsNullOrEmpty(freeExpiry) Then
                        NfrcValidFromLabel.Visible = True
                        NfrcValidFromTextBox.Visible = True
                        NfrcValidToLabel.Visible = True
                        NfrcValidToTextBox.Visible = True
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = True
                        NfrcRemainingDaysTextBox.Visible = True
                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                            remainingDays = _license.GetRemainingDays(freeExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(freeExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        End If

                        NfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                        NfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)
                    Else
                        NfrcValidFromLabel.Visible = False
                        NfrcValidFromTextBox.Visible = False
                        NfrcValidToLabel.Visible = False
                        NfrcValidToTextBox.Visible = False
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = False
                        NfrcRemainingDaysTextBox.Visible = False
                    End If

                End If

                If _licenseType = "Consulting License" Then
                    NfrConsultingLicensePanel.Visible = True
                    NfrConsultingLicensePanel.BringToFront()

                    If _edition <> "" Then
                        NfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        NfrcLicenseTypeTextBox.Text = _productName
                    End If

                    NfrcLicensedToTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The module will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        NfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    consultingExpiry = ""
                    consultingExpiry = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName)
                    If Not String.IsNullOrEmpty(consultingExpiry) Then
                        NfrcValidFromLabel.Visible = True
                        NfrcValidFromTextBox.Visible = True
                        NfrcValidToLabel.Visible = True
                        NfrcValidToTextBox.Visible = True
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = True
                        NfrcRemainingDaysTextBox.Visible = True
                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                            remainingDays = _license.GetRemainingDays(consultingExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(consultingExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        End If
                    Else
                        NfrcValidFromLabel.Visible = False
                        NfrcValidFromTextBox.Visible = False
                        NfrcValidToLabel.Visible = False
                        NfrcValidToTextBox.Visible = False
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = False
                        NfrcRemainingDaysTextBox.Visible = False
                    End If
                    ' Unlike the NFR and Free blocks, the dates are written on both paths here, so
                    ' the hidden boxes still carry text.
                    NfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                    NfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)

                ElseIf _licenseType = "Single License" Or _licenseType = "Multi License" Then
                    ContentPanel.Visible = True
                    ContentPanel.BringToFront()

                    maintenanceExpiry = ""
                    maintenanceStart = ""

                    NotesLabel.Text = "Software" + ControlChars.CrLf + "Maintenance:"

                    maintenanceExpiry = _license.GetMaintenanceExpiryDate(LicenseUtilities.ModuleName)
                    maintenanceStart = _license.GetMaintenanceStartDate(LicenseUtilities.ModuleName)

                    If _edition <> "" Then
                        LicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        LicenseTypeTextBox.Text = _productName
                    End If

                    ' With maintenance present, OptionTwo is selected and OptionOne is locked. An
                    ' expired maintenance period reverses that below, giving the same state as
                    ' having none.
                    If Not String.IsNullOrEmpty(maintenanceExpiry) Then
                        OptionTwoRadio.Checked = True
                        OptionTwoRadio.Enabled = True
                        OptionOneRadio.Enabled = False
                        OptionOneRadio.Checked = False


                        AddressLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid From:"
                        PhoneLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid Until:"

                        SearchLabel.Visible = True
                        SearchTextBox.Visible = True
                        SearchLabel.Text = "Expires on:"
                        SearchTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                        MaintenanceStatusTextBox.Font = regularFont
                        MaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        MaintenanceStatusTextBox.Text = "Purchased"

                        If Not _license.IsMaintenanceExpired(LicenseUtilities.ModuleName) Then
                            remainingDays = _license.GetRemainingDays(maintenanceExpiry)
                            EmailTextBox.Text = remainingDays
                        Else

                            ' The expiry date is shown again under the "Expired on:" caption. The
                            ' day count is fixed at "0" rather than taken from GetRemainingDays.
                            SearchLabel.Text = "Expired on:"
                            SearchTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                            MaintenanceStatusTextBox.Font = boldRegularFont
                            MaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Red
                            MaintenanceStatusTextBox.Text = "Expired"
                            EmailTextBox.Text = "0"

                            OptionTwoRadio.Checked = False
                            OptionTwoRadio.Enabled = False
                            OptionOneRadio.Enabled = True
                            OptionOneRadio.Checked = True

                        End If
                        ' Start and end dates are filled for both current and expired maintenance.
                        AddressTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceStart)
                        PhoneTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                    Else
                        SearchLabel.Visible = False
                        SearchTextBox.Visible = False
                        OptionTwoRadio.Checked = False
                        OptionTwoRadio.Enabled = False
                        OptionOneRadio.Enabled = True
                        OptionOneRadio.Checked = True

                        AddressLabel.Visible = False
                        AddressTextBox.Visible = False
                        PhoneLabel.Visible = False
                        PhoneTextBox.Visible = False

                        AddressLabel.Text = "Valid From:"
                        PhoneLabel.Text = "Valid Until:"

                        EmailLabel.Visible = False
                        EmailTextBox.Visible = False
                        MaintenanceStatusTextBox.Font = regularFont
                        MaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        MaintenanceStatusTextBox.Text = "None"
                    End If

                    LicensedToTextBox.Text = _customerCompany
                    ServerTextBox.Text = _licenseNote.Trim
                End If

                ' Among these types only NFR gets the Purchase caption. IIf evaluates both
                ' strings, which costs nothing for constants.
                UpgradeButton.Text = CStr(IIf(_licenseType = "NFR License", "&Purchase...", "&Upgrade..."))
                UpgradeButton.Tag = "http://www.fabrikam.example"

            ElseIf _licenseType = "Evaluation Copy" Then
                EvaluationPanel.Visible = True
                EvaluationPanel.BringToFront()

                ' Option Strict Off lets the Short, and the arithmetic result below, be assigned
                ' to Text directly.
                EvalDurationTextBox.Text = _evaluationDays
                ' With _evaluationDays 30 and a run count of 12 this shows "12 of 30", and the
                ' next line shows 18. Nothing clamps the difference, so 35 runs shows -5.
                CurrentDayTextBox.Text = _license.GetRunCount() & " of " & _evaluationDays
                EvalRemainingDaysTextBox.Text = _evaluationDays - _license.GetRunCount()
                EvalLicenseTypeTextBox.Text = _productName.Trim
                ' The note already ends in a period from the first step; evaluationText is
                ' appended with no separator.
                EvalDescriptionTextBox.Text = _licenseNote + evaluationText.Trim

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"
            End If
            ' Runs after every branch, including an unrecognised licence type, which otherwise
            ' leaves the panels and UpgradeButton as they were. It is skipped when an exception is
            ' raised above, so the button keeps its previous enabled state.
            LicenseAgreementButton.Enabled = File.Exists(Path.Combine(Application.StartupPath, "License.txt"))

        Catch ex As Exception
            ' LogTextBox was cleared at the start of the Try, so the error text follows whatever
            ' was written before the exception.
            ExpirationPanel.Visible = True
            ExpirationPanel.BringToFront()

            LogTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
            LogTextBox.SelectedText = "The following error occurred while loading license information:" + Environment.NewLine + Environment.NewLine

            LogTextBox.SelectionColor = Color.Red
            LogTextBox.SelectedText = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Same decision sequence as RefreshLicenseStatus, but it fills the second set of panels. Every
    ''' LicenseManager query here passes an empty module name instead of
    ''' LicenseUtilities.ModuleName.
    ''' </summary>
    Private Sub RefreshLicenseStatusCompact(ByVal evaluationText As String)

        Dim baseFont As Font = LicenseAgreementButton.Font

        Dim boldFont As New Font(baseFont, FontStyle.Bold)
        ' Regular is forced for the same reason as in the full layout: the Expired path leaves
        ' this box bold.
        Dim regularFont As New Font(SingleMaintenanceStatusTextBox.Font, FontStyle.Regular)
        Dim boldRegularFont As New Font(regularFont, FontStyle.Bold)

        Dim remainingDays As Integer
        Dim nfrExpiry As String
        Dim freeExpiry As String
        Dim consultingExpiry As String
        Dim maintenanceExpiry As String
        Dim maintenanceStart As String
        remainingDays = 0
        Try
            OutputTextBox.Text = ""

            If _licenseNote.EndsWith(".") = False Then _licenseNote = _licenseNote & "."
            If _licenseType Is Nothing OrElse _licenseType.Trim = "" Then

                SingleExpirationPanel.Visible = True
                SingleExpirationPanel.BringToFront()

                OutputTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                OutputTextBox.SelectedText = "Unable to retrieve license information from the license files." + Environment.NewLine + Environment.NewLine
                OutputTextBox.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@fabrikam.example with the product name and version for more information."

            ElseIf _license.IsLicenseValid Then

                SingleExpirationPanel.Visible = True
                SingleExpirationPanel.BringToFront()
                OutputTextBox.Text = ""
                Dim licenseName As String = "Your " & _productName & " has expired."

                OutputTextBox.SelectionFont = boldFont
                OutputTextBox.SelectionColor = System.Drawing.Color.Red
                OutputTextBox.SelectedText = licenseName

                Dim strText As String
                strText = Environment.NewLine & Environment.NewLine & "Please purchase the product to continue using the software by visiting the Fabrikam website." & Environment.NewLine & Environment.NewLine
                strText += "Click 'Register License Key' button to register the product if you have the valid license."

                OutputTextBox.SelectionFont = baseFont
                OutputTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                OutputTextBox.SelectedText = strText

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"


            ElseIf _licenseType = "Multi License" Or _licenseType = "Single License" Or _licenseType = "NFR License" Or _licenseType = "Consulting License" Or _licenseType = "Free License" Then

                If _licenseType = "NFR License" Then
                    ActionPanel.Visible = True
                    ActionPanel.BringToFront()

                    If _edition <> "" Then
                        SignatureTextBox.Text = _edition & " - " & _productName
                    Else
                        SignatureTextBox.Text = _productName
                    End If


                    HashTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        LicenseTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        LicenseTextBox.Text = _licenseNote.Trim
                    End If

                    nfrExpiry = ""
                    nfrExpiry = _license.GetSubscriptionExpiryDate("")
                    If Not String.IsNullOrEmpty(nfrExpiry) Then
                        SingleNfrcValidFromLabel.Visible = True
                        ChecksumTextBox.Visible = True
                        ExtraLabel.Visible = True
                        ContactTextBox.Visible = True
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        ExtraLabel.Text = "Valid Until:"

                        SignatureLabel.Visible = True
                        LinkTextBox.Visible = True
                        If _license.IsSubscriptionExpired("") = False Then
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            LinkTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            LinkTextBox.Text = remainingDays
                        End If

                        ChecksumTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                        ContactTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)
                    Else
                        SingleNfrcValidFromLabel.Visible = False
                        ChecksumTextBox.Visible = False
                        ExtraLabel.Visible = False
                        ContactTextBox.Visible = False
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        ExtraLabel.Text = "Valid Until:"

                        SignatureLabel.Visible = False
                        LinkTextBox.Visible = False
                    End If

                End If

                If _licenseType = "Free License" Then
                    ActionPanel.Visible = True
                    ActionPanel.BringToFront()

                    If _edition <> "" Then
                        SignatureTextBox.Text = _edition & " - " & _productName
                    Else
                        SignatureTextBox.Text = _productName
                    End If

                    HashTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        LicenseTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        LicenseTextBox.Text = _licenseNote.Trim
                    End If

                    freeExpiry = ""
                    freeExpiry = _license.GetSubscriptionExpiryDate("")
                    If Not String.IsNullOrEmpty(freeExpiry) Then
                        SingleNfrcValidFromLabel.Visible = True
                        ChecksumTextBox.Visible = True
                        ExtraLabel.Visible = True
                        ContactTextBox.Visible = True
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        ExtraLabel.Text = "Valid Until:"

                        SignatureLabel.Visible = True
                        LinkTextBox.Visible = True
                        If _license.IsSubscriptionExpired("") = False Then
                            remainingDays = _license.GetRemainingDays(freeExpiry)
                            LinkTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(freeExpiry)
                            LinkTextBox.Text = remainingDays
                        End If

                        ChecksumTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                        ContactTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)
                    Else
                        SingleNfrcValidFromLabel.Visible = False
                        ChecksumTextBox.Visible = False
                        ExtraLabel.Visible = False
                        ContactTextBox.Visible = False
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        ExtraLabel.Text = "Valid Until:"

                        SignatureLabel.Visible = False
                        LinkTextBox.Visible = False
                    End If

                End If

                If _licenseType = "Consulting License" Then
                    ActionPanel.Visible = True
                    ActionPanel.BringToFront()

                    If _edition <> "" Then
                        SignatureTextBox.Text = _edition & " - " & _productName
                    Else
                        SignatureTextBox.Text = _productName
                    End If

                    HashTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        LicenseTextBox.Text = "The application is currently running in Evaluation mode only. The module will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        LicenseTextBox.Text = _licenseNote.Trim
                    End If

                    consultingExpiry = ""
                    consultingExpiry = _license.GetSubscriptionExpiryDate("")
                    If Not String.IsNullOrEmpty(consultingExpiry) Then
                        SingleNfrcValidFromLabel.Visible = True
                        ChecksumTextBox.Visible = True
                        ExtraLabel.Visible = True
                        ContactTextBox.Visible = True
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        ExtraLabel.Text = "Valid Until:"

                        SignatureLabel.Visible = True
                        LinkTextBox.Visible = True
                        If _license.IsSubscriptionExpired("") = False Then
                            remainingDays = _license.GetRemainingDays(consultingExpiry)
                            LinkTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(consultingExpiry)
                            LinkTextBox.Text = remainingDays
                        End If
                    Else
                        SingleNfrcValidFromLabel.Visible = False
                        ChecksumTextBox.Visible = False
                        ExtraLabel.Visible = False
                        ContactTextBox.Visible = False
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        ExtraLabel.Text = "Valid Until:"

                        SignatureLabel.Visible = False
                        LinkTextBox.Visible = False
                    End If
                    ChecksumTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                    ContactTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)

                ElseIf _licenseType = "Single License" Or _licenseType = "Multi License" Then
                    SidePanel.Visible = True
                    SidePanel.BringToFront()

                    maintenanceExpiry = ""
                    maintenanceStart = ""

                    ModeLabel.Text = "Software" + ControlChars.CrLf + "Maintenance:"

                    maintenanceExpiry = _license.GetMaintenanceExpiryDate("")
                    maintenanceStart = _license.GetMaintenanceStartDate("")

                    If _edition <> "" Then
                        KeyTextBox.Text = _edition & " - " & _productName
                    Else
                        KeyTextBox.Text = _productName
                    End If

                    If Not String.IsNullOrEmpty(maintenanceExpiry) Then
                        ' Here ModeOne marks maintenance as present and ModeTwo marks it absent or
                        ' expired, the reverse of OptionOne/OptionTwo in the full layout.
                        ModeOneRadio.Checked = True
                        ModeOneRadio.Enabled = True
                        ModeTwoRadio.Enabled = False
                        ModeTwoRadio.Checked = False


                        LimitLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid From:"
                        RegionLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid Until:"

                        CityLabel.Visible = True
                        CityTextBox.Visible = True

                        SingleMaintenanceStatusTextBox.Font = regularFont
                        SingleMaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        SingleMaintenanceStatusTextBox.Text = "Purchased"

                        ' The caption is set to "Expires on:" first and rewritten below when
                        ' maintenance has expired.
                        CityLabel.Text = "Expires on:"
                        CityTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                        If Not _license.IsMaintenanceExpired("") Then
                            remainingDays = _license.GetRemainingDays(maintenanceExpiry)
                            ZipTextBox.Text = remainingDays
                        Else

                            SingleMaintenanceStatusTextBox.Font = boldRegularFont
                            SingleMaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Red
                            SingleMaintenanceStatusTextBox.Text = "Expired"
                            ZipTextBox.Text = "0"

                            CityLabel.Text = "Expired on:"
                            CityTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                            ModeOneRadio.Checked = False
                            ModeOneRadio.Enabled = False
                            ModeTwoRadio.Enabled = True
                            ModeTwoRadio.Checked = True

                        End If
                        LimitTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceStart)
                        RegionTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                    Else
                        CityLabel.Visible = False
                        CityTextBox.Visible = False
                        SingleMaintenanceStatusTextBox.Font = regularFont
                        SingleMaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        SingleMaintenanceStatusTextBox.Text = "None"

                        ModeOneRadio.Checked = False
                        ModeOneRadio.Enabled = False
                        ModeTwoRadio.Enabled = True
                        ModeTwoRadio.Checked = True

                        LimitLabel.Visible = False
                        LimitTextBox.Visible = False
                        RegionLabel.Visible = False
                        RegionTextBox.Visible = False

                        LimitLabel.Text = "Valid From:"
                        RegionLabel.Text = "Valid Until:"

                        ZipLabel.Visible = False
                        ZipTextBox.Visible = False
                    End If

                    TokenTextBox.Text = _customerCompany
                    StateTextBox.Text = _licenseNote.Trim
                End If

                UpgradeButton.Text = CStr(IIf(_licenseType = "NFR License", "&Purchase...", "&Upgrade..."))
                UpgradeButton.Tag = "http://www.fabrikam.example"

            ElseIf _licenseType = "Evaluation Copy" Then
                InfoPanel.Visible = True
                InfoPanel.BringToFront()

                ErrorTextBox.Text = _evaluationDays
                WarningTextBox.Text = _license.GetRunCount() & " of " & _evaluationDays
                ProgressTextBox.Text = _evaluationDays - _license.GetRunCount()
                CountryTextBox.Text = _productName.Trim
                InfoTextBox.Text = _licenseNote + evaluationText.Trim

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"
            End If
            LicenseAgreementButton.Enabled = File.Exists(Path.Combine(Application.StartupPath, "License.txt"))

        Catch ex As Exception
            SingleExpirationPanel.Visible = True
            SingleExpirationPanel.BringToFront()

            OutputTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
            OutputTextBox.SelectedText = "The following error occurred while loading license information:" + Environment.NewLine + Environment.NewLine

            OutputTextBox.SelectionColor = Color.Red
            OutputTextBox.SelectedText = ex.Message
        End Try

    End Sub

    Private Sub OnLicenseAgreementClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseAgreementButton.Click

        ' Shown modally with this form as owner, so it stays above this form until closed.
        Dim viewer As New LicenseViewerDialog()
        viewer.ShowLicense()
        viewer.ShowDialog(Me)

    End Sub

    Private Sub OnRegisterLicenseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click

        Dim dresult As DialogResult
        Dim frm As New ActivationForm()
        frm = New ActivationForm()
        dresult = frm.ShowDialog()

        ' Only an OK result reloads. Cancelling or closing the dialog leaves the displayed licence
        ' untouched and raises nothing.
        If dresult = System.Windows.Forms.DialogResult.OK Then
            frm.Close()

            ' This form reloads before the licence change is raised.
            LoadLicenseInfo()
            _license.RaiseLicenseChanged()

        End If

    End Sub

    Private Sub OnPurchaseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeButton.Click

        ' These captions must match the ones set in both refresh routines, ampersand included. Any
        ' other caption makes the click do nothing, including one never set because the licence
        ' type was empty or unrecognised.
        If UpgradeButton.Text = "&Upgrade..." Or UpgradeButton.Text = "&Purchase..." Then

            ' When activation is allowed, the click goes to the upgrade callback, and nothing
            ' happens if no callback is attached. Otherwise the URL in UpgradeButton.Tag is opened
            ' through the shell.
            If _license.IsActivationAllowed Then
                If Not _upgradeAvailable Is Nothing Then
                    _upgradeAvailable.Invoke(_license.IsActivationAllowed)
                End If
            Else
                ' Tag is an Object; Option Strict Off lets it pass as the String argument here.
                System.Diagnostics.Process.Start(UpgradeButton.Tag)
            End If

        End If
    End Sub

    Private Sub OnRequestLicenseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequestLicenseButton.Click

        Dim licInfo As LicenseRequestForm = Nothing
        licInfo = New LicenseRequestForm()
        licInfo.ShowDialog()

    End Sub

#Region "DataFolderLocationEvent"

    Private Sub OnBrowseFolderClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeAppDataFolderButton.Click

        ' The dialog opens at the folder currently shown.
        FolderDialog.SelectedPath = AppDataFolderTextBox.Text

        If FolderDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Picking the folder already shown, in any letter case, changes nothing and raises no
            ' handler.
            If String.Equals(AppDataFolderTextBox.Text, FolderDialog.SelectedPath, StringComparison.InvariantCultureIgnoreCase) = False Then
                Dim appDataFolderPath As String

                ' The leading backslash makes this a whole-segment match. With _dataFolderName
                ' "Data", "D:\Work\Data" is kept as chosen, "D:\Work" becomes "D:\Work\Data", and
                ' "D:\Work\MyData" becomes "D:\Work\MyData\Data".
                If FolderDialog.SelectedPath.EndsWith("\" & _dataFolderName, StringComparison.InvariantCultureIgnoreCase) Then
                    appDataFolderPath = FolderDialog.SelectedPath
                Else
                    appDataFolderPath = System.IO.Path.Combine(FolderDialog.SelectedPath, _dataFolderName)
                End If

                ' The text box shows the new path before the handler runs, and keeps it even if
                ' the handler throws.
                AppDataFolderTextBox.Text = appDataFolderPath

                ' Without a handler the text box changes but _dataFolderPath keeps its old value.
                If (_appDataPathChanged Is Nothing = False) Then
                    Try
                        ' The handler receives the previous path first and the new one second; any
                        ' exception it throws is discarded.
                        _appDataPathChanged.Invoke(_dataFolderPath, appDataFolderPath)
                    Catch e1 As Exception
                    Finally
                        ' Finally advances the stored path even when the handler failed, so the
                        ' next change reports this path as the previous one.
                        _dataFolderPath = appDataFolderPath
                    End Try
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the Shown event, which fires once on first display; only evaluation copies get the
    ''' hint.
    ''' </summary>
    Private Sub ShowAppDataFolderHint(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        If (_showFolderHint = True) Then
            HelpToolTip.SetToolTip(ChangeAppDataFolderButton, "Change application data folder location if required.")
            ' The balloon stays for 3000 ms, three seconds. The SetToolTip call above keeps the
            ' same text available as a hover tip afterwards.
            HelpToolTip.Show("Change application data folder location if required.", ChangeAppDataFolderButton, 3000)
        End If
    End Sub
#End Region

End Class
End Namespace
