' Runs the dialog where a user pastes a license key to register the product, or, when licensing is
' module-based, each module named in LicenseUtilities.PendingMessages. On load it fills the info
' box from the license file, reads the current license type from the config file, lays out the
' controls for the module or product case, and shows an activation id. Apply cleans the pasted key
' and activates it through LicenseUtilities, then closes with OK only if a nonzero status comes
' back. The objLicense field is created anew by both Load and Apply.
' LicenseUtilities.IsEvaluationCopy is set False by Load and Cancel and True by every Apply with a
' non-empty key.
Namespace Licensing
Partial Friend Class ActivationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used only to ask whether licensing is module-based and to look up each module's version.
    ''' </summary>
    Private objLicense As LicenseManager

    ''' <summary>
    ''' Clears IsEvaluationCopy, undoing the True that an earlier Apply on this form may have set.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCommand.Click

        LicenseUtilities.IsEvaluationCopy = False
        Me.Close()

    End Sub


    ''' <summary>
    ''' Takes the key from the text box, activates the modules or the product with it, and keeps the
    ''' dialog open unless an activation call leaves a nonzero status.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click

        Dim strNewLicenseKey As String
        Dim result As DialogResult
        Dim intStatus As Integer

        Dim strProductInfo As String
        Dim strProdVersion As String

        Try

            strNewLicenseKey = Me.LicenseKeyTextBox.Text.Trim()

            ' A key that is blank after trimming keeps the dialog open (DialogResult None) and
            ' activates nothing.
            If (String.IsNullOrEmpty(strNewLicenseKey)) Then

                MessageBox.Show("Enter a valid license key.", _
                LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                Me.DialogResult = Windows.Forms.DialogResult.None

            Else

                ' Strips the banner lines so a key pasted with its header and footer still works,
                ' e.g. banner, line break, "ABC", line break, end banner becomes "ABC" after
                ' Replace and Trim.
                If (strNewLicenseKey.Contains("----- BEGIN LICENSE KEY (COPY BELOW THIS LINE) -----")) Then

                    strNewLicenseKey = strNewLicenseKey.Replace("----- BEGIN LICENSE KEY (COPY BELOW THIS LINE) -----", "").Trim()
                End If


                If (strNewLicenseKey.Contains("----- END LICENSE KEY (COPY ABOVE THIS LINE) -----")) Then

                    strNewLicenseKey = strNewLicenseKey.Replace("----- END LICENSE KEY (COPY ABOVE THIS LINE) -----", "").Trim()
                End If

                objLicense = New LicenseManager()
                ' Module-based keys are first checked as a whole and then matched module by
                ' module; otherwise the whole product is activated in one call.
                If (objLicense.IsModuleBased()) Then

                    ' If no pending module has a section in the key, only the warning is shown and
                    ' intStatus stays 0, so the dialog stays open.
                    If (IsValidLicenseKey(strNewLicenseKey)) Then

                        ' Blank entries in the pending list are skipped; each remaining name is
                        ' looked up for its version and handled on its own.
                        For Each strProdName As String In LicenseUtilities.PendingMessages

                            If (Not String.IsNullOrEmpty(strProdName)) Then

                                strProdVersion = objLicense.GetModuleVersion(strProdName)

                                ' Only modules whose own section is in the key are offered, and
                                ' the user may decline each one; declined modules are not
                                ' activated.
                                If (ActivateModule(strNewLicenseKey, strProdName, strProdVersion)) Then

                                    result = MessageBox.Show("Do you want to register " & strProdName & " module?", _
                                    LicenseUtilities.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                                    If (result = Windows.Forms.DialogResult.Yes) Then

                                        'Activate the module using the input Activation Key
                                        Call LicenseUtilities.ActivateModule(LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, _
                                        strNewLicenseKey, strProdName, strProdVersion, intStatus)
                                    End If
                                End If

                            End If
                        Next
                    Else

                        MessageBox.Show("Invalid license key." & vbCrLf & "Contact technical support (support@vendor.example) with module name and version to receive the correct license key.", _
                        LicenseUtilities.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Else

                    'Activate the software using the input Activation Key
                    Call LicenseUtilities.ActivateProduct(LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, _
                    strNewLicenseKey, intStatus)
                End If

                ' intStatus starts at 0 and is set only by the activation calls, so if every
                ' module is declined or skipped it stays 0 and the dialog remains open.
                If (intStatus <> 0) Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.None
                End If

                ' Reached for every non-empty key, whether activation succeeded or not.
                LicenseUtilities.IsEvaluationCopy = True
            End If

            Exit Sub

        Catch ex As Exception

            ' Any failure is logged and shown. DialogResult is not changed here, and the Finally
            ' block still runs before Exit Sub.
            Call LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "fPassword", "CmdOk_Click")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub

        Finally
            ' Runs on both the normal and the error path.
            strNewLicenseKey = Nothing
            strProductInfo = Nothing
            intStatus = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens LicenseForm modally in sample-key mode, then resets its mode after it closes.
    ''' </summary>
    Private Sub lblSampleLicenseKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SampleKeyLinkLabel.Click

        Dim frm As LicenseForm = New LicenseForm()

        frm.DisplayMode = "SHOW_SAMPLELICENSEKEY"
        frm.ShowDialog()
        frm.Close()
        frm.DisplayMode = "NONE"
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Fills and arranges the form before it is shown. This must happen before Apply, which relies
    ''' on the same PendingMessages list.
    ''' </summary>
    Private Sub fLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Register " & LicenseUtilities.ProductName
        ' The designed client area, which the controls below are placed in: Mono's font scaling and the caption that
        ' the title adds to a form without a control box would cut Apply and Cancel off.
        Me.ClientSize = New System.Drawing.Size(428, 254)
        Me.ApplyButton.Text = "&Apply"

        ' Each time the form opens it starts as not an evaluation copy until Apply runs.
        LicenseUtilities.IsEvaluationCopy = False

        ' Fills the read-only info box before the data directory is set and the config file is
        ' read.
        Call LoadActivateInfoFile(LicenseUtilities.LicenseFilePath)
        Call LicenseUtilities.SetDataDirectory(LicenseUtilities.DataDirectory)

        Dim strLicensedModules As String, strProdName As String, strProdVersion As String
        Dim strProductInfo As String, strPrdExpDate As String
        Dim strCompanyName As String = ""

        strProductInfo = ""
        strPrdExpDate = ""
        strProdName = ""
        strProdVersion = ""
        strLicensedModules = ""
        objLicense = New LicenseManager()

        ' Builds a comma-separated list of "name - company" pairs, e.g. modules A (company X) and
        ' B (company Y) give "License Type: A - X, B - Y".
        If (objLicense.IsModuleBased()) Then

            Me.LicenseTypeTextBox.Text = "License Type: "
            For Each prdName As String In LicenseUtilities.PendingMessages

                strProdName = prdName
                strProdVersion = objLicense.GetModuleVersion(prdName)

                Call LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProdName, strProdVersion, _
                    "", "", "", "", "", "", strCompanyName, strProductInfo, "", 0, "", "", "", "", "", _
                    "", "", "", "", "", Nothing, Nothing, strPrdExpDate)

                ' A separator is added only between entries, so there is no leading comma.
                If (strLicensedModules <> "") Then
                    strLicensedModules &= ", "
                End If

                strLicensedModules = strLicensedModules & strProdName & " - " & strCompanyName
            Next

            Me.LicenseTypeTextBox.Text = Me.LicenseTypeTextBox.Text & strLicensedModules

            ' The module list gets a box 28 high instead of 15 so it can hold a longer list, and
            ' the controls below are shifted down to match.
            Me.LicenseTypeTextBox.Top = 6
            Me.LicenseTypeTextBox.Left = 3
            Me.LicenseTypeTextBox.Width = 411
            Me.LicenseTypeTextBox.Height = 28

            Me.RegisterDescLabel.Top = 36
            Me.RegisterDescLabel.Left = 3

            Me.SampleKeyLinkLabel.Top = 52
            Me.SampleKeyLinkLabel.Left = 160

            Me.LicenseKeyLabel.Top = 75
            Me.LicenseKeyLabel.Left = 3

            Me.LicenseKeyTextBox.Top = 75
            Me.LicenseKeyTextBox.Left = 6

            Me.ApplyButton.Top = 228
            Me.ApplyButton.Left = 275

            Me.CancelCommand.Top = 228
            Me.CancelCommand.Left = 347

        Else

            ' In product mode one config read supplies the company, the license info and the
            ' expiry date for the edition and version.
            Call LicenseUtilities.ReadWriteProductLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion, _
                "", "", "", "", "", "", strCompanyName, strProductInfo, "", 0, "", "", "", "", "", "", "", "", _
                "", "", Nothing, Nothing, strPrdExpDate)

            Me.LicenseTypeTextBox.Text = "License Type: "
            Me.LicenseTypeTextBox.Text = Me.LicenseTypeTextBox.Text & strProductInfo

            Me.LicenseTypeTextBox.Top = 6
            Me.LicenseTypeTextBox.Left = 3
            Me.LicenseTypeTextBox.Width = 411
            Me.LicenseTypeTextBox.Height = 15

            Me.RegisterDescLabel.Top = 25
            Me.RegisterDescLabel.Left = 3

            Me.SampleKeyLinkLabel.Top = 40
            Me.SampleKeyLinkLabel.Left = 160

            Me.LicenseKeyLabel.Top = 65
            Me.LicenseKeyLabel.Left = 3

            Me.LicenseKeyTextBox.Top = 65
            Me.LicenseKeyTextBox.Left = 7

            Me.ApplyButton.Top = 220
            Me.ApplyButton.Left = 275

            Me.CancelCommand.Top = 220
            Me.CancelCommand.Left = 347
        End If


        ' Empty license info means no existing license was found, so the text also mentions
        ' extending the evaluation.
        If (strProductInfo = "") Then
            'Load text
            Me.RegisterDescLabel.Text = "To register the software or to extend the evaluation period, enter or browse a valid " & _
            "path that contains the license file."
        Else
            'Load text
            Me.RegisterDescLabel.Text = "To register the software, enter or browse a valid path that contains the license file."
        End If

        ' An activation id is shown only when the company value is not "Multi License". Module
        ' mode uses ModuleName and ReleaseLabel, and product mode uses edition and version.
        If (strCompanyName = "Multi License") Then
            Me.PidLabel.Text = "Not applicable"
        Else
            If (objLicense.IsModuleBased()) Then
                Me.PidLabel.Text = LicenseUtilities.GetActivationId(LicenseUtilities.ModuleName, LicenseUtilities.ReleaseLabel)
            Else
                Me.PidLabel.Text = LicenseUtilities.GetActivationId(LicenseUtilities.ProductEdition, LicenseUtilities.ProductVersion)
            End If
        End If

        ' The id is shown in the text box placed at the label's left edge, not in the label
        ' itself.
        Me.PidLabel.Visible = False

        Me.PidTextBox.Text = Me.PidLabel.Text
        Me.PidTextBox.Left = Me.PidLabel.Left


        ' This replaces whichever text the branch above chose, so this is the description the user
        ' sees.
        Me.RegisterDescLabel.Text = "To register the software, copy and paste the license key in the textbox below:"

    End Sub

    ''' <summary>
    ''' Shows the license info file's text in the info box. The box is left empty and editable if
    ''' the file does not exist, and read-only with the form's background color once the file is
    ''' loaded.
    ''' </summary>
    Public Sub LoadActivateInfoFile(ByVal strActivateInfoFile As String)

        Dim strInfoFile As String = String.Empty

        Try
            Me.ActivateInfoTextBox.ReadOnly = False
            Me.ActivateInfoTextBox.Text = ""

            ' A missing file is not an error: no message appears and ReadOnly stays False.
            If (Not System.IO.File.Exists(strActivateInfoFile)) Then Exit Sub

            'Open the text file for input.    
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(strActivateInfoFile)

            Dim fsText As New System.IO.StreamReader(fs)

            strInfoFile = fsText.ReadToEnd()

            Me.ActivateInfoTextBox.Text = strInfoFile

            fsText.Close()
            fs.Close()

            Me.ActivateInfoTextBox.ReadOnly = True
            Me.ActivateInfoTextBox.BackColor = Me.BackColor
            Exit Sub

        Catch ex As Exception

            Call LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "fPassword", "LoadActivateInfoFile")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        Finally
            strInfoFile = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Returns True only if the config holds a non-empty serial key for this module and version,
    ''' and the text TransformText returns for the key has both this module's START and END markers,
    ''' e.g. "[MODULE Reports START]" and "[MODULE Reports END]" for Reports. On an exception it
    ''' returns the default, False.
    ''' </summary>
    Private Function ActivateModule(ByVal strNewLicenseKey As String, ByVal strProdName As String, ByVal strProdVersion As String) As Boolean

        Dim intStatus As Short
        Dim strInfoFile As String = String.Empty

        Dim strRegName As String = ""
        Dim strActivateKey As String = ""
        Dim strProductID As String = ""
        Dim strLicenseType As String = ""
        Dim strProductInfo As String = ""
        Dim strEditionType As String = ""
        Dim strRegCompany As String = ""
        Dim strNewSerialKey As String = ""
        Dim strActivateInfo As String = ""
        Dim strExpDate As String = ""

        Try

            'Load License type
            Call LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", LicenseUtilities.ConfigFilePath, strProdName, strProdVersion, _
            "", "", strRegName, "", strProductID, strProductInfo, strRegCompany, "", "", 0, "", "", "", "", "", "", _
            strActivateInfo, "", "", "", Nothing, Nothing, "")

            'Get the correct Activation Key Status
            Call LicenseUtilities.ReadWriteModuleLicense("USE_CONFIG_PASSWORD", "GET", strNewLicenseKey, strProdName, strProdVersion, _
                "", "", strActivateKey, "", strLicenseType, strEditionType, strNewSerialKey, "", "", intStatus, "", "", "", "", "", "", _
                strExpDate, "", "", "", Nothing, Nothing, "")


            ' With no serial key the marker check is skipped and the module is not offered.
            If (strNewSerialKey = "") Then
                ActivateModule = False
                Exit Function
            End If

            strInfoFile = LicenseUtilities.TransformText(1, strNewLicenseKey)

            ' Because And is used, both Contains calls run and both markers must be present.
            If (strInfoFile.Contains("[MODULE " & strProdName & " START]") _
                And strInfoFile.Contains("[MODULE " & strProdName & " END]")) Then

                ActivateModule = True

            Else
                ActivateModule = False
            End If

        Catch ex As Exception

            Call LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "fPassword", "ActivateModule")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Function

        Finally
            strInfoFile = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns True as soon as any non-blank pending module has both its START and END markers in
    ''' the transformed key, and False if none do or an error occurs.
    ''' </summary>
    Private Function IsValidLicenseKey(ByVal strNewLicenseKey As String) As Boolean

        Dim strInfoFile As String = String.Empty

        Try

            IsValidLicenseKey = False

            For Each strProdName As String In LicenseUtilities.PendingMessages

                If (Not String.IsNullOrEmpty(strProdName)) Then

                    ' The same key is transformed again for each module name. Only the marker
                    ' being searched for changes.
                    strInfoFile = LicenseUtilities.TransformText(1, strNewLicenseKey)
                    If (strInfoFile.Contains("[MODULE " & strProdName & " START]") _
                        And strInfoFile.Contains("[MODULE " & strProdName & " END]")) Then

                        IsValidLicenseKey = True
                        Exit Function
                    End If

                End If
            Next

        Catch ex As Exception

            ' Errors are only logged here; no message is shown, and the caller treats the key as
            ' invalid.
            Call LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "fPassword", "IsValidPassword")
            IsValidLicenseKey = False
            Exit Function

        Finally
            strInfoFile = Nothing
        End Try
    End Function

End Class
End Namespace
