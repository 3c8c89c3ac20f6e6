''' <summary>
''' The 30-day evaluation as every program checks it at start (LicenseManager.Evaluate): the
''' result is a licence-type number (1 = Evaluation, 0 = Unlicensed/expired) and IsLicenseValid
''' means "expired".
''' </summary>
Public Class TrialTests

    <Fact>
    Public Sub FreshDataFolderStartsTheEvaluationOnDayOne()
        Dim folder As New TrialFolder()
        Dim manager As LicenseManager = folder.NewManager()

        Dim result As Integer = manager.Evaluate("EDC", "2.0", 1)

        Assert.Equal(1, result)
        Assert.Equal(1, manager.GetRunCount())
        Assert.Equal(30, manager.GetStatusCode())
        Assert.False(manager.IsLicenseValid)
        ' The first run configured the machine and stamped the day of use.
        Assert.Contains("FIRSTTIME=NOFALSE", TrialFolder.Decrypt(File.ReadAllText(folder.ConfigFile)))
        Assert.Contains("[DATE]=[", TrialFolder.Decrypt(File.ReadAllText(folder.UsageFile)))
    End Sub

    <Theory>
    <InlineData(4, 5)>
    <InlineData(29, 30)>
    Public Sub DayOfTheEvaluationCountsFromTheFirstUsageStamp(firstUseDaysAgo As Integer, expectedDay As Integer)
        Dim folder As New TrialFolder()
        folder.NewManager().Evaluate("EDC", "2.0", 1)
        folder.WriteUsageStamps(-firstUseDaysAgo, -1)
        Dim manager As LicenseManager = folder.NewManager()

        Assert.Equal(1, CInt(manager.Evaluate("EDC", "2.0", 1)))
        Assert.Equal(expectedDay, manager.GetRunCount())
        Assert.False(manager.IsLicenseValid)
    End Sub

    <Fact>
    Public Sub EvaluationExpiresAfterThirtyOneDaysOfUsageStamps()
        Dim folder As New TrialFolder()
        folder.NewManager().Evaluate("EDC", "2.0", 1)
        folder.WriteUsageStamps(Enumerable.Range(-30, 31).ToArray())
        Dim manager As LicenseManager = folder.NewManager()

        Assert.Equal(0, CInt(manager.Evaluate("EDC", "2.0", 1)))
        Assert.True(manager.IsLicenseValid)
    End Sub

    <Fact>
    Public Sub UsageStampInTheFutureCountsAsExpired()
        Dim folder As New TrialFolder()
        folder.NewManager().Evaluate("EDC", "2.0", 1)
        folder.WriteUsageStamps(-2, 1)
        Dim manager As LicenseManager = folder.NewManager()

        Assert.Equal(0, CInt(manager.Evaluate("EDC", "2.0", 1)))
        Assert.True(manager.IsLicenseValid)
    End Sub

End Class
