' Evaluates and reports the licensing state of a product, or of one of its modules, from two
' encoded text files: a license file and a config file. Each is decoded with
' LicenseUtilities.TransformText and split into bracketed or KEY=VALUE fields on
' LicenseUtilities.FieldSeparator. Callers set names and paths through the properties and
' SetLicensePath, then call Evaluate. Evaluate picks the product path or EvaluateModule from the
' IsModuleBased marker, classifies the config with CheckLicenseState or CheckStateForModule, and
' for evaluation copies counts usage through GetEvalPeriod, EvaluateUsage and WriteUsageDate. Most
' configuration and status lives on LicenseUtilities, while parsed license values are cached in
' fields for the read-only properties. Failures are logged through LicenseUtilities.WriteLog and
' often shown in a message box instead of being thrown.
#Region " Imports "

Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

#End Region

Namespace Licensing

#Region " License Manager "

''' <summary>
''' Holds the values parsed from the most recent license read. File names, paths and status flags
''' are kept on LicenseUtilities instead of on the instance, so separate LicenseManager objects read
''' and change the same configuration.
''' </summary>
Public Class LicenseManager

    ''' <summary>
    ''' Valid is the first member and therefore the zero value, so a function of this type that
    ''' returns without assigning its result yields Valid. Evaluate does this when the module name
    ''' is empty.
    ''' </summary>
    Public Enum ActivationResult
        Valid
        TrialExpired
        Unlicensed
        NotConfigured
        LicenseTypeUnknown
        ProductMismatch
    End Enum

    ''' <summary>
    ''' LicenseChangedHandler backs the LicenseChanged event; the other three handler types are only
    ''' forwarded through ShowLicenseDialog to LicenseForm and are not invoked anywhere in this
    ''' class.
    ''' </summary>
    Public Delegate Sub LicenseActivatedHandler(ByVal activatedLicenseType As ActivationResult, ByVal blnIsNeedToResetEvalLimit As Boolean)
    Public Delegate Sub LicenseChangedHandler()
    Public Delegate Sub AppDataPathChangedHandler(ByVal oldAppDataPath As String, ByVal newAppDataPath As String)
    Public Delegate Sub UpgradeAvailableHandler(ByVal blnCanUpgrade As Boolean)

#Region " Members "

#Region " Declarations "

    ''' <summary>
    ''' Length of the evaluation period as returned by GetEvalPeriod. IsWithinPeriod accepts a usage
    ''' date only when its day difference from now is at least 0 and below this value, so a period
    ''' of 0 rejects every date.
    ''' </summary>
    Private evaluationPeriod As Short
    ''' <summary>
    ''' Days between the first stored usage date and now, filled by EvaluateUsage. ValidityDays
    ''' becomes this value plus one, so use on the first day counts as day 1.
    ''' </summary>
    Private daysElapsed As Short
    ''' <summary>
    ''' Set when an EVALUATIONPERIOD field is parsed and cleared by an ALWAYSRUN=YES field;
    ''' whichever comes later in the file wins, and the result is copied to
    ''' LicenseUtilities.IsRegistered.
    ''' </summary>
    Private hasEvaluationPeriod As Boolean
    ''' <summary>
    ''' Usage dates taken from [DATE] fields, stored at positions 1 through usageDateCount. Position
    ''' 0 is never filled because the count is incremented before the array is resized to it.
    ''' </summary>
    Private usageDates() As String
    ''' <summary>
    ''' Number of stored usage dates. Parsing stops adding at 25000, and EvaluateUsage and
    ''' IsEvaluationDateReached return False once that count is reached. Only LoadLicenseInfo resets
    ''' it to zero.
    ''' </summary>
    Private usageDateCount As Short
    ''' <summary>
    ''' Set by an ORIGINAL=YES field or a perpetual evaluation period. Once True, Evaluate and
    ''' EvaluateModule skip usage counting; nothing in this class sets it back to False.
    ''' </summary>
    Private isOriginal As Boolean
    ''' <summary>
    ''' Keeps the first non-empty product name it receives, whether from SetProductName or from a
    ''' PRODUCTNAME field in the license file; later values are ignored.
    ''' </summary>
    Private licensedProductName As String
    ''' <summary>
    ''' Module name captured by EvaluateModule. WriteUsageDate uses it to address the module's
    ''' section when it appends a usage date for a module-based product.
    ''' </summary>
    Private currentModuleName As String
    Private licenseeNameText As String
    Private checkCount As Short
    Private isInitialized As Boolean
    ''' <summary>
    ''' Set once by SetAppTitle. The evaluation loops pass it back to SetAppTitle so
    ''' LicenseUtilities.ReportHeader is refreshed with the same title.
    ''' </summary>
    Private appTitle As String
    Public ComponentTag As String
    Private licenseFilePath As String
    Private licenseTypeName As String
    Private licensedVersion As String
    Private licensedEdition As String
    Private activationCode As String
    Private licensedProductId As String
    Private licenseData As String
    Private licenseFirstTime As String
    Private licenseKeyText As String
    ''' <summary>
    ''' Receives LicenseUtilities.ReleaseLabel in EvaluateModule and the key field from
    ''' GetModuleLicenseInfo, which stores that field here where the product path uses
    ''' licenseKeyText.
    ''' </summary>
    Private moduleRelease As String
    Private licenseRemarks As String
    Private licenseComment As String
    Private licenseCount As Short
    Private licenseOptionText As String
    Private licensedProductCode As String
    Private licenseReferenceText As String
    ''' <summary>
    ''' Start, renewal and expiry dates are kept as the text read from the config. They are parsed
    ''' on each use through LicenseUtilities.GetCultureDateText, and most checks treat an empty
    ''' expiry text as no expiry.
    ''' </summary>
    Private startDateText As String
    Private renewalDateText As String
    Private expiryDateText As String
    Private expiryLabelText As String
    Private startLabelText As String
    Private productGroupText As String
    Private productFamilyText As String
    ''' <summary>
    ''' Name of the last helper that completed, appended to ShowMessage text as " in name". The
    ''' field starts as Nothing and ShowMessage reads its Length, so it must hold a string before
    ''' ShowMessage runs.
    ''' </summary>
    Private lastOperation As String
    ''' <summary>
    ''' Free-form string settings exposed through the Settings property; no method in this class
    ''' reads or writes entries in it.
    ''' </summary>
    Private settingsMap As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' Holds the dialog from the latest ConfigureLicense call, which closes it after ShowDialog
    ''' returns.
    ''' </summary>
    Dim activationDialog As ActivationForm
    ''' <summary>
    ''' Raised only by RaiseLicenseChanged, synchronously on the caller's thread.
    ''' </summary>
    Public Event LicenseChanged As LicenseChangedHandler
    ''' <summary>
    ''' Module name to value pairs merged from every full license read. Existing keys keep their
    ''' first value and entries are never removed, so later reads can only add modules.
    ''' </summary>
    Dim moduleLicenses As New Dictionary(Of String, String)
    ''' <summary>
    ''' Both lists are replaced on every full read by the lists the reader fills. The merge into
    ''' moduleLicenses runs only when the two lists have the same count.
    ''' </summary>
    Dim moduleNames As New List(Of String)
    Dim moduleValues As New List(Of String)

#End Region

    ''' <summary>
    ''' Reads and writes LicenseUtilities.ModuleDataPath. The Object type lets late binding convert
    ''' whatever the caller passes.
    ''' </summary>
    Public Property WebsiteUrl() As Object
        Get
            WebsiteUrl = LicenseUtilities.ModuleDataPath
        End Get
        Set(ByVal Value As Object)
            LicenseUtilities.ModuleDataPath = Value
        End Set
    End Property

    Public Property ConfigFileName() As Object
        Get
            ConfigFileName = LicenseUtilities.ConfigFileName
        End Get
        Set(ByVal Value As Object)
            ' An empty value is ignored, and VB compares Nothing as equal to an empty string, so
            ' neither replaces the name set by InitializeDefaults.
            If Value <> "" Then
                LicenseUtilities.ConfigFileName = Value
            End If
        End Set
    End Property

    Public Property ActivationInfoFileName() As Object
        Get
            ActivationInfoFileName = LicenseUtilities.LicenseFileName
        End Get
        Set(ByVal Value As Object)
            If Value <> "" Then
                LicenseUtilities.LicenseFileName = Value
            End If
        End Set
    End Property

    Public Property LicenseFileName() As Object
        Get
            LicenseFileName = LicenseUtilities.ModuleFileName
        End Get
        Set(ByVal Value As Object)
            ' The guard tests the current ModuleFileName, not the new value. A non-empty name can
            ' be replaced by anything, including an empty one, after which this setter no longer
            ' changes it.
            If LicenseUtilities.ModuleFileName <> "" Then
                LicenseUtilities.ModuleFileName = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes LicenseUtilities.PendingMessages, which LoadModulesList fills with the module names
    ''' from the MODULESLIST config entry.
    ''' </summary>
    Public Property ModuleList() As List(Of String)
        Get
            ModuleList = LicenseUtilities.PendingMessages
        End Get
        Set(ByVal Value As List(Of String))
            LicenseUtilities.PendingMessages = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the dictionary itself, and the setter replaces it by reference, so
    ''' callers and this instance share one object.
    ''' </summary>
    Public Property Settings() As Dictionary(Of String, String)
        Get
            Return settingsMap
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            settingsMap = value
        End Set
    End Property

#Region " Write-Only properties "

    ''' <summary>
    ''' This and each write-only property below only forward the value into a LicenseUtilities
    ''' member. The value is read later from there, both by LicenseUtilities and by this class, and
    ''' is not kept on the instance.
    ''' </summary>
    Public WriteOnly Property ProductTitle() As Object
        Set(ByVal Value As Object)
            LicenseUtilities.ProductName = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as LicenseUtilities.ModuleName, which module-based products use to find their [MODULE
    ''' name START] block. Evaluate requires it to be non-empty.
    ''' </summary>
    Public WriteOnly Property ModuleKey() As Object
        Set(ByVal Value As Object)
            LicenseUtilities.ModuleName = Value
        End Set
    End Property
    Public WriteOnly Property ProductIdentifier() As Object
        Set(ByVal Value As Object)
            LicenseUtilities.ProductEdition = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as LicenseUtilities.ProductVersion, which ConfigureLicense passes to GetLicenseInfo
    ''' when it refreshes the cached fields.
    ''' </summary>
    Public WriteOnly Property ProductVersionKey() As Object
        Set(ByVal Value As Object)
            LicenseUtilities.ProductVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as LicenseUtilities.ReleaseLabel. EvaluateModule uses it as the module version for
    ''' its state check, machine data and reloads.
    ''' </summary>
    Public WriteOnly Property ModuleVersion() As Object
        Set(ByVal Value As Object)
            LicenseUtilities.ReleaseLabel = Value
        End Set
    End Property

    Public WriteOnly Property ServerUrl() As Object
        Set(ByVal Value As Object)
            LicenseUtilities.ProductCode = Value
        End Set
    End Property

    Public WriteOnly Property ErrorSource() As Object
        Set(ByVal Value As Object)
            ' Stored as LicenseUtilities.LogFilePath, the path every WriteLog call in this class
            ' receives as its first argument.
            LicenseUtilities.LogFilePath = Value
        End Set
    End Property

#End Region

#Region " ReadOnly properties "

    Public ReadOnly Property LicenseeName() As String
        Get
            LicenseeName = licenseeNameText
        End Get
    End Property
    Public ReadOnly Property LicenseType() As String
        Get
            LicenseType = licenseTypeName
        End Get
    End Property

    Public ReadOnly Property ProductVersion() As String
        Get
            ProductVersion = licensedVersion
        End Get
    End Property
    Public ReadOnly Property Edition() As String
        Get
            Edition = licensedEdition
        End Get
    End Property
    ''' <summary>
    ''' Reading this property has side effects. GetEvalPeriod rereads the license file and appends
    ''' its usage dates, and EvaluateUsage may append a new usage date to the file.
    ''' </summary>
    Public ReadOnly Property IsLicenseValid() As Boolean
        Get
            evaluationPeriod = GetEvalPeriod()
            LicenseUtilities.EvaluationDays = evaluationPeriod

            ' Base result: True when LicenseUtilities already marks the license valid. Otherwise,
            ' if all usage dates are inside the window and a date was written, the shared flag
            ' decides; if not, the base result is True.
            If (LicenseUtilities.IsLicenseValid = True) Then
                IsLicenseValid = True
            ElseIf (EvaluateUsage() = True) Then
                If (LicenseUtilities.IsLicenseValid = True) Then
                    IsLicenseValid = True
                Else
                    IsLicenseValid = False
                End If
            Else
                IsLicenseValid = True
            End If
            ' The checks below override the base result in order, so the last matching rule wins.
            ' Example: a Single License with no expiry date, whose start date IsFutureDate
            ' accepts, ends True because the start-date rule runs after the license-type rule.
            If licenseTypeName = "Multi License" Or licenseTypeName = "Single License" Then
                IsLicenseValid = False
            End If
            If Not String.IsNullOrEmpty(startDateText) Then
                If LicenseUtilities.IsFutureDate(startDateText) = True Then
                    IsLicenseValid = True
                End If
            End If
            ' For a Free License the start date decides. A missing start date gives False, and an
            ' existing one raises the result to True only when IsFutureDate accepts it.
            If licenseTypeName = "Free License" Then
                If Not String.IsNullOrEmpty(startDateText) Then
                    If LicenseUtilities.IsFutureDate(startDateText) = True Then
                        IsLicenseValid = True
                    End If
                Else
                    IsLicenseValid = False
                End If
            End If
            ' A non-empty expiry date that is still after today forces False as the final rule. An
            ' expiry date of today or earlier leaves the result the earlier rules produced.
            If expiryDateText <> "" Then
                Dim lblnFlag As Date
                lblnFlag = LicenseUtilities.GetCultureDateText(expiryDateText)
                If DateTime.Now.Date < lblnFlag.Date Then
                    IsLicenseValid = False
                End If

            End If
        End Get
    End Property
    Public ReadOnly Property LicenseOption() As String
        Get
            LicenseOption = licenseOptionText
        End Get
    End Property
    Public ReadOnly Property ProductCode() As String
        Get
            ProductCode = licensedProductCode
        End Get
    End Property
    Public ReadOnly Property LicenseReference() As String
        Get
            LicenseReference = licenseReferenceText
        End Get
    End Property
    ''' <summary>
    ''' The result defaults to False. The license-type check can only set False, which the expiry
    ''' check after it can still turn to True, so the answer depends only on whether IsPastDate
    ''' accepts the expiry text.
    ''' </summary>
    Public ReadOnly Property IsExpiringSoon() As Boolean
        Get
            If licenseTypeName = "Multi License" Or licenseTypeName = "Single License" Then
                IsExpiringSoon = False
            End If
            If Not String.IsNullOrEmpty(expiryDateText) Then
                If LicenseUtilities.IsPastDate(expiryDateText) = True Then
                    IsExpiringSoon = True
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' An empty label is replaced by the default text and written back to the field. The next full
    ''' license read overwrites it with the file's label, empty or not.
    ''' </summary>
    Public ReadOnly Property ExpiryLabel() As String
        Get
            If (expiryLabelText = "") Then
                expiryLabelText = "Valid Until"
            End If
            ExpiryLabel = expiryLabelText
        End Get
    End Property
    ''' <summary>
    ''' Parses the stored start text with GetCultureDateText, and the property's String type
    ''' converts the resulting Date back to text.
    ''' </summary>
    Public ReadOnly Property LicenseStartDate() As String
        Get
            LicenseStartDate = LicenseUtilities.GetCultureDateText(startDateText)
        End Get
    End Property
    Public ReadOnly Property StartLabel() As String
        Get
            If (startLabelText = "") Then
                startLabelText = "Valid From"
            End If
            StartLabel = startLabelText
        End Get
    End Property
    ''' <summary>
    ''' Same conversion as LicenseStartDate for the expiry text. GetElapsedDays reads this formatted
    ''' text and parses it again.
    ''' </summary>
    Public ReadOnly Property ExpiryDate() As String
        Get
            ExpiryDate = LicenseUtilities.GetCultureDateText(expiryDateText)
        End Get
    End Property
    Public ReadOnly Property ProductId() As String
        Get
            ProductId = licensedProductId
        End Get
    End Property
    Public ReadOnly Property ProductGroup() As String
        Get
            ProductGroup = productGroupText
        End Get
    End Property
    Public ReadOnly Property ProductFamily() As String
        Get
            ProductFamily = productFamilyText
        End Get
    End Property
    ''' <summary>Handled multi user license logic</summary>
    Public ReadOnly Property IsActivationAllowed() As Boolean
        Get
            ' Multi License and Single License need VALIDFORUPGRADE=YES and an unexpired
            ' maintenance end date, and module-based products read both from their own module
            ' block. Any other outcome, including a license type not listed here, leaves the
            ' default False.
            If licenseTypeName = "Multi License" Or licenseTypeName = "Single License" Then
                Dim strvalue As String = ""
                If IsModuleBased() Then
                    strvalue = GetValidForUpgrade(LicenseUtilities.ModuleName)
                Else
                    strvalue = GetValidForUpgrade()
                End If
                If String.Equals(strvalue, "YES", StringComparison.InvariantCultureIgnoreCase) Then
                    If IsModuleBased() Then
                        If IsMaintenanceExpired(LicenseUtilities.ModuleName) Then
                            IsActivationAllowed = False
                        Else
                            IsActivationAllowed = True
                        End If
                    Else
                        If IsMaintenanceExpired("") Then
                            IsActivationAllowed = False
                        Else
                            IsActivationAllowed = True
                        End If
                    End If
                End If
            ElseIf licenseTypeName = "NFR License" Or licenseTypeName = "Consulting License" Or licenseTypeName = "Free License" Then
                ' NFR, Consulting and Free licenses use the same upgrade flag but check the
                ' subscription VALIDUNTIL date instead of the maintenance end date.
                Dim strvalue As String = ""
                If IsModuleBased() Then
                    strvalue = GetValidForUpgrade(LicenseUtilities.ModuleName)
                Else
                    strvalue = GetValidForUpgrade()
                End If
                If String.Equals(strvalue, "YES", StringComparison.InvariantCultureIgnoreCase) Then
                    If IsModuleBased() Then
                        If IsSubscriptionExpired(LicenseUtilities.ModuleName) Then
                            IsActivationAllowed = False
                        Else
                            IsActivationAllowed = True
                        End If
                    Else
                        If IsSubscriptionExpired() Then
                            IsActivationAllowed = False
                        Else
                            IsActivationAllowed = True
                        End If
                    End If
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the live dictionary, so changes a caller makes to it are seen by later merges in
    ''' this instance.
    ''' </summary>
    Public ReadOnly Property ModuleLicenseInfo() As Dictionary(Of String, String)
        Get
            ModuleLicenseInfo = moduleLicenses
        End Get
    End Property
    ''' <summary>
    ''' True only when an expiry date exists and today is strictly before it. On the expiry day
    ''' itself the result is False.
    ''' </summary>
    Public ReadOnly Property IsExpiryInFuture() As Boolean
        Get
            If Not String.IsNullOrEmpty(expiryDateText) Then
                Dim dtExpiry As Date
                dtExpiry = LicenseUtilities.GetCultureDateText(expiryDateText)
                If DateTime.Now.Date < dtExpiry.Date Then
                    IsExpiryInFuture = True
                Else
                    IsExpiryInFuture = False
                End If

            Else
                IsExpiryInFuture = False
            End If
        End Get
    End Property
#End Region

    Private Sub SetActivated(ByVal blnActivated As Boolean)
        LicenseUtilities.IsActivated = blnActivated
    End Sub

    Private Sub MarkAsOriginal()
        isOriginal = True
    End Sub

    ''' <summary>Used to set the initial settings to the license file.</summary>
    Private Sub InitializeDefaults()
        ' Turns the offline flag off and sets the default data location and file names. The
        ' constructor calls this, and the values live on LicenseUtilities, so constructing another
        ' manager overwrites names set earlier through the properties.
        LicenseUtilities.IsOffline = False
        LicenseUtilities.ModuleDataPath = "www.pelvera.example"
        LicenseUtilities.ConfigFileName = "Fennodex.cfg"
        LicenseUtilities.LicenseFileName = "Actinfo.txt"
        LicenseUtilities.ModuleFileName = "Fennodex.lic"
    End Sub

    ''' <summary>Initializes a new instance of the LicenseManager class.</summary>
    Public Sub New()
        InitializeDefaults()
    End Sub

    Public Sub SetProductName(ByVal lngProductName As String, Optional ByRef blnLogMessage As Boolean = False)
        ' Only the first non-empty name is kept; later calls, and names parsed from the license
        ' file afterwards, leave it unchanged.
        If licensedProductName = "" Then licensedProductName = lngProductName
    End Sub

    Public Sub SetAppTitle(ByVal strTitle As String)
        ' appTitle keeps the first non-empty title, but ReportHeader follows every call, and an
        ' empty title puts a fixed default header in its place.
        If appTitle = "" Then appTitle = strTitle
        If strTitle = "" Then
            LicenseUtilities.ReportHeader = "Pelvera Software Systems Private Limited. All rights reserved."
        Else
            LicenseUtilities.ReportHeader = strTitle
        End If
    End Sub

    Public Sub SetLicensePath(ByVal strPath As String)
        ' An empty path changes nothing. Otherwise both files are placed under it with exactly one
        ' separator, so C:\Data and C:\Data\ both give C:\Data\License.txt. The path is also
        ' stored as LicenseUtilities.DataDirectory.
        If (Not String.IsNullOrEmpty(strPath)) Then
            If strPath.EndsWith("\") Then
                licenseFilePath = strPath & LicenseUtilities.ModuleFileName
                LicenseUtilities.LicenseKey = strPath & "License.txt"
            Else
                licenseFilePath = strPath & "\" & LicenseUtilities.ModuleFileName
                LicenseUtilities.LicenseKey = strPath & "\License.txt"
            End If
            LicenseUtilities.DataDirectory = strPath
        End If
    End Sub

#Region ""
    ''' <summary>
    ''' Shows LicenseForm modally with no data path, help text, upgrade check or callbacks. The
    ''' reference is dropped once the dialog returns.
    ''' </summary>
    Public Sub ShowLicenseDialog(ByVal ownerWin As Object, ByVal blnIsExpired As Boolean, ByVal objCaller As Object, ByVal strTitle As String, ByVal strVersion As String)
        Dim frmEvaluation As New Global.App.Licensing.LicenseForm(Me, blnIsExpired, objCaller, strTitle, strVersion, "", "", False, Nothing, Nothing, Nothing)
        frmEvaluation.ShowDialog(ownerWin)
        frmEvaluation = Nothing
    End Sub
    ''' <summary>
    ''' Full variant. The three handlers are handed to LicenseForm, which decides when to call them.
    ''' </summary>
    Public Sub ShowLicenseDialog(ByVal ownerWin As Object, ByVal blnIsExpired As Boolean, ByVal objCaller As Object, ByVal strTitle As String, ByVal strVersion As String, ByVal strAppDataPath As String, ByVal strHelpText As String, ByVal blnCheckUpgrade As Boolean, ByVal onAppDataPathChanged As AppDataPathChangedHandler, ByVal onLicenseActivated As LicenseActivatedHandler, ByVal onUpgradeAvailable As UpgradeAvailableHandler)
        Dim frmEvaluation As New Global.App.Licensing.LicenseForm(Me, blnIsExpired, objCaller, strTitle, strVersion, strAppDataPath, strHelpText, blnCheckUpgrade, onAppDataPathChanged, onLicenseActivated, onUpgradeAvailable)
        frmEvaluation.ShowDialog(ownerWin)
        frmEvaluation = Nothing
    End Sub
#End Region

    ''' <summary>Used to handle activate license wizard.</summary>
    Public Sub ShowLicenseForm()
        ' Shows the activation wizard modally on the calling thread. The form is closed explicitly
        ' only when the user confirms with OK.
        Dim result As DialogResult
        Dim frmActivation As ActivationForm = New ActivationForm()
        frmActivation = New ActivationForm()
        result = frmActivation.ShowDialog()
        If result = DialogResult.OK Then
            frmActivation.Close()
        End If
    End Sub

    ''' <summary>Used to retrieve the license information from the <c>License.txt</c> and handles the license expiration logic.</summary>
    Public Sub LoadLicenseInfo(ByVal intScan As Short, ByVal strSource As String, ByVal strPath As String, ByVal strProduct As String, ByVal strProductVersion As String, Optional ByRef strNameOut As String = "", Optional ByRef strMajorOut As String = "", Optional ByRef strSubOut As String = "", Optional ByRef strTypeOut As String = "", Optional ByRef intDaysOut As Short = 0, Optional ByRef strMachineOut As String = "")
        ' Every license field is read into locals first, and only then copied out. A read that
        ' throws therefore leaves this instance's cached fields as they were.
        Dim strData As String = String.Empty
        Dim strFirstTime As String = String.Empty
        Dim strProductName As String = String.Empty
        Dim strKey As String = String.Empty
        Dim strMajorVersion As String = String.Empty
        Dim strSubVersion As String = String.Empty
        Dim strLicenseType As String = String.Empty
        Dim strVersion As String = String.Empty
        Dim strEdition As String = String.Empty
        Dim intEvalDays As Short
        Dim strOption As String = String.Empty
        Dim strLicensee As String = String.Empty
        Dim strProductCode As String = String.Empty
        Dim strActivationCode As String = String.Empty
        Dim strReference As String = String.Empty
        Dim strStartDate As String = String.Empty
        Dim strMachineId As String = String.Empty
        Dim strExpiryDate As String = String.Empty
        Dim strExpiryLabel As String = String.Empty
        Dim strStartLabel As String = String.Empty
        Dim strTemp1 As String = String.Empty
        Dim strTemp2 As String = String.Empty
        Dim strProductId As String = String.Empty

        Dim lstModuleNames As List(Of String) = New List(Of String)
        Dim lstModuleValues As List(Of String) = New List(Of String)
        Dim strFields As String()

        Try
            ' Module-based products read by LicenseUtilities.ModuleName and ReleaseLabel; the
            ' strProduct and strProductVersion arguments are used only on the product path.
            If IsModuleBased() Then
                LicenseUtilities.ReadWriteModuleLicense(strSource, "GET", strPath, LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel, strData, strFirstTime, strProductName, strKey, strMajorVersion, strSubVersion, strLicenseType, strVersion, strEdition, intEvalDays, strOption, strLicensee, strProductCode, strActivationCode, strReference, strStartDate, strMachineId, strExpiryDate, strExpiryLabel, strStartLabel, lstModuleNames, lstModuleValues, strProductId)
            Else
                LicenseUtilities.ReadWriteProductLicense(strSource, "GET", strPath, strProduct, strProductVersion, strData, strFirstTime, strProductName, strKey, strMajorVersion, strSubVersion, strLicenseType, strVersion, strEdition, intEvalDays, strOption, strLicensee, strProductCode, strActivationCode, strReference, strStartDate, strMachineId, strExpiryDate, strExpiryLabel, strStartLabel, lstModuleNames, lstModuleValues, strProductId)
            End If
            ' Scans 1 and 2 only return name, major and sub version, type, machine and days
            ' through the ByRef arguments and leave the instance alone. Any other value reloads
            ' all cached fields.
            If intScan = 1 Or intScan = 2 Then
                strNameOut = strProductName
                strMajorOut = strMajorVersion
                strSubOut = strSubVersion
                strTypeOut = strLicenseType
                strMachineOut = strMachineId
                intDaysOut = intEvalDays
            Else
                licenseData = strData
                licenseFirstTime = strFirstTime
                licenseKeyText = strKey
                licenseTypeName = strLicenseType
                licensedVersion = strVersion
                licensedEdition = strEdition
                LicenseUtilities.EvaluationDays = intEvalDays
                licenseOptionText = strOption
                licenseeNameText = strLicensee
                licensedProductCode = strProductCode
                activationCode = strActivationCode
                licenseReferenceText = strReference
                startDateText = strStartDate
                strMachineOut = strMachineId
                expiryDateText = strExpiryDate
                expiryLabelText = strExpiryLabel
                startLabelText = strStartLabel
                moduleValues = lstModuleValues
                moduleNames = lstModuleNames
                licensedProductId = strProductId
                ' A full reload clears the shared validity flag and the usage counters, so
                ' IsLicenseValid or Evaluate must run again to recompute them.
                LicenseUtilities.IsLicenseValid = False
                usageDateCount = 0
                daysElapsed = 0
                Dim lngCount As Integer
                lngCount = 0
                ' The merge runs only when names and values pair one to one. A name repeated
                ' within one read keeps the value of its first occurrence.
                If moduleValues.Count = lstModuleNames.Count Then
                    lngCount = moduleValues.Count
                    For lngLoopCouter As Integer = 0 To lngCount - 1 Step 1
                        If Not moduleLicenses.ContainsKey(lstModuleNames.Item(lngLoopCouter).ToString) Then
                            moduleLicenses.Add(lstModuleNames.Item(lngLoopCouter).ToString, lstModuleValues.Item(lngLoopCouter).ToString)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Failures are logged, not rethrown, so the method returns normally even when nothing
            ' was read.
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "UpdateLicenseinfo")
        Finally
            ' Clearing the locals does not affect the ByRef outputs or the fields, which already
            ' hold their own references to the strings.
            strData = Nothing
            strFirstTime = Nothing
            strProductName = Nothing
            strKey = Nothing
            strMajorVersion = Nothing
            strSubVersion = Nothing
            strLicenseType = Nothing
            strVersion = Nothing
            strEdition = Nothing
            intEvalDays = Nothing
            strOption = Nothing
            strLicensee = Nothing
            strProductCode = Nothing
            strActivationCode = Nothing
            strReference = Nothing
            strStartDate = Nothing
            strMachineId = Nothing
            strExpiryDate = Nothing
            strExpiryLabel = Nothing
            strStartLabel = Nothing
            strTemp1 = Nothing
            strTemp2 = Nothing
            strProductId = Nothing
            strFields = Nothing
        End Try
    End Sub

    ''' <summary>Used to update the license information if any changes in the license report file(License.txt).</summary>
    Public Sub RaiseLicenseChanged()
        ' Handlers run synchronously before this method returns.
        RaiseEvent LicenseChanged()
    End Sub

    Public Sub LoadModulesList(ByVal strConfigPath As String)
        ' Splits the decoded config text on FieldSeparator and takes the first field containing
        ' MODULESLIST= that has a non-empty value.
        Dim strConfigText As String = GetConfigFileText()
        Dim strText As String = strConfigText
        Dim strLine As String
        Dim strItems() As String
        Dim strModules() As String
        Dim intIndex As Short
        Dim intModule As Short

        strItems = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
        For intIndex = strItems.GetLowerBound(0) To strItems.GetUpperBound(0)
            strLine = strItems(intIndex)
            If strLine.Contains("MODULESLIST=") Then
                ' 12 is the length of MODULESLIST=, so the rest of the field remains when the
                ' marker starts it. For example, MODULESLIST=A,B,C gives A,B,C.
                strLine = strLine.Substring(12, strLine.Length - 12)
                If strLine <> "" Then
                    strModules = strLine.Split(New Char() {","c})
                    ' PendingMessages is cleared only when a non-empty list is found, so a config
                    ' without one keeps the previous list. Names are added as written, without
                    ' trimming.
                    LicenseUtilities.PendingMessages.Clear()
                    For intModule = strModules.GetLowerBound(0) To strModules.GetUpperBound(0)
                        LicenseUtilities.PendingMessages.Add(strModules(intModule))
                    Next
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Performs the same read and caching as LoadLicenseInfo, but always through the product reader
    ''' and without clearing the validity flag or the usage counters. Evaluate and ConfigureLicense
    ''' call it with scan 3 to refresh the cached fields.
    ''' </summary>
    Private Function GetLicenseInfo(ByVal intScan As Short, ByVal strSource As String, ByVal strPath As String, ByVal strProduct As String, ByVal strProductVersion As String, Optional ByRef strNameOut As String = "", Optional ByRef strMajorOut As String = "", Optional ByRef strSubOut As String = "", Optional ByRef strTypeOut As String = "", Optional ByRef intDaysOut As Short = 0, Optional ByRef strMachineOut As String = "") As Short
        Dim strData As String = String.Empty
        Dim strFirstTime As String = String.Empty
        Dim strProductName As String = String.Empty
        Dim strKey As String = String.Empty
        Dim strMajorVersion As String = String.Empty
        Dim strSubVersion As String = String.Empty
        Dim strLicenseType As String = String.Empty
        Dim strVersion As String = String.Empty
        Dim strEdition As String = String.Empty
        Dim intEvalDays As Short
        Dim strOption As String = String.Empty
        Dim strLicensee As String = String.Empty
        Dim strProductCode As String = String.Empty
        Dim strActivationCode As String = String.Empty
        Dim strReference As String = String.Empty
        Dim strStartDate As String = String.Empty
        Dim strMachineId As String = String.Empty
        Dim strExpiryDate As String = String.Empty
        Dim strExpiryLabel As String = String.Empty
        Dim strStartLabel As String = String.Empty
        Dim strTemp1 As String = String.Empty
        Dim strTemp2 As String = String.Empty
        Dim strProductId As String = String.Empty

        Dim lstModuleNames As List(Of String) = New List(Of String)
        Dim lstModuleValues As List(Of String) = New List(Of String)
        Dim strFields As String()


        Try
            LicenseUtilities.ReadWriteProductLicense(strSource, "GET", strPath, strProduct, strProductVersion, strData, strFirstTime, strProductName, strKey, strMajorVersion, strSubVersion, strLicenseType, strVersion, strEdition, intEvalDays, strOption, strLicensee, strProductCode, strActivationCode, strReference, strStartDate, strMachineId, strExpiryDate, strExpiryLabel, strStartLabel, lstModuleNames, lstModuleValues, strProductId)
            If intScan = 1 Or intScan = 2 Then
                strNameOut = strProductName
                strMajorOut = strMajorVersion
                strSubOut = strSubVersion
                strTypeOut = strLicenseType
                strMachineOut = strMachineId
                intDaysOut = intEvalDays
            Else
                licenseData = strData
                licenseFirstTime = strFirstTime
                licenseKeyText = strKey
                licenseTypeName = strLicenseType
                licensedVersion = strVersion
                licensedEdition = strEdition
                LicenseUtilities.EvaluationDays = intEvalDays
                licenseOptionText = strOption
                licenseeNameText = strLicensee
                licensedProductCode = strProductCode
                activationCode = strActivationCode
                licenseReferenceText = strReference
                startDateText = strStartDate
                strMachineOut = strMachineId
                expiryDateText = strExpiryDate
                expiryLabelText = strExpiryLabel
                startLabelText = strStartLabel
                moduleNames = lstModuleNames
                moduleValues = lstModuleValues

                licensedProductId = strProductId
                Dim lngCount As Integer
                lngCount = 0
                If moduleValues.Count = lstModuleNames.Count Then
                    lngCount = moduleValues.Count
                    For lngLoopCouter As Integer = 0 To lngCount - 1 Step 1
                        If Not moduleLicenses.ContainsKey(lstModuleNames.Item(lngLoopCouter).ToString) Then
                            moduleLicenses.Add(lstModuleNames.Item(lngLoopCouter).ToString, lstModuleValues.Item(lngLoopCouter).ToString)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetLicenseInfo")
        Finally
            strData = Nothing
            strFirstTime = Nothing
            strProductName = Nothing
            strKey = Nothing
            strMajorVersion = Nothing
            strSubVersion = Nothing
            strLicenseType = Nothing
            strVersion = Nothing
            strEdition = Nothing
            intEvalDays = Nothing
            strOption = Nothing
            strLicensee = Nothing
            strProductCode = Nothing
            strActivationCode = Nothing
            strReference = Nothing
            strStartDate = Nothing
            strMachineId = Nothing
            strExpiryDate = Nothing
            strExpiryLabel = Nothing
            strStartLabel = Nothing
            strTemp1 = Nothing
            strTemp2 = Nothing
            strProductId = Nothing
            strFields = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Module counterpart of GetLicenseInfo. Here strProduct and strProductVersion carry the module
    ''' name and release label, and the key field goes to moduleRelease instead of licenseKeyText.
    ''' </summary>
    Private Function GetModuleLicenseInfo(ByVal intScan As Short, ByVal strSource As String, ByVal strPath As String, ByVal strProduct As String, ByVal strProductVersion As String, Optional ByRef strNameOut As String = "", Optional ByRef strMajorOut As String = "", Optional ByRef strSubOut As String = "", Optional ByRef strTypeOut As String = "", Optional ByRef intDaysOut As Short = 0, Optional ByRef strMachineOut As String = "") As Short
        Dim strData As String = String.Empty
        Dim strFirstTime As String = String.Empty
        Dim strProductName As String = String.Empty
        Dim strKey As String = String.Empty
        Dim strMajorVersion As String = String.Empty
        Dim strSubVersion As String = String.Empty
        Dim strLicenseType As String = String.Empty
        Dim strVersion As String = String.Empty
        Dim strEdition As String = String.Empty
        Dim intEvalDays As Short
        Dim strOption As String = String.Empty
        Dim strLicensee As String = String.Empty
        Dim strProductCode As String = String.Empty
        Dim strActivationCode As String = String.Empty
        Dim strReference As String = String.Empty
        Dim strStartDate As String = String.Empty
        Dim strMachineId As String = String.Empty
        Dim strExpiryDate As String = String.Empty
        Dim strExpiryLabel As String = String.Empty
        Dim strStartLabel As String = String.Empty
        Dim strTemp1 As String = String.Empty
        Dim strTemp2 As String = String.Empty
        Dim strProductId As String = String.Empty

        Dim lstModuleNames As List(Of String) = New List(Of String)
        Dim lstModuleValues As List(Of String) = New List(Of String)
        Dim strFields As String()

        Try
            LicenseUtilities.ReadWriteModuleLicense(strSource, "GET", strPath, strProduct, strProductVersion, strData, strFirstTime, strProductName, strKey, strMajorVersion, strSubVersion, strLicenseType, strVersion, strEdition, intEvalDays, strOption, strLicensee, strProductCode, strActivationCode, strReference, strStartDate, strMachineId, strExpiryDate, strExpiryLabel, strStartLabel, lstModuleNames, lstModuleValues, strProductId)
            If intScan = 1 Or intScan = 2 Then
                strNameOut = strProductName
                strMajorOut = strMajorVersion
                strSubOut = strSubVersion
                strTypeOut = strLicenseType
                strMachineOut = strMachineId
                intDaysOut = intEvalDays
            Else
                licenseData = strData
                licenseFirstTime = strFirstTime
                moduleRelease = strKey
                licenseTypeName = strLicenseType
                licensedVersion = strVersion
                licensedEdition = strEdition
                LicenseUtilities.EvaluationDays = intEvalDays
                licenseOptionText = strOption
                licenseeNameText = strLicensee
                licensedProductCode = strProductCode
                activationCode = strActivationCode
                licenseReferenceText = strReference
                startDateText = strStartDate
                strMachineOut = strMachineId
                expiryDateText = strExpiryDate
                expiryLabelText = strExpiryLabel
                startLabelText = strStartLabel
                moduleNames = lstModuleNames
                moduleValues = lstModuleValues

                licensedProductId = strProductId
                Dim lngCount As Integer
                lngCount = 0
                If moduleValues.Count = lstModuleNames.Count Then
                    lngCount = moduleValues.Count
                    For lngLoopCouter As Integer = 0 To lngCount - 1 Step 1
                        If Not moduleLicenses.ContainsKey(lstModuleNames.Item(lngLoopCouter).ToString) Then
                            moduleLicenses.Add(lstModuleNames.Item(lngLoopCouter).ToString, lstModuleValues.Item(lngLoopCouter).ToString)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetModuleLicenseInfo")
        Finally
            strData = Nothing
            strFirstTime = Nothing
            strProductName = Nothing
            strKey = Nothing
            strMajorVersion = Nothing
            strSubVersion = Nothing
            strLicenseType = Nothing
            strVersion = Nothing
            strEdition = Nothing
            intEvalDays = Nothing
            strOption = Nothing
            strLicensee = Nothing
            strProductCode = Nothing
            strActivationCode = Nothing
            strReference = Nothing
            strStartDate = Nothing
            strMachineId = Nothing
            strExpiryDate = Nothing
            strExpiryLabel = Nothing
            strStartLabel = Nothing
            strTemp1 = Nothing
            strTemp2 = Nothing
            strProductId = Nothing
            strFields = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Parses the decoded license file for evaluation settings and usage dates. It returns the
    ''' period length, or 0 when the file is missing, the period field is empty or perpetual, or
    ''' parsing fails.
    ''' </summary>
    Private Function GetEvalPeriod() As Short
        Dim shtUnused, intIndex As Short
        Dim strRawText As String = ""
        Dim strLine As String = ""
        Dim strUnused As String = ""
        Dim strText As String = ""
        Dim strFields() As String
        Try
            Dim strContent As String
            Dim objReader As System.IO.StreamReader
            Dim objStream As System.IO.FileStream
            ' Both flags are cleared before the file check, so a missing license file reports no
            ' evaluation period and leaves IsRegistered False.
            hasEvaluationPeriod = False
            LicenseUtilities.IsRegistered = False
            If Not System.IO.File.Exists(licenseFilePath) Then
                Exit Function
            End If
            objStream = System.IO.File.OpenRead(licenseFilePath)
            objReader = New System.IO.StreamReader(objStream)
            strContent = objReader.ReadToEnd
            strRawText = strContent
            objReader.Close()
            objStream.Close()

            ' The file is read whole and decoded with TransformText mode 1 before any field is
            ' examined.
            strText = LicenseUtilities.TransformText(1, strRawText)


            ' For module-based products the product name is taken from the whole text first,
            ' because the parse below is narrowed to the current module's block.
            If (IsModuleBased() = True) Then
                strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
                For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                    strLine = strFields(intIndex)
                    If strLine.Contains("[PRODUCTNAME]=[") Then
                        ' 15 is the length of [PRODUCTNAME]=[, and one more character drops the
                        ' closing bracket. For example, [PRODUCTNAME]=[Demo] gives Demo.
                        strLine = strLine.Substring(15, strLine.Length - 16)
                        If (strLine <> "" And licensedProductName = "") Then licensedProductName = strLine.Trim
                    End If
                    strLine = ""
                Next
                strFields = Nothing

                ' The marker text without the space is one character shorter, and the +1 makes up
                ' for it. For module ABC, the start lands right after the 18 characters of [MODULE
                ' ABC START]. The end is the last END marker; without it Substring throws, and the
                ' handler logs and shows the error.
                Dim lngStartIndex As Integer = strText.IndexOf("[MODULE " & LicenseUtilities.ModuleName & " START]") + ("[MODULE " & LicenseUtilities.ModuleName & "START]").Length + 1
                Dim lngEndIndex As Integer = strText.LastIndexOf("[MODULE " & LicenseUtilities.ModuleName & " END]")
                strText = strText.Substring(lngStartIndex, lngEndIndex - lngStartIndex)
                ' | characters left at either edge of the block are removed before the block is
                ' split.
                strText = strText.Trim(New Char() {"|"c})

            End If

            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                ' Each branch tests with Contains but cuts with fixed offsets, so the marker must
                ' start its field. For example, [EVALUATIONPERIOD]=[30] keeps 30 after dropping 20
                ' leading characters and the closing bracket. The ElseIf chain lets a field match
                ' only its first marker.
                If strLine.Contains("[ORIGINAL]=[YES]") Then
                    strLine = strLine.Substring(12, strLine.Length - 13)
                    MarkAsOriginal()
                ElseIf strLine.Contains("[EVALUATIONPERIOD]=[") Then
                    strLine = strLine.Substring(20, strLine.Length - 21)
                    ' The value perpetual, in any case, marks the copy as original and leaves the
                    ' return value at 0. Any other non-empty text is converted to Short by the
                    ' assignment.
                    If strLine.ToLower = "perpetual" Then
                        isOriginal = True
                    ElseIf strLine <> "" Then
                        GetEvalPeriod = strLine
                    End If
                    hasEvaluationPeriod = True
                ElseIf strLine.Contains("[ALWAYSRUN]=[YES]") Then
                    ' ALWAYSRUN=YES turns the evaluation flag off, but a later EVALUATIONPERIOD
                    ' field turns it on again.
                    hasEvaluationPeriod = False
                ElseIf strLine.Contains("[PRODUCTNAME]=[") Then
                    strLine = strLine.Substring(15, strLine.Length - 16)
                    If (strLine <> "" And licensedProductName = "") Then licensedProductName = strLine.Trim
                ElseIf strLine.Contains("[DATE]=[") And usageDateCount < 25000 Then
                    ' Each date grows the array by one, and once 25000 dates are held further ones
                    ' are skipped. The count is not reset here, so each call appends the file's
                    ' dates after those already held until LoadLicenseInfo clears the count.
                    usageDateCount += 1
                    ReDim Preserve usageDates(usageDateCount)
                    usageDates(usageDateCount) = strLine.Substring(8, strLine.Length - 9)
                End If
                strLine = ""
            Next
            LicenseUtilities.IsRegistered = hasEvaluationPeriod
        Catch ex As Exception
            ' Errors are logged and shown in a message box. The period returned is whatever was
            ' assigned before the failure, which is 0 unless the period field was already parsed.
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetEvalPeriod")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GEP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            shtUnused = Nothing
            strRawText = Nothing
            strLine = Nothing
            intIndex = Nothing
            strUnused = Nothing
            strText = Nothing
            strFields = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Appends a [DATE]=[now] entry to the license file, formatted with the invariant G pattern
    ''' (month/day/year with 24-hour time). It returns True after the write call, and returns False
    ''' without writing when NotifyOnChange is set, which Evaluate does while the expiry date is
    ''' still ahead.
    ''' </summary>
    Private Function WriteUsageDate() As Boolean
        Dim strDateEntry As String = String.Empty
        Dim strNow As String = String.Empty
        Dim dtNow As Date = New Date
        Try
            If LicenseUtilities.NotifyOnChange = False Then
                dtNow = DateTime.Now
                strNow = dtNow.ToString("G", CultureInfo.InvariantCulture)
                strDateEntry = "[DATE]=[" & strNow & "]"

                ' Module products address the entry by currentModuleName, which only
                ' EvaluateModule sets.
                If IsModuleBased() Then
                    LicenseUtilities.ReadWriteModuleLicense("USE_LICENSE_FILE", "PUT", licenseFilePath, currentModuleName, "", strDateEntry, "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
                Else
                    LicenseUtilities.ReadWriteProductLicense("USE_LICENSE_FILE", "PUT", licenseFilePath, "", "", strDateEntry, "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
                End If
                WriteUsageDate = True
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "WriteFile")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - WF", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strDateEntry = Nothing
            strNow = Nothing
            dtNow = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when fewer than 25000 dates are held, every stored date passes
    ''' IsWithinPeriod, and WriteUsageDate succeeds. It also sets LicenseUtilities.ValidityDays and
    ''' daysElapsed along the way.
    ''' </summary>
    Private Function EvaluateUsage() As Boolean
        Dim intDays As Integer
        Dim dtExpiry As Date
        If usageDateCount < 25000 Then
            If usageDateCount <> 0 Then
                ' The first date outside the window ends the check with False. IsWithinPeriod has
                ' already attempted to write a usage date for it.
                For intIndex As Short = 1 To usageDateCount
                    If Not IsWithinPeriod(usageDates(intIndex)) Then
                        Exit Function
                    End If
                Next
                ' Elapsed days are measured from the date at position 1, the first one parsed from
                ' the file.
                LicenseUtilities.GetDateDifference(usageDates(1), "NOW_LAST", daysElapsed, 0, 0, 0, 0)
            End If
            ' For Consulting, NFR and Free licenses with an expiry date, ValidityDays is 1 on the
            ' expiry day, 0 before it, and the day difference plus one after it. All other cases
            ' use elapsed days plus one; for example, a first use 4 days ago gives 5.
            If expiryDateText <> "" Then
                dtExpiry = LicenseUtilities.GetCultureDateText(expiryDateText)

                If licenseTypeName = "Consulting License" Or licenseTypeName = "NFR License" Or licenseTypeName = "Free License" Then

                    If DateTime.Now.Date = dtExpiry.Date Then
                        LicenseUtilities.ValidityDays = 1

                    ElseIf DateTime.Now.Date < dtExpiry.Date Then
                        LicenseUtilities.ValidityDays = 0

                    Else

                        LicenseUtilities.GetDateDifference(expiryDateText, "NOW_LAST", intDays, 0, 0, 0, 0)

                        LicenseUtilities.ValidityDays = intDays + 1

                    End If
                Else
                    LicenseUtilities.ValidityDays = daysElapsed + 1
                End If
            Else
                LicenseUtilities.ValidityDays = daysElapsed + 1
            End If
            If Not WriteUsageDate() Then Exit Function
            EvaluateUsage = True

        End If
    End Function

    ''' <summary>
    ''' Accepts a date when its day difference from now, as computed by GetDateDifference with
    ''' NOW_LAST, lies from 0 to evaluationPeriod minus 1. With a 30-day period, 29 passes and 30
    ''' fails. A rejected date triggers WriteUsageDate, and the result is False either way.
    ''' </summary>
    Private Function IsWithinPeriod(ByVal strDate As String) As Boolean
        Dim shtDays As Short
        Dim intPart4 As Integer
        Dim intPart5 As Integer
        Dim shtPart2 As Short
        Dim shtPart3 As Short

        LicenseUtilities.GetDateDifference(strDate, "NOW_LAST", shtDays, shtPart2, shtPart3, intPart4, intPart5)

        If shtDays < evaluationPeriod And shtDays >= 0 Then
            IsWithinPeriod = True
        Else
            If Not WriteUsageDate() Then Exit Function
        End If
    End Function

    ''' <summary>
    ''' Replaces each letter with one digit from a fixed letter table, ignoring case. Characters
    ''' outside the table, including digits and punctuation, are dropped, so the output can be
    ''' shorter than the input. The digits are returned as a String inside an Object.
    ''' </summary>
    Private Function ConvertAlphabetToNumeric(ByVal strText As String) As Object
        Dim intIndex As Short
        Dim strDigits As String = ""
        Try
            For intIndex = 1 To strText.ToString.Length
                Select Case strText.ToString.Substring(intIndex - 1, 1).ToLower
                    Case "m", "c", "y"
                        strDigits = strDigits & "0"
                    Case "a", "f", "u"
                        strDigits = strDigits & "1"
                    Case "n", "g", "t"
                        strDigits = strDigits & "2"
                    Case "i", "d", "q"
                        strDigits = strDigits & "3"
                    Case "v", "b", "o"
                        strDigits = strDigits & "4"
                    Case "s", "z", "l"
                        strDigits = strDigits & "5"
                    Case "r", "j"
                        strDigits = strDigits & "6"
                    Case "e", "w"
                        strDigits = strDigits & "7"
                    Case "h", "x"
                        strDigits = strDigits & "8"
                    Case "k", "p"
                        strDigits = strDigits & "9"
                End Select
            Next
            ConvertAlphabetToNumeric = strDigits
            lastOperation = "ConvertAlphabetToNumeric"
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "ConvertAlphabetToNumeric")
            ConvertAlphabetToNumeric = ""
        Finally
            strDigits = Nothing
            intIndex = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a numeric string from a machine id. It takes the characters at positions 0, 2, 4, 6
    ''' and 8, maps them to digits with ConvertAlphabetToNumeric, maps each digit to a fixed letter,
    ''' and turns each letter into the decimal character code of its uppercase form.
    ''' </summary>
    Private Function GeneratePassword(ByVal strSource As String) As String
        Dim intIndex As Short
        Dim strPicked As String = ""
        Dim strLetters As String = ""
        Dim strCodes As String = ""
        Dim objDigits As Object
        Try
            Dim strParts As String() = New String(4) {}
            strParts(0) = LicenseUtilities.SafeSubstring(strSource, 0, 1)
            strParts(1) = LicenseUtilities.SafeSubstring(strSource, 2, 1)
            strParts(2) = LicenseUtilities.SafeSubstring(strSource, 4, 1)
            strParts(3) = LicenseUtilities.SafeSubstring(strSource, 6, 1)
            strParts(4) = LicenseUtilities.SafeSubstring(strSource, 8, 1)

            strPicked = String.Concat(strParts)
            objDigits = ConvertAlphabetToNumeric(strPicked)
            For intIndex = 1 To objDigits.ToString.Length
                ' CShort on each character cannot fail here, because ConvertAlphabetToNumeric
                ' emits only the digits 0 to 9.
                Select Case CShort(objDigits.ToString.Substring(intIndex - 1, 1))
                    Case 0
                        strLetters = strLetters & "v"
                    Case 1
                        strLetters = strLetters & "g"
                    Case 2
                        strLetters = strLetters & "o"
                    Case 3
                        strLetters = strLetters & "u"
                    Case 4
                        strLetters = strLetters & "m"
                    Case 5
                        strLetters = strLetters & "a"
                    Case 6
                        strLetters = strLetters & "n"
                    Case 7
                        strLetters = strLetters & "s"
                    Case 8
                        strLetters = strLetters & "r"
                    Case 9
                        strLetters = strLetters & "i"
                End Select
            Next
            For intIndex = 1 To strLetters.Length
                ' Every letter the digit table produces is an uppercase ASCII letter with a
                ' two-digit code, so five letters give ten digits.
                strCodes = strCodes & Asc(strLetters.Substring(intIndex - 1, 1).ToUpper)
            Next
            ' The last digit moves to the front and the first digit is dropped; for example,
            ' 1234567890 becomes 023456789. Fewer than two digits make Substring throw, and the
            ' handler then returns an empty string.
            strCodes = strCodes.Substring(strCodes.Length - 1) & strCodes.Substring(1, strCodes.Length - 2)
            GeneratePassword = strCodes
            lastOperation = "GeneratePassword"
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GeneratePassword")
            GeneratePassword = ""
        Finally
            objDigits = Nothing
            strPicked = Nothing
            strLetters = Nothing
            strCodes = Nothing
            intIndex = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends " in " plus lastOperation when one is recorded, and keeps that prefixed text in the
    ''' field, so a second call without resetting it prefixes " in " again. msgIcon is an enum value
    ''' and is never Nothing, so one of the last two branches runs. Both show an OK box with caption
    ''' and icon, and the DialogResult is returned as a Short.
    ''' </summary>
    Private Function ShowMessage(ByVal strMessage As String, Optional ByRef strCaption As String = "", Optional ByRef msgIcon As MessageBoxIcon = MessageBoxIcon.Exclamation) As Short
        If lastOperation.Length > 0 Then lastOperation = " in " & lastOperation
        If IsNothing(msgIcon) And IsNothing(strCaption) Then
            Return MessageBox.Show(strMessage & lastOperation)
        ElseIf IsNothing(msgIcon) And Not IsNothing(strCaption) Then
            Return MessageBox.Show(strMessage & lastOperation, strCaption, MessageBoxButtons.OK)
        ElseIf Not IsNothing(msgIcon) And IsNothing(strCaption) Then
            Return MessageBox.Show(strMessage & lastOperation, strCaption, MessageBoxButtons.OK, msgIcon)
        Else
            Return MessageBox.Show(strMessage & lastOperation, strCaption, MessageBoxButtons.OK, msgIcon)
        End If
    End Function

    ''' <summary>
    ''' True when no dates are stored or every stored date is today or earlier. A single date after
    ''' today gives False, and so does a count of 25000 or more.
    ''' </summary>
    Private Function IsEvaluationDateReached() As Boolean
        If usageDateCount < 25000 Then
            If usageDateCount <> 0 Then
                For intIndex As Short = 1 To usageDateCount
                    If Not IsDateReached(usageDates(intIndex)) Then
                        Exit Function
                    End If
                Next
            End If
            IsEvaluationDateReached = True
        End If
    End Function

    ''' <summary>
    ''' Only calendar dates are compared, so a time earlier or later today still counts as reached.
    ''' </summary>
    Private Function IsDateReached(ByVal strDate As String) As Boolean
        Dim lblnFlag As Date
        lblnFlag = LicenseUtilities.GetCultureDateText(strDate)
        If DateTime.Now.Date >= lblnFlag.Date Then
            IsDateReached = True
        Else

            IsDateReached = False
        End If
    End Function

    ''' <summary>
    ''' DateTime.Compare receives startDateText converted to Date by VB's implicit conversion, so an
    ''' empty or unreadable start text throws to the caller. While the start lies ahead, the
    ''' GetDateDifference day count plus one is returned; otherwise the result is 0.
    ''' </summary>
    Public Function GetDaysUntilStart() As Short
        Dim intCompare As Integer = 0
        Dim intDays As Short = 0

        intCompare = DateTime.Compare(DateTime.Now, startDateText)
        If intCompare < 0 Then
            LicenseUtilities.GetDateDifference(startDateText, "NOW_FIRST", intDays, 0, 0, 0, 0)
            intDays = intDays + 1
        Else
            intDays = 0
        End If
        GetDaysUntilStart = intDays
    End Function

#Region " Evaluation "

    ''' <summary>
    ''' The result is read from LicenseUtilities.CurrentLicenseStatus right after the dialog closes.
    ''' The cached fields are refreshed afterwards from the config for the current edition and
    ''' version, which does not change the returned value.
    ''' </summary>
    Public Function ConfigureLicense() As ActivationResult
        activationDialog = New ActivationForm()
        activationDialog.ShowDialog()
        activationDialog.Close()
        ConfigureLicense = LicenseUtilities.CurrentLicenseStatus
        GetLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion)
    End Function

    ''' <summary>
    ''' Returns LicenseUtilities.EvaluationDays as left by the last GetEvalPeriod, IsLicenseValid or
    ''' license read.
    ''' </summary>
    Public Function GetStatusCode() As Short
        GetStatusCode = LicenseUtilities.EvaluationDays
    End Function

    ''' <summary>
    ''' Returns LicenseUtilities.ValidityDays as last set by EvaluateUsage.
    ''' </summary>
    Public Function GetRunCount() As Short
        GetRunCount = LicenseUtilities.ValidityDays
    End Function

    ''' <summary>
    ''' Days since the expiry date plus one: an expiry 3 days ago gives 4, today gives 1, and
    ''' tomorrow gives 0. It returns 0 when ExpiryDate yields an empty string or any step throws,
    ''' including a CShort overflow.
    ''' </summary>
    Public Function GetElapsedDays() As Short
        Dim strExpiry As String
        Dim dtExpiry As Date
        Try
            strExpiry = ExpiryDate
            If Not String.IsNullOrEmpty(strExpiry) Then
                dtExpiry = LicenseUtilities.GetCultureDateText(strExpiry)
                GetElapsedDays = CShort(DateTime.Now.Date.Subtract(dtExpiry).TotalDays)
                GetElapsedDays = GetElapsedDays + 1
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function GetActivationCode() As String
        GetActivationCode = activationCode
    End Function

    ''' <summary>
    ''' Entry point. Module-based products go to EvaluateModule; when the module name is empty, only
    ''' a warning is shown and the enum's zero value, Valid, is returned.
    ''' </summary>
    Public Function Evaluate(ByVal strProduct As String, ByVal strVersion As String, ByVal intMode As Short) As ActivationResult
        If IsModuleBased() Then
            If Not String.IsNullOrEmpty(LicenseUtilities.ModuleName) Then
                Evaluate = EvaluateModule(strProduct, strVersion, intMode)
            Else
                MessageBox.Show("Enter the respective modules in the " & LicenseUtilities.ProductName & " product.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            ' The cached fields are reloaded from the config before the state check so
            ' expiryDateText is current.
            LicenseUtilities.SetDataDirectory(LicenseUtilities.DataDirectory)
            GetLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, strProduct, strVersion)
            Dim dtExpiry As Date
            ' NotifyOnChange stops WriteUsageDate from writing. It is set while the expiry date is
            ' ahead, cleared when there is no expiry date, and left unchanged once the expiry date
            ' has passed.
            If Not String.IsNullOrEmpty(expiryDateText) Then
                dtExpiry = LicenseUtilities.GetCultureDateText(expiryDateText)
                If DateTime.Now.Date < dtExpiry.Date Then
                    LicenseUtilities.NotifyOnChange = True
                End If
            Else
                LicenseUtilities.NotifyOnChange = False
            End If

            Dim intState As Short
            intState = CheckLicenseState(strProduct, strVersion)
            ' States 3 to 6 are configuration errors. Each is logged and shown, and the function
            ' still returns Valid.
            If (intState = 3 Or intState = 4 Or intState = 5 Or intState = 6) Then
                Evaluate = ActivationResult.Valid
                Select Case intState
                    Case 3
                        LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "System has not been configured properly", "Fennodex_LicEvaluation", "Evaluation")
                        MessageBox.Show("System has not been configured properly", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Case 4
                        LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "Unable to retrieve license type." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", "Fennodex_LicEvaluation", "Evaluation")
                        MessageBox.Show("Unable to retrieve license type." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Case 5
                        LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "The current product and license file mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", "Fennodex_LicEvaluation", "Evaluation")
                        MessageBox.Show("The current product and license file mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Case 6
                        LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "The current product version and license file version mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with product name and version to obtain the correct license file.", "Fennodex_LicEvaluation", "Evaluation")
                        MessageBox.Show("The current product version and license file version mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with product name and version to obtain the correct license file.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Select
            Else

                ' State 2 (a Multi or Single License, or the working state) takes the licensed
                ' result directly. States 0 and 1 go through evaluation, and state 0 first records
                ' this machine and advances the first-time flag.
                LicenseUtilities.CurrentLicenseType = licenseTypeName
                If intState = 2 Then
                    Evaluate = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Licensed)
                Else
                    If intState = 0 Then
                        LicenseUtilities.SetDataDirectory(LicenseUtilities.DataDirectory)
                        ConfigureMachine(strProduct, strVersion)
                    End If

                    ' The machine id from the config goes to LicenseUtilities.SupportAddress.
                    ' GetEvalPeriod then loads the period and the usage dates that EvaluateUsage
                    ' checks.
                    LicenseUtilities.SupportAddress = GetMachineId(strProduct, strVersion)
                    evaluationPeriod = GetEvalPeriod()
                    LicenseUtilities.EvaluationDays = evaluationPeriod
                    ' An original or perpetual copy skips usage counting and takes the evaluation
                    ' result for its license type. Otherwise EvaluateUsage chooses between the two
                    ' loops below.
                    If Not isOriginal Then
                        If (EvaluateUsage() = True) Then
                            ' The loop is entered only while IsOffline is false, so the first
                            ' check inside returns the evaluation result on the first pass.
                            Do While LicenseUtilities.IsOffline <> True

                                If appTitle <> "" Then SetAppTitle(appTitle)

                                If LicenseUtilities.IsOffline <> True Then
                                    Evaluate = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Evaluation)
                                    Exit Do
                                End If
                                If LicenseUtilities.IsOffline = True Then
                                    If HandleFirstTimeSetup(strProduct, strVersion, LicenseUtilities.DataDirectory) Then
                                        Evaluate = ActivationResult.Valid
                                        LicenseUtilities.IsOffline = False
                                    Else
                                        Evaluate = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Licensed)
                                        Exit Do
                                    End If
                                Else
                                    Evaluate = ActivationResult.Valid
                                    Exit Do
                                End If
                            Loop
                        Else
                            ' Usage outside the window marks the license valid on
                            ' LicenseUtilities. With IsOffline false, the loop returns Valid on
                            ' its first pass.
                            LicenseUtilities.IsLicenseValid = True
                            Do While LicenseUtilities.IsOffline <> True

                                If appTitle <> "" Then SetAppTitle(appTitle)
                                If LicenseUtilities.IsOffline = True Then
                                    If HandleFirstTimeSetup(strProduct, strVersion, LicenseUtilities.DataDirectory) Then
                                        Evaluate = ActivationResult.Valid
                                        LicenseUtilities.IsOffline = False
                                    Else
                                        Evaluate = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Licensed)
                                        Exit Do
                                    End If
                                Else
                                    Evaluate = ActivationResult.Valid
                                    Exit Do
                                End If
                            Loop
                        End If
                    Else
                        Evaluate = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Evaluation)
                    End If
                    ' The fields are reloaded once more, and any result other than Valid is
                    ' replaced by the evaluation result for the current license type.
                    GetLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, strProduct, strVersion)
                    If Evaluate <> ActivationResult.Valid Then Evaluate = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Evaluation)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Classifies the product config: 4 means no license type, 5 a product name that is empty or
    ''' different, and 6 a major version that is empty or different. 2 means a Multi or Single
    ''' License or a WORKINGSTATE flag, 1 means NOFALSE, and 0 means YESTRUE. For example, version
    ''' 3.2.1 passes against major version 3 and gives 6 against 2.
    ''' </summary>
    Public Function CheckLicenseState(ByVal strProduct As String, ByVal strVersion As String) As Short
        Dim strFirstTime As String = ""
        Dim strLicenseType As String = ""
        Dim strProductName As String = ""
        Dim strMajorVersion As String = ""
        Dim strVersionParts() As String
        Try
            ' SetLicensePath runs first so licenseFilePath and the License.txt path follow the
            ' current DataDirectory.
            SetLicensePath(LicenseUtilities.DataDirectory)
            LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", strFirstTime, strProductName, "", strMajorVersion, "", strLicenseType, "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
            If strLicenseType <> "" Then
                If strProductName <> "" Then
                    If strProduct = strProductName Then
                        If strMajorVersion <> "" Then
                            strVersionParts = strVersion.Split(New Char() {"."c})
                            ' An empty version string still splits into one empty part, which
                            ' fails the comparison and gives 6 when a major version is set.
                            If strVersionParts.GetUpperBound(0) >= 0 Then
                                If strVersionParts(0) = strMajorVersion Then
                                    If (strLicenseType = "Multi License" Or strLicenseType = "Single License") Then
                                        CheckLicenseState = 2
                                    ElseIf strFirstTime.ToLower = "yestrue" Then
                                        CheckLicenseState = 0
                                    ElseIf strFirstTime.ToLower = "nofalse" Then
                                        CheckLicenseState = 1
                                    ElseIf strFirstTime.ToLower = "workingstate" Then
                                        CheckLicenseState = 2
                                    End If
                                Else
                                    CheckLicenseState = 6
                                End If
                            End If
                        Else
                            CheckLicenseState = 6
                        End If
                    Else
                        CheckLicenseState = 5
                    End If
                Else
                    CheckLicenseState = 5
                End If
            Else
                CheckLicenseState = 4
            End If
        Catch ex As Exception
            ' An exception is logged and reported as state 0, which sends Evaluate down the
            ' first-run path and makes it record the machine.
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "CheckState")
            CheckLicenseState = 0
        Finally
            strFirstTime = Nothing
            strProductName = Nothing
            strMajorVersion = Nothing
            strLicenseType = Nothing
            strVersionParts = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True while setup is pending or has failed, and False once the flag reaches
    ''' WORKINGSTATE. A missing config raises error 100, which the handler turns into True.
    ''' </summary>
    Public Function HandleFirstTimeSetup(ByVal strProduct As String, ByVal strVersion As String, ByVal strDataPath As String) As Boolean
        Dim intLength As Integer
        Dim strFirstTime As String = String.Empty
        Dim strState As String = String.Empty
        Try
            SetLicensePath(strDataPath)
            strFirstTime = strFirstTime.PadRight(255)

            If System.IO.File.Exists(LicenseUtilities.ConfigFilePath) Then
                LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", strFirstTime, "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
            Else
                Error 100
            End If
            If intLength > 0 Then
                If strFirstTime.Length > intLength Then
                    strState = LicenseUtilities.TransformText(1, strFirstTime.Substring(0, intLength))
                Else
                    strState = LicenseUtilities.TransformText(1, strFirstTime)
                End If
            Else
                Error 100
            End If
            ' For YESTRUE the machine is recorded first. An evaluation copy then needs
            ' GeneratePassword of the machine id to equal LicenseUtilities.CustomerName. A match
            ' rewrites the flag to WORKINGSTATE and returns False; a mismatch shows a warning and
            ' returns True.
            If strState.ToLower = "yestrue" Then
                ConfigureMachine(strProduct, strVersion)
                HandleFirstTimeSetup = True
                If LicenseUtilities.IsEvaluationCopy Then
                    If (GeneratePassword(GetMachineId(strProduct, strVersion)) = LicenseUtilities.CustomerName) Then
                        LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "UPDATE", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "FIRSTTIME=YESTRUE", "FIRSTTIME=WORKINGSTATE", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
                        HandleFirstTimeSetup = False
                    Else
                        lastOperation = ""
                        ShowMessage("Invalid Password", "Warning", MessageBoxIcon.Exclamation)
                        HandleFirstTimeSetup = True
                    End If
                Else
                    HandleFirstTimeSetup = True
                End If
            ElseIf strState.ToLower = "nofalse" Then
                ' NOFALSE follows the same password rule without recording the machine again.
                If LicenseUtilities.IsEvaluationCopy Then
                    If (GeneratePassword(GetMachineId(strProduct, strVersion)) = LicenseUtilities.CustomerName) Then
                        LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "UPDATE", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "FIRSTTIME=NOFALSE", "FIRSTTIME=WORKINGSTATE", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
                        HandleFirstTimeSetup = False
                    Else
                        lastOperation = ""
                        ShowMessage("Invalid Password", "Warning", MessageBoxIcon.Exclamation)
                        HandleFirstTimeSetup = True
                    End If
                Else
                    HandleFirstTimeSetup = True
                End If
            ElseIf strState.ToLower = "workingstate" Then
                HandleFirstTimeSetup = False
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "IsItFirstTime")
            HandleFirstTimeSetup = True
        Finally
            intLength = 0
            strFirstTime = Nothing
            strState = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the machine field from the config through the module or product reader, depending on
    ''' IsModuleBased. It returns an empty string when the read throws.
    ''' </summary>
    Public Function GetMachineId(ByVal strProduct As String, ByVal strVersion As String) As String
        Dim strMachineId As String = String.Empty
        Try
            If IsModuleBased() Then
                LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", strMachineId, "", "", "", Nothing, Nothing, "")
            Else
                LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", strMachineId, "", "", "", Nothing, Nothing, "")
            End If
            lastOperation = ""
            Return strMachineId
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetIDFromCFG")
            Return ""
        Finally
            strMachineId = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores Environment.MachineName as the machine field with PUT, then uses UPDATE to rewrite
    ''' FIRSTTIME=YESTRUE to FIRSTTIME=NOFALSE, so a later state check gives 1 instead of 0. A
    ''' failure is logged, shown and reported as False.
    ''' </summary>
    Public Function ConfigureMachine(ByVal strProduct As String, ByVal strVersion As String) As Boolean
        Dim strMachineName As String
        Try
            strMachineName = Environment.MachineName

            If IsModuleBased() Then

                LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "PUT", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", strMachineName, "", "", "", Nothing, Nothing, "")
                LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "UPDATE", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "FIRSTTIME=YESTRUE", "FIRSTTIME=NOFALSE", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
            Else
                LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "PUT", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", strMachineName, "", "", "", Nothing, Nothing, "")
                LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "UPDATE", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "FIRSTTIME=YESTRUE", "FIRSTTIME=NOFALSE", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
            End If
            lastOperation = ""
            ConfigureMachine = True

        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message + "- System has not been configured properly", "Fennodex_LicEvaluation", "ConfigureMechine")
            ShowMessage("System has not been configured properly", "CM", MessageBoxIcon.Exclamation)
            ConfigureMachine = False
        Finally
            strMachineName = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Module version of Evaluate. The module name and release label come from LicenseUtilities,
    ''' are kept in currentModuleName and moduleRelease for WriteUsageDate, and are used for the
    ''' state check, machine data and reloads.
    ''' </summary>
    Public Function EvaluateModule(ByVal strProduct As String, ByVal strVersion As String, ByVal intMode As Short) As ActivationResult

        currentModuleName = LicenseUtilities.ModuleName
        moduleRelease = LicenseUtilities.ReleaseLabel
        LicenseUtilities.SetDataDirectory(LicenseUtilities.DataDirectory)

        ' The MODULESLIST entry is loaded before the module's own fields, so ModuleList reflects
        ' the config before any module check runs.
        LoadModulesList(LicenseUtilities.ConfigFilePath)
        GetModuleLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel)
        Dim dtExpiry As Date
        If Not String.IsNullOrEmpty(expiryDateText) Then
            dtExpiry = LicenseUtilities.GetCultureDateText(expiryDateText)
            If DateTime.Now.Date < dtExpiry.Date Then
                LicenseUtilities.NotifyOnChange = True
            End If
        Else
            LicenseUtilities.NotifyOnChange = False
        End If

        Dim intState As Short
        intState = CheckStateForModule(LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel)
        If (intState = 3 Or intState = 4 Or intState = 5 Or intState = 6) Then
            EvaluateModule = ActivationResult.Valid
            Select Case intState
                Case 3
                    LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "System has not been configured properly", "Fennodex_LicEvaluation", "EvaluationForModule")
                    MessageBox.Show("System has not been configured properly", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case 4
                    LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "Unable to retrieve license type." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", "Fennodex_LicEvaluation", "EvaluationForModule")
                    MessageBox.Show("Unable to retrieve license type." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case 5
                    LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "The current product and license file mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", "Fennodex_LicEvaluation", "EvaluationForModule")
                    MessageBox.Show("The current product and license file mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with the product name and version to obtain the correct license file.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case 6
                    LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, "The current product version and license file version mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with product name and version to obtain the correct license file.", "Fennodex_LicEvaluation", "EvaluationForModule")
                    MessageBox.Show("The current product version and license file version mismatch." & Environment.NewLine & "Contact technical support at support@pelvera.example " & Environment.NewLine & "with product name and version to obtain the correct license file.", LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        Else

            LicenseUtilities.CurrentLicenseType = licenseTypeName
            If intState = 2 Then
                EvaluateModule = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Licensed)
            Else
                If intState = 0 Then
                    LicenseUtilities.SetDataDirectory(LicenseUtilities.DataDirectory)
                    ConfigureMachine(LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel)
                End If

                LicenseUtilities.SupportAddress = GetMachineId(LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel)
                evaluationPeriod = GetEvalPeriod()
                LicenseUtilities.EvaluationDays = evaluationPeriod
                If Not isOriginal Then
                    If EvaluateUsage() = True Then
                        ' Unlike Evaluate, the in-window path here clears the shared validity flag
                        ' before the loop.
                        LicenseUtilities.IsLicenseValid = False
                        Do While LicenseUtilities.IsOffline <> True
                            If appTitle <> "" Then SetAppTitle(appTitle)
                            If LicenseUtilities.IsOffline <> True Then
                                EvaluateModule = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Evaluation)
                                Exit Do
                            End If
                            If LicenseUtilities.IsOffline = True Then
                                ' HandleFirstTimeSetup receives the caller's product and version
                                ' here, not the module name and release label used elsewhere in
                                ' this method.
                                If HandleFirstTimeSetup(strProduct, strVersion, LicenseUtilities.DataDirectory) Then
                                    EvaluateModule = ActivationResult.Valid
                                    LicenseUtilities.IsOffline = False
                                Else
                                    EvaluateModule = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Licensed)
                                    Exit Do
                                End If
                            Else
                                EvaluateModule = ActivationResult.Valid
                                Exit Do
                            End If
                        Loop
                    Else
                        LicenseUtilities.IsLicenseValid = True
                        Do While LicenseUtilities.IsOffline <> True

                            If appTitle <> "" Then SetAppTitle(appTitle)
                            If LicenseUtilities.IsOffline = True Then
                                If HandleFirstTimeSetup(strProduct, strVersion, LicenseUtilities.DataDirectory) Then
                                    EvaluateModule = ActivationResult.Valid
                                    LicenseUtilities.IsOffline = False
                                Else
                                    EvaluateModule = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Licensed)
                                    Exit Do
                                End If
                            Else
                                EvaluateModule = ActivationResult.Valid
                                Exit Do
                            End If
                        Loop
                    End If
                Else
                    EvaluateModule = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Evaluation)
                End If
                GetModuleLicenseInfo(3, "USE_CONFIG_FILE", LicenseUtilities.ConfigFilePath, LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel)
                If EvaluateModule <> ActivationResult.Valid Then EvaluateModule = LicenseUtilities.ParseLicenseType(licenseTypeName, LicenseUtilities.LicenseType.Evaluation)
            End If
        End If
    End Function


    ''' <summary>
    ''' Uses the same codes as CheckLicenseState, read from the module block named by strProduct.
    ''' The non-empty product test reads licensedProductName, which SetProductName or GetEvalPeriod
    ''' fill, while the equality test compares strProduct with the name read from the config.
    ''' </summary>
    Public Function CheckStateForModule(ByVal strProduct As String, ByVal strVersion As String) As Short
        Dim strFirstTime As String = ""
        Dim strLicenseType As String = ""
        Dim strProductName As String = ""
        Dim strMajorVersion As String = ""
        Dim strVersionParts() As String
        Try
            SetLicensePath(LicenseUtilities.DataDirectory)
            LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProduct, strVersion, "", strFirstTime, strProductName, "", strMajorVersion, "", strLicenseType, "", "", 0, "", "", "", "", "", "", "", "", "", "", Nothing, Nothing, "")
            If strLicenseType <> "" Then
                If licensedProductName <> "" Then
                    If strProduct = strProductName Then
                        If strMajorVersion <> "" Then
                            strVersionParts = strVersion.Split(New Char() {"."c})
                            If strVersionParts.GetUpperBound(0) >= 0 Then
                                If strVersionParts(0) = strMajorVersion Then
                                    If (strLicenseType = "Multi License" Or strLicenseType = "Single License") Then
                                        CheckStateForModule = 2
                                    ElseIf strFirstTime.ToLower = "yestrue" Then
                                        CheckStateForModule = 0
                                    ElseIf strFirstTime.ToLower = "nofalse" Then
                                        CheckStateForModule = 1
                                    ElseIf strFirstTime.ToLower = "workingstate" Then
                                        CheckStateForModule = 2
                                    End If
                                Else
                                    CheckStateForModule = 6
                                End If
                            End If
                        Else
                            CheckStateForModule = 6
                        End If
                    Else
                        CheckStateForModule = 5
                    End If
                Else
                    CheckStateForModule = 5
                End If
            Else
                CheckStateForModule = 4
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "CheckStateForModule")
            CheckStateForModule = 0
        Finally
            strFirstTime = Nothing
            strProductName = Nothing
            strMajorVersion = Nothing
            strLicenseType = Nothing
            strVersionParts = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Retrieves the modulebased value is YES or No
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function IsModuleBased() As Boolean
        ' Reads and decodes the license file on every call and returns at the first IsModuleBased
        ' marker found. A missing file, no marker or an error gives False, and every config helper
        ' below calls this, so each one rereads the license file.
        Dim intIndex As Short
        Dim strRawText As String = String.Empty
        Dim strLine As String = String.Empty
        Dim strText As String = String.Empty
        Dim strFields() As String
        Try
            ' When DataDirectory is empty, SetLicensePath changes nothing and the previous
            ' licenseFilePath stays in use.
            SetLicensePath(LicenseUtilities.DataDirectory)

            If Not System.IO.File.Exists(licenseFilePath) Then
                Exit Function
            End If
            Dim objStream As System.IO.FileStream
            objStream = IO.File.OpenRead(licenseFilePath)
            Dim objReader As System.IO.StreamReader
            objReader = New System.IO.StreamReader(objStream)
            Dim strContent As String
            strContent = objReader.ReadToEnd
            strRawText = strContent
            objReader.Close()
            objStream.Close()

            strText = LicenseUtilities.TransformText(1, strRawText)

            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                ' Markers are matched case-sensitively anywhere in a field, and a YES or NO marker
                ' found earlier in the file decides.
                If strLine.Contains("[IsModuleBased]=[YES]") Then
                    Return True
                ElseIf strLine.Contains("[IsModuleBased]=[NO]") Then
                    Return False
                End If
                strLine = ""
            Next
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "ModuleBased")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - MB", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strRawText = Nothing
            strLine = Nothing
            intIndex = Nothing
            strText = Nothing
            strFields = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-empty MODULEVERSION= value inside the module's block of the decoded
    ''' config. The result is an empty string when none is found or parsing throws.
    ''' </summary>
    Public Function GetModuleVersion(ByVal strModule As String) As String
        GetModuleVersion = ""
        Dim intIndex As Short
        Dim strLine As String
        Dim strText As String
        Dim strFields() As String
        Try
            strText = GetConfigFileText()
            ' Uses the same block offsets as GetEvalPeriod: the +1 makes up for the space missing
            ' from the second marker text.
            Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
            Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
            strText = strText.Substring(intStart, intEnd - intStart)
            strText = strText.Trim(New Char() {"|"c})
            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("MODULEVERSION=") Then
                    ' 14 is the length of MODULEVERSION=, so the marker must start the field.
                    strLine = strLine.Substring(14, strLine.Length - 14)
                    If strLine <> "" Then
                        GetModuleVersion = strLine
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetModuleVersion")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GMV", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the last non-empty VALIDUNTIL= value in the product text or module block, and returns
    ''' False when there is none. Otherwise any stored usage date after today counts as expired
    ''' before the date itself is checked; after that, the subscription is expired only when today
    ''' is past the date.
    ''' </summary>
    Public Function IsSubscriptionExpired(Optional ByVal strModule As String = "") As Boolean
        Dim dtValidUntil As Date
        Dim blnValidFlag As Boolean = False
        Dim intIndex As Short
        Dim strLine As String
        Dim strText As String
        Dim strFields() As String
        Try
            strText = GetConfigFileText()
            If IsModuleBased() Then
                Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
                Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
                strText = strText.Substring(intStart, intEnd - intStart)
                strText = strText.Trim(New Char() {"|"c})
            End If
            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("VALIDUNTIL=") Then
                    ' 11 is the length of VALIDUNTIL=, so only the date text remains when the key
                    ' starts the field.
                    strLine = strLine.Substring(11, strLine.Length - 11)
                    If strLine <> "" Then
                        dtValidUntil = LicenseUtilities.GetCultureDateText(strLine)
                        blnValidFlag = True
                    End If
                End If
            Next
            If blnValidFlag Then
                ' GetEvalPeriod reloads the usage dates here, appending them after any already
                ' held, before IsEvaluationDateReached checks them.
                evaluationPeriod = GetEvalPeriod()
                If IsEvaluationDateReached() Then
                    IsSubscriptionExpired = False
                Else
                    IsSubscriptionExpired = True
                    Exit Function
                End If
                ' Only calendar dates are compared, so the VALIDUNTIL day itself is still inside
                ' the subscription.
                If DateTime.Now.Date > dtValidUntil.Date Then
                    IsSubscriptionExpired = True
                Else
                    IsSubscriptionExpired = False
                End If

            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "IsSubscriptionExpired")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - ISE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            dtValidUntil = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-empty VALIDUNTIL= text as written; IsSubscriptionExpired, by contrast,
    ''' uses the last one. The result is empty when the key is absent.
    ''' </summary>
    Public Function GetSubscriptionExpiryDate(Optional ByVal strModule As String = "") As String
        GetSubscriptionExpiryDate = ""
        Dim intIndex As Short
        Dim strLine As String
        Dim strText As String
        Dim strFields() As String
        Try
            strText = GetConfigFileText()
            If IsModuleBased() Then
                Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
                Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
                strText = strText.Substring(intStart, intEnd - intStart)
                strText = strText.Trim(New Char() {"|"c})
            End If
            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("VALIDUNTIL=") Then
                    strLine = strLine.Substring(11, strLine.Length - 11)
                    If strLine <> "" Then
                        GetSubscriptionExpiryDate = strLine
                        Exit Function
                    End If
                End If
            Next
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetSubscriptionExpiryDate")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GSED", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Applies the same rules as IsSubscriptionExpired to MAINTENANCEENDDATE=, but checks the key
    ''' exactly: the text before the last = in the field must equal MAINTENANCEENDDATE. A field such
    ''' as OLDMAINTENANCEENDDATE=... is therefore skipped.
    ''' </summary>
    Public Function IsMaintenanceExpired(Optional ByVal strModule As String = "") As Boolean
        Dim dtMaintenanceEnd As Date
        Dim blnValidFlag As Boolean = False
        Dim intIndex As Short
        Dim strText As String
        Dim strKey As String
        Dim strLine As String
        Dim strFields As String()
        Try
            strText = GetConfigFileText()
            If IsModuleBased() Then
                Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
                Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
                strText = strText.Substring(intStart, intEnd - intStart)
                strText = strText.Trim(New Char() {"|"c})
            End If

            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("MAINTENANCEENDDATE=") Then
                    strKey = strLine.Substring(0, strLine.LastIndexOf("="))
                    If strKey.Equals("MAINTENANCEENDDATE") Then
                        ' 19 is the length of MAINTENANCEENDDATE=. Without Exit For, a later
                        ' matching field replaces an earlier date.
                        strLine = strLine.Substring(19, strLine.Length - 19)
                        If strLine <> "" Then
                            dtMaintenanceEnd = LicenseUtilities.GetCultureDateText(strLine)
                            blnValidFlag = True
                        End If
                    End If
                End If
            Next
            If blnValidFlag Then
                evaluationPeriod = GetEvalPeriod()
                If IsEvaluationDateReached() Then
                    IsMaintenanceExpired = False
                Else
                    IsMaintenanceExpired = True
                    Exit Function
                End If
                ' On the maintenance end date itself the result is False; expiry begins the day
                ' after.
                If DateTime.Now.Date > dtMaintenanceEnd.Date Then
                    IsMaintenanceExpired = True
                Else
                    IsMaintenanceExpired = False
                End If
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "IsMaintenanceExpired")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - IME", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            dtMaintenanceEnd = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-empty MAINTENANCEENDDATE value after the same exact key test, or an
    ''' empty string when there is none.
    ''' </summary>
    Public Function GetMaintenanceExpiryDate(Optional ByVal strModule As String = "") As String
        Dim strKey As String = ""
        GetMaintenanceExpiryDate = ""
        Dim intIndex As Short
        Dim strText As String
        Dim strFields() As String
        Dim strLine As String
        Try
            strText = GetConfigFileText()
            If IsModuleBased() Then
                Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
                Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
                strText = strText.Substring(intStart, intEnd - intStart)
                strText = strText.Trim(New Char() {"|"c})
            End If

            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("MAINTENANCEENDDATE=") Then
                    strKey = strLine.Substring(0, strLine.LastIndexOf("="))
                    If strKey.Equals("MAINTENANCEENDDATE") Then
                        strLine = strLine.Substring(19, strLine.Length - 19)
                        If strLine <> "" Then
                            GetMaintenanceExpiryDate = strLine
                            Exit Function
                        End If
                    End If
                End If
            Next
            GetMaintenanceExpiryDate = GetMaintenanceExpiryDate
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetMaintenanceExpiryDate")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GMED", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetMaintenanceExpiryDate for MAINTENANCESTARTDATE=, whose 21 characters are
    ''' cut from the front of the field.
    ''' </summary>
    Public Function GetMaintenanceStartDate(Optional ByVal strModule As String = "") As String
        GetMaintenanceStartDate = ""
        Dim intIndex As Short
        Dim strText As String
        Dim strKey As String
        Dim strFields() As String
        Dim strLine As String
        Try
            strText = GetConfigFileText()
            If IsModuleBased() Then
                Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
                Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
                strText = strText.Substring(intStart, intEnd - intStart)
                strText = strText.Trim(New Char() {"|"c})
            End If

            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("MAINTENANCESTARTDATE=") Then
                    strKey = strLine.Substring(0, strLine.LastIndexOf("="))
                    If strKey.Equals("MAINTENANCESTARTDATE") Then
                        strLine = strLine.Substring(21, strLine.Length - 21)
                        If strLine <> "" Then
                            GetMaintenanceStartDate = strLine
                            Exit Function
                        End If
                    End If
                End If
            Next
            GetMaintenanceStartDate = GetMaintenanceStartDate
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetMaintenanceStartDate")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GMSD", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-empty VALIDFORUPGRADE= text unchanged. IsActivationAllowed compares it
    ''' with YES, ignoring case, so any other text counts as not eligible.
    ''' </summary>
    Public Function GetValidForUpgrade(Optional ByVal strModule As String = "") As String
        Dim intIndex As Short
        Dim strText As String
        Dim strLine As String
        Dim strFields() As String
        GetValidForUpgrade = ""
        Try
            strText = GetConfigFileText()
            If IsModuleBased() Then
                Dim intStart As Integer = strText.IndexOf("[MODULE " & strModule & " START]") + ("[MODULE " & strModule & "START]").Length + 1
                Dim intEnd As Integer = strText.LastIndexOf("[MODULE " & strModule & " END]")
                strText = strText.Substring(intStart, intEnd - intStart)
                strText = strText.Trim(New Char() {"|"c})
            End If

            strFields = strText.Split(New Char() {LicenseUtilities.FieldSeparator})
            For intIndex = strFields.GetLowerBound(0) To strFields.GetUpperBound(0)
                strLine = strFields(intIndex)
                If strLine.Contains("VALIDFORUPGRADE=") Then
                    strLine = strLine.Substring(16, strLine.Length - 16)
                    If strLine <> "" Then
                        GetValidForUpgrade = strLine
                        Exit Function
                    End If
                End If
            Next
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "IsUpgradeEligible")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - IUE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strText = Nothing
            strFields = Nothing
            intIndex = Nothing
            strLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Whole days from today to the given date, negative once it has passed; a date 5 days ahead
    ''' gives 5. The Double from TotalDays is converted implicitly to Integer, and errors are logged
    ''' with the date text and give 0.
    ''' </summary>
    Public Function GetRemainingDays(ByVal strDate As String) As Integer
        Dim dtDate As Date
        Try
            dtDate = LicenseUtilities.GetCultureDateText(strDate)
            GetRemainingDays = dtDate.Date.Subtract(DateTime.Now.Date).TotalDays
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message + "Date: " + strDate, "Fennodex_LicEvaluation", "GetRemainingMaintenanceOrSubscriptionPeroid")
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole config file and decodes it with TransformText mode 1. A missing file gives
    ''' an empty string, and read errors are logged, shown, and also give an empty string. Every
    ''' config lookup in this class calls this, so each lookup rereads the file.
    ''' </summary>
    Public Function GetConfigFileText() As String
        GetConfigFileText = ""
        Dim strDecoded As String
        Try
            Dim strContent As String
            ' The data directory is applied again before ConfigFilePath is read.
            LicenseUtilities.SetDataDirectory(LicenseUtilities.DataDirectory)
            If Not System.IO.File.Exists(LicenseUtilities.ConfigFilePath) Then
                Exit Function
            End If
            Dim objStream As System.IO.FileStream
            objStream = IO.File.OpenRead(LicenseUtilities.ConfigFilePath)
            Dim objReader As System.IO.StreamReader
            objReader = New System.IO.StreamReader(objStream)
            strContent = objReader.ReadToEnd
            objReader.Close()
            objStream.Close()
            strDecoded = LicenseUtilities.TransformText(1, strContent)

            GetConfigFileText = strDecoded
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "Fennodex_LicEvaluation", "GetConfigFileText")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GCFT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            strDecoded = Nothing
        End Try
        GetConfigFileText = GetConfigFileText

    End Function

#End Region

#End Region

End Class

#End Region

End Namespace
