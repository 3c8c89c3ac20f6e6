' Defines a form's text fragments, a public trial-notice field and a constructor that runs the
' designer setup.
Namespace App.Licensing
Partial Class frmInstallNew
	Private DayPrefixText As String = "You are on day "
	Private OfYourText As String = " of your "
	Private EvaluationPeriodText As String = " day evaluation period"
	Private OfText As String = " of "
	Private DayText As String = " day"
	Private ExpiredText As String = "Your evaluation period has expired"
	''' <summary>
	''' Has no initializer, so it stays Nothing until something assigns it.
	''' </summary>
	Public TrialNotice As String
	Private AgreementConfirmText As String = "I have read and understood the terms of the license agreement."

	''' <summary>
	''' DebuggerNonUserCode makes the debugger step over this constructor by default.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
End Class
End Namespace
