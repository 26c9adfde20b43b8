Imports Pelvera.Windows.Application.Logging

' The data folder and the scheduler's folder are shared by the whole program, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the program's data folder and the task scheduler's folder at fresh folders; dialogs
''' run under Xvfb.
''' </summary>
Public MustInherit Class DialogTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "tm-" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = Path.Combine(Folder, "data")
        Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", Path.Combine(Folder, "scheduler"))
        ErrorLog.CreateErrorLogWriter().ErrorLogPath = Folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The closed forms' last window messages are handled here, so that the next test's modal
        ' dialog does not take them for its own.
        Application.DoEvents()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Runs a dialog's own event handler, as its button would.</summary>
    Protected Shared Sub Click(dialog As Form, handler As String)
        dialog.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {dialog, EventArgs.Empty})
    End Sub

    Protected Shared Function Field(Of T)(dialog As Form, name As String) As T
        Return CType(dialog.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(dialog), T)
    End Function

    ' Clicks a schedule dialog's OK. The password dialog it opens is answered as a user answers it:
    ' the password twice, then OK; each message box is closed.
    Protected Shared Sub ClickScheduleOk(dialog As Form, password As String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each open In Application.OpenForms.Cast(Of Form)().ToList()
                                           If TypeOf open Is Global.TaskManager.Dialogs.SchedulePasswordDialog Then
                                               Field(Of TextBox)(open, "txtPassword").Text = password
                                               Field(Of TextBox)(open, "txtConfirmPassword").Text = password
                                               Click(open, "cmdOk_Click")
                                           ElseIf open.GetType().Name = "MessageBoxForm" Then
                                               open.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            Click(dialog, "cmdOK_Click")
        End Using
    End Sub

    ' Runs an action, closing each message box it shows.
    Protected Shared Sub DismissingMessages(action As Action)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub
End Class
