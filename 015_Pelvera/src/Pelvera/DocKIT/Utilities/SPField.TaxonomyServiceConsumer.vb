' Resolves managed-metadata names for a taxonomy field by calling the taxonomy web service of the
' field's web. The constructor takes the request manager from the containing list when there is
' one, otherwise from the parent web. Each service method gives a fresh proxy that manager's
' credentials and configuration, then disposes the proxy in a Finally block. GetTermSetNameByGUId
' fetches the term sets again on every call and scans the returned XML for a matching ID.
' ResolveTermIdToPath searches terms by label and walks the result with XPath to build a path.
' Both public lookups log errors and return an empty string instead of throwing.
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.TaxonomyManagement
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities
'Start of Namespace Pelvera.DocKIT.Utilities

Partial Public Class SPField

#Region "Taxonomy Service Consumer Wrapper"
    Public Class TaxonomyServiceConsumer
        Private _parentField As SPField
        Private _parentList As SPList
        Private _vhRequestManager As HttpRequestManager
        ''' <summary>
        ''' Raw XML returned by GetTermSets. A successful fetch overwrites it and a failed fetch
        ''' leaves the previous content. It starts as an empty string, which XElement.Parse rejects,
        ''' so a failure on the first fetch ends up in the caller's catch block.
        ''' </summary>
        Private _termSetsAddedThusFar As String = String.Empty
        ''' <summary>
        ''' Set False after a successful fetch and True after a failed one, both by
        ''' FetchTermSetsFrom.
        ''' </summary>
        Private bIsLoading As Boolean = False
        Private _guidGroup As TaxonomyServiceConsumer.TermDetails = Nothing
        Private _dictioanryGuidGroup As List(Of TaxonomyServiceConsumer.TermDetails)
        ''' <summary>
        ''' Starts True and is cleared by the first successful fetch.
        ''' </summary>
        Private _loadGuidsFirstTime As Boolean = True
        ''' <summary>
        ''' A field without a containing list leaves _parentList as Nothing. The service methods
        ''' test that to decide whether the list's web or the field's own web hosts the taxonomy
        ''' service.
        ''' </summary>
        Friend Sub New(field As SPField)
            Me._parentField = field
            If (_parentField.ContainingList IsNot Nothing) Then
                _parentList = _parentField.ContainingList
                _vhRequestManager = _parentList.RequestManager
            Else
                _vhRequestManager = _parentField.ParentWeb.RequestManager
            End If

        End Sub


        ''' <summary>
        ''' Loads the term set XML for the field's TermSetID within its TaxonomySspID into
        ''' _termSetsAddedThusFar. Both IDs are formatted into ElementKeys templates before the
        ''' call, and the proxy is disposed in Finally whether or not the call succeeds.
        ''' </summary>
        Private Sub FetchTermSetsFrom()
            Dim wsTTService As TaxonomyWebService = Nothing
            Try
                Dim lcid As String = ElementKeys.LCID_EN_US
                Dim termStoreID As String = ElementKeys.TERMSTOREID_CURRENT
                Dim sspID As String = String.Format(ElementKeys.SSPID_CURRENT_FORMAT, Me._parentField.TaxonomySspID)
                Dim termSetID As String = String.Format(ElementKeys.TERMSETID_CURRENT_FORMAT, Me._parentField.TermSetID)
                Dim maximumItems As Integer = 0
                Dim value As String = Nothing
                wsTTService = New TaxonomyWebService()

                Dim parentWebURL As String = String.Empty
                If _parentList Is Nothing Then

                    parentWebURL = _parentField.ParentWeb.Url
                    wsTTService.Url = HttpRequestManager.GetManagementUrl(_parentField.ParentWeb.Url, HttpRequestManager.ManagementType.TaxonomyService)
                Else

                    parentWebURL = _parentList.ParentWeb.Url
                    wsTTService.Url = HttpRequestManager.GetManagementUrl(_parentList.ParentWeb.Url, HttpRequestManager.ManagementType.TaxonomyService)
                End If


                ' The proxy first gets the request manager's credentials and then whatever per-URL
                ' configuration the manager associates with parentWebURL.
                wsTTService.Credentials = _vhRequestManager.Credentials
                _vhRequestManager.AssociateCredentialConfiguration(wsTTService, parentWebURL)
                Me._termSetsAddedThusFar = wsTTService.GetTermSets(sspID, termSetID, maximumItems, lcid, termStoreID, value)
                Me.bIsLoading = False
                Me._loadGuidsFirstTime = False

            Catch ex As Exception
                ' A failure is logged with the exception text, and the cached XML keeps whatever
                ' it held before.
                Me.bIsLoading = True
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MESSAGE_ErrorInFetchingTermset, New String() {ex.Message})
            Finally
                If (wsTTService IsNot Nothing) Then
                    wsTTService.Dispose()
                    wsTTService = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Returns the Filter attribute of the first child of the TermSets element whose ID
        ''' attribute equals termSetID exactly (case-sensitive). It returns an empty string when
        ''' nothing matches, when the XML has no TermSets element, or when fetching or parsing
        ''' fails. Each call goes back to the service because FetchTermSetsFrom runs first every
        ''' time.
        ''' </summary>
        Public Function GetTermSetNameByGUId(termSetID As String) As String
            Try


                Me.FetchTermSetsFrom()
                ' Element returns only a direct child of the parsed root, so a TermSets element
                ' nested deeper is not found and the method returns empty.
                Dim termSetNode As XElement = XElement.Parse(Me._termSetsAddedThusFar).Element(TermSetsElementKeys.ELEM_TermSets)

                If Not termSetNode Is Nothing Then

                    For Each ele As XElement In termSetNode.Elements()
                        If (CStr(ele.Attribute(XName.Get(TermSetsElementKeys.TermSetsElementKeys_ID, String.Empty))) = termSetID) Then
                            Return CStr(ele.Attribute(XName.Get(TermSetsElementKeys.TermSetsElementKeys_Filter, String.Empty)))
                        End If

                    Next
                End If

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MESSAGE_ErrorInFetchingTermName, New String() {_parentField.DisplayName, ex.Message})
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Searches for the term labelled termValue with an exact-match search scoped by termId. It
        ''' returns a path for the first hit whose grandparent's Name attribute equals termId
        ''' (trimmed, case-insensitive). The path is the innermost node's name alone, or, when the
        ''' hit has a non-empty Crowds attribute, that attribute and the name combined through
        ''' TERM_PATH_FORMAT_FOR_LIST_COLUMNS. Returns an empty string when there are no hits, when
        ''' no hit qualifies, or when any step fails.
        ''' </summary>
        Friend Function ResolveTermIdToPath(termId As String, termValue As String) As String
            Dim termPath As String = String.Empty

            Dim termSetId As String = Me._parentField.TermSetID
            Dim wsTaxonomyService As TaxonomyWebService = Nothing
            Dim termPathResult As String = String.Empty
            Dim parentWebURL As String = String.Empty


            Try

                wsTaxonomyService = New TaxonomyWebService()

                If _parentList Is Nothing Then
                    parentWebURL = _parentField.ParentWeb.Url
                    wsTaxonomyService.Url = HttpRequestManager.GetManagementUrl(_parentField.ParentWeb.Url, HttpRequestManager.ManagementType.TaxonomyService)
                Else
                    parentWebURL = _parentList.ParentWeb.Url
                    wsTaxonomyService.Url = HttpRequestManager.GetManagementUrl(_parentList.ParentWeb.Url, HttpRequestManager.ManagementType.TaxonomyService)
                End If

                wsTaxonomyService.Credentials = _vhRequestManager.Credentials
                _vhRequestManager.AssociateCredentialConfiguration(wsTaxonomyService, parentWebURL)

                Dim searchXml As String = String.Format(ElementKeys.TERMS_SEARCH_XML, termId.Trim())
                termPathResult = wsTaxonomyService.GetTermsByLabel(termValue, 0, StringMatchOption.ExactMatch, Me._parentList.MaxTaxonomyCollectionResultSize, searchXml, False)


                ' An empty or Nothing service result skips parsing, and the method returns the
                ' empty termPath.
                If (String.IsNullOrEmpty(termPathResult) = False) Then
                    ' Construct the XPath and find the relevant node in the collection
                    Using resultReader As New System.IO.StringReader(termPathResult)
                        Dim xPathDocument As New System.Xml.XPath.XPathDocument(resultReader)
                        Dim xPathNavigatorForCollection As System.Xml.XPath.XPathNavigator = xPathDocument.CreateNavigator()
                        Dim idForXPath As String = String.Format(ElementKeys.XPATH_TERM_COMPARISON, termSetId)
                        Dim contextManagerForTaxonomy As Data.XPathXsltContext = New Data.XPathXsltContext()
                        contextManagerForTaxonomy.AddNamespace(ElementKeys.AX_SHAREPOINT_PREFIX, ElementKeys.AX_SHAREPOINT_2008_NAMESPACE)
                        Dim xPathExpressionPwd As System.Xml.XPath.XPathExpression = xPathNavigatorForCollection.Compile(idForXPath)
                        ' SetContext binds the namespace prefix used in the XPath template. An
                        ' expression with an unbound prefix fails when it is selected.
                        xPathExpressionPwd.SetContext(contextManagerForTaxonomy)
                        Dim xPathNodeIteratorCollection As System.Xml.XPath.XPathNodeIterator = xPathNavigatorForCollection.Select(xPathExpressionPwd)

                        If (xPathNodeIteratorCollection IsNot Nothing) Then

                            ' Returning here still runs the Finally block, which disposes the
                            ' proxy.
                            If (xPathNodeIteratorCollection.Count = 0) Then
                                Return String.Empty
                            End If

                            If xPathNodeIteratorCollection.Count >= 1 Then ' Yes found them, get each of them and see

                                While xPathNodeIteratorCollection.MoveNext()
                                    ' Cloning keeps the iterator's own current node in place.
                                    ' Moving the iterator's node with MoveToParent would change
                                    ' what the iterator sees on the next MoveNext.
                                    Dim innerNodeNew As XPath.XPathNavigator = xPathNodeIteratorCollection.Current.Clone()
                                    Dim attributeCrowds As String = innerNodeNew.GetAttribute(ElementKeys.ATTRIBUTE_Crowds_XML, String.Empty)

                                    ' Two steps up from the matched node is the term element whose
                                    ' Name is compared with termId. A hit without two ancestors is
                                    ' skipped.
                                    If (innerNodeNew.MoveToParent() AndAlso innerNodeNew.MoveToParent()) Then
                                        Dim parentTermSetNode As XPath.XPathNavigator = innerNodeNew
                                        Dim attributeName As String = parentTermSetNode.GetAttribute(ElementKeys.ATTRIBUTE_Name_XML, String.Empty)
                                        If (String.Equals(termId.Trim(), attributeName.Trim(), StringComparison.InvariantCultureIgnoreCase)) Then
                                            'Add InnerMostnode MSTermt value
                                            Dim termValue2 As String = GetInnerMostNodeAttribute(parentTermSetNode.OuterXml, ElementKeys.XPATH_ATTRIBUTE_InnerMostAttribute)

                                            If [String].IsNullOrEmpty(attributeCrowds.Trim()) Then
                                                termPath = termValue2
                                            Else
                                                ' Occurrences of DOT_ESCAPECHAR in the Crowds value
                                                ' are replaced with DOT_MARKS before the crowds and
                                                ' the innermost name are combined.
                                                termPath = [String].Format(ElementKeys.TERM_PATH_FORMAT_FOR_LIST_COLUMNS, attributeCrowds.Replace(ElementKeys.DOT_ESCAPECHAR, DOT_MARKS), termValue2)
                                            End If
                                            ' The first qualifying hit wins, and later matches are
                                            ' not examined.
                                            Exit While
                                        End If
                                    End If
                                End While
                            End If
                        End If
                    End Using
                End If

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MESSAGE_PATH_EXTRACTION_ERROR, New String() {ex.Message})
            Finally

                If (wsTaxonomyService IsNot Nothing) Then
                    wsTaxonomyService.Dispose()
                    wsTaxonomyService = Nothing
                End If

            End Try
            Return termPath
        End Function

        ''' <summary>
        ''' Parses an XML fragment string, selects the first node matching the XPath in path, and
        ''' returns that node's attribute named by ATTRIBiUTE_Name_XML. An unmatched path or a
        ''' missing attribute gives an empty string. A parse or XPath error is logged along with the
        ''' fragment and the path, and also gives an empty string.
        ''' </summary>
        Private Function GetInnerMostNodeAttribute(term As String, path As String) As String
            Dim innerMostValue As String = String.Empty
            Try

                Using resultReader As New System.IO.StringReader(term)
                    Dim xPathDocumentForTechNet As New System.Xml.XPath.XPathDocument(resultReader)
                    Dim xPathNavigatorForTechNet As System.Xml.XPath.XPathNavigator = xPathDocumentForTechNet.CreateNavigator()
                    Dim xPathNavigator As XPath.XPathNavigator = xPathNavigatorForTechNet.SelectSingleNode(path)

                    If (xPathNavigator IsNot Nothing) Then
                        innerMostValue = xPathNavigator.GetAttribute(ElementKeys.ATTRIBiUTE_Name_XML, String.Empty)
                    End If
                End Using

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MESSAGE_INNERMOST_ERROR_WHILEEXTRACTION, New String() {ex.Message, term, path})
            End Try

            Return innerMostValue
        End Function


        ''' <summary>
        ''' Plain holder for a term's label, GUID string and path. The constructor stores the three
        ''' values as given.
        ''' </summary>
        Public Class TermDetails
            Public TermLabel As String
            Public TermGuid As String
            Public TermPath As String
            Public Sub New(label As String, id As String, path As String)
                Me.TermLabel = label
                Me.TermGuid = id
                Me.TermPath = path
            End Sub

        End Class

    End Class
#End Region


End Class

End Namespace 'End of Namespace Pelvera.DocKIT.Utilities
