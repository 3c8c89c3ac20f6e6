' Builds the license "About" dialog. The full constructor stores the license manager, paths and
' callbacks, points the manager at the license path and shows the supplied image. It then calls
' PopulateAboutInfo, which fills the title, banner, folder and computer-name boxes and, in its
' Finally block, always calls LoadLicenseInfo. LoadLicenseInfo reads the license details, passing
' the class-level string fields and lists to the read calls. It then refreshes the status display,
' using a full layout for module-based licenses and a compact one otherwise. The manager must be
' assigned before PopulateAboutInfo runs, because both routines query it.
Imports Licensing

Namespace App.Licensing
Partial Public Class LicenseForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents SingleNfrcValidFromLabel As System.Windows.Forms.Label
    Friend WithEvents SingleNfrcLicensedToLabel As System.Windows.Forms.Label
    Friend WithEvents SingleNfrcLicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents NfrConsultingLicensePanel As System.Windows.Forms.Panel
    Friend WithEvents NfrcDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrcDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcExpiresOnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrcExpiresOnLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcRemainingDaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrcRemainingDaysLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcValidToLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcValidToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrcValidFromTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrcValidFromLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcLicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcLicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrcLicensedToLabel As System.Windows.Forms.Label
    Friend WithEvents NfrcLicensedToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NfrValidDetailsPanel As System.Windows.Forms.Panel
    Friend WithEvents SingleMaintenanceStatusLabel As System.Windows.Forms.Label
    Friend WithEvents ProductPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ProductBannerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenseAgreementButton As System.Windows.Forms.Button
    Friend WithEvents AgreementLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents PurchaseLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents UpgradeButton As System.Windows.Forms.Button
    Friend WithEvents SingleNfrValidDetailsPanel As System.Windows.Forms.Panel
    Friend WithEvents MaintenanceStatusTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleMaintenanceStatusTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SupportLabel As System.Windows.Forms.Label
    Friend WithEvents WebLabel As System.Windows.Forms.Label

#Region "Class level declarations"

    ''' <summary>
    ''' Every text field starts as an empty string rather than Nothing, so it is defined when passed
    ''' to the license read calls or concatenated. For example, _licensee adds nothing to the banner
    ''' unless it is assigned.
    ''' </summary>
    Private _licenseCode As String = ""
    Private _licensee As String = ""
    Private _licenseType As String = ""
    Private _productName As String = ""
    Private _licenseNote As String = ""
    Private _customerCompany As String = ""
    Private _expiresOnText As String = ""
    Private _validFrom As String = ""
    Private _activationDate As String = ""
    Private _maintenanceDate As String = ""
    Private _currentDayText As String = ""
    Private _evalDurationText As String = ""
    Private _licenseEdition As String = ""
    Private _licenseNotes As String = ""
    Private _licenseSource As String = ""
    Private _descriptionText As String = ""
    Private _computerNameText As String = ""
    Private _fullComputerNameText As String = ""
    Private _edition As String = ""
    Private _programFolder As String = ""
    Private _licenseFolder As String = ""
    Private _dataFolderPath As String = ""
    Private _showFolderHint As Boolean = False
    Private _dataFolderName As String = ""
    ''' <summary>
    ''' Both lists are created at declaration, so the read calls always receive non-null list
    ''' instances.
    ''' </summary>
    Private _moduleNames As New List(Of String)
    Private _licenseMessages As New List(Of String)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The parameterless constructor only builds the designer controls. The full constructor chains
    ''' to it so that every control exists before it is touched.
    ''' </summary>
    Public Sub New()

        Call InitializeComponent()

    End Sub

    Public Sub New(ByVal sender As LicenseManager, ByVal isEnabled As Boolean, ByVal imageObj As Object,
                   programFolder As String, strLicenseName As String, appDataPath As String,
                   dataFolderName As String, showFolderHint As Boolean,
                   onAppDataPathChanged As LicenseManager.AppDataPathChangedHandler, onLicenseActivated As LicenseManager.LicenseActivatedHandler, onUpgradeAvailable As LicenseManager.UpgradeAvailableHandler)

        ' This must come first, because the lines below set ProductPictureBox and CancelButton,
        ' which exist only after InitializeComponent.
        Call Me.New()


        Me._appDataPathChanged = onAppDataPathChanged
        ' The activation handler is stored on LicenseUtilities rather than on this form, so it is
        ' not per instance. A form constructed later replaces it.
        LicenseUtilities.LicenseStatusChanged = onLicenseActivated

        Me._upgradeAvailable = onUpgradeAvailable
        Me._programFolder = programFolder
        Me._showFolderHint = showFolderHint
        Me._dataFolderPath = appDataPath
        Me._dataFolderName = dataFolderName
        ' The manager is assigned here, before PopulateAboutInfo calls _license.IsModuleBased. A
        ' missing manager there would end in the catch blocks of both loading routines.
        Me._license = sender

        Me._licenseFolder = strLicenseName

        ' The license path is set before any license information is read, so the reads below use
        ' strLicenseName.
        _license.SetLicensePath(strLicenseName)

        ' imageObj is typed Object, so the assignment can fail at run time if it does not hold an
        ' image. That failure is swallowed and the picture box keeps its designer image.
        Try

            Me.ProductPictureBox.Image = imageObj

        Catch exp As Exception

        End Try

        Call PopulateAboutInfo()

        ' The cancel button is relabelled only when both conditions hold. For example, isEnabled
        ' True with an invalid license shows a bold "Start" with Alt+S as its mnemonic. Any other
        ' combination keeps the designer caption.
        If isEnabled = True AndAlso _license.IsLicenseValid = False Then

            Me.CancelButton.Text = "&Start"
            Me.CancelButton.Font = New Font(Me.Font, FontStyle.Bold)

        End If


    End Sub

#End Region

#Region "Public Sub PopulateAboutInfo()"

    ''' <summary>
    ''' Routine to load the about box dialog details
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PopulateAboutInfo()

        Dim strProductName As String
        Dim str3PCode As String = String.Empty
        Dim strResult As String = String.Empty

        Try

            strProductName = String.Empty

            ' Module-based licenses key the evaluation lookup on ModuleName and title the form
            ' with ProductEdition, without a version in the banner. Otherwise the lookup is keyed
            ' on ProductEdition and the version is shown.
            If Me._license.IsModuleBased() = True Then
                Call LicenseUtilities.GetEvaluationMessage(LicenseUtilities.ModuleName, String.Empty, String.Empty, String.Empty, String.Empty, 0, strProductName, "", "")

                Me.Text = "About " & LicenseUtilities.ProductEdition
                Me.ProductBannerLabel.Text = LicenseUtilities.ProductName & Me._licensee
                Me.ProductBannerTextBox.Text = LicenseUtilities.ProductName & Me._licensee
            Else
                Call LicenseUtilities.GetEvaluationMessage(LicenseUtilities.ProductEdition, String.Empty, String.Empty, String.Empty, String.Empty, 0, strProductName, "", "")

                ' strProductName was reset to empty above, so the title reads just "About " unless
                ' the call has filled it.
                Me.Text = "About " & strProductName
                ' set form headline
                Me.ProductBannerLabel.Text = LicenseUtilities.ProductName & Me._licensee & Environment.NewLine & "Version: " & LicenseUtilities.ProductVersion
                ' The text box gets a leading space and a short "v" prefix. For example, product
                ' "Demo", version "1.0" and an empty licensee give " Demo v1.0".
                Me.ProductBannerTextBox.Text = " " & LicenseUtilities.ProductName & Me._licensee & " v" & LicenseUtilities.ProductVersion
            End If

            Me.CopyrightLabel.Text = LicenseUtilities.ReportHeader
            Me.ProgramFolderTextBox.Text = Me._programFolder
            Me.AppDataFolderTextBox.Text = Me._dataFolderPath
            ' Both names are fetched before any box is filled. A null or empty result shows a red
            ' placeholder instead of a lowercased name.
            str3PCode = CStr(LicenseUtilities.GetComputerName(LicenseUtilities.ComputerNameKind.NetBiosName))
            strResult = CStr(LicenseUtilities.GetComputerName(LicenseUtilities.ComputerNameKind.FullyQualifiedName))

            If Not String.IsNullOrEmpty(str3PCode) Then
                Me.ComputerNameTextBox.Text = str3PCode.ToLower()
                Me.ComputerNameTextBox.ForeColor = Color.Black
            Else
                Me.ComputerNameTextBox.Text = "[Unable to retrieve value.]"
                Me.ComputerNameTextBox.ForeColor = Color.Red
            End If

            If Not String.IsNullOrEmpty(strResult) Then
                Me.FullComputerNameTextBox.Text = strResult.ToLower()
                Me.FullComputerNameTextBox.ForeColor = Color.Black
            Else
                Me.FullComputerNameTextBox.Text = "[Unable to retrieve value.]"
                Me.FullComputerNameTextBox.ForeColor = Color.Red
            End If


        Catch ex As Exception


        Finally

            ' Running this in Finally means the license section still loads even when filling the
            ' header threw. That header exception is discarded, leaving whatever controls were set
            ' before it.
            Call LoadLicenseInfo()

        End Try

    End Sub


#End Region

#Region "Private Sub LoadLicenseInfo()"

    ''' <summary>
    ''' Routine to load the license details on the about box dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadLicenseInfo()

        'setting font to be bold
        Dim font1 As Font = Me.LicenseAgreementButton.Font
        Dim ft As New Font(font1, FontStyle.Bold)

        Dim strOut As String

        Try

            strOut = ""

            ' Both branches first call _license.LoadLicenseInfo with identical arguments. They
            ' differ in the second read: module licenses are keyed on ModuleName and ReleaseLabel,
            ' product licenses on ProductEdition and ProductVersion. Each "GET" read uses the same
            ' field order.
            If Me._license.IsModuleBased() = True Then

                '---Get complete license type---
                Call Me._license.LoadLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, "", "", "", "", 0, "")

                '---Get information for a particular license---
                Call LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel, _
                                                    "", "", Me._licenseCode, Me._currentDayText, Me._evalDurationText, Me._licenseEdition, Me._licenseType, Me._productName, Me._licenseNote, Me._evaluationDays, _
                                                    "", Me._customerCompany, "", "", "", Me._expiresOnText, "", Me._validFrom, Me._activationDate, Me._maintenanceDate, Me._moduleNames, Me._licenseMessages, Me._edition)

                ' The module path uses the full status refresh. strOut is an empty string at this
                ' point.
                Call RefreshLicenseStatus(strOut)

            Else

                '---Get complete license type---
                Call Me._license.LoadLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, "", "", "", "", 0, "")

                '---Get information for a particular license---
                Call LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, _
                                                    "", "", Me._licenseCode, Me._currentDayText, Me._evalDurationText, Me._licenseEdition, Me._licenseType, Me._productName, Me._licenseNote, Me._evaluationDays, _
                                                    "", Me._customerCompany, "", "", "", Me._expiresOnText, "", Me._validFrom, Me._activationDate, Me._maintenanceDate, Me._moduleNames, Me._licenseMessages, Me._edition)

                ' The product path uses the compact status refresh with the same empty strOut.
                Call RefreshLicenseStatusCompact(strOut)

            End If

        Catch oExp As Exception

            ' On any failure the expiration panel is shown on top, and the error is written into
            ' the rich text box. Each SelectionColor is set before its SelectedText, so the
            ' heading appears in the normal text colour and the exception message in red.
            Me.ExpirationPanel.Visible = True
            Me.ExpirationPanel.BringToFront()
            Me.LicenseInfoTextBox.SelectionColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
            Me.LicenseInfoTextBox.SelectedText = "The following error occurred while loading license information:" & Environment.NewLine & Environment.NewLine

            Me.LicenseInfoTextBox.SelectionColor = Color.Red
            Me.LicenseInfoTextBox.SelectedText = oExp.Message
        End Try

    End Sub

#End Region

End Class
End Namespace
