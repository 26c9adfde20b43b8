' Starts a Windows Forms agent that runs the XPlicaSPServerAgent form with a port and an
' application data path, but first prepares error logging and checks that the SharePoint assembly
' is installed. Main calls InitializeProductErrorLogWriter first, then probes the SharePoint
' install folders, then reads the port from the command line. Those two steps fill the
' module-level port and appDataPath fields, which the form receives when it starts. Later failures
' are logged through ErrorLog.ActiveErrorLogWriter, so logging must be set up before anything
' else.
Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports System.Text

Module StartUp
    ''' <summary>
    ''' Public so other code can log through the same writer once InitializeProductErrorLogWriter
    ''' has configured it.
    ''' </summary>
    Public errorLogWriter As IErrorLogWriter
    Private logPath As String = String.Empty
    ''' <summary>
    ''' Stays empty unless exactly one command-line argument follows the executable path.
    ''' </summary>
    Private port As String = String.Empty
    ''' <summary>
    ''' Set only when the config file is missing next to the executable; otherwise it reaches the
    ''' form as an empty string.
    ''' </summary>
    Private appDataPath As String = String.Empty

    Sub Main()
        Try
            ' Environment.Exit ends the process without running the Finally block, so the form
            ' never starts when logging cannot be set up.
            If Not InitializeProductErrorLogWriter() Then
                Environment.Exit(Environment.ExitCode)
            End If
            ' Checks the ISAPI folders under the web server extensions versions 12, 14, 15 and 16,
            ' in that order, and stops at the first folder that holds Microsoft.SharePoint.Dll.
            Dim spcompPath As String = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles), "Microsoft Shared\web server extensions\12\ISAPI\Microsoft.SharePoint.Dll")
            If (Not File.Exists(spcompPath)) Then
                spcompPath = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles), "Microsoft Shared\web server extensions\14\ISAPI\Microsoft.SharePoint.Dll")
                If (Not File.Exists(spcompPath)) Then
                    spcompPath = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles), "microsoft shared\web server extensions\15\ISAPI\Microsoft.SharePoint.Dll")
                    If (Not File.Exists(spcompPath)) Then
                        spcompPath = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles), "microsoft shared\web server extensions\16\ISAPI\Microsoft.SharePoint.Dll")
                        If (Not File.Exists(spcompPath)) Then
                            ' Reached only when none of the four paths exist, so the logged path
                            ' is the last one tried, the version 16 folder.
                            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("StartUp", "SubMain", "Unable to find SharePoint components. Dockit Server Agent requires SharePoint component. Please install SharePoint components to continue. Dockit Server Agent will abort now." & " Path:" & spcompPath)
                            System.Windows.Forms.MessageBox.Show("Unable to find SharePoint components. Dockit Server Agent requires SharePoint components. Please install SharePoint components to continue. Dockit Server Agent will abort now.", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                            Environment.Exit(System.Environment.ExitCode)
                        End If
                    End If
                End If
            End If

            ' A parse failure returns early, but the Finally block still starts the form with
            ' whatever port value is set.
            If Not ParseCommandLineOptions() Then
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("StartUp", "SubMain", "Error in parsing commandline options")
                Return
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("StartUp", "SubMain", "Error: " & ex.Message)
        Finally
            ' This runs after a normal finish, after the early Return and after any caught
            ' exception, so the agent starts in all of those cases.
            System.Windows.Forms.Application.Run(New XPlicaSPServerAgent(port, appDataPath))
        End Try
    End Sub

    Private Function InitializeProductErrorLogWriter() As Boolean
        Dim status As Boolean = False
        Try
            Dim appConfigFilePath As String = Path.Combine(Application.StartupPath, "DockitBulkMigratorAgentConfig.xml")

            Dim logFilePath As String = String.Empty
            ' The public documents folder (CSIDL_COMMON_DOCUMENTS, FOLDERID_PublicDocuments)
            ' holds the Dockit13x subfolder.
            logFilePath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "Dockit13x")
            ' The config file is only tested for existence and never read here.
            If (Not File.Exists(appConfigFilePath)) Then
                appDataPath = logFilePath
            End If

            errorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
            errorLogWriter.ProductName = "DockitServerAgent"
            errorLogWriter.ProductLongName = "Dockit Server Agent"
            errorLogWriter.ProductVersion = "13.0"
            ' Log files go in a subfolder of the common documents path, so writing there may need
            ' administrator rights, as the error messages below tell the user.
            errorLogWriter.ErrorLogPath = System.IO.Path.Combine(logFilePath, "DockitServerAgent")
            status = True

        Catch openFailedException As FileOpenFailedException
            ' In each of these Catch branches status stays False, so the backup step is skipped
            ' and Main exits.
            System.Windows.Forms.MessageBox.Show("DockitServerAgent is unable to proceed." + System.Environment.NewLine + System.Environment.NewLine + "The following error occurred while opening error log file:" + System.Environment.NewLine + openFailedException.Message + System.Environment.NewLine + System.Environment.NewLine + " Please run the application as an administrator", "DockitServerAgent", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Catch checkingFailedException As HeaderCheckingFailedException
            System.Windows.Forms.MessageBox.Show("DockitServerAgent is unable to proceed." + System.Environment.NewLine + System.Environment.NewLine + "The following error occurred while retrieving log file header information:" + System.Environment.NewLine + checkingFailedException.Message + System.Environment.NewLine + System.Environment.NewLine + " Please run the application as an administrator", "DockitServerAgent", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show("DockitServerAgent is unable to proceed." + System.Environment.NewLine + System.Environment.NewLine + "The following error occurred while creating error log file:" + System.Environment.NewLine + e.Message + System.Environment.NewLine + System.Environment.NewLine + " Please run the application as an administrator", "DockitServerAgent", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try

        If status Then

            ' Size threshold in bytes. A log file at or above it is moved aside so a new log can
            ' start.
            Dim errorLogFileBackupSize As Long = 26240000
            Dim errorLogInfo As FileInfo = Nothing

            Try
                If (File.Exists(errorLogWriter.ErrorLogFile)) Then
                    errorLogInfo = New FileInfo(errorLogWriter.ErrorLogFile)

                    If (errorLogInfo.Length >= errorLogFileBackupSize) Then
                        If Not Directory.Exists(errorLogWriter.ErrorLogPath & "\Backup") Then
                            Directory.CreateDirectory(errorLogWriter.ErrorLogPath & "\Backup")
                        End If
                        ' The timestamp format gives names like 06_30_2020_14_05_09.txt, so a
                        ' second backup made within the same second would collide with the first.
                        errorLogInfo.MoveTo(errorLogWriter.ErrorLogPath & "\Backup\" + String.Format("{0:MM_dd_yyyy_HH_mm_ss}", DateTime.Now) & ".txt")
                    End If
                End If
            Catch ex As Exception
                ' A failed backup is only logged, and the function still returns True.
                errorLogWriter.WriteToLog("MyApplication", "InitializeProductErrorLogWriter", "Backing up log file", ex.Message)
            Finally
                errorLogInfo = Nothing
            End Try

        End If

        Return status
    End Function

    Private Function ParseCommandLineOptions() As Boolean
        Dim status As Boolean
        Try
            ' Parse the args for port.

            If Environment.GetCommandLineArgs().Length = 2 Then
                ' Skips element zero so that only the user argument is assigned to port.
                Dim discardFirstArg As Boolean = True
                For Each arg As String In Environment.GetCommandLineArgs()
                    arg = arg.Trim()
                    If discardFirstArg Then
                        discardFirstArg = False
                        Continue For
                    End If
                    port = arg.Trim()
                Next
            End If
            ' Success does not mean a port was found. It only means no exception occurred.
            status = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("StartUp", "ParseCommandLineOptions", ex.Message)
            status = False
        End Try
        Return status
    End Function

End Module
