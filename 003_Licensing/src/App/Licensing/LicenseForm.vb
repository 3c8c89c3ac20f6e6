' Declares the controls of a Windows Forms licensing window as fields of the form, so methods of
' the class can reach each control by name. Every field is declared WithEvents, so any method
' whose Handles clause names one of them is wired to that control's events as soon as a control
' object is assigned to the field. The controls fall into two near-parallel sets, one plain and
' one with the Single prefix, each with its own licence detail, evaluation and expiration panels
' built from label and text box pairs. Until an object is assigned, each field holds Nothing, and
' reading a member through it throws a NullReferenceException.
Namespace App.Licensing
Partial Public Class LicenseForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Assigning a different control to one of these WithEvents fields moves every Handles-clause
    ''' handler from the old object to the new one, and setting the field to Nothing detaches them,
    ''' so replacing a control through its field keeps its event wiring intact.
    ''' </summary>
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ProductBannerLabel As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgramFolderLabel As System.Windows.Forms.Label
    Friend WithEvents AppDataFolderLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AppDataFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ChangeAppDataFolderButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A FolderBrowserDialog shows a folder picker only when ShowDialog is called, and its
    ''' SelectedPath holds the chosen folder only when that call returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' One ToolTip component serves any number of controls, since hint text is attached to each
    ''' control with SetToolTip, so this single field can carry every hint on the form.
    ''' </summary>
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ModulesLabel As System.Windows.Forms.Label
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents FirstTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SecondTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ModulesPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Unlike the Friend fields, which are visible only inside this assembly, this panel and
    ''' EvaluationPanel are Public, so code in any assembly that references this form can read or
    ''' replace them.
    ''' </summary>
    Public WithEvents LicenseDetailsPanel As System.Windows.Forms.Panel
    Friend WithEvents ExpiresOnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExpiresOnLabel As System.Windows.Forms.Label
    Friend WithEvents RemainingDaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RemainingDaysLabel As System.Windows.Forms.Label
    Friend WithEvents ValidToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValidToLabel As System.Windows.Forms.Label
    Friend WithEvents ValidFromTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValidFromLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Windows Forms makes radio buttons mutually exclusive only among siblings of one parent
    ''' container, so checking one of this pair clears the other only when both sit in the same
    ''' container.
    ''' </summary>
    Friend WithEvents MaintenanceNoRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MaintenanceYesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SubscriptionOrMaintenanceLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents LicensedToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicensedToLabel As System.Windows.Forms.Label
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
    ''' Unlike the plain TextBox fields, a RichTextBox can hold formatted content through its Rtf
    ''' property as well as plain text through Text.
    ''' </summary>
    Friend WithEvents LicenseInfoTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CurrentDayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurrentDayLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EvalDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NonModulesPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' From here the Single-prefixed fields repeat the licence detail, evaluation and expiration
    ''' controls declared above as a separate second set, so a change to one set's layout, text or
    ''' handlers is not carried over to its counterpart and must be made in both when they should
    ''' match.
    ''' </summary>
    Friend WithEvents SingleLicenseDetailsPanel As System.Windows.Forms.Panel
    Friend WithEvents SingleLicensedToLabel As System.Windows.Forms.Label
    Friend WithEvents SingleLicensedToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleLicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents SingleLicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SingleSubscriptionOrMaintenanceLabel As System.Windows.Forms.Label
    Friend WithEvents SingleMaintenanceYesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SingleMaintenanceNoRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SingleValidFromLabel As System.Windows.Forms.Label
    Friend WithEvents SingleValidFromTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleValidToLabel As System.Windows.Forms.Label
    Friend WithEvents SingleValidToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleRemainingDaysLabel As System.Windows.Forms.Label
    Friend WithEvents SingleRemainingDaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleExpiresOnLabel As System.Windows.Forms.Label
    Friend WithEvents SingleExpiresOnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleEvaluationPanel As System.Windows.Forms.Panel
    Friend WithEvents SingleEvalLicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents SingleEvalLicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleEvalDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SingleEvalRemainingDaysLabel As System.Windows.Forms.Label
    Friend WithEvents SingleEvalRemainingDaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleEvalDurationLabel As System.Windows.Forms.Label
    Friend WithEvents SingleEvalDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleCurrentDayLabel As System.Windows.Forms.Label
    Friend WithEvents SingleCurrentDayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleEvalDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleExpirationPanel As System.Windows.Forms.Panel
    Friend WithEvents SingleLicenseInfoTextBox As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' These computer name labels and text boxes have no Single counterparts, unlike most controls
    ''' in this class.
    ''' </summary>
    Friend WithEvents ComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents FullComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ComputerNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FullComputerNameTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This group box is the Single set's counterpart of OptionsGroup, declared as a separate field
    ''' of the same type.
    ''' </summary>
    Friend WithEvents SingleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RequestLicenseButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A further detail panel in the Single set; its text boxes and labels use the Nfrc prefix so
    ''' their names stay distinct from the matching Single licence detail controls, for example
    ''' SingleNfrcValidToTextBox beside SingleValidToTextBox.
    ''' </summary>
    Friend WithEvents SingleNfrConsultingLicensePanel As System.Windows.Forms.Panel
    Friend WithEvents SingleNfrcDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleNfrcExpiresOnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleNfrcRemainingDaysTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleNfrcValidToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleNfrcValidFromTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleNfrcLicensedToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SingleNfrcLicenseTypeTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The Nfrc labels follow the same naming as their text boxes, so code that addresses them by
    ''' field name reaches the Nfrc panel's controls and not the same-named Single detail controls
    ''' declared earlier.
    ''' </summary>
    Friend WithEvents SingleNfrcDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SingleNfrcExpiresOnLabel As System.Windows.Forms.Label
    Friend WithEvents SingleNfrcRemainingDaysLabel As System.Windows.Forms.Label
    Friend WithEvents SingleNfrcValidToLabel As System.Windows.Forms.Label
#End Region
End Class
End Namespace
