' Fills a license-status dialog from license state held in the form's fields, and handles its
' buttons. Two refresh routines walk the same If/ElseIf chain: missing type, then IsLicenseValid,
' then five named license types, then "Evaluation Copy". Each shows one panel and fills it. The
' full routine writes to the plain-named controls and queries the license object with
' LicenseUtilities.ModuleName. The compact routine writes to the Single-prefixed controls and
' passes an empty module name. Both set UpgradeButton's caption and Tag, which OnPurchaseClick
' later reads to pick its action, and the folder handler builds a data path and reports it through
' the _appDataPathChanged delegate.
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
    ''' Picks one panel from an If/ElseIf chain whose order matters. A blank license type wins
    ''' first, then a True from _license.IsLicenseValid, then the five named types, then "Evaluation
    ''' Copy". Any other type string falls through without bringing a panel forward. evaluationText
    ''' is read only on the evaluation path. Any exception inside the Try, including a Nothing note
    ''' or a Nothing evaluationText, ends on the expiration panel showing the exception message.
    ''' </summary>
    Private Sub RefreshLicenseStatus(ByVal evaluationText As String) 'This function will display the license details in the form

        ' The agreement button's font serves as the plain font for the expired message and as the
        ' base of its bold headline.
        Dim baseFont As Font = LicenseAgreementButton.Font

        Dim boldFont As New Font(baseFont, FontStyle.Bold)
        ' Regular style is forced because MaintenanceStatusTextBox may still hold the bold font
        ' that an expired-maintenance result assigned on an earlier call. Without this, the next
        ' "Purchased" text would inherit bold.
        Dim regularFont As New Font(MaintenanceStatusTextBox.Font, FontStyle.Regular)
        Dim boldRegularFont As New Font(regularFont, FontStyle.Bold)

        Dim remainingDays As Integer
        Dim nfrExpiry As String
        Dim freeExpiry As String
        Dim consultingExpiry As String
        Dim maintenanceExpiry As String
        Dim maintenanceStart As String
        remainingDays = 0
        Try
            ' Every later write to this RichTextBox goes through SelectedText, which inserts at
            ' the caret. Without this clear, each refresh would stack its messages after the
            ' previous ones.
            LicenseInfoTextBox.Text = ""

            ' This changes the shared field, and the EndsWith guard keeps repeat refreshes from
            ' adding a second period; for example "Licensed for internal use" becomes "Licensed
            ' for internal use." once. A note of Nothing throws here, and the Catch turns that
            ' into the error panel.
            If _licenseNote.EndsWith(".") = False Then _licenseNote = _licenseNote & "."
            ' OrElse short-circuits, so Trim is never called on Nothing; a whitespace-only type
            ' also counts as missing.
            If _licenseType Is Nothing OrElse _licenseType.Trim = "" Then

                ExpirationPanel.Visible = True
                ExpirationPanel.BringToFront()

                ' SelectionColor applies to text inserted next, so it must be set before the
                ' SelectedText assignments. Both sentences below inherit this control-text color.
                LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                LicenseInfoTextBox.SelectedText = "Unable to retrieve license information from the license files." + Environment.NewLine + Environment.NewLine
                LicenseInfoTextBox.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@fabrikam.example with the product name and version for more information."

            ElseIf _license.IsLicenseValid Then

                ' This branch is taken whenever IsLicenseValid returns True, before the license
                ' type is examined, so it takes precedence over every named type below.
                ExpirationPanel.Visible = True
                ExpirationPanel.BringToFront()
                LicenseInfoTextBox.Text = ""
                Dim licenseName As String = "Your " & _productName & " has expired."

                ' Font and color are set before the headline and reset before the instructions. As
                ' a result, only the "has expired" sentence is bold red and the text after it is
                ' plain.
                LicenseInfoTextBox.SelectionFont = boldFont
                LicenseInfoTextBox.SelectionColor = System.Drawing.Color.Red
                LicenseInfoTextBox.SelectedText = licenseName

                Dim strText As String
                ' The leading blank lines separate the instructions from the headline, because
                ' both land in the same box through successive SelectedText inserts.
                strText = Environment.NewLine & Environment.NewLine & "Please purchase the product to continue using the software by visiting the Fabrikam website." & Environment.NewLine & Environment.NewLine
                strText += "Click 'Register License Key' button to register the product if you have the valid license."

                LicenseInfoTextBox.SelectionFont = baseFont
                LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                LicenseInfoTextBox.SelectedText = strText

                ' The ampersand marks the Alt-key mnemonic. OnPurchaseClick compares against this
                ' exact caption, so the caption and that check must change together.
                UpgradeButton.Text = "&Purchase..."
                ' Tag carries the web address that OnPurchaseClick hands to Process.Start when
                ' activation isn't allowed.
                UpgradeButton.Tag = "http://www.fabrikam.example"


            ElseIf _licenseType = "Multi License" Or _licenseType = "Single License" Or _licenseType = "NFR License" Or _licenseType = "Consulting License" Or _licenseType = "Free License" Then

                ' Three separate Ifs and a final ElseIf test the type in turn. NFR, Free and
                ' Consulting all fill the same shared Nfrc panel controls, while Single and Multi
                ' use the separate details panel.
                If _licenseType = "NFR License" Then
                    NfrConsultingLicensePanel.Visible = True
                    NfrConsultingLicensePanel.BringToFront()

                    ' An empty edition shows just the product name; otherwise, for example,
                    ' edition "Pro" and product "Editor" show "Pro - Editor".
                    If _edition <> "" Then
                        NfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        NfrcLicenseTypeTextBox.Text = _productName
                    End If


                    NfrcLicensedToTextBox.Text = _customerCompany

                    ' When NotifyOnChange is set, the note is prefixed with an evaluation-mode
                    ' sentence carrying _validFrom as formatted by GetDisplayDate, followed by a
                    ' blank line. The note keeps the period added above.
                    If LicenseUtilities.NotifyOnChange Then
                        NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        NfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    nfrExpiry = ""
                    ' The subscription expiry is looked up for LicenseUtilities.ModuleName. An
                    ' empty or Nothing result means no subscription term and hides every date and
                    ' remaining-day row.
                    nfrExpiry = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName)
                    If Not String.IsNullOrEmpty(nfrExpiry) Then
                        NfrcValidFromLabel.Visible = True
                        NfrcValidFromTextBox.Visible = True
                        NfrcValidToLabel.Visible = True
                        NfrcValidToTextBox.Visible = True
                        NfrcValidFromLabel.Text = "Valid From:"
                        NfrcValidToLabel.Text = "Valid Until:"

                        NfrcRemainingDaysLabel.Visible = True
                        NfrcRemainingDaysTextBox.Visible = True
                        ' Both outcomes of IsSubscriptionExpired display GetRemainingDays
                        ' unchanged, so nothing forces 0 here as the maintenance branch does.
                        ' Option Strict Off lets the Integer be assigned to Text.
                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            NfrcRemainingDaysTextBox.Text = remainingDays
                        End If

                        ' The displayed dates come from the form's _validFrom and _expiresOnText
                        ' fields rather than from nfrExpiry, each formatted by GetCultureDateText.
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

                ' Free License repeats the NFR steps on the same controls; only the type test
                ' differs.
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
                    ' Same lookup as the NFR path; an empty result hides the date and
                    ' remaining-day rows.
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

                ' Consulting differs from NFR and Free in its evaluation sentence, which names a
                ' module. It also writes the valid-from and valid-until boxes after the If, so
                ' they are filled even when no expiry exists and those rows are hidden.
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
                    NfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                    NfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)

                ElseIf _licenseType = "Single License" Or _licenseType = "Multi License" Then
                    ' Single and Multi licenses use the maintenance view. A non-empty maintenance
                    ' expiry counts as purchased maintenance, and IsMaintenanceExpired then
                    ' chooses between "Purchased" and "Expired".
                    LicenseDetailsPanel.Visible = True
                    LicenseDetailsPanel.BringToFront()

                    maintenanceExpiry = ""
                    maintenanceStart = ""

                    SubscriptionOrMaintenanceLabel.Text = "Software" + ControlChars.CrLf + "Maintenance:"

                    ' Both maintenance dates are read for LicenseUtilities.ModuleName; the start
                    ' date is displayed only when the expiry is non-empty.
                    maintenanceExpiry = _license.GetMaintenanceExpiryDate(LicenseUtilities.ModuleName)
                    maintenanceStart = _license.GetMaintenanceStartDate(LicenseUtilities.ModuleName)

                    If _edition <> "" Then
                        LicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        LicenseTypeTextBox.Text = _productName
                    End If

                    ' Yes is checked and enabled while No is disabled, so the state is shown but
                    ' can't be toggled. The expired path below reverses all four settings.
                    If Not String.IsNullOrEmpty(maintenanceExpiry) Then
                        MaintenanceYesRadio.Checked = True
                        MaintenanceYesRadio.Enabled = True
                        MaintenanceNoRadio.Enabled = False
                        MaintenanceNoRadio.Checked = False


                        ValidFromLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid From:"
                        ValidToLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid Until:"

                        ExpiresOnLabel.Visible = True
                        ExpiresOnTextBox.Visible = True
                        ExpiresOnLabel.Text = "Expires on:"
                        ExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                        ' Reapplies regular black text in case an earlier refresh left the red
                        ' bold expired style on this box.
                        MaintenanceStatusTextBox.Font = regularFont
                        MaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        MaintenanceStatusTextBox.Text = "Purchased"

                        ' Active maintenance shows GetRemainingDays for the expiry string. Expired
                        ' maintenance shows "0" without calling it and switches the caption to
                        ' "Expired on:".
                        If Not _license.IsMaintenanceExpired(LicenseUtilities.ModuleName) Then
                            remainingDays = _license.GetRemainingDays(maintenanceExpiry)
                            RemainingDaysTextBox.Text = remainingDays
                        Else

                            ExpiresOnLabel.Text = "Expired on:"
                            ExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                            MaintenanceStatusTextBox.Font = boldRegularFont
                            MaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Red
                            MaintenanceStatusTextBox.Text = "Expired"
                            RemainingDaysTextBox.Text = "0"

                            MaintenanceYesRadio.Checked = False
                            MaintenanceYesRadio.Enabled = False
                            MaintenanceNoRadio.Enabled = True
                            MaintenanceNoRadio.Checked = True

                        End If
                        ' Filled for both active and expired maintenance, after the inner If, from
                        ' the start and expiry strings.
                        ValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceStart)
                        ValidToTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                    Else
                        ' With no maintenance expiry, the expiry, date and remaining-day rows are
                        ' hidden, "None" is shown and the No radio is selected.
                        ExpiresOnLabel.Visible = False
                        ExpiresOnTextBox.Visible = False
                        MaintenanceYesRadio.Checked = False
                        MaintenanceYesRadio.Enabled = False
                        MaintenanceNoRadio.Enabled = True
                        MaintenanceNoRadio.Checked = True

                        ValidFromLabel.Visible = False
                        ValidFromTextBox.Visible = False
                        ValidToLabel.Visible = False
                        ValidToTextBox.Visible = False

                        ValidFromLabel.Text = "Valid From:"
                        ValidToLabel.Text = "Valid Until:"

                        RemainingDaysLabel.Visible = False
                        RemainingDaysTextBox.Visible = False
                        MaintenanceStatusTextBox.Font = regularFont
                        MaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        MaintenanceStatusTextBox.Text = "None"
                    End If

                    ' Licensed-to and description are filled here only for Single and Multi; the
                    ' Nfrc panel types set their own equivalents above.
                    LicensedToTextBox.Text = _customerCompany
                    DescriptionTextBox.Text = _licenseNote.Trim
                End If

                ' Runs for all five named types: NFR gets the Purchase caption and the others get
                ' Upgrade. IIf evaluates both strings and returns Object, hence the CStr.
                UpgradeButton.Text = CStr(IIf(_licenseType = "NFR License", "&Purchase...", "&Upgrade..."))
                UpgradeButton.Tag = "http://www.fabrikam.example"

            ElseIf _licenseType = "Evaluation Copy" Then
                ' The evaluation view counts runs, not calendar days: GetRunCount is shown against
                ' _evaluationDays and subtracted from it. For example, 30 evaluation days and 12
                ' runs show "12 of 30" with 18 remaining; more runs than days give a negative
                ' number.
                EvaluationPanel.Visible = True
                EvaluationPanel.BringToFront()

                EvalDurationTextBox.Text = _evaluationDays
                CurrentDayTextBox.Text = _license.GetRunCount() & " of " & _evaluationDays
                EvalRemainingDaysTextBox.Text = _evaluationDays - _license.GetRunCount()
                EvalLicenseTypeTextBox.Text = _productName.Trim
                ' No separator is inserted. A note "Trial" (already "Trial." from the step above)
                ' plus " Ends soon " gives "Trial.Ends soon".
                EvalDescriptionTextBox.Text = _licenseNote + evaluationText.Trim

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"
            End If
            ' Enabled only when License.txt exists in the startup folder. It sits inside the Try,
            ' so an earlier exception leaves the button's enabled state as it was.
            LicenseAgreementButton.Enabled = File.Exists(Path.Combine(Application.StartupPath, "License.txt"))

        Catch ex As Exception
            ' The Catch writes into the expiration box without clearing it, so text inserted
            ' earlier in this call stays above the error, and the message itself is red.
            ExpirationPanel.Visible = True
            ExpirationPanel.BringToFront()

            LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
            LicenseInfoTextBox.SelectedText = "The following error occurred while loading license information:" + Environment.NewLine + Environment.NewLine

            LicenseInfoTextBox.SelectionColor = Color.Red
            LicenseInfoTextBox.SelectedText = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same decision chain and messages as RefreshLicenseStatus, but writes to the
    ''' Single-prefixed controls. It passes an empty module name to every subscription and
    ''' maintenance query instead of LicenseUtilities.ModuleName. UpgradeButton and
    ''' LicenseAgreementButton are shared with the full routine, so whichever refresh runs last sets
    ''' them.
    ''' </summary>
    Private Sub RefreshLicenseStatusCompact(ByVal evaluationText As String)

        Dim baseFont As Font = LicenseAgreementButton.Font

        Dim boldFont As New Font(baseFont, FontStyle.Bold)
        ' As in the full routine, Regular is forced so bold left on SingleMaintenanceStatusTextBox
        ' by an earlier expired result does not carry over.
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
            ' Cleared because later messages are inserted through SelectedText and would otherwise
            ' accumulate across refreshes.
            SingleLicenseInfoTextBox.Text = ""

            ' Same one-time period append on the shared _licenseNote field. Whichever refresh runs
            ' first adds the period, and the other finds it already there.
            If _licenseNote.EndsWith(".") = False Then _licenseNote = _licenseNote & "."
            If _licenseType Is Nothing OrElse _licenseType.Trim = "" Then

                SingleExpirationPanel.Visible = True
                SingleExpirationPanel.BringToFront()

                SingleLicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                SingleLicenseInfoTextBox.SelectedText = "Unable to retrieve license information from the license files." + Environment.NewLine + Environment.NewLine
                SingleLicenseInfoTextBox.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@fabrikam.example with the product name and version for more information."

            ElseIf _license.IsLicenseValid Then

                ' Same precedence as the full routine: a True from IsLicenseValid selects this
                ' panel before the type is examined.
                SingleExpirationPanel.Visible = True
                SingleExpirationPanel.BringToFront()
                SingleLicenseInfoTextBox.Text = ""
                Dim licenseName As String = "Your " & _productName & " has expired."

                SingleLicenseInfoTextBox.SelectionFont = boldFont
                SingleLicenseInfoTextBox.SelectionColor = System.Drawing.Color.Red
                SingleLicenseInfoTextBox.SelectedText = licenseName

                Dim strText As String
                strText = Environment.NewLine & Environment.NewLine & "Please purchase the product to continue using the software by visiting the Fabrikam website." & Environment.NewLine & Environment.NewLine
                strText += "Click 'Register License Key' button to register the product if you have the valid license."

                SingleLicenseInfoTextBox.SelectionFont = baseFont
                SingleLicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                SingleLicenseInfoTextBox.SelectedText = strText

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"


            ElseIf _licenseType = "Multi License" Or _licenseType = "Single License" Or _licenseType = "NFR License" Or _licenseType = "Consulting License" Or _licenseType = "Free License" Then

                ' NFR, Free and Consulting again share one panel, here
                ' SingleNfrConsultingLicensePanel and its controls.
                If _licenseType = "NFR License" Then
                    SingleNfrConsultingLicensePanel.Visible = True
                    SingleNfrConsultingLicensePanel.BringToFront()

                    If _edition <> "" Then
                        SingleNfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        SingleNfrcLicenseTypeTextBox.Text = _productName
                    End If


                    SingleNfrcLicensedToTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        SingleNfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        SingleNfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    nfrExpiry = ""
                    ' An empty module name is passed here, where the full routine passes
                    ' LicenseUtilities.ModuleName; the same empty name goes to
                    ' IsSubscriptionExpired below.
                    nfrExpiry = _license.GetSubscriptionExpiryDate("")
                    If Not String.IsNullOrEmpty(nfrExpiry) Then
                        SingleNfrcValidFromLabel.Visible = True
                        SingleNfrcValidFromTextBox.Visible = True
                        SingleNfrcValidToLabel.Visible = True
                        SingleNfrcValidToTextBox.Visible = True
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        SingleNfrcValidToLabel.Text = "Valid Until:"

                        SingleNfrcRemainingDaysLabel.Visible = True
                        SingleNfrcRemainingDaysTextBox.Visible = True
                        ' Both outcomes display GetRemainingDays unchanged, as in the full
                        ' routine.
                        If _license.IsSubscriptionExpired("") = False Then
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            SingleNfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(nfrExpiry)
                            SingleNfrcRemainingDaysTextBox.Text = remainingDays
                        End If

                        SingleNfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                        SingleNfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)
                    Else
                        SingleNfrcValidFromLabel.Visible = False
                        SingleNfrcValidFromTextBox.Visible = False
                        SingleNfrcValidToLabel.Visible = False
                        SingleNfrcValidToTextBox.Visible = False
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        SingleNfrcValidToLabel.Text = "Valid Until:"

                        SingleNfrcRemainingDaysLabel.Visible = False
                        SingleNfrcRemainingDaysTextBox.Visible = False
                    End If

                End If

                If _licenseType = "Free License" Then
                    SingleNfrConsultingLicensePanel.Visible = True
                    SingleNfrConsultingLicensePanel.BringToFront()

                    If _edition <> "" Then
                        SingleNfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        SingleNfrcLicenseTypeTextBox.Text = _productName
                    End If

                    SingleNfrcLicensedToTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        SingleNfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The product will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        SingleNfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    freeExpiry = ""
                    ' Empty module name again; an empty result hides the date and remaining-day
                    ' rows.
                    freeExpiry = _license.GetSubscriptionExpiryDate("")
                    If Not String.IsNullOrEmpty(freeExpiry) Then
                        SingleNfrcValidFromLabel.Visible = True
                        SingleNfrcValidFromTextBox.Visible = True
                        SingleNfrcValidToLabel.Visible = True
                        SingleNfrcValidToTextBox.Visible = True
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        SingleNfrcValidToLabel.Text = "Valid Until:"

                        SingleNfrcRemainingDaysLabel.Visible = True
                        SingleNfrcRemainingDaysTextBox.Visible = True
                        If _license.IsSubscriptionExpired("") = False Then
                            remainingDays = _license.GetRemainingDays(freeExpiry)
                            SingleNfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(freeExpiry)
                            SingleNfrcRemainingDaysTextBox.Text = remainingDays
                        End If

                        SingleNfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                        SingleNfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)
                    Else
                        SingleNfrcValidFromLabel.Visible = False
                        SingleNfrcValidFromTextBox.Visible = False
                        SingleNfrcValidToLabel.Visible = False
                        SingleNfrcValidToTextBox.Visible = False
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        SingleNfrcValidToLabel.Text = "Valid Until:"

                        SingleNfrcRemainingDaysLabel.Visible = False
                        SingleNfrcRemainingDaysTextBox.Visible = False
                    End If

                End If

                If _licenseType = "Consulting License" Then
                    SingleNfrConsultingLicensePanel.Visible = True
                    SingleNfrConsultingLicensePanel.BringToFront()

                    If _edition <> "" Then
                        SingleNfrcLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        SingleNfrcLicenseTypeTextBox.Text = _productName
                    End If

                    SingleNfrcLicensedToTextBox.Text = _customerCompany

                    If LicenseUtilities.NotifyOnChange Then
                        SingleNfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The module will be activated on " & LicenseUtilities.GetDisplayDate(_validFrom) & "." + ControlChars.CrLf + ControlChars.CrLf + _licenseNote.Trim
                    Else
                        SingleNfrcDescriptionTextBox.Text = _licenseNote.Trim
                    End If

                    consultingExpiry = ""
                    ' Consulting follows the same empty-module lookup as the NFR and Free paths.
                    consultingExpiry = _license.GetSubscriptionExpiryDate("")
                    If Not String.IsNullOrEmpty(consultingExpiry) Then
                        SingleNfrcValidFromLabel.Visible = True
                        SingleNfrcValidFromTextBox.Visible = True
                        SingleNfrcValidToLabel.Visible = True
                        SingleNfrcValidToTextBox.Visible = True
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        SingleNfrcValidToLabel.Text = "Valid Until:"

                        SingleNfrcRemainingDaysLabel.Visible = True
                        SingleNfrcRemainingDaysTextBox.Visible = True
                        If _license.IsSubscriptionExpired("") = False Then
                            remainingDays = _license.GetRemainingDays(consultingExpiry)
                            SingleNfrcRemainingDaysTextBox.Text = remainingDays
                        Else
                            remainingDays = _license.GetRemainingDays(consultingExpiry)
                            SingleNfrcRemainingDaysTextBox.Text = remainingDays
                        End If
                    Else
                        SingleNfrcValidFromLabel.Visible = False
                        SingleNfrcValidFromTextBox.Visible = False
                        SingleNfrcValidToLabel.Visible = False
                        SingleNfrcValidToTextBox.Visible = False
                        SingleNfrcValidFromLabel.Text = "Valid From:"
                        SingleNfrcValidToLabel.Text = "Valid Until:"

                        SingleNfrcRemainingDaysLabel.Visible = False
                        SingleNfrcRemainingDaysTextBox.Visible = False
                    End If
                    ' As in the full routine, Consulting fills the date boxes after the If even
                    ' when they have just been hidden.
                    SingleNfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                    SingleNfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)

                ElseIf _licenseType = "Single License" Or _licenseType = "Multi License" Then
                    SingleLicenseDetailsPanel.Visible = True
                    SingleLicenseDetailsPanel.BringToFront()

                    maintenanceExpiry = ""
                    maintenanceStart = ""

                    SingleSubscriptionOrMaintenanceLabel.Text = "Software" + ControlChars.CrLf + "Maintenance:"

                    ' Maintenance dates are read with an empty module name.
                    maintenanceExpiry = _license.GetMaintenanceExpiryDate("")
                    maintenanceStart = _license.GetMaintenanceStartDate("")

                    If _edition <> "" Then
                        SingleLicenseTypeTextBox.Text = _edition & " - " & _productName
                    Else
                        SingleLicenseTypeTextBox.Text = _productName
                    End If

                    If Not String.IsNullOrEmpty(maintenanceExpiry) Then
                        SingleMaintenanceYesRadio.Checked = True
                        SingleMaintenanceYesRadio.Enabled = True
                        SingleMaintenanceNoRadio.Enabled = False
                        SingleMaintenanceNoRadio.Checked = False


                        SingleValidFromLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid From:"
                        SingleValidToLabel.Text = "Maintenance" + ControlChars.CrLf + "Valid Until:"

                        ' Here the status and "Expires on:" caption are set after the rows are
                        ' made visible; the end state matches the full routine.
                        SingleExpiresOnLabel.Visible = True
                        SingleExpiresOnTextBox.Visible = True

                        SingleMaintenanceStatusTextBox.Font = regularFont
                        SingleMaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        SingleMaintenanceStatusTextBox.Text = "Purchased"

                        SingleExpiresOnLabel.Text = "Expires on:"
                        SingleExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                        ' Expired maintenance shows red bold "Expired", forces the remaining days
                        ' to "0" and moves the selection to the No radio.
                        If Not _license.IsMaintenanceExpired("") Then
                            remainingDays = _license.GetRemainingDays(maintenanceExpiry)
                            SingleRemainingDaysTextBox.Text = remainingDays
                        Else

                            SingleMaintenanceStatusTextBox.Font = boldRegularFont
                            SingleMaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Red
                            SingleMaintenanceStatusTextBox.Text = "Expired"
                            SingleRemainingDaysTextBox.Text = "0"

                            SingleExpiresOnLabel.Text = "Expired on:"
                            SingleExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                            SingleMaintenanceYesRadio.Checked = False
                            SingleMaintenanceYesRadio.Enabled = False
                            SingleMaintenanceNoRadio.Enabled = True
                            SingleMaintenanceNoRadio.Checked = True

                        End If
                        SingleValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceStart)
                        SingleValidToTextBox.Text = LicenseUtilities.GetCultureDateText(maintenanceExpiry)

                    Else
                        ' With no maintenance expiry, the same rows are hidden and "None" is shown
                        ' as in the full routine.
                        SingleExpiresOnLabel.Visible = False
                        SingleExpiresOnTextBox.Visible = False
                        SingleMaintenanceStatusTextBox.Font = regularFont
                        SingleMaintenanceStatusTextBox.ForeColor = System.Drawing.Color.Black
                        SingleMaintenanceStatusTextBox.Text = "None"

                        SingleMaintenanceYesRadio.Checked = False
                        SingleMaintenanceYesRadio.Enabled = False
                        SingleMaintenanceNoRadio.Enabled = True
                        SingleMaintenanceNoRadio.Checked = True

                        SingleValidFromLabel.Visible = False
                        SingleValidFromTextBox.Visible = False
                        SingleValidToLabel.Visible = False
                        SingleValidToTextBox.Visible = False

                        SingleValidFromLabel.Text = "Valid From:"
                        SingleValidToLabel.Text = "Valid Until:"

                        SingleRemainingDaysLabel.Visible = False
                        SingleRemainingDaysTextBox.Visible = False
                    End If

                    SingleLicensedToTextBox.Text = _customerCompany
                    SingleDescriptionTextBox.Text = _licenseNote.Trim
                End If

                ' Writes the same shared UpgradeButton as the full routine, with the same captions
                ' that OnPurchaseClick checks.
                UpgradeButton.Text = CStr(IIf(_licenseType = "NFR License", "&Purchase...", "&Upgrade..."))
                UpgradeButton.Tag = "http://www.fabrikam.example"

            ElseIf _licenseType = "Evaluation Copy" Then
                SingleEvaluationPanel.Visible = True
                SingleEvaluationPanel.BringToFront()

                ' Same run-count arithmetic as the full routine: GetRunCount is shown against
                ' _evaluationDays and subtracted from it.
                SingleEvalDurationTextBox.Text = _evaluationDays
                SingleCurrentDayTextBox.Text = _license.GetRunCount() & " of " & _evaluationDays
                SingleEvalRemainingDaysTextBox.Text = _evaluationDays - _license.GetRunCount()
                SingleEvalLicenseTypeTextBox.Text = _productName.Trim
                SingleEvalDescriptionTextBox.Text = _licenseNote + evaluationText.Trim

                UpgradeButton.Text = "&Purchase..."
                UpgradeButton.Tag = "http://www.fabrikam.example"
            End If
            ' Same License.txt check on the shared agreement button.
            LicenseAgreementButton.Enabled = File.Exists(Path.Combine(Application.StartupPath, "License.txt"))

        Catch ex As Exception
            ' Error text is appended below anything this call already inserted, with the exception
            ' message in red.
            SingleExpirationPanel.Visible = True
            SingleExpirationPanel.BringToFront()

            SingleLicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
            SingleLicenseInfoTextBox.SelectedText = "The following error occurred while loading license information:" + Environment.NewLine + Environment.NewLine

            SingleLicenseInfoTextBox.SelectionColor = Color.Red
            SingleLicenseInfoTextBox.SelectedText = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Creates a new viewer on each click and has it load the license through ShowLicense before
    ''' ShowDialog. ShowDialog blocks until the viewer closes and shows it modally owned by this
    ''' form.
    ''' </summary>
    Private Sub OnLicenseAgreementClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseAgreementButton.Click

        Dim viewer As New LicenseViewerDialog()
        viewer.ShowLicense()
        viewer.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Shows an ActivationForm modally. Only an OK result calls LoadLicenseInfo and then
    ''' RaiseLicenseChanged on the license object; any other result changes nothing.
    ''' </summary>
    Private Sub OnRegisterLicenseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click

        Dim dresult As DialogResult
        Dim frm As New ActivationForm()
        frm = New ActivationForm()
        dresult = frm.ShowDialog()

        If dresult = System.Windows.Forms.DialogResult.OK Then
            frm.Close()

            LoadLicenseInfo()
            _license.RaiseLicenseChanged()

        End If

    End Sub

    ''' <summary>
    ''' The caption test accepts only the two captions the refresh routines assign, so any other
    ''' caption makes the click do nothing. When IsActivationAllowed is True, the _upgradeAvailable
    ''' delegate, if set, is called with that value, which is True at that point. Otherwise Tag goes
    ''' to Process.Start, which, with Option Strict Off, converts the Object to a String and opens
    ''' it with the system's default handler.
    ''' </summary>
    Private Sub OnPurchaseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeButton.Click

        If UpgradeButton.Text = "&Upgrade..." Or UpgradeButton.Text = "&Purchase..." Then

            If _license.IsActivationAllowed Then
                If Not _upgradeAvailable Is Nothing Then
                    _upgradeAvailable.Invoke(_license.IsActivationAllowed)
                End If
            Else
                System.Diagnostics.Process.Start(UpgradeButton.Tag)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens a new LicenseRequestForm modally, with no owner, and ignores its result.
    ''' </summary>
    Private Sub OnRequestLicenseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequestLicenseButton.Click

        Dim licInfo As LicenseRequestForm = Nothing
        licInfo = New LicenseRequestForm()
        licInfo.ShowDialog()

    End Sub

#Region "DataFolderLocationEvent"

    ''' <summary>
    ''' Starts the folder browser at the path currently shown. Nothing happens on cancel or when the
    ''' chosen folder equals the shown path, ignoring case.
    ''' </summary>
    Private Sub OnBrowseFolderClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeAppDataFolderButton.Click

        FolderDialog.SelectedPath = AppDataFolderTextBox.Text

        If FolderDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If String.Equals(AppDataFolderTextBox.Text, FolderDialog.SelectedPath, StringComparison.InvariantCultureIgnoreCase) = False Then
                Dim appDataFolderPath As String

                ' Appends _dataFolderName unless the chosen folder already ends with it. With a
                ' folder name of "Data", choosing C:\Work gives C:\Work\Data, while choosing
                ' C:\Work\Data keeps it. Choosing C:\Work while the box shows C:\Work\Data passes
                ' the test above, so the delegate still runs, with the old and new paths equal.
                If FolderDialog.SelectedPath.EndsWith("\" & _dataFolderName, StringComparison.InvariantCultureIgnoreCase) Then
                    appDataFolderPath = FolderDialog.SelectedPath
                Else
                    appDataFolderPath = System.IO.Path.Combine(FolderDialog.SelectedPath, _dataFolderName)
                End If

                AppDataFolderTextBox.Text = appDataFolderPath

                ' The delegate receives the previous _dataFolderPath first and the new path
                ' second. Any exception it throws is swallowed, and Finally records the new path
                ' either way. With no delegate set, only the text box changes and _dataFolderPath
                ' keeps its old value.
                If (_appDataPathChanged Is Nothing = False) Then
                    Try
                        _appDataPathChanged.Invoke(_dataFolderPath, appDataFolderPath)
                    Catch e1 As Exception
                    Finally
                        _dataFolderPath = appDataFolderPath
                    End Try
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when the form is first displayed. When _showFolderHint is True, it attaches a lasting
    ''' tooltip to the change-folder button and also pops it up at once for 3000 ms.
    ''' </summary>
    Private Sub ShowAppDataFolderHint(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        If (_showFolderHint = True) Then
            HelpToolTip.SetToolTip(ChangeAppDataFolderButton, "Change application data folder location if required.")
            HelpToolTip.Show("Change application data folder location if required.", ChangeAppDataFolderButton, 3000)
        End If
    End Sub
#End Region

End Class
End Namespace
