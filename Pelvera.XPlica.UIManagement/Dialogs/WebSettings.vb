Imports System.Windows.Forms

Namespace Dialogs

    ''' <summary>
    ''' The parts of a SharePoint site a job's update migrates again: one check box each for the
    ''' site's pages, navigation, web parts, workflows, alerts, permissions and the lists' columns,
    ''' views, content types and IDs. All start checked for a new job, unchecked for an update.
    ''' </summary>
    Public Class WebSettings
        Inherits Form

        Private ReadOnly _options As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        Private Shared ReadOnly Names As String() = {"Master pages", "Themes", "Home page", "Top links", "Quick launch", "Site content types",
            "Site root documents", "Features", "Site web parts", "Site workflows", "Site workflow history", "User alerts", "Site permissions",
            "List quick launch", "List root documents", "List web parts", "List workflows", "List workflow history", "List permissions",
            "List views", "List columns", "List content types", "Retain document IDs", "Retain list item IDs"}

        Public Sub New(ByVal isNewTask As Boolean)
            Text = "Web Settings"
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Drawing.Size(360, 480)
            For Each name As String In Names
                _options.Items.Add(name, isNewTask)
            Next
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            bar.Controls.AddRange(New Control() {cancel, ok})
            Controls.AddRange(New Control() {_options, bar})
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        Private Function Checked(ByVal name As String) As Boolean
            Return _options.GetItemChecked(Array.IndexOf(Names, name))
        End Function

        Public ReadOnly Property MasterPages As Boolean
            Get
                Return Checked("Master pages")
            End Get
        End Property
        Public ReadOnly Property Themes As Boolean
            Get
                Return Checked("Themes")
            End Get
        End Property
        Public ReadOnly Property HomePage As Boolean
            Get
                Return Checked("Home page")
            End Get
        End Property
        Public ReadOnly Property TopLinks As Boolean
            Get
                Return Checked("Top links")
            End Get
        End Property
        Public ReadOnly Property QuickLaunch As Boolean
            Get
                Return Checked("Quick launch")
            End Get
        End Property
        Public ReadOnly Property SiteContentTypes As Boolean
            Get
                Return Checked("Site content types")
            End Get
        End Property
        Public ReadOnly Property SiteRootDocuments As Boolean
            Get
                Return Checked("Site root documents")
            End Get
        End Property
        Public ReadOnly Property Features As Boolean
            Get
                Return Checked("Features")
            End Get
        End Property
        Public ReadOnly Property SiteWebParts As Boolean
            Get
                Return Checked("Site web parts")
            End Get
        End Property
        Public ReadOnly Property SiteWorkflows As Boolean
            Get
                Return Checked("Site workflows")
            End Get
        End Property
        Public ReadOnly Property WorkflowHistory As Boolean
            Get
                Return Checked("Site workflow history")
            End Get
        End Property
        Public ReadOnly Property UserAlerts As Boolean
            Get
                Return Checked("User alerts")
            End Get
        End Property
        Public ReadOnly Property SitePermissions As Boolean
            Get
                Return Checked("Site permissions")
            End Get
        End Property
        Public ReadOnly Property ListQuickLaunch As Boolean
            Get
                Return Checked("List quick launch")
            End Get
        End Property
        Public ReadOnly Property ListRootDocuments As Boolean
            Get
                Return Checked("List root documents")
            End Get
        End Property
        Public ReadOnly Property ListWebParts As Boolean
            Get
                Return Checked("List web parts")
            End Get
        End Property
        Public ReadOnly Property ListWorkflows As Boolean
            Get
                Return Checked("List workflows")
            End Get
        End Property
        Public ReadOnly Property ListWorkflowHistory As Boolean
            Get
                Return Checked("List workflow history")
            End Get
        End Property
        Public ReadOnly Property ListPermission As Boolean
            Get
                Return Checked("List permissions")
            End Get
        End Property
        Public ReadOnly Property ListViews As Boolean
            Get
                Return Checked("List views")
            End Get
        End Property
        Public ReadOnly Property ListColumns As Boolean
            Get
                Return Checked("List columns")
            End Get
        End Property
        Public ReadOnly Property ListContentTypes As Boolean
            Get
                Return Checked("List content types")
            End Get
        End Property
        Public ReadOnly Property RetainDocumentID As Boolean
            Get
                Return Checked("Retain document IDs")
            End Get
        End Property
        Public ReadOnly Property RetainListItemID As Boolean
            Get
                Return Checked("Retain list item IDs")
            End Get
        End Property
    End Class

End Namespace
