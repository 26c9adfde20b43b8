' Builds a read-only description of one content type from its XML schema element, reading name, ID
' and optional group, description and version attributes, then indexing its field references by
' name. The constructor then derives default documents from the stored schema. When the separately
' supplied parent element is not the empty marker, it also resolves the parent by matching IDs
' against a list of candidate content types. Both derivations catch and log their own exceptions,
' so a malformed schema yields an empty document list or no parent rather than a failed
' construction.
Imports System.Xml
Imports System.IO
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
Public Class SPContentTypeInfo
    Implements ISPContentTypeInfo

    Private ReadOnly _name As String
    Private ReadOnly _id As String
    Private ReadOnly _group As String
    Private ReadOnly _descripton As String
    Private ReadOnly _version As String
    Private ReadOnly _parent As String
    Private ReadOnly _associatedColumns As New Dictionary(Of String, XmlElement)
    Private ReadOnly _defaultDocuments As List(Of SPDefaultDocumentInfo)
    Private ReadOnly _schemaXML As XmlElement

    Sub New(ByVal contentElement As XmlElement, ByVal parent As System.Xml.Linq.XElement)

        ' Name and ID are required: the attribute indexer yields Nothing for a missing attribute,
        ' so reading Value throws NullReferenceException out of the constructor.
        Me._name = contentElement.Attributes(SPConstants.ATTRIBUTE_NAME).Value
        Me._id = contentElement.Attributes(SPConstants.ATTRIBUTE_ID).Value
        ' Group, description and version stay Nothing when absent, not String.Empty.
        If (contentElement.HasAttribute(SPConstants.ATTRIBUTE_GROUP)) Then
            Me._group = contentElement.Attributes(SPConstants.ATTRIBUTE_GROUP).Value
        End If
        If (contentElement.HasAttribute(SPConstants.ATTRIBUTE_DESCRIPTION)) Then
            Me._descripton = contentElement.Attributes(SPConstants.ATTRIBUTE_DESCRIPTION).Value
        End If
        If (contentElement.HasAttribute(SPConstants.ATTRIBUTE_VERSION)) Then
            Me._version = contentElement.Attributes(SPConstants.ATTRIBUTE_VERSION).Value
        End If

        ' Must be stored before getDefaultDocuments runs, because that method reads the schema
        ' back through this field; the element is held by reference, so later edits to it show
        ' through SchemaXml.
        Me._schemaXML = contentElement

        Me._associatedColumns = New Dictionary(Of String, XmlElement)()
        ' The indexer returns the first child element with this name, or Nothing, in which case
        ' AssociatedColumns stays empty.
        Dim columnRef As XmlElement = contentElement(SPConstants.ELEMENT_FIELD_REFERENCES)
        If (columnRef IsNot Nothing) Then
            For Each columnRefElement As XmlElement In columnRef
                If columnRefElement.HasAttribute(SPConstants.ATTRIBUTE_NAME) Then
                    Dim columnName As String = columnRefElement.Attributes(SPConstants.ATTRIBUTE_NAME).Value
                    ' Empty names are skipped, and for a repeated name only the first reference is
                    ' kept, so a second reference with the same name is ignored rather than
                    ' raising the dictionary's duplicate-key error.
                    If Not String.IsNullOrEmpty(columnName) AndAlso Not Me._associatedColumns.ContainsKey(columnName) Then
                        Me._associatedColumns.Add(columnName, columnRefElement)
                    End If
                End If
            Next
        End If

        ' Get Default Documents..
        Me._defaultDocuments = getDefaultDocuments()

        ' The parent is looked up only when the element's string form differs from the
        ' empty-marker constant, otherwise Parent stays Nothing; Id is already set here, which the
        ' lookup needs for its comparisons.
        If parent.ToString() <> SPConstants.LINQ_EMPTY_STRING Then
            Me._parent = getParentContentTypeID(parent)
        End If


    End Sub

    ''' <summary>
    ''' Returns the Name attribute, not the ID, of the candidate whose ID is contained in this
    ''' content type's ID, or String.Empty for the document-set ID; it returns Nothing when no
    ''' candidate matches or when any step throws, after logging the exception.
    ''' </summary>
    Private Function getParentContentTypeID(contentXML As XElement) As String
        Dim parentContentTypeID As String

        Try

            Dim xmlDoc As New System.Xml.XmlDocument()
            ' The parent element's first node is expected to carry the candidate list as XML text;
            ' its value is wrapped in a root element so that it parses as one document.
            Dim contentReader As XmlReader = contentXML.FirstNode.CreateReader()
            contentReader.MoveToContent()
            xmlDoc.LoadXml("<" & SPConstants.LINQ_ROOT & ">" & contentReader.Value & "</" & SPConstants.LINQ_ROOT & ">")

            ' A candidate list without this node ends in the catch block, leaving the result
            ' Nothing.
            Dim contentNode As XmlNode = xmlDoc.SelectSingleNode(SPConstants.XML_XPATH_CONTENT_TYPE)

            Dim parentContentNode As XmlNode = Nothing

            Dim currCTypeID As String = Me.Id
            Dim currentNode As XmlNode = contentNode

            ' Walks the candidates from last to first, deleting each non-match from the in-memory
            ' copy so LastChild moves back; the count only bounds the passes, and with no children
            ' the loop never runs. Example: Id 0x010100AB with children 0x01, 0x0101, 0x0120
            ' removes 0x0120, then picks 0x0101 because it is shorter and contained. Containment
            ' is a substring test, not a prefix test.
            For nodeIndex As Integer = currentNode.ChildNodes.Count To 1 Step -1


                If currentNode.ChildNodes.Count > 1 Then
                    If (currCTypeID.Length > currentNode.LastChild.Attributes(SPConstants.ATTRIBUTE_ID).Value.Length AndAlso currCTypeID.Contains(currentNode.LastChild.Attributes(SPConstants.ATTRIBUTE_ID).Value)) Then
                        parentContentNode = currentNode.LastChild
                        Exit For
                    Else
                        currentNode.RemoveChild(currentNode.LastChild)
                    End If
                Else
                    ' Once a single candidate remains, it is taken without the length or
                    ' containment check.
                    parentContentNode = currentNode.FirstChild
                    Exit For
                End If
            Next


            ' Applied after the walk, so the document-set ID reports an empty parent whatever
            ' candidate matched.
            If Me.Id = SPConstants.CointentTypeID_DoumentSet Then
                parentContentTypeID = String.Empty
                Return parentContentTypeID
            End If

            If parentContentNode IsNot Nothing Then
                parentContentTypeID = parentContentNode.Attributes(SPConstants.ATTRIBUTE_NAME).Value
            End If

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, SPConstants.CLASS_TYPE_NAME_SPCONTENT_TYPEINFO, SPConstants.FUNCTION_NAME_GET_PARENT_CONTENT_TYPE_ID, ex.Message)
        End Try

        Return parentContentTypeID

    End Function


    ''' <summary>
    ''' Reparses the schema through XPath with two namespace prefixes registered and returns one
    ''' entry per child element of the document-set metadata node. The list is empty when the
    ''' site-group or metadata node is missing, and after an exception it holds whatever was added
    ''' before the failure.
    ''' </summary>
    Private Function getDefaultDocuments() As List(Of SPDefaultDocumentInfo)

        Dim docNameSpace As XNamespace = SPConstants.XML_NAMESPACE_DOCUMENT_126
        Dim retVal = New List(Of SPDefaultDocumentInfo)

        Try

            Using schemaReader = New StringReader(Me._schemaXML.OuterXml)
                Dim xpDoc As XPath.XPathDocument = New XPath.XPathDocument(schemaReader)
                Dim xpNav As XPath.XPathNavigator = xpDoc.CreateNavigator()

                Dim mgr As XmlNamespaceManager = New XmlNamespaceManager(xpNav.NameTable)
                mgr.AddNamespace(SPConstants.XML_NAMESPACE_PREFIX_X, SPConstants.XML_NAMESPACE_X)
                mgr.AddNamespace(SPConstants.XML_NAMESPACE_PREFIX_MS, SPConstants.XML_NAMESPACE_DOCUMENT_126)

                Dim siteGroupsIdentifier As String = SPConstants.XML_XPATH_CONTENT_TYPE_ID_SITE_GROUP
                Dim siteGroupExpression As XPath.XPathExpression = xpNav.Compile(siteGroupsIdentifier)
                ' Each compiled expression needs the namespace context set before it is evaluated,
                ' or its prefixes cannot be resolved.
                siteGroupExpression.SetContext(mgr)

                ' The metadata lookup below runs only when this node exists, even though that
                ' expression is evaluated from the document root rather than from this node.
                Dim contentTypeSiteGroupNavigator As XPath.XPathNavigator = xpNav.SelectSingleNode(siteGroupExpression)

                Dim docSetSharedFieldDefVal As String = String.Empty
                Dim docSetWelcomePageVal As Boolean = False

                ' Read Doc Set Shared Field..
                If contentTypeSiteGroupNavigator IsNot Nothing Then
                    docSetSharedFieldDefVal = contentTypeSiteGroupNavigator.GetAttribute(SPConstants.ATTRIBUTE_DOCUMENT_DEFAULT, "")
                End If

                ' Read Doc Set Welcome Page..
                Dim docSetMetaInfoExpression As XPath.XPathExpression

                If contentTypeSiteGroupNavigator IsNot Nothing Then
                    docSetSharedFieldDefVal = contentTypeSiteGroupNavigator.GetAttribute(SPConstants.ATTRIBUTE_DOCUMENT_DEFAULT, "")

                    Dim docSetMetaInfoIdentifier As String = SPConstants.XML_XPATH_DOCSET_METAINFO

                    docSetMetaInfoExpression = xpNav.Compile(docSetMetaInfoIdentifier)
                    docSetMetaInfoExpression.SetContext(mgr)

                    Dim docSetMetaInfoNavigatorNode As XPath.XPathNavigator = xpNav.SelectSingleNode(docSetMetaInfoExpression)

                    If docSetMetaInfoNavigatorNode IsNot Nothing Then
                        Dim tempVal As String = docSetMetaInfoNavigatorNode.GetAttribute(SPConstants.ATTRIBUTE_DOCUMENT_SET_WELCOME_PAGE, "")
                        docSetWelcomePageVal = True

                        ' TryParse leaves the flag False when it fails, so it is reset: a missing
                        ' or unparseable welcome-page attribute counts as True, while "false"
                        ' yields False.
                        If Not Boolean.TryParse(tempVal, docSetWelcomePageVal) Then
                            docSetWelcomePageVal = True
                        End If

                        ' Gets the default documents under metainfo/root/pages/page..
                        Dim defaultDocNavigatorNode As XPath.XPathNodeIterator = docSetMetaInfoNavigatorNode.SelectChildren(XPath.XPathNodeType.Element)

                        If defaultDocNavigatorNode.Count > 0 Then

                            While defaultDocNavigatorNode.MoveNext()
                                Dim defaultDocCurrentNode As XPath.XPathNavigator = defaultDocNavigatorNode.Current
                                ' GetAttribute returns String.Empty for a missing URL or content
                                ' type ID, so an entry is still added; every child element counts,
                                ' whatever its name.
                                retVal.Add(New SPDefaultDocumentInfo(defaultDocCurrentNode.GetAttribute(SPConstants.ATTRIBUTE_URL, ""), defaultDocCurrentNode.GetAttribute(SPConstants.ATTRIBUTE_CONTENT_TYPE_ID_NO_SPACE, "")))
                            End While

                        End If
                    End If

                End If

            End Using

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, SPConstants.CLASS_TYPE_NAME_SPCONTENT_TYPEINFO, SPConstants.Function_NAME_GET_DEFAULT_DOCUMENTS, ex.Message)
        End Try

        Return retVal

    End Function

    Public ReadOnly Property Name As String Implements ISPContentTypeInfo.Name
        Get
            Return Me._name
        End Get
    End Property

    Public ReadOnly Property Id As String Implements ISPContentTypeInfo.Id
        Get
            Return Me._id
        End Get
    End Property

    Public ReadOnly Property [Group] As String Implements ISPContentTypeInfo.Group
        Get
            Return Me._group
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ISPContentTypeInfo.Description
        Get
            Return Me._descripton
        End Get
    End Property

    Public ReadOnly Property Version As String Implements ISPContentTypeInfo.Version
        Get
            Return Me._version
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the parent element matched the empty marker or the lookup failed, and
    ''' String.Empty for the document-set ID.
    ''' </summary>
    Public ReadOnly Property Parent As String Implements ISPContentTypeInfo.Parent
        Get
            Return Me._parent
        End Get
    End Property
    ''' <summary>
    ''' The original element, so edits made to it later appear here but do not refresh the values
    ''' parsed from it.
    ''' </summary>
    Public ReadOnly Property SchemaXml As XmlElement Implements ISPContentTypeInfo.SchemaXml
        Get
            Return Me._schemaXML
        End Get
    End Property
    ''' <summary>
    ''' The same list instance built at construction, so a caller that modifies it changes what
    ''' every later reader sees.
    ''' </summary>
    Public ReadOnly Property DefaultDocuments As List(Of SPDefaultDocumentInfo) Implements ISPContentTypeInfo.DefaultDocuments
        Get
            Return Me._defaultDocuments
        End Get
    End Property

    ''' <summary>
    ''' The live dictionary keyed by reference name, so changes made by callers are shared in the
    ''' same way.
    ''' </summary>
    Public ReadOnly Property AssociatedColumns As Dictionary(Of String, XmlElement) Implements ISPContentTypeInfo.AssociatedColumns
        Get
            Return Me._associatedColumns
        End Get
    End Property

End Class
End Namespace
