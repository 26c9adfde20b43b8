Imports Pelvera.DocKIT.Utilities.WorkflowManagement
Imports System
Imports System.Collections

Imports System.Xml.Linq
Imports Pelvera.DocKIT.Core.Logging
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>
    ''' Workflows of one list item, loaded once when the collection is built.
    ''' </summary>
    Public Class SPWorkflowCollection
        Inherits CollectionBase

        ''' <summary>
        ''' The constructor fills both fields before calling LoadWorkflows because the load reads
        ''' the parent list's web, URL and request manager through them. The list is taken once from
        ''' the item's ContainingList, so the collection keeps that list even if the item's own
        ''' property later changes.
        ''' </summary>
        Friend Sub New(ByVal parentItem As SPListItem, ByVal isWorkflowQueueing As Boolean)
            Me._parentItem = parentItem
            Me._parentList = parentItem.ContainingList
            Me.LoadWorkflows(isWorkflowQueueing)

        End Sub

        ''' <summary>
        ''' Failures are logged, never thrown. Workflows added before an error stay in the
        ''' collection.
        ''' </summary>
        Private Sub LoadWorkflows(ByVal isWorkflowQueueing As Boolean)
            ' The service client is declared outside the Try. Any failure while building it,
            ' setting its URL and credentials, or calling the service goes to the outer catch and
            ' is logged as an initiation error.
            Dim workflowManager As Workflow
            Try
                ' Webs whose version family is zero get an empty collection, without any service
                ' call.
                If Me._parentList.ParentWeb.Version.Family > 0 Then
                    workflowManager = New Workflow()
                    ' The workflow management URL is built from the web's URL. The credentials
                    ' come from the list's request manager, through ContainingList, which returns
                    ' _parentList.
                    workflowManager.Url = RequestManagement.HttpRequestManager.GetManagementUrl(Me._parentList.ParentWeb.Url, RequestManagement.HttpRequestManager.ManagementType.Workflow)
                    workflowManager.Credentials = Me.ContainingList.RequestManager.Credentials
                    ' The web's request manager applies its credential configuration to the
                    ' client. This has to happen before the service call on the next line.
                    Me._parentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(workflowManager, Me._parentList.ParentWeb.Url)
                    ' One service call per collection fetches the whole workflow page for the
                    ' item, keyed by the item's absolute URL.
                    Dim XMLWorkflowPage As XmlNode = workflowManager.GetWorkflowDataForItem(Me._parentItem.AbsoluteUrl)
                    ' Each workflow gets its own wrapper element holding only its instance, which
                    ' SPWorkflow reads as its first node.
                    Dim tempNode As XElement = New XElement(XName.[Get](WorkflowConstants.PARENT_WORKFLOWNODE_TAGNAME, ""))
                    tempNode.Add("")
                    ' The namespace manager shares the response document's name table. The three
                    ' prefixes registered here must be in place before the XPath lookups below, or
                    ' the prefixed paths cannot resolve.
                    Dim xmlNamespaceManager As XmlNamespaceManager = New XmlNamespaceManager(XMLWorkflowPage.OwnerDocument.NameTable)
                    xmlNamespaceManager.AddNamespace(WorkflowConstants.SOAPENVELOPENODE_TAGNAME, WorkflowConstants.SOAPENVELOPE_XMLNAMESPACE)
                    xmlNamespaceManager.AddNamespace(WorkflowConstants.SOAPBODYNODE_TAGNAME, WorkflowConstants.SOAPBODY_XMLNAMESPACE)
                    xmlNamespaceManager.AddNamespace(WorkflowConstants.GET_WORKFLOW_RESPONSETAG, WorkflowConstants.GET_WORKFLOW_RESPONSE_XMLNAMESPACE)
                    Try
                        ' SelectSingleNode returns Nothing when a path matches nothing. Only
                        ' instancesData is checked before it is iterated. In the other branch,
                        ' iterating a Nothing associationsData throws, and the inner catch below
                        ' logs it.
                        Dim instancesData As XmlNode = XMLWorkflowPage.SelectSingleNode(WorkflowConstants.WF_INSTANCE_DATA_XPATH, xmlNamespaceManager)
                        Dim associationsData As XmlNode = XMLWorkflowPage.SelectSingleNode(WorkflowConstants.WF_ASSOC_DATA_XPATH, xmlNamespaceManager)
                        ' Queueing mode keeps every instance without association data, so only the
                        ' name and association ID are filled.
                        If isWorkflowQueueing Then
                            If Not instancesData Is Nothing Then
                                For Each instanceNode As XmlNode In instancesData
                                    ' The XmlNode is copied through an XmlWriter into a new
                                    ' XDocument so that its root can be added to the LINQ to XML
                                    ' wrapper element.
                                    Dim workflowSection As XDocument = New XDocument()
                                    Using workflowWriter As XmlWriter = workflowSection.CreateWriter()
                                        instanceNode.WriteTo(workflowWriter)
                                    End Using
                                    tempNode.Add(workflowSection.Root)
                                    ' Nothing stands in for the association node in queueing mode.
                                    Me.InnerList.Add(New SPWorkflow(Me._parentItem.ParentWeb, Nothing, tempNode))
                                    ' A fresh wrapper makes the next instance the first node of
                                    ' its own wrapper.
                                    Dim tempNodeReset As XElement = New XElement(XName.[Get](WorkflowConstants.PARENT_WORKFLOWNODE_TAGNAME, ""))
                                    tempNodeReset.Add("")
                                    tempNode = tempNodeReset

                                Next
                            End If
                        Else
                            If Not instancesData Is Nothing Then
                                Dim counter As Integer = 0
                                ' For each instance, the loop scans the associations in document
                                ' order until one has the same ID.
                                For Each instanceNode As XmlNode In instancesData
                                    For Each associationNode As XmlNode In associationsData
                                        ' counter is the position of the current instance in
                                        ' instancesData and picks the core-data node at that
                                        ' index.
                                        Dim itemID As String = instanceNode.SelectNodes(WorkflowConstants.WORKFLOW_CORE_DATA_XPATH, xmlNamespaceManager)(counter).Attributes(WorkflowConstants.ID).Value
                                        ' String.Equals here compares case-sensitively and
                                        ' ordinally, so IDs must match exactly.
                                        If itemID.Equals(associationNode.Attributes(WorkflowConstants.ID).Value) Then
                                            ' Only associations with status 2 or 1026 are kept. An
                                            ' instance with no matching association is skipped.
                                            If CInt(associationNode.Attributes(WorkflowConstants.INTERNAL_STATUS).Value) = 2 OrElse CInt(associationNode.Attributes(WorkflowConstants.INTERNAL_STATUS).Value) = 1026 Then
                                                Dim workflowSection As XDocument = New XDocument()
                                                Using workflowWriter As XmlWriter = workflowSection.CreateWriter()
                                                    instanceNode.WriteTo(workflowWriter)
                                                End Using
                                                tempNode.Add(workflowSection.Root)
                                                Me.InnerList.Add(New SPWorkflow(Me._parentItem.ParentWeb, associationNode, tempNode))
                                                Dim tempNodeReset As XElement = New XElement(XName.[Get](WorkflowConstants.PARENT_WORKFLOWNODE_TAGNAME, ""))
                                                tempNodeReset.Add("")
                                                tempNode = tempNodeReset
                                                ' The first matching association wins.
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' counter goes up once per instance, whether or not a matching
                                    ' association was found. This keeps it equal to the instance's
                                    ' position.
                                    counter += 1
                                Next
                            End If
                        End If
                    Catch ex As Exception
                        ' Parsing and matching errors are logged as iteration exceptions, with an
                        ' empty GUID and only the exception message.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, [Enum].EventSource.SPWorkflowCollection, [Enum].EventMessage.WorkflowIterationException, ex.Message)
                    End Try
                End If
            Catch ex As Exception
                ' Errors from the version check, client setup or service call land here instead,
                ' as initiation exceptions.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, [Enum].EventSource.SPWorkflowCollection, [Enum].EventMessage.WorkflowInitiationException, ex.Message)
            End Try

        End Sub

        Private _parentItem As SPListItem

        Private _parentList As SPList

        ''' <summary>
        ''' The index is passed straight to the inner list, so an index outside 0 to Count - 1
        ''' throws rather than returning Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As SPWorkflow
            Get
                Return CType(Me.InnerList(index), SPWorkflow)
            End Get
        End Property

        ''' <summary>
        ''' The Guid overload does a linear scan and returns the first workflow whose InstanceID
        ''' equals the argument.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal instanceId As Guid) As SPWorkflow
            Get
                Dim itemFound As SPWorkflow = Nothing
                For Each m_workflow As SPWorkflow In Me.InnerList
                    ' Object.Equals compares the boxed Guid values. Nothing is returned when no
                    ' instance ID matches.
                    If Object.Equals(m_workflow.InstanceID, instanceId) Then
                        itemFound = m_workflow
                        Exit For
                    End If
                Next
                Return itemFound
            End Get
        End Property

        ''' <summary>
        ''' This is the list captured at construction. LoadWorkflows takes the service credentials
        ''' from it.
        ''' </summary>
        Public ReadOnly Property ContainingList() As SPList
            Get
                Return Me._parentList
            End Get
        End Property

    End Class
End Namespace
