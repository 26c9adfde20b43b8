' Windows Forms under Mono is not safe across test threads, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LicenseManagerTests

    ' With no licence on the machine the manager reports none; no start, path or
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

    ' A licence file that cannot be read back is reported to the user, not thrown, and leaves
    ' the product unlicensed.
    <Fact>
    Public Sub CorruptLicenceFileIsReportedAndLeavesTheProductUnlicensed()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "licence-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim licenceFile As String = Path.Combine(folder, "licence.dat")
        File.WriteAllText(licenceFile, "not a licence")
        Dim manager As New LicenseManager()
        manager.ApplicationName = "Dockit"
        manager.BuildLicensePath(licenceFile)

        Dim licensed As Boolean = True
        Dim shown As Integer = 0
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           shown += 1
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            manager.LoadLicenseData(0, "Dockit", licenceFile, String.Empty, String.Empty)
            licensed = manager.IsLicensed
        End Using
        Assert.False(licensed)
        Assert.True(shown >= 1)
        Directory.Delete(folder, True)
    End Sub

    ' The registration form opens from the manager and refuses a key typed into it: the
    ' key is read with the licence cipher, whose keys are hidden, so no key passes the check.
    <Fact>
    Public Sub RegistrationFormRefusesAKey()
        Dim manager As New LicenseManager()
        manager.ApplicationName = "Dockit"
        Dim answered As DialogResult? = Nothing
        Using messages As New Timer With {.Interval = 100}, registration As New Timer With {.Interval = 100}
            AddHandler messages.Tick, Sub()
                                          For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                              box.Close()
                                          Next
                                      End Sub
            AddHandler registration.Tick, Sub()
                                              Dim form = Application.OpenForms.OfType(Of LicenseRegistrationForm)().FirstOrDefault()
                                              If form Is Nothing OrElse answered.HasValue Then Return
                                              form.txtFirst.Text = "AAAAA-BBBBB-CCCCC-DDDDD"
                                              form.cmdOk.PerformClick()
                                              answered = form.DialogResult
                                              form.cmdCancel.PerformClick()
                                          End Sub
            messages.Start()
            registration.Start()
            manager.ShowRegistrationForm()
        End Using
        Assert.Equal(DialogResult.None, answered)
    End Sub

End Class
