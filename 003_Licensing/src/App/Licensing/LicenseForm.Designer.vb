Namespace App.Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProductBanner As System.Windows.Forms.Label
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgramFilesBox As System.Windows.Forms.TextBox
    Friend WithEvents ProgramDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents cmdChangeAppDataFolder As System.Windows.Forms.Button
    Friend WithEvents AppDataFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents AppDataChangeFolderBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblModules As System.Windows.Forms.Label
    Friend WithEvents tabModules As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlModules As System.Windows.Forms.Panel
    Friend WithEvents PnlLicenseDetails As System.Windows.Forms.Panel
    Friend WithEvents txtExpiresOn As System.Windows.Forms.TextBox
    Friend WithEvents lblExpiresOn As System.Windows.Forms.Label
    Friend WithEvents txtRemainingDays As System.Windows.Forms.TextBox
    Friend WithEvents lblRemainingDays As System.Windows.Forms.Label
    Friend WithEvents txtValidTo As System.Windows.Forms.TextBox
    Friend WithEvents lblValidTo As System.Windows.Forms.Label
    Friend WithEvents txtValidFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblValidFrom As System.Windows.Forms.Label
    Friend WithEvents rdoNo As System.Windows.Forms.RadioButton
    Friend WithEvents rdoYes As System.Windows.Forms.RadioButton
    Friend WithEvents lblSubscriptionOrMaintenance As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtLicenseType As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenseType As System.Windows.Forms.Label
    Friend WithEvents txtLicensedto As System.Windows.Forms.TextBox
    Friend WithEvents lblLicensedto As System.Windows.Forms.Label
    Friend WithEvents pnlEvaluation As System.Windows.Forms.Panel
    Friend WithEvents txtEvalDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblEvalDuration As System.Windows.Forms.Label
    Friend WithEvents txtEvalRemainingDays As System.Windows.Forms.TextBox
    Friend WithEvents lblEvalRemainingDays As System.Windows.Forms.Label
    Friend WithEvents lblEvalDescription As System.Windows.Forms.Label
    Friend WithEvents txtEvalLicenseType As System.Windows.Forms.TextBox
    Friend WithEvents lblEvalLicenseType As System.Windows.Forms.Label
    Friend WithEvents pnlExpiration As System.Windows.Forms.Panel
    Friend WithEvents txtLicenseInfo As System.Windows.Forms.RichTextBox
    Friend WithEvents txtCurrentDay As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrentDay As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtEvalDescription As System.Windows.Forms.TextBox
    Friend WithEvents pnlNonModules As System.Windows.Forms.Panel
    Friend WithEvents PnlSingleLicenseDetails As System.Windows.Forms.Panel
    Friend WithEvents lblSingleLicensedto As System.Windows.Forms.Label
    Friend WithEvents txtSingleLicensedto As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleLicenseType As System.Windows.Forms.Label
    Friend WithEvents txtSingleLicenseType As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleDescription As System.Windows.Forms.Label
    Friend WithEvents lblSingleSubscriptionOrMaintenance As System.Windows.Forms.Label
    Friend WithEvents rdoSingleYes As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSingleNO As System.Windows.Forms.RadioButton
    Friend WithEvents lblSingleValidFrom As System.Windows.Forms.Label
    Friend WithEvents txtSingleValidFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleValidTo As System.Windows.Forms.Label
    Friend WithEvents txtSingleValidTo As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleRemainingDays As System.Windows.Forms.Label
    Friend WithEvents txtSingleRemainingDays As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleExpiresOn As System.Windows.Forms.Label
    Friend WithEvents txtSingleExpiresOn As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleDescription As System.Windows.Forms.TextBox
    Friend WithEvents pnlSingleEvaluation As System.Windows.Forms.Panel
    Friend WithEvents lblSingleEvalLicenseType As System.Windows.Forms.Label
    Friend WithEvents txtSingleEvalLicenseType As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleEvalDescription As System.Windows.Forms.Label
    Friend WithEvents lblSingleEvalRemainingDays As System.Windows.Forms.Label
    Friend WithEvents txtSingleEvalRemainingDays As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleEvalDuration As System.Windows.Forms.Label
    Friend WithEvents txtSingleEvalDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleCurrentDay As System.Windows.Forms.Label
    Friend WithEvents txtSingleCurrentDay As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleEvalDescription As System.Windows.Forms.TextBox
    Friend WithEvents pnlSingleExpiration As System.Windows.Forms.Panel
    Friend WithEvents txtSingleLicenseInfo As System.Windows.Forms.RichTextBox
    Friend WithEvents lblComputerName As System.Windows.Forms.Label
    Friend WithEvents lblFullComputerName As System.Windows.Forms.Label
    Friend WithEvents txtComputerName As System.Windows.Forms.TextBox
    Friend WithEvents txtFullComputerName As System.Windows.Forms.TextBox
    Friend WithEvents grpSingle As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetLicense As System.Windows.Forms.Button
    Friend WithEvents PnlSingleNFRConsultingLicenseDetails As System.Windows.Forms.Panel
    Friend WithEvents txtSingleNFRCDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleNFRCExpriesOn As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleNFRCRemainingDays As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleNFRCValidTo As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleNFRCValidFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleNFRCLicensedTo As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleNFRCLicenseType As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleNFRCDescription As System.Windows.Forms.Label
    Friend WithEvents lblSingleNFRCExpriesOn As System.Windows.Forms.Label
    Friend WithEvents lblSingleNFRCRemainingDays As System.Windows.Forms.Label
    Friend WithEvents lblSingleNFRCValidTo As System.Windows.Forms.Label
    Friend WithEvents lblSingleNFRCValidFrom As System.Windows.Forms.Label
    Friend WithEvents lblSingleNFRCLicensedTo As System.Windows.Forms.Label
    Friend WithEvents lblSingleNFRCLicenseType As System.Windows.Forms.Label
    Friend WithEvents PnlNFRConsultingLicenseDetails As System.Windows.Forms.Panel
    Friend WithEvents txtNFRCDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblNFRCDescription As System.Windows.Forms.Label
    Friend WithEvents txtNFRCExpiresOn As System.Windows.Forms.TextBox
    Friend WithEvents lblNFRCExpiresOn As System.Windows.Forms.Label
    Friend WithEvents txtNFRCRemainingDays As System.Windows.Forms.TextBox
    Friend WithEvents lblNFRCRemainingDays As System.Windows.Forms.Label
    Friend WithEvents lblNFRCValidTo As System.Windows.Forms.Label
    Friend WithEvents txtNFRCValidTo As System.Windows.Forms.TextBox
    Friend WithEvents txtNFRCValidFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblNFRCValidFrom As System.Windows.Forms.Label
    Friend WithEvents lblNFRCLicenseType As System.Windows.Forms.Label
    Friend WithEvents txtNFRCLicenseType As System.Windows.Forms.TextBox
    Friend WithEvents lblNFRCLicenseto As System.Windows.Forms.Label
    Friend WithEvents txtNFRCLicenseto As System.Windows.Forms.TextBox
    Friend WithEvents PnlNFRValidDetails As System.Windows.Forms.Panel
    Friend WithEvents lblSingleMaintanenceStatus As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtProductBanner As System.Windows.Forms.TextBox
    Friend WithEvents cmdLicenseAgreement As System.Windows.Forms.Button
    Friend WithEvents linkAgreement As System.Windows.Forms.LinkLabel
    Friend WithEvents lblPurchaseLink As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdUpgrade As System.Windows.Forms.Button
    Friend WithEvents PnlSingleNFRValidDetails As System.Windows.Forms.Panel
    Friend WithEvents txtMaintenanceStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleMaintanenceStatus As System.Windows.Forms.TextBox
    Friend WithEvents lblSupport As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    Private _evaluationDays As Short
    Private _license As Global.Licensing.LicenseManager
    Private _appDataPathChanged As Global.Licensing.LicenseManager.AppDataPathChangedHandler
    Private _upgradeAvailable As Global.Licensing.LicenseManager.UpgradeAvailableHandler
End Class
End Namespace
