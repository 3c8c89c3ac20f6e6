' Fills a license details form from the license data held by _license and the shared
' LicenseUtilities settings. On load, RefreshLicenseView either builds one tab per licensed module
' or shows the single-product panel. PopulateLicenseDetails then runs for the current tab, and
' again each time the selected tab changes. That method finds the module name in the tab caption,
' loads the license through _license and LicenseUtilities into the form's fields, and picks one of
' four shared panels by license type before filling its text boxes. The two link handlers open the
' agreement viewer or the website.
Imports System.IO
Imports Licensing

Namespace App.Licensing
Partial Public Class LicenseForm
    Inherits System.Windows.Forms.Form

    'To know the Module version or Lite version of FENNODEX Authenticator

    'License File Data

    Private Sub RefreshLicenseView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' as_ModuleFullName is the loop variable over the settings keys, and as_ModuleKeyName
        ' receives the tab caption built from it.
        Dim as_ModuleKeyName, as_ModuleFullName As String
        as_ModuleKeyName = String.Empty
        ' Clearing the tab pages first means every load starts from an empty tab strip. In the
        ' single-product case the strip stays empty, which the Count check in
        ' PopulateLicenseDetails relies on.
        MainTabs.TabPages().Clear()

        ' IsModuleBased decides the whole layout: one tab per module when True, a single product
        ' panel otherwise.
        If _license.IsModuleBased = True Then
            ' Display Multiple TABs based on active modules.
            ModulesPanel.Visible = True
            NonModulesPanel.Visible = False

            ' Only one of the two panels is made visible, and BringToFront also raises that one in
            ' the z-order.
            ModulesPanel.BringToFront()
            ModulesLabel.Text = "Modules:"

            ' Each settings key becomes one tab whose caption is the key, then " v", then its
            ' stored value; for example a key "Reports" with value "2.1" gives the tab "Reports
            ' v2.1". PopulateLicenseDetails later finds the module again by searching this
            ' caption.
            For Each as_ModuleFullName In _license.Settings.Keys
                as_ModuleKeyName = as_ModuleFullName + " v" + _license.Settings.Item(as_ModuleFullName)
                MainTabs.TabPages().Add(as_ModuleKeyName)
            Next

            Dim TabPageItems As TabPage
            ' A Windows Forms control has only one parent, so each Add moves the four shared
            ' panels rather than copying them; after this loop they sit on the last tab.
            For Each TabPageItems In MainTabs.TabPages
                TabPageItems.Controls.Add(LicenseDetailsPanel)
                TabPageItems.Controls.Add(EvaluationPanel)
                TabPageItems.Controls.Add(ExpirationPanel)
                TabPageItems.Controls.Add(NfrConsultingLicensePanel)
            Next

            ' Called directly because moving the panels does not fill them. It re-parents the
            ' panels onto the selected tab and loads that tab's details, the same work it does
            ' when the user switches tabs.
            PopulateLicenseDetails(MainTabs, New System.EventArgs())
        Else
            ' Display either lite edition name or single module name.
            ModulesLabel.Text = "Product:"

            ' No tabs are added in this layout, so the tab-change handler finds no pages and does
            ' nothing here.
            ModulesPanel.Visible = False
            NonModulesPanel.Visible = True

            NonModulesPanel.BringToFront()
        End If

        ' LoadLicenseInfo runs after the layout is chosen in both branches, so in the module case
        ' it follows the first PopulateLicenseDetails pass.
        LoadLicenseInfo()
    End Sub


    ''' <summary>
    ''' Runs on each change of the selected tab and once from RefreshLicenseView. It reads the
    ''' license for the module named in the selected tab caption and chooses one of four panels from
    ''' the license type text.
    ''' </summary>
    Private Sub PopulateLicenseDetails(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainTabs.SelectedIndexChanged

        Dim as_ProductKeyName, as_Product As String
        Dim ai_ProductStartIdx As Integer

        ' With no tab pages SelectedTab is Nothing, so the whole method is skipped; this happens
        ' in the single-product layout and right after the tab pages are cleared.
        If MainTabs.TabPages.Count > 0 Then
            ' The selected tab is emptied and the four shared panels are added back, which moves
            ' them off whichever tab held them before.
            MainTabs.SelectedTab.Controls.Clear()

            MainTabs.SelectedTab.Controls.Add(LicenseDetailsPanel)
            MainTabs.SelectedTab.Controls.Add(EvaluationPanel)
            MainTabs.SelectedTab.Controls.Add(ExpirationPanel)
            MainTabs.SelectedTab.Controls.Add(NfrConsultingLicensePanel)

            as_ProductKeyName = ""

            ' The warning font is the agreement button's font, and its bold copy is used for the
            ' expired heading. The maintenance fonts are regular and bold versions of the status
            ' box font, so "Purchased" shows plain and "Expired" shows bold.
            Dim LicenseWarningFont As Font = LicenseAgreementButton.Font
            'Selected Module Font - Bold
            Dim VersionFont As New Font(LicenseWarningFont, FontStyle.Bold)
            Dim MaintenancePurchaseFont As New Font(MaintenanceStatusTextBox.Font, FontStyle.Regular)
            'Status font - Bold
            Dim MaintenanceExpirationFont As New Font(MaintenancePurchaseFont, FontStyle.Bold)

            ai_ProductStartIdx = 0

            Try
                ' The first entry of LicenseUtilities.PendingMessages that occurs anywhere in the
                ' tab caption becomes the current module name, so order matters when one name
                ' contains another. If none matches, ModuleName keeps the value it had from an
                ' earlier call.
                For Each as_Product In LicenseUtilities.PendingMessages
                    If MainTabs.SelectedTab.Text.Contains(as_Product) Then
                        LicenseUtilities.ModuleName = as_Product
                        Exit For
                    End If
                Next

                ' The version for the chosen module is stored in ReleaseLabel, which the
                ' module-based read below passes in place of the product version.
                LicenseUtilities.ReleaseLabel = _license.GetModuleVersion(LicenseUtilities.ModuleName)

                ' Evaluate and LoadLicenseInfo run before the read below, and every later query on
                ' _license (IsLicenseValid, the expiry dates, GetRunCount) comes after these two
                ' calls.
                _license.Evaluate(LicenseUtilities.ProductEdition, Me.ProductVersion, 1)

                ' The config file path from LicenseUtilities is passed with the "USE_CONFIG_FILE"
                ' mode, along with the product edition and version; the remaining arguments are
                ' empty strings or zero.
                _license.LoadLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, "", "", "", "", 0, "")

                ' fonsAvtivation is set to an empty string and not changed in this method, so it
                ' adds nothing to the evaluation description.
                Dim fonsAvtivation, as_ActivationURL As String

                fonsAvtivation = ""
                as_ActivationURL = ""

                ' Module licenses are read by module name and release label, product licenses by
                ' edition and version. Both reads pass the same form fields, which every branch
                ' below then reads.
                If _license.IsModuleBased Then
                    LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel, String.Empty, String.Empty, _licenseCode, _currentDayText, _evalDurationText, _licenseEdition, _licenseType, _productName, _licenseNote, _evaluationDays, String.Empty, _customerCompany, String.Empty, String.Empty, String.Empty, _expiresOnText, String.Empty, _validFrom, _activationDate, _maintenanceDate, _moduleNames, _licenseMessages, _edition)
                Else
                    LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, String.Empty, String.Empty, _licenseCode, _currentDayText, _evalDurationText, _licenseEdition, _licenseType, _productName, _licenseNote, _evaluationDays, String.Empty, _customerCompany, String.Empty, String.Empty, String.Empty, _expiresOnText, String.Empty, _validFrom, _activationDate, _maintenanceDate, _moduleNames, _licenseMessages, _edition)
                End If

                ' Clearing the rich text box puts the caret at the start, so the SelectedText
                ' assignments below append formatted runs in order.
                LicenseInfoTextBox.Text = ""

                ' The note always ends with a period after this step; a Nothing note throws here
                ' and is reported through the Catch block.
                If _licenseNote.EndsWith(".") = False Then
                    _licenseNote += "."
                End If


                ' An empty or missing license type is treated as unreadable license data, and only
                ' the failure text is shown on the expiration panel.
                If _licenseType Is Nothing OrElse _licenseType.Trim() = "" Then
                    ExpirationPanel.Visible = True
                    ExpirationPanel.BringToFront()

                    ' Each SelectionColor or SelectionFont assignment sets the formatting for the
                    ' SelectedText that follows, which is how one box holds differently styled
                    ' runs.
                    LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                    LicenseInfoTextBox.SelectedText = "Unable to retrieve license information from the license files." + Environment.NewLine + Environment.NewLine
                    LicenseInfoTextBox.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@pelvera.example with the product name and version for more information."
                Else
                    ' When IsLicenseValid returns True, this branch shows the expiration panel
                    ' with a bold red heading naming the product, followed by purchase
                    ' instructions in the regular font.
                    If _license.IsLicenseValid = True Then
                        ExpirationPanel.Visible = True
                        ExpirationPanel.BringToFront()

                        LicenseInfoTextBox.Text = ""

                        'Details

                        as_ProductKeyName = "Your " + _productName + " has expired."

                        LicenseInfoTextBox.SelectionFont = VersionFont
                        LicenseInfoTextBox.SelectionColor = System.Drawing.Color.Red
                        LicenseInfoTextBox.SelectedText = as_ProductKeyName

                        as_ProductKeyName = Environment.NewLine + Environment.NewLine + "Please purchase the product to continue using the software by visiting the " + "Pelvera" + " website." + Environment.NewLine + Environment.NewLine + "Click 'Register License Key' button to register the product if you have the valid license."

                        LicenseInfoTextBox.SelectionFont = LicenseWarningFont
                        LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                        LicenseInfoTextBox.SelectedText = as_ProductKeyName

                        ' The upgrade button is relabelled for purchasing, and its Tag holds the
                        ' same web address that OnWebsiteLinkClicked opens.
                        UpgradeButton.Text = "&Purchase..."
                        UpgradeButton.Tag = "http://www.pelvera.example"

                    Else
                        ' Only these five type strings reach the panel logic. NFR and Free are
                        ' handled by separate If blocks, and Consulting, Single and Multi by the
                        ' If/ElseIf chain after them, so each of the five fills exactly one panel.
                        If _licenseType = "Multi License" Or _licenseType = "Single License" Or _licenseType = "NFR License" Or _licenseType = "Consulting License" Or _licenseType = "Free License" Then
                            If _licenseType = "NFR License" Then
                                NfrConsultingLicensePanel.Visible = True
                                NfrConsultingLicensePanel.BringToFront()

                                ' NFR and Free share this layout: the subscription end date
                                ' decides whether the date and remaining-day fields appear. Module
                                ' licenses look that date up by module name, while product
                                ' licenses pass an empty name.
                                Dim fonMaintenanceDate As String
                                fonMaintenanceDate = ""

                                If _license.IsModuleBased Then
                                    fonMaintenanceDate = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName)
                                Else
                                    fonMaintenanceDate = _license.GetSubscriptionExpiryDate("")
                                End If

                                ' Only when an end date exists are the type, licensee, description
                                ' and date boxes filled; with no date the date fields are hidden
                                ' and the other boxes keep the text they held before.
                                If String.IsNullOrEmpty(fonMaintenanceDate) = False Then
                                    NfrcValidFromLabel.Visible = True
                                    NfrcValidFromTextBox.Visible = True
                                    NfrcValidToLabel.Visible = True
                                    NfrcValidToTextBox.Visible = True
                                    NfrcValidFromLabel.Text = "Valid From:"
                                    NfrcValidToLabel.Text = "Valid Until:"

                                    NfrcRemainingDaysLabel.Visible = True
                                    NfrcRemainingDaysTextBox.Visible = True

                                    ' While the subscription is live, the remaining days come from
                                    ' GetRemainingDays on the end date; once IsSubscriptionExpired
                                    ' is True the box shows 0 instead.
                                    If _license.IsModuleBased Then
                                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(fonMaintenanceDate)
                                            ' The Integer is turned into text implicitly, so 30
                                            ' remaining days shows as "30".
                                            NfrcRemainingDaysTextBox.Text = fondays
                                        Else
                                            NfrcRemainingDaysTextBox.Text = "0"
                                        End If
                                    Else
                                        If _license.IsSubscriptionExpired("") = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(fonMaintenanceDate)
                                            NfrcRemainingDaysTextBox.Text = fondays
                                        Else
                                            NfrcRemainingDaysTextBox.Text = "0"
                                        End If
                                    End If


                                    ' With an edition, the type box reads the edition, a hyphen
                                    ' and the product name, for example "Pro - Reports"; an empty
                                    ' edition leaves just the product name.
                                    If _edition <> "" Then
                                        NfrcLicenseTypeTextBox.Text = _edition + " - " + _productName
                                    Else
                                        NfrcLicenseTypeTextBox.Text = _productName
                                    End If

                                    NfrcLicensedToTextBox.Text = _customerCompany

                                    ' When NotifyOnChange is set, a sentence saying the module
                                    ' activates on the valid-from date, formatted by
                                    ' GetDisplayDate, is put before the note with a blank line
                                    ' between them.
                                    If LicenseUtilities.NotifyOnChange = True Then
                                        NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The module will be activated on " + LicenseUtilities.GetDisplayDate(_validFrom) + "." + vbCrLf + vbCrLf + _licenseNote.Trim()
                                    Else
                                        NfrcDescriptionTextBox.Text = _licenseNote.Trim()
                                    End If

                                    ' Both dates go through GetCultureDateText, while the
                                    ' activation sentence above formats the same valid-from value
                                    ' with GetDisplayDate.
                                    NfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)

                                    NfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)

                                Else
                                    ' Without an end date the date and remaining-day fields are
                                    ' hidden, and the captions are reset to their plain wording.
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

                            ' Free licenses repeat the NFR steps on the same panel, reading the
                            ' same subscription date and filling the same boxes.
                            If _licenseType = "Free License" Then
                                NfrConsultingLicensePanel.Visible = True
                                NfrConsultingLicensePanel.BringToFront()

                                Dim fonMaintenanceDate As String
                                fonMaintenanceDate = ""

                                If _license.IsModuleBased Then
                                    fonMaintenanceDate = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName)
                                Else
                                    fonMaintenanceDate = _license.GetSubscriptionExpiryDate("")
                                End If

                                If String.IsNullOrEmpty(fonMaintenanceDate) = False Then
                                    NfrcValidFromLabel.Visible = True
                                    NfrcValidFromTextBox.Visible = True
                                    NfrcValidToLabel.Visible = True
                                    NfrcValidToTextBox.Visible = True
                                    NfrcValidFromLabel.Text = "Valid From:"
                                    NfrcValidToLabel.Text = "Valid Until:"

                                    NfrcRemainingDaysLabel.Visible = True
                                    NfrcRemainingDaysTextBox.Visible = True

                                    If _license.IsModuleBased Then
                                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(fonMaintenanceDate)
                                            NfrcRemainingDaysTextBox.Text = fondays
                                        Else
                                            NfrcRemainingDaysTextBox.Text = "0"
                                        End If
                                    Else
                                        If _license.IsSubscriptionExpired("") = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(fonMaintenanceDate)
                                            NfrcRemainingDaysTextBox.Text = fondays
                                        Else
                                            NfrcRemainingDaysTextBox.Text = "0"
                                        End If
                                    End If

                                    If _edition <> "" Then
                                        NfrcLicenseTypeTextBox.Text = _edition + " - " + _productName
                                    Else
                                        NfrcLicenseTypeTextBox.Text = _productName
                                    End If

                                    NfrcLicensedToTextBox.Text = _customerCompany

                                    If LicenseUtilities.NotifyOnChange = True Then
                                        NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The module will be activated on " + LicenseUtilities.GetDisplayDate(_validFrom) + "." + vbCrLf + vbCrLf + _licenseNote.Trim()
                                    Else
                                        NfrcDescriptionTextBox.Text = _licenseNote.Trim()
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

                            ' Consulting licenses use the same panel but fill the type, licensee
                            ' and description boxes whether or not an end date exists; only the
                            ' visibility of the date and remaining-day fields depends on it.
                            If _licenseType = "Consulting License" Then
                                NfrConsultingLicensePanel.Visible = True
                                NfrConsultingLicensePanel.BringToFront()


                                If _edition <> "" Then
                                    NfrcLicenseTypeTextBox.Text = _edition + " - " + _productName
                                Else
                                    NfrcLicenseTypeTextBox.Text = _productName
                                End If

                                'License Valid_From Date and Expiration Date Fields
                                Dim fonMaintenanceDate As String
                                fonMaintenanceDate = ""

                                If _license.IsModuleBased Then
                                    fonMaintenanceDate = _license.GetSubscriptionExpiryDate(LicenseUtilities.ModuleName) 'Where LicenseUtilities.ModuleName is the module product name
                                Else
                                    fonMaintenanceDate = _license.GetSubscriptionExpiryDate("")
                                End If

                                If String.IsNullOrEmpty(fonMaintenanceDate) = False Then
                                    NfrcValidFromLabel.Visible = True
                                    NfrcValidFromTextBox.Visible = True
                                    NfrcValidToLabel.Visible = True
                                    NfrcValidToTextBox.Visible = True
                                    NfrcValidFromLabel.Text = "Valid From:"
                                    NfrcValidToLabel.Text = "Valid Until:"

                                    NfrcRemainingDaysLabel.Visible = True
                                    NfrcRemainingDaysTextBox.Visible = True

                                    If _license.IsModuleBased Then
                                        If _license.IsSubscriptionExpired(LicenseUtilities.ModuleName) = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(fonMaintenanceDate)
                                            NfrcRemainingDaysTextBox.Text = fondays
                                        Else
                                            NfrcRemainingDaysTextBox.Text = "0"
                                        End If
                                    Else
                                        If _license.IsSubscriptionExpired("") = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(fonMaintenanceDate)
                                            NfrcRemainingDaysTextBox.Text = fondays
                                        Else
                                            NfrcRemainingDaysTextBox.Text = "0"
                                        End If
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

                                NfrcLicensedToTextBox.Text = _customerCompany

                                If LicenseUtilities.NotifyOnChange = True Then
                                    NfrcDescriptionTextBox.Text = "The application is currently running in Evaluation mode only. The module will be activated on " + LicenseUtilities.GetDisplayDate(_validFrom) + "." + vbCrLf + vbCrLf + _licenseNote.Trim()
                                Else
                                    NfrcDescriptionTextBox.Text = _licenseNote.Trim()
                                End If

                                NfrcValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(_validFrom)
                                NfrcValidToTextBox.Text = LicenseUtilities.GetCultureDateText(_expiresOnText)

                            ElseIf _licenseType = "Single License" Or _licenseType = "Multi License" Then
                                ' Single and Multi licenses use the details panel, where the
                                ' maintenance end and start dates take the place of validity
                                ' dates.
                                LicenseDetailsPanel.Visible = True
                                LicenseDetailsPanel.BringToFront()

                                Dim m_strOfflineMaintenance As String
                                Dim strMaintenance As String

                                m_strOfflineMaintenance = ""
                                strMaintenance = ""

                                SubscriptionOrMaintenanceLabel.Text = "Software" + vbCrLf + "Maintenance:"


                                ' Module licenses query maintenance by module name and product
                                ' licenses with an empty name. The expiry date drives the status,
                                ' and the start date fills Valid From.
                                If _license.IsModuleBased Then
                                    strMaintenance = _license.GetMaintenanceExpiryDate(LicenseUtilities.ModuleName)
                                    m_strOfflineMaintenance = _license.GetMaintenanceStartDate(LicenseUtilities.ModuleName)
                                Else
                                    strMaintenance = _license.GetMaintenanceExpiryDate("")
                                    m_strOfflineMaintenance = _license.GetMaintenanceStartDate("")
                                End If

                                If _edition <> "" Then
                                    LicenseTypeTextBox.Text = _edition + " - " + _productName
                                Else
                                    LicenseTypeTextBox.Text = _productName
                                End If

                                ' A non-empty maintenance end date counts as purchased
                                ' maintenance: Yes is checked and No disabled, until the expiry
                                ' check below may reverse both.
                                If String.IsNullOrEmpty(strMaintenance) = False Then
                                    MaintenanceYesRadio.Checked = True
                                    MaintenanceYesRadio.Enabled = True

                                    MaintenanceNoRadio.Enabled = False
                                    MaintenanceNoRadio.Checked = False

                                    ValidFromLabel.Text = "Maintenance" + vbCrLf + "Valid From:"
                                    ValidToLabel.Text = "Maintenance" + vbCrLf + "Valid Until:"

                                    ExpiresOnLabel.Visible = True
                                    ExpiresOnTextBox.Visible = True
                                    ExpiresOnLabel.Text = "Expires on:"
                                    ExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(strMaintenance)

                                    MaintenanceStatusTextBox.Font = MaintenancePurchaseFont
                                    MaintenanceStatusTextBox.ForeColor = Color.Black
                                    MaintenanceStatusTextBox.Text = "Purchased"

                                    ' While maintenance runs, the remaining-day count is shown.
                                    ' Once IsMaintenanceExpired is True, the status turns to a
                                    ' bold red "Expired", remaining days shows 0, and the radio
                                    ' buttons flip to No.
                                    If _license.IsModuleBased Then
                                        If _license.IsMaintenanceExpired(LicenseUtilities.ModuleName) = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(strMaintenance)
                                            RemainingDaysTextBox.Text = fondays
                                        Else
                                            ' The module caption reads "Expired on:", while the
                                            ' product branch below uses a two-line caption with
                                            ' "Maintenance" above it.
                                            SingleExpiresOnLabel.Text = "Expired on:"
                                            SingleExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(strMaintenance)

                                            MaintenanceStatusTextBox.Font = MaintenanceExpirationFont
                                            MaintenanceStatusTextBox.ForeColor = Color.Red
                                            MaintenanceStatusTextBox.Text = "Expired"

                                            RemainingDaysTextBox.Text = "0"

                                            MaintenanceYesRadio.Checked = False
                                            MaintenanceYesRadio.Enabled = False
                                            MaintenanceNoRadio.Enabled = True
                                            MaintenanceNoRadio.Checked = True
                                        End If
                                    Else
                                        If _license.IsMaintenanceExpired("") = False Then
                                            Dim fondays As Integer
                                            fondays = _license.GetRemainingDays(strMaintenance)
                                            RemainingDaysTextBox.Text = fondays
                                        Else
                                            SingleExpiresOnLabel.Text = "Maintenance" + vbCrLf + "Expired on:"
                                            SingleExpiresOnTextBox.Text = LicenseUtilities.GetCultureDateText(strMaintenance)

                                            MaintenanceStatusTextBox.Font = MaintenanceExpirationFont
                                            MaintenanceStatusTextBox.ForeColor = Color.Red
                                            MaintenanceStatusTextBox.Text = "Expired"

                                            RemainingDaysTextBox.Text = "0"

                                            MaintenanceYesRadio.Checked = False
                                            MaintenanceYesRadio.Enabled = False
                                            MaintenanceNoRadio.Enabled = True
                                            MaintenanceNoRadio.Checked = True
                                        End If
                                    End If

                                    ' Both maintenance dates are written after the expiry check,
                                    ' so they appear for live and expired maintenance alike.
                                    ValidFromTextBox.Text = LicenseUtilities.GetCultureDateText(m_strOfflineMaintenance)
                                    ValidToTextBox.Text = LicenseUtilities.GetCultureDateText(strMaintenance)
                                Else
                                    ' No maintenance end date means no maintenance: the date and
                                    ' remaining-day fields are hidden, No is checked, and the
                                    ' status shows "None" in the regular black font.
                                    ExpiresOnLabel.Visible = False
                                    ExpiresOnTextBox.Visible = False

                                    MaintenanceNoRadio.Checked = True
                                    MaintenanceNoRadio.Enabled = True
                                    MaintenanceYesRadio.Checked = False
                                    MaintenanceYesRadio.Enabled = False

                                    ValidFromLabel.Visible = False
                                    ValidFromTextBox.Visible = False
                                    ValidToLabel.Visible = False
                                    ValidToTextBox.Visible = False

                                    ValidFromLabel.Text = "Valid From:"
                                    ValidToLabel.Text = "Valid Until:"
                                    RemainingDaysLabel.Visible = False
                                    RemainingDaysTextBox.Visible = False

                                    MaintenanceStatusTextBox.Font = MaintenancePurchaseFont
                                    MaintenanceStatusTextBox.ForeColor = Color.Black
                                    MaintenanceStatusTextBox.Text = "None"
                                End If

                                ' The licensee and note are set after the maintenance block,
                                ' whatever its outcome.
                                LicensedToTextBox.Text = _customerCompany
                                DescriptionTextBox.Text = _licenseNote.Trim()
                            End If
                            ' Only NFR licenses get a Purchase caption here; Free, Consulting,
                            ' Single and Multi all get Upgrade. IIf returns Object, which is
                            ' converted to the button text.
                            UpgradeButton.Text = IIf(_licenseType = "NFR License", "&Purchase...", "&Upgrade...")
                            UpgradeButton.Tag = "http://www.pelvera.example"
                        ElseIf _licenseType = "Evaluation Copy" Then
                            ' Evaluation copies use their own panel. Any other non-empty type
                            ' matches no branch, so no panel is brought forward and the boxes keep
                            ' their earlier content.
                            EvaluationPanel.Visible = True
                            EvaluationPanel.BringToFront()

                            EvalDurationTextBox.Text = _evaluationDays
                            ' With a 30-day evaluation and a run count of 12, Current Day shows
                            ' "12 of 30" and the remaining box shows 18. The subtraction is not
                            ' clamped, so 35 runs of a 30-day evaluation would show -5.
                            CurrentDayTextBox.Text = _license.GetRunCount() & " of " & _evaluationDays
                            EvalRemainingDaysTextBox.Text = _evaluationDays - _license.GetRunCount()

                            EvalLicenseTypeTextBox.Text = _productName.Trim()
                            Dim descEval As String
                            ' Because fonsAvtivation is empty, the description is the note (which
                            ' already ends with a period) minus any leading whitespace.
                            descEval = _licenseNote + fonsAvtivation.Trim()

                            EvalDescriptionTextBox.Text = descEval.TrimStart()
                            UpgradeButton.Text = "&Purchase..."
                            UpgradeButton.Tag = "http://www.pelvera.example"
                        End If

                    End If
                End If

                ' The agreement button is enabled only when a License.txt file sits in the
                ' application startup folder; this step runs only when everything above finishes
                ' without an exception.
                LicenseAgreementButton.Enabled = System.IO.File.Exists(Path.Combine(Application.StartupPath, "License.txt"))

            Catch as_ErrObj As Exception
                ' Any exception from the license calls or the panel filling lands here: the
                ' expiration panel is shown with a fixed heading and the exception message in red.
                ExpirationPanel.Visible = True
                ExpirationPanel.BringToFront()

                LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
                LicenseInfoTextBox.SelectedText = "The following error occurred while loading license information:" + Environment.NewLine + Environment.NewLine
                LicenseInfoTextBox.SelectionColor = System.Drawing.Color.Red
                LicenseInfoTextBox.SelectedText = as_ErrObj.Message
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Joins the lines from WrapWords with vbCrLf and trims the result, which removes the leading
    ''' space WrapWords puts before the first word. For example, lines " aaa" and "bbb" become
    ''' "aaa", a line break, then "bbb".
    ''' </summary>
    Private Function WrapText(ByVal text As String) As String
        Dim wrapped As String = String.Empty

        Dim as_LicenseStr As String

        ' The line width is fixed at 85 characters. An empty wrapped string marks the first line,
        ' so no line break goes before it.
        For Each as_LicenseStr In WrapWords(text, 85)
            If String.IsNullOrEmpty(wrapped) = False Then
                wrapped += vbCrLf
            End If
            wrapped += as_LicenseStr
        Next

        WrapText = wrapped.Trim()
    End Function

    ''' <summary>
    ''' Splits the text on single spaces and packs the words into lines, returning them in order in
    ''' a Queue.
    ''' </summary>
    Private Function WrapWords(ByVal text As String, ByVal maxLength As Integer) As Queue

        Dim as_LineQueue As New Queue()
        ' Consecutive spaces give empty words, which are packed like any other word.
        Dim as_LicenseText() As String = text.Split(" ".ToCharArray())
        Dim as_TempValue As String = ""

        Dim ai_CharCntr As Integer = 0
        ' ai_CharCntr is 0, so the loop covers every word from the first.
        For ai_WordIdx As Integer = ai_CharCntr To as_LicenseText.GetUpperBound(0)
            Dim as_TextVal As String = as_LicenseText(ai_WordIdx)
            ' The check adds the word length to the current line length without counting the
            ' joining space. For example, with maxLength 5 and "aaa bbb", the first word gives "
            ' aaa" (0 + 3 ≤ 5); the second fails (4 + 3 = 7 > 5), so " aaa" is queued and "bbb"
            ' starts the next line.
            If (as_TempValue.Length + as_TextVal.Length) <= maxLength Then
                as_TempValue = as_TempValue + " " + as_TextVal
            Else
                ' A word longer than maxLength is never split and goes on a line of its own; if it
                ' is the first word, an empty line is queued before it.
                as_LineQueue.Enqueue(as_TempValue)
                as_TempValue = as_TextVal
            End If

        Next

        ' The last line is queued after the loop, so even empty text yields one entry: "" splits
        ' into one empty word, giving " ", which WrapText trims to an empty string.
        as_LineQueue.Enqueue(as_TempValue)
        WrapWords = as_LineQueue
    End Function

    ''' <summary>
    ''' ShowLicense is called on the viewer before ShowDialog. ShowDialog then shows the viewer
    ''' modally with this form as owner, blocking the form until the viewer closes.
    ''' </summary>
    Private Sub OnAgreementLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AgreementLinkLabel.LinkClicked
        Dim as_LicenseViewer As New LicenseViewerDialog()
        as_LicenseViewer.ShowLicense()
        as_LicenseViewer.ShowDialog(Me)
    End Sub


    ''' <summary>
    ''' Process.Start with a web address hands it to the shell's default handler. Any exception is
    ''' caught and ignored, so a failed launch leaves the form unchanged and shows no message.
    ''' </summary>
    Private Sub OnWebsiteLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles PurchaseLinkLabel.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.pelvera.example")
        Catch as_ErrObj As Exception
        End Try
    End Sub


End Class
End Namespace
