Imports System.ComponentModel
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Controls
Imports Pelvera.DMS
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Dialogs

''' <summary>
''' Dialog for getting the SharePoint url, credentials and authentication details to load SharePoint sites.
''' </summary>
''' <remarks></remarks>
Public Class LoadFromSPDialog

#Region "Data Members"

    Dim WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private _connectProcessError As String
    Dim _ntfsAttributeReader As New NTFSAttributeReader
    Private _url As String
    Private _credential As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials
    Private _provider As StsProvider = StsProvider.SharePointOnPremises
    Private _authenticationMode As SPAuthenticationMode = SPAuthenticationMode.Default
    Dim _values As New List(Of String)

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Provides form for loading sites.
    ''' </summary>
    ''' <param name="loadSPusers">Checks for Loading Sites or users</param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal loadSPusers As Boolean = False, Optional ByVal loadSPPermissions As Boolean = False)

        InitializeComponent()
        If loadSPusers Then
            Me.Text = "Select SharePoint User Profile to load"
            BannerLabel.Text = "Specify SharePoint URL and provide credentials to load user profile."
        Else
            Me.Text = "Select SharePoint Web to load"
            BannerLabel.Text = "Specify SharePoint Web URL and the credentials to load Web information."
        End If
        ' This selects "Default" and raises SelectedIndexChanged before Load, so the profile
        ' controls start enabled. The profile list is still empty at this point.
        AuthenticationComboBox.SelectedIndex = 0
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Gets selected provider
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Provider() As StsProvider
        Get
            Return _provider
        End Get
    End Property

    ''' <summary>
    ''' Gets credential object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Credentials() As System.Net.ICredentials
        Get
            Return _credential
        End Get
    End Property

    ''' <summary>
    ''' Gets selected authentication mode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AuthenticationMode() As SPAuthenticationMode
        Get
            Return _authenticationMode
        End Get
    End Property

    ''' <summary>
    ''' Gets entered site URL
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property URL() As String
        Get
            Return _url
        End Get
    End Property

#End Region

#Region "Event Handlers for Non-UI Controls"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If String.IsNullOrEmpty(SharePointURLTextBox.Text.Trim) Then
                ' cmdOK has DialogResult OK, so resetting it to None is what keeps the dialog open
                ' after the error message.
                Me.DialogResult = Windows.Forms.DialogResult.None
                MessageBox.Show("SharePoint URL is not specified.", "Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                _url = SharePointURLTextBox.Text.Trim
                ' The combo index is stored directly as the mode, so the item order "Default",
                ' "Integrated", "Basic", "Anonymous" must keep matching the SPAuthenticationMode
                ' numbering.
                _authenticationMode = AuthenticationComboBox.SelectedIndex
                If _authenticationMode = SPAuthenticationMode.Saml Then
                    _provider = StsProvider.SharePointOnline
                Else
                    _provider = StsProvider.SharePointOnPremises
                End If
                ' Credentials are resolved from the selected profile name only for on-premises.
                ' Otherwise the current default credentials are left in place.
                If _provider = StsProvider.SharePointOnPremises Then _credential = ProfileManagerBase.GetNetworkCredential(ProfileList.Text)
            End If
        Catch ex As Exception
            ' An exception while reading the selection or resolving the profile keeps the dialog
            ' open instead of returning OK with partial values.
            Me.DialogResult = Windows.Forms.DialogResult.None
            MessageBox.Show(ex.Message, "Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("LoadFromSPDialog", "cmdOK_Click", ex.Message)
        End Try
    End Sub

#End Region

#Region "Event Handlers for Form and UI Controls"

    ''' <summary>
    ''' Handles the Load event of the form.
    '''   Loads the profiles and then starts loading the URL history.
    ''' </summary>
    ''' <param name="sender">The object that which raised the event.</param>
    ''' <param name="e">The EventArgs object</param>
    ''' <remarks>This code uses properties and methods which belong to assembly DMS (Assembly).</remarks>
    Private Sub LoadFromSP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Profiles are filled before the history load starts, so the profile list is usable right
        ' away.
        LoadProfiles()
        processStatusUpdater.StartProcess(Me, "Loading SharePoint Sites...", Nothing)
    End Sub

    ''' <summary>
    ''' Handles the ProcessStart event for the ProcessStatusUpdater object.
    '''   Retrieves the URL history used to complete the entered SharePoint URL.
    ''' </summary>
    ''' <param name="e">The ProcessStartEventArgs object.</param>
    ''' <param name="sender"></param>
    ''' <remarks>This code uses properties and methods which belong to assembly DMS (Assembly).</remarks>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        processStatusUpdater.MarqueeStyle = True
        If e.ProcessName = "Loading SharePoint Sites..." Then
            ' Until this replaces the empty list, pressing Enter finds no match and leaves the URL
            ' unchanged.
            _values = IEHistory.GetHistory(processStatusUpdater)
        End If
    End Sub

    ''' <summary>
    ''' Handles the ProcessCancel event for the ProcessStatusUpdater object.
    '''   Sets Cancel property of ProcessCancelEventArgs object to False for process other than loading SharePoint sites.
    ''' </summary>
    ''' <param name="e">The ProcessCancelEventArgs object.</param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Only processes other than the history load are forced to continue. For the history load,
        ' any cancel request stands.
        If e.ProcessName <> "Loading SharePoint Sites..." Then e.Cancel = False
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Loads profiles in security profile drop-down list.
    ''' </summary>
    ''' <remarks>This code uses methods/functions/enums which belong to assembly DMS (Assembly).</remarks>
    Private Sub LoadProfiles()
        ProfileList.Items.Clear()
        ' "Current Credentials" is always item 0, so the list is never empty even when no profiles
        ' are saved.
        ProfileList.Items.Add("Current Credentials")
        ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
        ProfileList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Opens Profile Manager Dialog.
    ''' </summary>
    ''' <remarks>This code uses functions which belong to assembly DMS (Assembly).</remarks>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Using profileManager As New ProfileManagerDialog
            profileManager.ShowDialog(Me)
        End Using
        ' Reloading picks up profiles added or removed in the manager. The selection returns to
        ' "Current Credentials".
        LoadProfiles()
    End Sub

    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ' Index 3 is "Anonymous", which uses no profile.
        If AuthenticationComboBox.SelectedIndex = 3 Then
            ProfileList.Enabled = False
            cmdBrowse.Enabled = False
        Else
            ProfileList.Enabled = True
            cmdBrowse.Enabled = True
        End If
    End Sub

    Private Sub SharePointURLTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles SharePointURLTextBox.PreviewKeyDown
        If e.KeyCode = Keys.Enter Then
            ' Only text not already starting with "https" or "http://" (any case) is completed when
            ' Enter is pressed.
            If Not (SharePointURLTextBox.Text.StartsWith("https", StringComparison.OrdinalIgnoreCase) OrElse SharePointURLTextBox.Text.StartsWith("http://", StringComparison.OrdinalIgnoreCase)) Then
                Dim Keyword As String = SharePointURLTextBox.Text
                Dim Found As String = Array.Find(Of String)(_values.ToArray(), Function(x) x.ToUpper.Contains(Keyword.ToUpper))
                If Not String.IsNullOrEmpty(Found) Then
                    If Found.Contains("http://") Then
                        SharePointURLTextBox.Text = "http://" + Keyword
                    Else
                        SharePointURLTextBox.Text = "https://" + Keyword
                    End If
                    ' Moving the caret to the end lets further typing append to the completed
                    ' address.
                    SharePointURLTextBox.SelectionStart = SharePointURLTextBox.Text.Length
                    SharePointURLTextBox.SelectionLength = 0
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
