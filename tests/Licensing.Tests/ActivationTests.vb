''' <summary>Activation (ActivationForm, opened by LicenseManager.ShowLicenseForm).</summary>
Public Class ActivationTests

    <Fact>
    Public Sub ApplyAndCancelShowAndAWrongKeyIsRefusedWithTheEnginesMessage()
        Dim folder As New TrialFolder()
        Dim manager As LicenseManager = folder.NewManager()
        manager.Evaluate("EDC", "2.0", 1)
        Dim configBefore As String = File.ReadAllText(folder.ConfigFile)
        Dim applied As Boolean = False
        Dim buttonsInside As Boolean = False
        Dim driver As DialogDriver = Nothing

        driver = New DialogDriver(
            Sub(form)
                If form.GetType().Name <> "ActivationForm" Then Return
                If Not applied Then
                    applied = True
                    buttonsInside = {"cmdOk", "cmdCancel"}.All(Function(name) form.ClientRectangle.Contains(DialogDriver.Find(Of Button)(form, name).Bounds))
                    DialogDriver.Find(Of TextBox)(form, "txtFirst").Text =
                        "----- BEGIN LICENSE KEY (COPY BELOW THIS LINE) -----" & vbCrLf & "QUJDREVGR0g=" & vbCrLf &
                        "----- END LICENSE KEY (COPY ABOVE THIS LINE) -----"
                    DialogDriver.Click(form, "cmdOk")
                ElseIf driver.Messages.Count > 0 Then
                    DialogDriver.Click(form, "cmdCancel")
                End If
            End Sub)
        Using driver
            manager.ShowLicenseForm()
        End Using

        Assert.True(buttonsInside)
        Assert.Equal({"Invalid license key." & vbCrLf &
                      "Contact technical support (support@licensing-desk.example) with product name and version to receive the correct license key."},
                     driver.Messages)
        Assert.Equal(configBefore, File.ReadAllText(folder.ConfigFile))
        Assert.Equal(1, CInt(folder.NewManager().Evaluate("EDC", "2.0", 1)))
    End Sub

End Class
