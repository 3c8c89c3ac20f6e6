' Shows a text file from the application's startup folder in a dialog: either the license
' agreement or the readme. A caller first calls ShowLicense or ShowReadme, which set the window
' title and the file path, and then shows the form. On its first activation the form reads that
' file into the text box. If the file is missing or cannot be read, a message box appears and
' DialogResult is set to OK, which closes the dialog when it is shown modally.
Imports System.IO
Imports Licensing

Namespace App.Licensing
Public Class LicenseViewerDialog
    Private licenseFile As String

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' A Static local keeps its value across calls, so the file is loaded only on the first
        ' activation and not each time the window regains focus.
        Static shown As Boolean = False
        Try
            ' Forces the form to repaint before the file is read.
            Me.Refresh()
            Me.Select()

            If Not shown Then
                shown = True
                ViewText(licenseFile)
            End If
        Catch ex As System.Exception
            ' The VB Err.Number is logged together with the exception message before the user is
            ' told.
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "LicenseViewerDialog", "OnActivated(EventArgs)")
            MessageBox.Show("Unable to show license agreement file '" + licenseFile + "'." + Environment.NewLine + Environment.NewLine + _
                            "The following error occurred while loading license file:" + Environment.NewLine + ex.Message, _
                            LicenseUtilities.ProductEdition, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DialogResult = Windows.Forms.DialogResult.OK
        Finally
            ' Base activation handling runs whether or not loading failed.
            MyBase.OnActivated(e)
        End Try
    End Sub

    ''' <summary>
    ''' Must be called before the form is activated, because OnActivated reads licenseFile then.
    ''' </summary>
    Friend Sub ShowLicense()
        Text = "License Agreement"
        ContentTextBox.BackColor = System.Drawing.Color.White
        licenseFile = Path.Combine(Application.StartupPath, "License.txt")
    End Sub

    Friend Sub ShowReadme()
        Dim fileinfo As String = ""
        LicenseUtilities.GetEvaluationMessage(LicenseUtilities.ProductEdition, "", "", "", "", 0, fileinfo, "", "")
        ' The title combines whatever fileinfo holds after the call above with the product
        ' version.
        Text = fileinfo + " v" + LicenseUtilities.ProductVersion + " Readme"
        licenseFile = Path.Combine(Application.StartupPath, "Readme.txt")
    End Sub

    Private Sub ViewText(ByVal fileName As String)
        If (File.Exists(fileName)) Then
            Dim sr As StreamReader
            Dim content As String
            Dim fs As FileStream

            ' Open the file and read the contents
            fs = File.OpenRead(fileName)
            sr = New StreamReader(fs)
            content = sr.ReadToEnd()

            ' Set the content to the text box
            ContentTextBox.Text = content
            ' Places the caret at the start so the text is shown from its top.
            ContentTextBox.SelectionStart = 0

            sr.Close()
            fs.Close()
        Else
            Dim title As String = ""
            LicenseUtilities.GetEvaluationMessage(LicenseUtilities.ProductEdition, "", "", "", "", 0, title, "", "")
            MessageBox.Show("Unable to show license agreement as license file '" + fileName + "' is not found in the specified location.", title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
End Namespace
