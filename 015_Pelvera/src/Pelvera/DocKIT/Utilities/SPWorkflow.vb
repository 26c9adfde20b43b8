' Builds a read-only workflow record from up to two sources: an XmlNode whose attributes give the
' association, list, item, task list, state and dates, and an XElement instance item whose first
' child gives the name, an association ID and parent association data. Either source may be
' Nothing. The constructor reads the XmlNode first and the instance item second, so an association
' ID in the instance item replaces the one from the attributes. Fields from a missing source keep
' their defaults, such as an empty Guid or Date.MinValue.
Imports System.Xml.Linq
Imports System.Xml
Imports System.Globalization
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
    Public Class SPWorkflow
        Friend Sub New(ByVal parentWeb As SPWeb, ByVal xmlData As XmlNode, ByVal workflowInstanceItem As XElement)
            Me._parentWeb = parentWeb
            Me._xmlData = xmlData

            If Not workflowInstanceItem Is Nothing Then
                ' The first child node is stored in an XElement field, so a first child that is
                ' not an element fails the conversion.
                Me._workflowInstanceItem = workflowInstanceItem.FirstNode
            End If
            If Not Me._xmlData Is Nothing Then
                Me.InitializeWorkflow()
            End If
            If Not Me._workflowInstanceItem Is Nothing Then
                For Each node As XElement In Me._workflowInstanceItem.Elements
                    If node.Name.LocalName.Equals(WorkflowConstants.CONTENT_ASSOCIATION_ID, StringComparison.InvariantCultureIgnoreCase) Then
                        Me._associationId = New Guid(node.Attribute(WorkflowConstants.ID).Value)
                    End If
                Next
                ' A missing NAME attribute makes Attribute return Nothing and this line throws,
                ' which aborts construction.
                Me._name = Me._workflowInstanceItem.Attribute(WorkflowConstants.NAME).Value
            End If

        End Sub
        ''' <summary>
        ''' Every attribute is required: a missing one makes Attributes(...) return Nothing and
        ''' throws, and a malformed Guid or integer throws too, with no catch, so the exception
        ''' leaves the constructor. _listID and _listId are the same field, since Visual Basic names
        ''' ignore case.
        ''' </summary>
        Private Sub InitializeWorkflow()
            Me._associationId = New Guid(Me._xmlData.Attributes(WorkflowConstants.ID).Value)
            Me._actualName = Me._xmlData.Attributes(WorkflowConstants.NAMEVERSIONED).Value
            Me._internalState = CType(Me._xmlData.Attributes(WorkflowConstants.INTERNAL_STATUS).Value, Integer)
            Me._created = Me.GetDate(Me._xmlData.Attributes(WorkflowConstants.CREATED).Value)
            Me._modified = Me.GetDate(Me._xmlData.Attributes(WorkflowConstants.MODIFIED).Value)
            Me._taskListID = New Guid(Me._xmlData.Attributes(WorkflowConstants.TASKLISTID).Value)
            Me._instanceID = New Guid(Me._xmlData.Attributes(WorkflowConstants.INSTANCEID).Value)
            Me._itemGuid = New Guid(Me._xmlData.Attributes(WorkflowConstants.ITEMGUID).Value)
            Me._itemIdBookmark = CType(Me._xmlData.Attributes(WorkflowConstants.ITEMIDBOOKMARK).Value, Integer)
            Me._listID = New Guid(Me._xmlData.Attributes(WorkflowConstants.LISTID).Value)
            Me._actualXml = Me._xmlData.OuterXml
            Me._actualContributorId = ""
        End Sub
        ''' <summary>
        ''' Removes any tag prefix, inserts DATE_SEPARATOR after the first four characters and again
        ''' at index 7, then parses with the invariant culture. With a one-character separator the
        ''' second insert falls after the next two original characters, splitting the digits into
        ''' groups of four, two and the rest. On any failure the error is logged, and the time taken
        ''' at entry is returned rather than Date.MinValue.
        ''' </summary>
        Private Function GetDate(ByVal expiration As String) As Date
            Dim outputDate As Date = Date.Now
            Try
                expiration = SPWorkflow.TrimTaggedID(expiration)
                expiration = expiration.Insert(4, WorkflowConstants.DATE_SEPARATOR)
                expiration = expiration.Insert(7, WorkflowConstants.DATE_SEPARATOR)
                outputDate = RpcRequestManager.GetDateObject(expiration, CultureInfo.InvariantCulture)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, [Enum].EventSource.SPWorkflow, [Enum].EventMessage.SPWorkflowConstructorIncorrectDateFormat, ex.Message)
            End Try
            Return outputDate
        End Function
        ''' <summary>
        ''' Drops everything before the first VALUE_SEPARATOR plus the two characters starting at
        ''' it; text without the separator comes back unchanged. A Nothing value throws.
        ''' </summary>
        Public Shared Function TrimTaggedID(ByVal value As String) As String
            If value.IndexOf(ListConstants.VALUE_SEPARATOR) >= 0 Then
                value = value.Substring(value.IndexOf(ListConstants.VALUE_SEPARATOR) + 2)
            End If
            Return value
        End Function

        Private _xmlData As XmlNode
        Private _workflowInstanceItem As XElement

        Private _parentWeb As SPWeb
        Private _associationId As Guid
        Private _name As String = String.Empty
        Private _actualName As String
        Private _actualXml As String
        Private _actualContributorId As String
        Private _created As Date = Date.MinValue
        Private _modified As Date = Date.MinValue
        Private _instanceID As Guid
        Private _internalState As Integer
        Private _taskListID As Guid
        Private _hasWorkflowData As Boolean
        Private _isOldWorkflow As Boolean
        Private _listId As Guid
        Private _itemGuid As Guid
        Private _itemIdBookmark As Integer

        Private _parentAssociation As String = String.Empty
        Private _workflowData As Dictionary(Of String, String)
        ''' <summary>
        ''' Finds the ASSOCIATION_DATA child of the META_DATA element on first access and caches it.
        ''' A value that is blank or whitespace is not treated as cached, so the scan runs again on
        ''' every read, and with no instance item the property returns an empty string.
        ''' </summary>
        Public ReadOnly Property ParentAssociation() As String
            Get
                If String.IsNullOrWhiteSpace(Me._parentAssociation) And Not Me._workflowInstanceItem Is Nothing Then
                    For Each node As XElement In Me._workflowInstanceItem.Elements
                        If node.Name.LocalName.Equals(WorkflowConstants.META_DATA, StringComparison.InvariantCultureIgnoreCase) Then
                            For Each metaNode As XElement In node.Elements
                                If metaNode.Name.LocalName.Equals(WorkflowConstants.ASSOCIATION_DATA, StringComparison.InvariantCultureIgnoreCase) Then
                                    Me._parentAssociation = metaNode.Value
                                    Return Me._parentAssociation
                                End If
                            Next
                        End If
                    Next
                End If
                Return Me._parentAssociation
            End Get
        End Property
        Public ReadOnly Property AssociationId() As Guid
            Get
                Return Me._associationId
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return Me._name
            End Get
        End Property

        Public ReadOnly Property InstanceID() As Guid
            Get
                Return Me._instanceID
            End Get
        End Property

        Public ReadOnly Property ItemGuid() As Guid
            Get
                Return Me._itemGuid
            End Get
        End Property

        ''' <summary>
        ''' Returns the value from the ITEMIDBOOKMARK attribute.
        ''' </summary>
        Public ReadOnly Property ItemId() As Integer
            Get
                Return Me._itemIdBookmark
            End Get
        End Property

        Public ReadOnly Property ListId() As Guid
            Get
                Return Me._listID
            End Get
        End Property


        Public ReadOnly Property InternalState() As Integer
            Get
                Return Me._internalState
            End Get
        End Property

        Public ReadOnly Property Xml() As String
            Get
                Return Me._actualXml
            End Get
        End Property

        Public ReadOnly Property TaskListId() As Guid
            Get
                Return Me._taskListID
            End Get
        End Property
    End Class
End Namespace
