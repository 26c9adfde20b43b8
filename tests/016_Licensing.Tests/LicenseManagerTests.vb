Public Class LicenseManagerTests

    ' J016-1: with no licence on the machine the manager reports none; no start, path or
    ' setting passes the check.
    <Fact>
    Public Sub NoLicenceFileLeavesTheProductUnlicensed()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "licence-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim manager As New LicenseManager()
        manager.ApplicationName = "Dockit"
        manager.BuildLicensePath(folder)
        manager.LoadLicenseData(0, "Dockit", folder, String.Empty, String.Empty)

        Assert.False(manager.IsLicensed)
        Assert.False(manager.HasExpiry)
    End Sub

End Class
