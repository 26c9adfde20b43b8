' Lets the user pick months for a scheduled task's first trigger and stores them as a single text
' list. DoDataExchange(True) ticks the month check boxes from Triggers(0).SelectedMonths, and
' DoDataExchange(False) rebuilds that text from the ticked boxes. Both paths first create a
' one-item trigger list when Triggers is Nothing. Each month check box's Tag holds its month
' number, which indexes _monthNames. OK closes the dialog only when at least one month is ticked.
Imports QuanoVex

Namespace Dialogs
Public Class ScheduleMonthOptionsDialog
    Private _scheduleSettings As ScheduleTaskSettings

    Private _selectedMonth As String
    ''' <summary>
    ''' Index 0 is an empty placeholder so month numbers 1 to 12 index the array directly; each
    ''' month check box's Tag must hold a value in that range.
    ''' </summary>
    Private _monthNames As String() = {"", My.q.bqv, My.q.apq, My.q.apr, My.q.aps, My.q.apt, My.q.apu, My.q.apv, My.q.apw, My.q.apx, My.q.apy, My.q.apz, My.q.aqa}

    Public Sub New(ByVal settings As ScheduleTaskSettings)
        ' This call is required by the Windows Form Designer.
        _scheduleSettings = settings
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Passing True copies the settings into the check boxes; False copies the ticked boxes back
    ''' into Triggers(0).
    ''' </summary>
    Public Sub DoDataExchange(ByVal info As Boolean)
        If info Then
            'load from _scheduleSettings object
            CheckSelectedMonthList()
        Else
            'set to the _scheduleSettings object
            If _scheduleSettings.Triggers Is Nothing Then
                ' Creates Triggers(0) so the assignment below has an element to write to; only the
                ' first trigger carries the months.
                Dim lstScheduleTrigger As New List(Of ScheduleTrigger)()
                Dim agentTrigger As New ScheduleTrigger()
                lstScheduleTrigger.Add(agentTrigger)
                _scheduleSettings.Triggers = lstScheduleTrigger
            End If


            ' ---- Monthly Option ----
            _scheduleSettings.Triggers(0).SelectedMonths = GenerateSelectedMonthList()
        End If
    End Sub

    Private Sub CheckSelectedMonthList()
        If _scheduleSettings.Triggers Is Nothing Then
            Dim lstScheduleTrigger As New List(Of ScheduleTrigger)()
            Dim agentTrigger As New ScheduleTrigger()
            lstScheduleTrigger.Add(agentTrigger)
            _scheduleSettings.Triggers = lstScheduleTrigger
        End If

        ' Always true at this point, because the block above fills in a missing trigger list.
        If Not _scheduleSettings.Triggers Is Nothing Then
            Dim strTemp As String = _scheduleSettings.Triggers(0).SelectedMonths
            ' A missing month list is treated as empty, so every month box ends up unticked.
            If strTemp Is Nothing Then
                strTemp = String.Empty
            End If

            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is CheckBox Then
                    Dim chk As CheckBox = CType(ctrl, CheckBox)
                    For iLoop As Integer = 1 To 12
                        ' Only boxes whose Tag equals 1 to 12 are touched; other check boxes keep
                        ' their state.
                        If ctrl.Tag = iLoop Then
                            ' Case-insensitive substring match: the box is ticked if its month
                            ' name appears anywhere in the stored text, and unticked otherwise.
                            chk.Checked = (strTemp.ToUpper.IndexOf(_monthNames(iLoop).ToUpper) > -1)
                            Exit For
                        End If
                    Next iLoop
                End If
            Next ctrl
        End If
    End Sub

    Private Function GenerateSelectedMonthList() As String
        Dim strResult As String = String.Empty

        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is CheckBox Then
                Dim chk As CheckBox = CType(ctrl, CheckBox)
                If chk.Checked Then
                    ' The separator goes only between names, never before the first. Names are
                    ' upper-cased and follow Me.Controls order. For example, with Tags 1 and 3
                    ' ticked, the result is name 1, then the separator, then name 3.
                    strResult &= IIf(strResult <> String.Empty, My.q.vi, "") & UCase(_monthNames(chk.Tag))
                End If
            End If
        Next ctrl
        Return strResult
    End Function

    Private Function ValidateSelectedMonth() As Boolean
        Dim bReturn As Boolean = True

        ' An empty result means no month box is ticked.
        If GenerateSelectedMonthList().Length = 0 Then
            Dim message As String = String.Empty
            ' Without a resource manager, the warning text stays empty.
            If m_resourceManger IsNot Nothing Then
                message = m_resourceManger.GetString(My.q.aou)
            End If
            ' The caption falls back to the dialog title when the task description is empty.
            MessageBox.Show(message, IIf(String.IsNullOrEmpty(_scheduleSettings.ScheduleTaskDescription), Me.Text, _scheduleSettings.ScheduleTaskDescription), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bReturn = False
        End If

        Return bReturn
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If ValidateSelectedMonth() Then
            ' On a modal dialog, setting DialogResult closes it; when validation fails, the dialog
            ' stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#Region "UI Language Related Codes"
    Private m_resourceManger As System.Resources.ResourceManager = Nothing

    ''' <summary>
    ''' Each caption key is the form name, then My.q.aon, then the control name. Nothing changes
    ''' while the resource manager is Nothing. Lookup errors are shown in a message box rather than
    ''' raised.
    ''' </summary>
    Private Sub UpdateUIControls()
        Try
            If m_resourceManger IsNot Nothing Then
                lblDescription.Text = m_resourceManger.GetString(My.q.zr) 'Specify monthly task schedule...

                chkMonthJan.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthJan.Name)
                chkMonthFeb.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthFeb.Name)
                chkMonthMar.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthMar.Name)
                chkMonthApr.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthApr.Name)
                chkMonthMay.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthMay.Name)
                chkMonthJun.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthJun.Name)
                chkMonthJul.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthJul.Name)
                chkMonthAug.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthAug.Name)
                chkMonthSep.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthSep.Name)
                chkMonthOct.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthOct.Name)
                chkMonthNov.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthNov.Name)
                chkMonthDec.Text = m_resourceManger.GetString(Me.Name & My.q.aon & chkMonthDec.Name)

                cmdOK.Text = m_resourceManger.GetString(Me.Name & My.q.aon & cmdOK.Name)
                cmdCancel.Text = m_resourceManger.GetString(Me.Name & My.q.aon & cmdCancel.Name)
                Me.Text = m_resourceManger.GetString(Me.Name & My.q.aom)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Captions are refreshed whenever the form's enabled state, text or visibility changes, or the
    ''' form is clicked.
    ''' </summary>
    Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged, Me.TextChanged, Me.VisibleChanged, Me.Click
        UpdateUIControls()
    End Sub

    Private Sub ScheduleMonthOptionsDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    End Sub

End Class
End Namespace
