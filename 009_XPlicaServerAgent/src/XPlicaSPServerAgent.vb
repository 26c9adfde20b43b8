' Hosts a WCF service over plain HTTP on a user-chosen localhost port and lets the user start and
' stop it from buttons, tray menu items and the tray icon. StartService builds and opens the
' shared ServiceHost, and the stop paths close it. Each path then switches the controls through
' enableStartControls or enableStopControls and sets serviceRunning, which the tray balloon text
' reads. The status label text also acts as state, because FormClosing compares it with "Service
' stopped." to choose its warning.
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports Pelvera.Office.Application.Logging
Imports System.ComponentModel
Imports System.Threading
Imports System.ServiceModel.Channels


Public Class XPlicaSPServerAgent
    ''' <summary>
    ''' Shared by all instances of the form and exposed through ServHost. Each stop or close path
    ''' checks it for Nothing and for the Opened state before closing it.
    ''' </summary>
    Public Shared host As ServiceHost = Nothing
    Public portNo As String = String.Empty
    ''' <summary>
    ''' Stores the setting whether the agent is running or not.
    ''' </summary>
    ''' <remarks>Is set to True if the hosting is successfully done.</remarks>
    Dim serviceRunning As Boolean = False


#Region "Constructors"


    ''' <summary>
    ''' Leaves the form in the stopped layout, with Stop disabled and the progress image hidden, so
    ''' starting is the only action offered.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        txtPort.Focus()
        stopBtn.Enabled = False
        ProBox.Visible = False
    End Sub

    ''' <summary>
    ''' Chains to the default constructor so the controls exist before their text is set. A
    ''' non-empty port starts hosting from inside the constructor, so the window can appear already
    ''' running. appdataPath is only shown in its text box.
    ''' </summary>
    Sub New(ByVal port As String, ByVal appdataPath As String)
        Me.New()
        txtAppData.Text = appdataPath
        txtPort.Text = port

        If (Not port.Equals(String.Empty)) Then
            StartService(port)
        End If
    End Sub

#End Region


#Region "Properties"
    Public ReadOnly Property ServHost() As ServiceHost
        Get
            Return host
        End Get
    End Property


#End Region


#Region "Methods"

    Private Sub StartService(ByVal port As String)
        Try
            serviceTimer.Interval = 500
            If (Not String.IsNullOrEmpty(port)) Then
                ' The timer starts before Open, so every Catch stops it again when opening fails.
                serviceTimer.Start()
                'Create a new ServiceHost to host the service for the specified base address.
                Dim baseAddress As New Uri("http://localhost:" + port)
                ' Each call builds a new host and stores it in the shared field, replacing the
                ' previous reference.
                host = New ServiceHost(GetType(SharePointAgent), baseAddress)
                host.AddServiceEndpoint(GetType(ISharePointAgent), New BasicHttpBinding(), "SPHost")
                'Open the ServiceHost to create listeners and start listening for messages.
                host.Open()
                ' These status strings must match exactly, because FormClosing compares the label
                ' against "Service stopped.".
                lblStatus.Text = "Service started."
                enableStartControls()
                serviceRunning = True

                PictureBox1.Image = My.Resources.Resources.WSYellow
                StatusPicBox.Image = My.Resources.Resources.Available
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DockitSPAgent", "StartService", "Service is started.")

            End If
        Catch ex As HttpListenerException
            serviceTimer.Stop()
            StartUp.errorLogWriter.WriteToLog("DockitSPServerAgent", "StartService", ex.Message)
            lblStatus.Text = "Service stopped."
            serviceRunning = False
            StatusPicBox.Image = My.Resources.Resources.notavailable
        Catch ex As AddressAlreadyInUseException
            serviceTimer.Stop()
            StartUp.errorLogWriter.WriteToLog("DockitSPServerAgent", "StartService", ex.Message)
            lblStatus.Text = "Service stopped."
            serviceRunning = False
            StatusPicBox.Image = My.Resources.Resources.notavailable

        Catch ex As Exception
            serviceTimer.Stop()
            StartUp.errorLogWriter.WriteToLog("DockitSPServerAgent", "StartService", ex.Message)
            lblStatus.Text = "Service stopped."
            StatusPicBox.Image = My.Resources.Resources.notavailable
            serviceRunning = False

        End Try
    End Sub

    ''' <summary>
    ''' Matches StartService so it can be passed to Control.Invoke and run on the form's thread.
    ''' </summary>
    Private Delegate Sub StartProcess(ByVal port As String)

    Private Sub btn_start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_start.Click
        If Not String.IsNullOrEmpty(txtPort.Text) Then
            ' A click handler already runs on the UI thread, so the direct call is the branch
            ' normally taken.
            If InvokeRequired Then
                Invoke(New StartProcess(AddressOf StartService), txtPort.Text)
            Else
                StartService(txtPort.Text)
            End If
        Else
            ' With no port, nothing is hosted, and focus goes back to the port box.
            MessageBox.Show("Please enter the port number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtPort.Focus()
        End If


    End Sub

    Private Sub stopBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stopBtn.Click
        stopRunningWithAlert()
    End Sub

    ''' <summary>
    ''' Any label text other than "Service stopped." gets the longer warning, including the
    ''' designer's initial text. Yes closes an opened host and lets the form close. No cancels the
    ''' close.
    ''' </summary>
    Private Sub XPlicaSPServerAgent_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim result As DialogResult = DialogResult.No
            If (Not lblStatus.Text.Equals("Service stopped.")) Then
                result = MessageBox.Show("Are you sure you want to close Dockit Server Agent?" & vbCrLf & vbCrLf & "This may result in terminating the migration process abruptly.", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Else
                result = MessageBox.Show("Are you sure you want to close Dockit Server Agent?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            End If



            If result = DialogResult.Yes Then
                If host IsNot Nothing AndAlso host.State = CommunicationState.Opened Then
                    host.Close()
                    serviceTimer.Stop()
                End If
                e.Cancel = False
                Exit Sub

            Else
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            ' Shows the inner exception when there is one, and the outer exception otherwise.
            MessageBox.Show(If(ex.InnerException, ex).ToString(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            lblStatus.Text = "Service started."

        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation first. If the host is Nothing, or is in any state other than Opened,
    ''' the method returns without touching the UI. After closing, it switches to the stopped layout
    ''' and the red image. An exception restores the running status instead.
    ''' </summary>
    Public Sub stopRunningWithAlert()
        Try
            Dim result As DialogResult = MessageBox.Show("Are you sure you want to stop Dockit Server Agent service?" & vbCrLf & vbCrLf & "This may result in terminating the migration process abruptly.", "Stop Migration", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                If host IsNot Nothing Then
                    If host.State = CommunicationState.Opened Then
                        host.Close()

                    Else
                        Exit Sub
                    End If
                    lblStatus.Text = "Service stopped."
                    enableStopControls()
                    serviceTimer.Stop()
                    serviceRunning = False
                    StatusPicBox.Image = My.Resources.Resources.notavailable
                    PictureBox1.Image = My.Resources.Resources.WSRed
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(If(ex.InnerException, ex).ToString(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DockitServerAgent", "stopRunningWithoutAlert", ex.Message)
            lblStatus.Text = "Service is running..."
            serviceRunning = True
        End Try

    End Sub

    ''' <summary>
    ''' Matches stopRunning so a caller can marshal it to the form's thread with Invoke.
    ''' </summary>
    Public Delegate Sub StopHandlerCallBack(ByVal _host As ServiceHost, ByVal port As String)

    ''' <summary>
    ''' Closes the given host without asking, then in Finally pauses the calling thread for 5000 ms
    ''' and calls StartService with port. The net effect is a restart. Finally runs even when the
    ''' host was not open or close failed. A Nothing host raises an exception that the Catch
    ''' handles, so the restart still happens.
    ''' </summary>
    Public Sub stopRunning(ByVal _host As ServiceHost, ByVal port As String)
        Try
            If _host.State = CommunicationState.Opened Then
                _host.Close()
                lblStatus.Text = "Service stopped."
                enableStopControls()
                serviceTimer.Stop()
                serviceRunning = False
                StatusPicBox.Image = My.Resources.Resources.notavailable
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DockitSPServerAgent", "StopRunning", "Service Stopped.")
            End If
        Catch ex As Exception
            lblStatus.Text = "Service started."
            StatusPicBox.Image = My.Resources.Resources.Available
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DockitSPServerAgent", "StopRunning", "Couldn't stop the service. " & ex.Message)
            serviceRunning = True


        Finally
            Thread.Sleep(5000)
            StartService(port)
        End Try

    End Sub

    Private Delegate Sub tick()

    Private Sub serviceTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serviceTimer.Tick

    End Sub

    ''' <summary>
    ''' Running layout: only Stop is enabled, and the port box is read-only so the port shown stays
    ''' the one being hosted.
    ''' </summary>
    Private Sub enableStartControls()
        stopBtn.Enabled = True
        btn_start.Enabled = False
        proboxBG.Visible = False
        ProBox.Visible = True
        txtPort.ReadOnly = True
        StartToolStripMenuItem.Enabled = False
        StopToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' The reverse of enableStartControls. It restores the stopped layout so a new port can be
    ''' entered and started.
    ''' </summary>
    Private Sub enableStopControls()
        proboxBG.Visible = True
        ProBox.Visible = False
        txtPort.ReadOnly = False
        btn_start.Enabled = True
        StartToolStripMenuItem.Enabled = True
        StopToolStripMenuItem.Enabled = False
        stopBtn.Enabled = False

    End Sub

#End Region


    ''' <summary>
    ''' Minimizing hides the form to the notification area. The balloon is shown for 3000 ms, and
    ''' its text follows serviceRunning.
    ''' </summary>
    Private Sub XPlicaSPServerAgent_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
            notifyIcon.Visible = True
            notifyIcon.BalloonTipTitle = "Dockit Server Agent"

            If serviceRunning Then
                notifyIcon.BalloonTipText = "Service started."
            Else
                notifyIcon.BalloonTipText = "Service is stopped."
            End If

            notifyIcon.ShowBalloonTip(3000)
        End If
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A left click toggles between the restored window and the hidden, tray-only state. Other
    ''' buttons are ignored here.
    ''' </summary>
    Private Sub notifyIcon_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles notifyIcon.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Me.WindowState = FormWindowState.Minimized Then
                Me.Show()
                Me.WindowState = FormWindowState.Normal
                notifyIcon.Visible = False
            Else
                Me.WindowState = FormWindowState.Minimized
                Me.Hide()
                notifyIcon.Visible = True
            End If
        End If
    End Sub


    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        notifyIcon.Visible = False
    End Sub


    ''' <summary>
    ''' Control.Invoke called on the owning thread runs synchronously, so serviceRunning already
    ''' reflects this start attempt when the balloon text is chosen. An empty port makes
    ''' StartService do nothing, so the form is restored for the user to enter a port.
    ''' </summary>
    Private Sub StartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartToolStripMenuItem.Click
        Invoke(New StartProcess(AddressOf StartService), txtPort.Text)
        If txtPort.Text.Equals(String.Empty) Then
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            notifyIcon.Visible = False
        Else
            notifyIcon.Visible = True
            notifyIcon.BalloonTipText = If(serviceRunning, "Service is started.", "Service is stopped.")
            notifyIcon.ShowBalloonTip(3000)
        End If

    End Sub

    ''' <summary>
    ''' The balloon appears whenever serviceRunning is False afterwards, including when the user
    ''' declines while the service is already stopped.
    ''' </summary>
    Private Sub StopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        Try
            stopRunningWithAlert()
            If Not serviceRunning Then
                notifyIcon.BalloonTipText = "Service is stopped."
                notifyIcon.ShowBalloonTip(3000)
            End If

        Catch ex As Exception
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "StopToolStripMenuItem", ex.Message)
            MessageBox.Show(ex.Message)

        End Try


    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Try
            AboutDialog.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Dockit Server Agent", "AboutToolStripMenuItem", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Creates a late-bound COM object by ProgID, sets its ScheduleHandle property, and starts the
    ''' named task. The result is True only if all three steps succeed. Any failure is logged and
    ''' returns False, and Finally releases the local reference.
    ''' </summary>
    Private Function createSchedule(ByVal TaskName As String) As Boolean
        Dim bRetVal As Boolean = False
        Dim objScheduler As Object = Nothing

        Try
            objScheduler = CreateObject("XPlicaScheduleMgr.JobScheduler")

            objScheduler.ScheduleHandle = "XPlicaScheduleMgrLIB_1286"

            objScheduler.StartTask(TaskName)
            bRetVal = True

        Catch ex As Exception
            bRetVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", "OnAction - RunNow", ex.Message)
        Finally
            objScheduler = Nothing
        End Try
        Return bRetVal
    End Function

End Class
