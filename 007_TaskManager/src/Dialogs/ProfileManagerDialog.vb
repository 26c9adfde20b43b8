' Shows the stored user profiles in a list, lets the user add and remove them, and hands back the
' selected name when OK is pressed. Loading and removal go through a ProcessStatusUpdater: the
' dialog calls StartProcess with a process name, the updater raises ProcessStart, and the handler
' dispatches to Load or Remove, which report progress percentages back through
' OnProcessStatusUpdate. ProfileList is the shared state that Load rebuilds from
' ProfileManagerBase and Remove trims, and the private Invalidate enables RemoveButton only while
' the list holds entries.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Imports Pelvera.DMS
Imports Pelvera.Dockit.Configuration
Imports Pelvera.Windows.Dialogs
Imports TaskManager.Dialogs

Namespace Dialogs
Public Class ProfileManagerDialog

    ''' <summary>
    ''' Its ProcessStart event is the route by which StartProcess calls reach Load and Remove in
    ''' this dialog.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Stays empty until cmdOK_Click sets it, so UserName returns an empty string after Cancel.
    ''' </summary>
    Private _userName As String = String.Empty

    ''' <summary>
    ''' Refresh paints the dialog before the load starts, and Invalidate runs afterwards so
    ''' RemoveButton reflects the loaded count; the base call sits in Finally so the Shown event is
    ''' raised even if loading throws.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            Me.Refresh()
            processStatusUpdater.StartProcess(Me, Details.Load, Nothing)
            Me.Invalidate()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Localized.ProfileManagerDialog_Name, _
                                                     Details.Show, ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub

    ''' <summary>
    ''' The base call sits in Finally, so the Closed event is raised even if clearing the list
    ''' fails.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Try
            ClearList()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Localized.ProfileManagerDialog_Name, _
                                                     Details.Close, ex.Message)
        Finally
            MyBase.OnClosed(e)
        End Try
    End Sub

    ''' <summary>
    ''' LockWindowUpdate stops the list repainting while it is cleared and refilled; the Finally
    ''' block must release it with IntPtr.Zero, or the list would stay frozen after an exception.
    ''' </summary>
    Private Sub Load()
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate(Details.GeneralStatus, 0)
            UIManagement.LockWindowUpdate(Me.ProfileList.Handle)

            'Clear list
            Me.ProfileList.Items.Clear()

            'Populate user profile to the list 
            Me.ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Localized.ProfileManagerDialog_Name, Details.LoadProfiles, ex.Message)
        Finally
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            Me.ProfileList.Refresh()
            processStatusUpdater.OnProcessStatusUpdate(Details.GeneralStatus, 100)
        End Try
    End Sub

    ''' <summary>
    ''' Each profile is removed from the store and then from the list, and a failure on one name is
    ''' logged without stopping the rest; any failure sets result to False, and the Finally block
    ''' then reloads the list so it matches the store again.
    ''' </summary>
    Private Function Remove() As Boolean
        Dim result As Boolean = True
        Dim listIndexArray() As String = Nothing


        Try
            Dim itemCount As Integer = 0
            Dim maxItem As Integer = Me.ProfileList.SelectedItems.Count

            processStatusUpdater.OnProcessStatusUpdate(Details.DeleteStatus, 0)

            ' VB array bounds are upper indexes, so maxItem - 1 gives exactly maxItem slots; the
            ' selection is copied because removing items from the list changes SelectedItems
            ' during the loop.
            listIndexArray = New String(maxItem - 1) {}

            'Copy selected items to the array
            Me.ProfileList.SelectedItems.CopyTo(listIndexArray, 0)

            For Each userName As String In listIndexArray
                Try
                    'Removing selected user profiles from database
                    ProfileManagerBase.RemoveProfile(userName)

                    ' Removing the selected items from the list 
                    Me.ProfileList.Items.Remove(userName)

                    itemCount += 1
                    ' The / operator divides in floating point and CInt rounds, so with 3 selected
                    ' the steps report 33, 67 and 100.
                    processStatusUpdater.OnProcessStatusUpdate(Details.DeleteStatus, CInt(itemCount / maxItem * 100))

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Localized.ProfileManagerDialog_Name, _
                                                             Details.RemoveProfile, ex.Message)
                    result = False
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Localized.ProfileManagerDialog_Name, _
                                                        Details.RemoveProfiles, ex.Message)
            result = False
        Finally
            ' 100 is reported even when some removals failed.
            processStatusUpdater.OnProcessStatusUpdate(Details.DeleteStatus, 100)
            If Not result Then
                Load()
            End If
            listIndexArray = Nothing
        End Try
    End Function

    Private Sub ClearList()
        Try
            Me.ProfileList.Items.Clear()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Localized.ProfileManagerDialog_Name, _
                                                     Details.ClearList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shadows the inherited Invalidate by name, so Me.Invalidate() in OnShown calls this method.
    ''' </summary>
    Private Sub Invalidate()
        Me.RemoveButton.Enabled = (Me.ProfileList.Items.Count > 0)
    End Sub


    ''' <summary>
    ''' Using disposes the ProfileDialog after it closes. If adding the name to the list throws, the
    ''' list is reloaded through the updater and the new name is reselected, and a failed reselect
    ''' is ignored.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        'Open new profiling dialog box
        Using newProfileDialog As New ProfileDialog

        'If OK button is clicked in new profile dialog
        If newProfileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim result As Boolean = True
            Try
                Me.ProfileList.Items.Add(newProfileDialog.UserName)
                Me.ProfileList.SelectedItem = newProfileDialog.UserName
            Catch ex As Exception
                MessageBox.Show(Info.ErrorInfo + ex.Message, _
                                Info.InfoCaption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                result = False
            End Try
            Me.Refresh()
            If Not result Then
                'Repopulate the profile list to avoid the duplicate entries
                processStatusUpdater.StartProcess(Me, Details.Load, Nothing)
                Try
                    Me.ProfileList.SelectedItem = newProfileDialog.UserName
                Catch ex As Exception
                    'Do nothing
                End Try
            End If
            Invalidate()
        End If
        End Using
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        If Me.ProfileList.SelectedItems.Count > 0 Then
            ' Removal runs only after the user answers Yes; with nothing selected, an information
            ' message is shown instead.
            If MessageBox.Show(ResourceMessages.RemoveProfileConfirmation, Info.KeySettingsCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                processStatusUpdater.StartProcess(Me, Details.Remove, Nothing)
                Invalidate()
            End If
        Else
            MessageBox.Show(ResourceMessages.RemoveProfileEmpty, Info.KeySettingsCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Unknown process names are ignored. The Load case reports 100 again after Load has already
    ''' sent it.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case Details.Load
                processStatusUpdater.MarqueeStyle = True
                Load()
                processStatusUpdater.OnProcessStatusUpdate(Details.GeneralStatus, 100)
            Case Details.Remove
                [Remove]()
        End Select
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' A missing selection becomes an empty string, so UserName is never Nothing after OK.
        Dim selectedName As String = CStr(If(ProfileList.SelectedItem Is Nothing, "", ProfileList.SelectedItem))
        Me._userName = selectedName
        Me.DialogResult = DialogResult.OK
    End Sub

    Public ReadOnly Property UserName() As String
        Get
            Return Me._userName
        End Get
        
    End Property

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
