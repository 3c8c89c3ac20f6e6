Namespace App.Licensing
Partial Public Class LicenseForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events with a Handles clause. Assigning a
    ''' new instance to one of these fields moves those handlers onto the new object, and setting it
    ''' to Nothing detaches them.
    ''' </summary>
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ProductBannerLabel As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    ''' <summary>
    ''' This field has the same name as the inherited Form.CancelButton property and hides it within
    ''' this class. Here the name means this Button field, not the form's Esc-key setting, which
    ''' must be reached through MyBase.
    ''' </summary>
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgramFolderLabel As System.Windows.Forms.Label
    Friend WithEvents AppDataFolderLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AppDataFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ChangeAppDataFolderButton As System.Windows.Forms.Button
    ''' <summary>
    ''' FolderBrowserDialog is a component, not a control. It never goes into a Controls collection
    ''' and only shows when ShowDialog is called on it.
    ''' </summary>
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' A single ToolTip component holds the hint text for many controls, set per control through
    ''' SetToolTip. Replacing it drops every hint assigned to the old instance.
    ''' </summary>
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ModulesLabel As System.Windows.Forms.Label
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents FirstTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SecondTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' This is Public, unlike the Friend controls, so it can be reached from outside this assembly.
    ''' Narrowing it to Friend removes that access.
    ''' </summary>
    Public WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchLabel As System.Windows.Forms.Label
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents PhoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PhoneLabel As System.Windows.Forms.Label
    Friend WithEvents AddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents OptionOneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OptionTwoRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NotesLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents LicensedToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicensedToLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' This is also Public, for the same reason as ContentPanel.
    ''' </summary>
    Public WithEvents EvaluationPanel As System.Windows.Forms.Panel
    Friend WithEvents EvalDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EvalDurationLabel As System.Windows.Forms.Label
    Friend WithEvents EvalRemainingDaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EvalRemainingDaysLabel As System.Windows.Forms.Label
    Friend WithEvents EvalDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents EvalLicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EvalLicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ExpirationPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' RichTextBox rather than TextBox, so this box can hold formatted text, not only plain text.
    ''' </summary>
    Friend WithEvents LogTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CurrentDayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurrentDayLabel As System.Windows.Forms.Label
    Friend WithEvents ServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EvalDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents SidePanel As System.Windows.Forms.Panel
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents TokenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TokenLabel As System.Windows.Forms.Label
    Friend WithEvents KeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KeyLabel As System.Windows.Forms.Label
    Friend WithEvents ModeLabel As System.Windows.Forms.Label
    Friend WithEvents ModeOneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ModeTwoRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LimitLabel As System.Windows.Forms.Label
    Friend WithEvents LimitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RegionLabel As System.Windows.Forms.Label
    Friend WithEvents RegionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ZipLabel As System.Windows.Forms.Label
    Friend WithEvents ZipTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CityLabel As System.Windows.Forms.Label
    Friend WithEvents CityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents CountryLabel As System.Windows.Forms.Label
    Friend WithEvents CountryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NoteHintLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents WarningTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleExpirationPanel As System.Windows.Forms.Panel
    Friend WithEvents OutputTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents FullComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ComputerNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FullComputerNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ActionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RequestLicenseButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents LicenseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AuthorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LinkTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContactTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ChecksumTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HashTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SignatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ChecksumLabel As System.Windows.Forms.Label
    Friend WithEvents HashLabel As System.Windows.Forms.Label
    Friend WithEvents SignatureLabel As System.Windows.Forms.Label
    Friend WithEvents ExtraLabel As System.Windows.Forms.Label
#End Region
End Class
End Namespace
