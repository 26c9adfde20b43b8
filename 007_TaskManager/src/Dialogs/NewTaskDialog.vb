' Offers four radio-button task options (site collection, site, list, folder), shows a hover
' tooltip and a resource-based description as options change, and reports the chosen option
' through TaskType. TaskType reads the radio buttons' Tag values only while _taskType still holds
' TaskTypes.BulkImportInternal. In evaluation builds the constructor disables the site collection
' option and preselects the site option.
Imports Pelvera.Windows.Application.Usage

Namespace Dialogs
Public Class NewTaskDialog

#Region "New Task Option and its Handlers"
    ''' <summary>
    ''' One ToolTip instance is shared by all four options, so each hover handler rebinds it to the
    ''' control under the pointer.
    ''' </summary>
    Dim tooltip1 As New ToolTip()
    Public ReadOnly Property TaskType As String
        Get
            If Not _taskType = TaskTypes.BulkImportInternal Then
                Return _taskType
            End If
            ' Options are tested in the fixed order site collection, site, list; the first checked
            ' one wins, and its Tag object is converted to String on return.
            If siteCollOption.Checked Then
                Return siteCollOption.Tag
            End If
            If SiteOption.Checked Then
                Return SiteOption.Tag
            End If
            If listOption.Checked Then
                Return listOption.Tag
            End If
            ' The folder option's Tag is returned when none of the first three options is checked,
            ' and also when no option is checked at all.
            Return FolderOption.Tag
        End Get
    End Property
    Private Sub siteCollOption_MouseHover(sender As Object, e As EventArgs) Handles siteCollOption.MouseHover
        ' Clearing every association first leaves the shared tooltip holding only the text for the
        ' option just hovered.
        tooltip1.RemoveAll()
        tooltip1.SetToolTip(siteCollOption, String.Concat("Create your own Site Collection Provisioning Template with different configuration, structure and artifacts.", Environment.NewLine, "Designed with performance and reliability in mind."))
    End Sub
    Private Sub SiteOption_MouseHover(sender As Object, e As EventArgs) Handles SiteOption.MouseHover
        tooltip1.RemoveAll()
        tooltip1.SetToolTip(SiteOption, String.Concat("Create your own Site provisioning templates with different configuration, structure and artifacts.", Environment.NewLine, "Reuse your Site templates wherever you need them.", Environment.NewLine, "Clone Site artifacts into a new Site."))
    End Sub
    Private Sub FolderOption_MouseHover(sender As Object, e As EventArgs) Handles FolderOption.MouseHover
        tooltip1.RemoveAll()
        tooltip1.SetToolTip(FolderOption, String.Concat("Export/Import your Folder data (including metadata) ""seamlessly"" to/from another Folder. Supports both Standalone Library and List Folders.", Environment.NewLine, "Clone your Folder’s data (including Metadata) into another Folder in any other Site.", Environment.NewLine, "Designed with performance and reliability in mind."))
    End Sub
    Private Sub listOption_MouseHover(sender As Object, e As EventArgs) Handles listOption.MouseHover
        tooltip1.RemoveAll()
        tooltip1.SetToolTip(listOption, String.Concat("Create your own List/Library provisioning templates with different configuration, structure and artifacts.", Environment.NewLine, "Synchronize SharePoint content to your desktop and redistribute it.", Environment.NewLine, "Federate and seamlessly consolidate disparate information in a new List/Library.", Environment.NewLine, "Clone List/Library artifacts (including Content) into a new List/Library."))
    End Sub

    Dim currentSelectedRadioButton As RadioButton = Nothing
    Dim unselectionProcess As Boolean = False
    ''' <summary>
    ''' Starts as the BulkImportInternal value that makes TaskType derive its answer from the radio
    ''' buttons.
    ''' </summary>
    Private _taskType As String = TaskTypes.BulkImportInternal
#End Region

    Public Sub New()
        InitializeComponent()
        If Product.EvalType = EvalTypeEnum.Eval Then
            Me.siteCollOption.Enabled = False
            ' Setting Checked here raises SiteOption_CheckedChanged, so the description label is
            ' already filled when an evaluation dialog opens.
            Me.SiteOption.Checked = True
        End If
    End Sub

    Private Sub SiteOption_CheckedChanged(sender As Object, e As EventArgs) Handles SiteOption.CheckedChanged
        ' CheckedChanged fires on both checking and unchecking, and this handler does not test
        ' Checked, so the label shows the text of whichever option raised the event last.
        Me.lblBulkDescription.Text = String.Empty
        Me.lblBulkDescription.Text = String.Format(My.Resources.MigrationToGroupDescription, Environment.NewLine)
    End Sub

    Private Sub listOption_CheckedChanged(sender As Object, e As EventArgs) Handles listOption.CheckedChanged
        Me.lblBulkDescription.Text = String.Empty
        Me.lblBulkDescription.Text = String.Format(My.Resources.MigrationToUserDescription, Environment.NewLine)
    End Sub

    Private Sub FolderOption_CheckedChanged(sender As Object, e As EventArgs) Handles FolderOption.CheckedChanged
        Me.lblBulkDescription.Text = String.Empty
        Me.lblBulkDescription.Text = String.Format(My.Resources.MigrationFolderDescription, Environment.NewLine)
    End Sub

    Private Sub siteCollOption_CheckedChanged(sender As Object, e As EventArgs) Handles siteCollOption.CheckedChanged
        Me.lblBulkDescription.Text = String.Empty
        ' Any {0} placeholder in the resource text is replaced by a line break.
        Me.lblBulkDescription.Text = String.Format(My.Resources.MigrationToArchiveDescription, Environment.NewLine)
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
    End Sub
End Class
End Namespace
