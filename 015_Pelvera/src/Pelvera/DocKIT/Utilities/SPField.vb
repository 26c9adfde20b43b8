' Wraps one SharePoint field definition, read from a Field XML element, as a read-only object
' whose properties are parsed once by Init when either Friend constructor runs. Type-specific
' branches in Init fill in choices, lookup targets, Business Data secondary fields or taxonomy
' settings. A taxonomy field also gets a TaxonomyServiceConsumer, which the term lookups delegate
' to. Lookup values are resolved against the target list either through the Lists web service or
' through the request manager's CSOM helper, depending on the web's version family.
' IsLookupCachingRequired and IsReferenceCachingRequired compute their answers once and cache
' them. IsLookupCachingRequired also records the target display field, which GetIDForColumnValue
' later uses to format date comparisons.
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.Schema
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities
'Start of Namespace Pelvera.DocKIT.Utilities

Partial Public Class SPField
    Implements System.ICloneable, IRemoteObject, ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema)

#Region " Private Variables "
    ''' <summary>
    ''' Cache pair for IsLookupCachingRequired. The first flag records that the answer has been
    ''' computed and the second holds it, so the lookup-list round trips happen at most once per
    ''' field instance.
    ''' </summary>
    Private _fetchedLookupCount As Boolean = False
    Private _isLookupCachingRequired As Boolean = False

    ''' <summary>
    ''' Cache pair for IsReferenceCachingRequired, used the same way.
    ''' </summary>
    Private _fetchedReferenceCountOccured As Boolean = False
    Private _isReferenceCachingRequired As Boolean = False
#End Region

#Region "Private members "


    Private _Title As String
    Private _internalName As String
    Private _type As String
    Private _resultType As String
    Private _fieldref As String
    Private _authoringInfo, _Description As String
    Private _defaultValue As String = String.Empty
    Private _lookupListGuid As String = String.Empty

    Private _format As String
    Private _decimals As String
    Private _id As Guid = Guid.Empty
    Private _fieldTypeKind As Integer
    Private _canToggleHidden As Boolean
    Private _filterable As Boolean
    Private _fromBaseType As Boolean
    Private _Hidden As Boolean
    Private _AppendOnly As Boolean
    Private _ReadOnlyField As Boolean
    Private _RichText As Boolean
    Private _Percentage As Boolean
    Private _Reorderable As Boolean
    Private _Required As Boolean
    Private _Indexed As Boolean
    Private _sealed As Boolean
    Private _Sortable As Boolean
    Private _fillInField As Boolean
    Private _DoesAllowChoiceValueAdditionForcibily As Boolean
    Private _webID As String = String.Empty
    Private _min As String = String.Empty
    Private _max As String = String.Empty

    Private _undowrite As Boolean = False
    Private _sourceID As String = String.Empty


    ''' <summary>
    ''' Stays Nothing unless Init reaches the choice-type branch.
    ''' </summary>
    Private _choices As Specialized.StringCollection = Nothing
    Private _groups As String
    Private _lookupShowField As String = String.Empty
    ''' <summary>
    ''' Display field of the lookup target list, set by IsLookupCachingRequired. GetIDForColumnValue
    ''' checks its Type to decide whether to compare values as dates.
    ''' </summary>
    Private _lookupField As SPField = Nothing
    Private targetField As String = String.Empty
    Private _showField As String

    ''' <summary>
    ''' The Field element this object was parsed from. It is kept so the Required setter can edit it
    ''' and Init can reread the Mult attribute.
    ''' </summary>
    Private _fieldNode As XmlElement = Nothing
    Private _listNode As XmlElement = Nothing

    Private _Web As SPWeb = Nothing
    ''' <summary>
    ''' For list fields, both _parentList and _ContainingList are the list passed to the
    ''' constructor. The web-only constructor leaves both as Nothing.
    ''' </summary>
    Private _parentList As SPList = Nothing

    'Lob system instance

    Private _lobSystemInstance As String = String.Empty
    Private _lobEntityName As String = String.Empty

    Private _lobEntityNameSpace As String = String.Empty


    Private _bdcField As String = String.Empty 'To store the bdc Field value in SPField --> Addition
    Private _relatedField As String = String.Empty 'To store the related Field Name in SPField

    Private _ContainingList As SPList = Nothing

    ''' <summary>
    ''' Secondary field map for Business Data fields. Keys are the secondary field IDs (2007 webs)
    ''' or URL-encoded internal names (2010 and 2013 webs), and values are the matching names.
    ''' </summary>
    Private _bdcSecondaryFields As System.Collections.Generic.Dictionary(Of String, String) = Nothing
#End Region

#Region "Ctor for This Class  "

    ''' <summary>
    ''' Builds a web-level field. There is no list, so ListNode stays Nothing and the taxonomy
    ''' hidden-note internal name cannot be resolved. ClearMembers runs before Init so that
    ''' attributes Init never reaches still read as empty strings.
    ''' </summary>
    Friend Sub New(ByVal web As SPWeb, ByVal fieldNode As XmlElement)
        ClearMembers()
        Me._Web = web
        Me._fieldNode = fieldNode
        Me._listNode = Nothing
        Me.Init(fieldNode)
    End Sub

    ''' <summary>
    ''' Builds a list field. ParentWeb is taken from the list, and listNode is the list's XML, which
    ''' Init searches for the taxonomy hidden note field.
    ''' </summary>
    Friend Sub New(ByVal parentList As SPList, ByVal fieldNode As XmlElement, ByVal listNode As XmlElement)
        ClearMembers()
        Me._parentList = parentList
        Me._ContainingList = parentList
        Me._Web = Me._parentList.ParentWeb
        Me._fieldNode = fieldNode
        Me._listNode = listNode

        Me.Init(fieldNode)
    End Sub

    ''' <summary>
    ''' Copy constructor used by Clone. Only the members assigned here are copied. Others, such as
    ''' the group, choices, XML nodes, SourceID, WebID and the taxonomy and Business Data settings,
    ''' keep their ClearMembers or declaration defaults. As a result, a clone's IsUpdatable is False
    ''' and it has no term service.
    ''' </summary>
    Private Sub New(ByVal source As SPField)
        ClearMembers()

        Me._Title = source.Title
        Me._Description = source.Description
        Me._internalName = source.InternalName
        ' Building a new Guid from the source's bytes gives the clone the same ID value.
        Me._id = New Guid(source.ID.ToByteArray)
        Me._authoringInfo = source.AuthoringInfo

        Me._ReadOnlyField = source.ReadOnlyField
        Me._RichText = source.RichText
        Me._Percentage = source.Percentage
        Me._Reorderable = source.Reorderable
        Me._Required = source.Required
        Me._sealed = source.Sealed
        Me._Sortable = source.Sortable
        Me._Indexed = source.Indexed
        Me._Hidden = source.Hidden

        Me._AppendOnly = source.AppendOnly
        Me._canToggleHidden = source.CanToggleHidden
        Me._filterable = source.Filterable

        Me._fromBaseType = source.FromBaseType
        Me._type = source.Type
        Me._resultType = source.ResultType
        Me._fillInField = source.FillInChoice
        Me._min = source.Min
        Me._max = source.Max
        Me._defaultValue = source.DefaultValue
        Me._lookupListGuid = source.LookupListGuid
        Me._lookupShowField = source.LookupShowField

        Me._parentList = source.ParentList
        Me._ContainingList = source.ContainingList

        Me._Web = source.ParentWeb
        Me._format = source.Format
        ' _Decimals and _decimals name the same field, since Visual Basic identifiers are
        ' case-insensitive.
        Me._Decimals = source.Decimals
        Me._fieldTypeKind = CInt(source.FieldTypeKind)

    End Sub

#End Region

#Region "IClonable Implementation "

    ''' <summary>
    ''' Returns a partial copy built by the private copy constructor.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New SPField(Me)
    End Function


#End Region

#Region "Public Properties "

    ''' <summary>
    ''' Taken from the parent list, which exists for list fields and for clones of them. The
    ''' web-level constructor sets no parent list.
    ''' </summary>
    Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
        Get
            Return Me._parentList.RequestManager
        End Get
    End Property

    ''' <summary>
    ''' Only type, group, display name, FromBaseType and description go into the create schema.
    ''' Choices, lookup settings and taxonomy settings are not part of it.
    ''' </summary>
    Public Function GetCreateSchema() As FieldCreateSchema Implements ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema).GetCreateSchema
        Return New FieldCreateSchema(Type, Group, DisplayName, FromBaseType, Description)
    End Function

    ''' <summary>
    ''' Builds a FieldUpdateSchema and returns it through the FieldCreateSchema type. Equivalent
    ''' fills Name, display name, description, group, type, FromBaseType and choices from source.
    ''' DataLossSafe discards that and returns the Equivalent schema built from this field instead,
    ''' so everything, Name included, then comes from Me. Any other copy type yields a schema
    ''' holding only source's internal name.
    ''' </summary>
    Public Function GetUpdateSchema(ByVal source As SPField, ByVal copy As RemoteObjectCopyType) As FieldCreateSchema Implements ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema).GetUpdateSchema
        Dim updateField As New FieldUpdateSchema
        updateField.Name = source.InternalName
        If copy = RemoteObjectCopyType.Equivalent Then
            updateField.DisplayName = source.DisplayName
            updateField.Description = source.Description
            updateField.Group = source.Group
            updateField.Type = source.Type
            updateField.FromBaseType = source.FromBaseType

            If source.Choices IsNot Nothing Then
                updateField.Choices.AddRange(source.Choices)
            End If
        ElseIf copy = RemoteObjectCopyType.DataLossSafe Then
            updateField = DirectCast(GetUpdateSchema(Me, RemoteObjectCopyType.Equivalent), FieldUpdateSchema)
        End If
        Return updateField
    End Function


    ''' <summary>
    ''' Pairs colon-separated secondary field IDs with colon-separated names by position in
    ''' _bdcSecondaryFields. Empty segments are dropped before pairing, so 'a::b' with 'X:Y' gives
    ''' {a: X, b: Y}. Nothing is added unless both lists are non-empty and the same length. A
    ''' repeated ID makes Dictionary.Add throw; the exception is logged, and pairs added before it
    ''' remain.
    ''' </summary>
    Private Sub AddToSecondaryFieldsSP2007(ByVal secondaryFieldIds As String, ByVal secondaryFieldNames As String)

        Dim resultIds() As String = Nothing
        Dim resultNames() As String = Nothing

        Try

            If Not String.IsNullOrEmpty(secondaryFieldIds) Then
                resultIds = secondaryFieldIds.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
            End If

            If Not String.IsNullOrEmpty(secondaryFieldNames) Then
                resultNames = secondaryFieldNames.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
            End If

            If _bdcSecondaryFields Is Nothing Then
                _bdcSecondaryFields = New System.Collections.Generic.Dictionary(Of String, String)
            End If

            If (resultIds IsNot Nothing And resultNames IsNot Nothing) Then

                If resultIds.Length > 0 And resultIds.Length = resultNames.Length Then
                    If resultIds.Length > 0 Then
                        For i As Integer = 0 To resultIds.Length - 1
                            _bdcSecondaryFields.Add(resultIds(i), resultNames(i))
                        Next
                    End If
                End If

            End If

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})
        End Try

    End Sub

    ''' <summary>
    ''' Pairs names the same way as the 2007 variant, but both strings use the length-prefixed form
    ''' decoded by splitStringSP10. Each internal-name key is URL-encoded, so a space becomes '+'.
    ''' Pairs where either member is Nothing are skipped. A duplicate key throws and is logged, and
    ''' earlier pairs are kept.
    ''' </summary>
    Private Sub AddToSecondaryFieldsSP2010(ByVal secondaryFieldInternalNames As String, ByVal secondaryFieldDisplayNames As String)

        Dim resultIds() As String = Nothing
        Dim resultNames() As String = Nothing

        Try
            'Following changes are to encode the bdc Field secondary field name with UrlEncode
            ' since Urlencode is performed separately in GetSPListFromSPWebCSOMObject method for SP2013
            ' and three fields, bdc Field, bdc Field Secondary field Names and Lookup Lists are there in columMapString.
            If Not String.IsNullOrEmpty(secondaryFieldInternalNames) Then
                resultIds = splitStringSP10(secondaryFieldInternalNames)
            End If

            If Not String.IsNullOrEmpty(secondaryFieldDisplayNames) Then
                resultNames = splitStringSP10(secondaryFieldDisplayNames)
            End If

            If _bdcSecondaryFields Is Nothing Then
                _bdcSecondaryFields = New System.Collections.Generic.Dictionary(Of String, String)
            End If

            If (resultIds IsNot Nothing And resultNames IsNot Nothing) Then

                If resultIds.Length > 0 And resultIds.Length = resultNames.Length Then
                    If resultIds.Length > 0 Then
                        For i As Integer = 0 To resultIds.Length - 1
                            If (resultIds(i) IsNot Nothing AndAlso resultNames(i) IsNot Nothing) Then
                                Dim Key As String = System.Web.HttpUtility.UrlEncode(resultIds(i).ToString())
                                _bdcSecondaryFields.Add(Key, resultNames(i))
                            End If
                        Next
                    End If
                End If

            End If

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})
        End Try
    End Sub

    ''' <summary>
    ''' Decodes a length-prefixed list. After unescaping, the string holds space-separated lengths,
    ''' one separator character, the values (each followed by one separator), then ';)' and the
    ''' position N where the values start. Each length counts its value plus its separator. Example:
    ''' '3 4 ab cde ;)4' gives N=4, lengths '3 4' from the first N-1 characters, and data 'ab cde'
    ''' from index 4 up to the ';'. Decoding then yields 'ab' (3-1 characters) and 'cde' (4-1
    ''' characters from index 3).
    ''' </summary>
    Private Function splitStringSP10(ByVal uniqueValues As String) As String()
        Dim valueList As New List(Of String)()
        Try
            Dim value As String = HttpRequestManager.UnescapeDataString(uniqueValues.Trim())

            Dim posNum As Integer = 0
            Dim lastIndexOfN As Integer = 0

            ' Without ';)', posNum stays 0 and the whole string must parse as the start position,
            ' which normally fails. The catch block then logs the error and an empty array is
            ' returned.
            If value.Contains(";)") Then
                posNum = value.LastIndexOf(";)") + 1
            End If

            If value.Length >= posNum Then
                ' TrimStart removes the ')' at posNum, because posNum points one past the ';'.
                lastIndexOfN = Integer.Parse(value.Substring(posNum).TrimStart(")"c).Trim())
            End If

            Dim posString As String = String.Empty
            If lastIndexOfN >= 1 Then
                posString = value.Substring(0, lastIndexOfN - 1).Trim()
            End If
            Dim posArray As String() = posString.Split(New [Char]() {" "c})

            Dim length As Integer = 0
            ' length covers the span from N up to just before the ';'. If N lies past that point,
            ' length stays 0.
            If posNum >= 1 AndAlso (posNum - 1) >= lastIndexOfN Then
                length = posNum - 1 - lastIndexOfN
            End If

            Dim datavalue As String = value.Substring(lastIndexOfN, length).Trim()
            Dim startIndex As Integer = 0
            Dim intstartlength As Integer = 0


            For i As Integer = 0 To posArray.Length - 1
                If Not String.IsNullOrEmpty(posArray(i)) Then
                    intstartlength = Integer.Parse(posArray(i))
                    If intstartlength >= 1 Then
                        ' Insert at position i needs the list to already hold i entries. An empty
                        ' or below-1 length earlier in the list makes this throw, and the catch
                        ' block then returns what has been decoded so far.
                        valueList.Insert(i, datavalue.Substring(startIndex, intstartlength - 1).Trim())
                    End If
                    ' The step includes the separator character, which is why only the length
                    ' minus one characters are taken.
                    startIndex = startIndex + intstartlength
                End If
            Next

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})
        End Try
        Return valueList.ToArray()
    End Function


    ''' <summary>
    ''' Delegates to the term service created in Init. For fields without one, the function ends
    ''' without a Return and yields Nothing.
    ''' </summary>
    Public Function GetTermPathByGuid(termId As String, termValue As String) As String
        If Me._TermService IsNot Nothing Then
            Return (Me._TermService.ResolveTermIdToPath(termId, termValue))
        End If
    End Function

    ''' <summary>
    ''' Same delegation as GetTermPathByGuid: it yields Nothing when the field has no term service.
    ''' </summary>
    Public Function GetTermSetName(termsetID As String) As String
        If Me._TermService IsNot Nothing Then
            Return (Me._TermService.GetTermSetNameByGUId(termsetID))
        End If
    End Function

    Public ReadOnly Property Title() As String
        Get
            Return (Me._Title)
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return (Me._Title)
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return (Me._Description)
        End Get
    End Property

    Public ReadOnly Property Group() As String
        Get
            Return (Me._groups)
        End Get
    End Property

    ''' <summary>
    ''' True exactly when the WebID attribute was present and non-empty.
    ''' </summary>
    Public ReadOnly Property IsSiteLookup As Boolean
        Get
            If String.IsNullOrEmpty(Me._webID) Then
                Return False
            Else
                Return True
            End If

        End Get
    End Property

    Public ReadOnly Property LookupWebID As String
        Get
            Return (Me._webID)
        End Get
    End Property


    Public ReadOnly Property FieldRef() As String
        Get
            Return (Me._fieldref)
        End Get
    End Property

    Public ReadOnly Property InternalName() As String
        Get
            Return (Me._internalName)
        End Get
    End Property

    Public ReadOnly Property AuthoringInfo() As String
        Get
            Return (Me._authoringInfo)
        End Get

    End Property

    Public ReadOnly Property Format As String
        Get
            Return (Me._format)
        End Get
    End Property
    Public ReadOnly Property Decimals As String
        Get
            Return (Me._Decimals)
        End Get
    End Property

    Public ReadOnly Property ReadOnlyField() As Boolean
        Get
            Return (Me._ReadOnlyField)
        End Get
    End Property

    Public ReadOnly Property RichText() As Boolean
        Get
            Return (Me._RichText)
        End Get
    End Property

    Public ReadOnly Property Percentage() As Boolean
        Get
            Return (Me._Percentage)
        End Get
    End Property

    Public ReadOnly Property Min As String
        Get
            Return Me._min
        End Get
    End Property

    Public ReadOnly Property Max As String
        Get
            Return Me._max
        End Get
    End Property

    Public ReadOnly Property Reorderable() As Boolean
        Get
            Return (Me._Reorderable)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the value parsed at construction. The setter only rewrites FieldNode's
    ''' Required attribute as 'TRUE' or 'FALSE' and leaves _Required unchanged, so Required keeps
    ''' returning the parsed value. Any error, such as a missing attribute or a Nothing FieldNode
    ''' (clones have none), is swallowed.
    ''' </summary>
    Public Property Required() As Boolean
        Get
            Return (Me._Required)

        End Get
        Set(value As Boolean)
            Try
                Dim strRequired As String = FieldNode.Attributes(FIELD_REQUIRED_ATTRIBUTE).Value
                FieldNode.Attributes(FIELD_REQUIRED_ATTRIBUTE).Value = value.ToString().ToUpper()
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public ReadOnly Property Indexed() As Boolean
        Get
            Return (Me._Indexed)
        End Get
    End Property

    Public ReadOnly Property [Sealed]() As Boolean
        Get
            Return (Me._sealed)
        End Get
    End Property

    Public ReadOnly Property Sortable() As Boolean
        Get
            Return (Me._Sortable)
        End Get
    End Property

    Public ReadOnly Property Hidden() As Boolean
        Get
            Return (Me._Hidden)
        End Get
    End Property

    Public ReadOnly Property AppendOnly() As Boolean
        Get
            Return (Me._AppendOnly)
        End Get
    End Property

    Public ReadOnly Property CanToggleHidden() As Boolean
        Get
            Return (Me._canToggleHidden)
        End Get
    End Property

    Public ReadOnly Property Filterable() As Boolean
        Get
            Return (Me._filterable)
        End Get
    End Property

    Public ReadOnly Property FromBaseType() As Boolean
        Get
            Return (Me._fromBaseType)
        End Get
    End Property

    Public ReadOnly Property Type() As String
        Get
            Return (Me._type)
        End Get
    End Property


    Public ReadOnly Property FieldTypeKind As String
        Get
            Return CStr(Me._fieldTypeKind)
        End Get
    End Property

    Public ReadOnly Property ID() As Guid
        Get
            Return (Me._id)
        End Get
    End Property

    Public ReadOnly Property ResultType() As String
        Get

            Return (Me._resultType)
        End Get
    End Property

    ''' <summary>
    ''' True for fields that are neither read-only nor inherited from a base type.
    ''' </summary>
    Public ReadOnly Property IsUserDefinedField() As Boolean
        Get

            Return (ReadOnlyField = False AndAlso FromBaseType = False)
        End Get
    End Property

    Public ReadOnly Property SourceID() As String
        Get
            Return (Me._sourceID)
        End Get
    End Property

    ''' <summary>
    ''' False when there is no SourceID. For fields whose SourceID is the SharePoint v3 schema
    ''' namespace string, it is also False when the field is read-only, its FieldRef equals the
    ''' FIELD_ID_ATTRIBUTE name, or its type is Computed. Every other field, including any with a
    ''' different SourceID, is updatable.
    ''' </summary>
    Public ReadOnly Property IsUpdatable() As Boolean
        Get
            If String.IsNullOrEmpty(_sourceID) Then
                Return False
            End If

            If String.Equals(_sourceID, "http://schemas.microsoft.com/sharepoint/v3", StringComparison.InvariantCultureIgnoreCase) Then
                If Me._ReadOnlyField Or String.Equals(Me._fieldref, FIELD_ID_ATTRIBUTE, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Me._type, FieldTypeKeys.FieldTypeName_Computed, StringComparison.InvariantCultureIgnoreCase) Then
                    Return False
                End If
            End If

            Return True
        End Get
    End Property


    Public ReadOnly Property Choices() As Specialized.StringCollection
        Get
            Return (Me._choices)
        End Get
    End Property

    Public ReadOnly Property FillInChoice() As Boolean
        Get
            Return (Me._fillInField)
        End Get
    End Property

    Public ReadOnly Property AllowTaxonomyFillInChoice() As Boolean
        Get
            Return (Me._allowTFillInChoice)
        End Get
    End Property

    Public ReadOnly Property DefaultValue() As String
        Get
            Return (Me._defaultValue)
        End Get
    End Property

    Public ReadOnly Property LookupListGuid() As String
        Get
            Return (Me._lookupListGuid)
        End Get
    End Property

    ''' <summary>
    ''' True when LookupListGuid parses as a Guid. An empty or malformed value makes the Guid
    ''' constructor throw and yields False.
    ''' </summary>
    Private ReadOnly Property [IsValidLookupList]() As Boolean
        Get
            Dim result As Boolean = True
            Try
                Dim listGuid As New Guid(Me._lookupListGuid)
            Catch
                result = False
            End Try
            Return (result)
        End Get
    End Property

    Public ReadOnly Property LookupShowField() As String
        Get
            Return (Me._lookupShowField)
        End Get
    End Property

    Public ReadOnly Property ParentList As SPList
        Get
            Return (Me._parentList)
        End Get
    End Property
    Public ReadOnly Property ParentWeb As SPWeb
        Get
            Return Me._Web
        End Get
    End Property
    Public ReadOnly Property FieldNode() As System.Xml.XmlElement
        Get
            Return (Me._fieldNode)
        End Get
    End Property

    Public ReadOnly Property ListNode() As System.Xml.XmlElement
        Get
            Return (Me._listNode)
        End Get
    End Property


#End Region

#Region " LobSystemInstance Property "

    Public ReadOnly Property LobSystemInstance() As String
        Get
            Return (Me._lobSystemInstance)
        End Get
    End Property
#End Region

#Region " LobEntityName Property "

    Public ReadOnly Property LobEntityName() As String
        Get
            Return (Me._lobEntityName)
        End Get
    End Property
#End Region

#Region " LobEntityNameSpace Property "

    Public ReadOnly Property LobEntityNamespace() As String
        Get
            Return (Me._lobEntityNameSpace)
        End Get
    End Property

#End Region


    Public ReadOnly Property BdcField() As String
        Get
            Return (Me._bdcField)
        End Get
    End Property


    ''' <summary>
    ''' True only for a field that is not of type BusinessData and whose LOB field attribute was
    ''' non-empty.
    ''' </summary>
    Public ReadOnly Property IsBdcAssociatedField As Boolean
        Get
            Return (Me.Type <> FieldTypeKeys.FieldTypeName_BusinessData And String.IsNullOrEmpty(Me._bdcField) = False)
        End Get
    End Property


    Public ReadOnly Property RelatedField() As String
        Get
            Return (Me._relatedField)
        End Get
    End Property


    Public ReadOnly Property ContainingList As SPList
        Get
            Return (Me._ContainingList)
        End Get
    End Property


    Public ReadOnly Property BdcSecondaryFields() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return Me._bdcSecondaryFields
        End Get
    End Property

    Public Property DoesAllowChoiceValueAdditionForcibily() As Boolean
        Get
            Return (Me._DoesAllowChoiceValueAdditionForcibily)
        End Get
        Set(value As Boolean)
            Me._DoesAllowChoiceValueAdditionForcibily = value
        End Set
    End Property

    Public ReadOnly Property TermSetID() As String
        Get
            Return (Me._termSetID)
        End Get
    End Property

    Public ReadOnly Property TermStoreID() As String
        Get
            Return (Me._termStoreID)
        End Get
    End Property

    Public ReadOnly Property TaxonomySspID() As String
        Get
            Return (Me._taxonomySspID)
        End Get
    End Property

    Public ReadOnly Property TaxonomyHiddenNoteFieldID() As String
        Get
            Return (Me._hiddenNoteFieldID)
        End Get
    End Property

    Public ReadOnly Property TaxonomyHiddenNoteFieldInternalName() As String
        Get
            Return (Me._taxonomyHiddenNoteFieldInternalName)
        End Get
    End Property

    Public ReadOnly Property ShowField() As String
        Get
            Return (Me._showField)
        End Get
    End Property


    ''' <summary>
    ''' Computed once and then cached. True when this field is not indexed and the containing list
    ''' holds more items than its throttled-operation limit, for example 6000 items against a limit
    ''' of 5000. Any error, such as a field with no containing list, caches False.
    ''' </summary>
    Public ReadOnly Property IsReferenceCachingRequired() As Boolean
        Get

            If Me._fetchedReferenceCountOccured = True Then
                Return (Me._isReferenceCachingRequired)
            Else
                Dim itemCount As Integer
                Dim throttlinLimit As Integer
                Try
                    itemCount = Me._ContainingList.ItemCount
                    throttlinLimit = Me._ContainingList.MaxItemsPerThrottledOperation
                    If Me.Indexed = False AndAlso itemCount > throttlinLimit Then
                        Me._fetchedReferenceCountOccured = True
                        Me._isReferenceCachingRequired = True
                    Else
                        Me._fetchedReferenceCountOccured = True
                        Me._isReferenceCachingRequired = False
                    End If
                Catch ex As Exception
                    Me._fetchedReferenceCountOccured = True
                    Me._isReferenceCachingRequired = False
                End Try

                Return (Me._isReferenceCachingRequired)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Resets the listed members to empty strings, False or Guid.Empty. Properties that Init never
    ''' reads, or that a partial copy leaves out, then return these values instead of Nothing.
    ''' </summary>
    Private Sub ClearMembers()
        _authoringInfo = String.Empty
        _Description = String.Empty
        _internalName = String.Empty
        _Title = String.Empty
        _type = String.Empty
        _resultType = String.Empty
        _defaultValue = String.Empty
        _lookupListGuid = String.Empty
        _lookupShowField = String.Empty
        _min = String.Empty
        _max = String.Empty
        _format = String.Empty
        _decimals = String.Empty
        _id = Guid.Empty
        _canToggleHidden = False
        _filterable = False
        _fromBaseType = False
        _Hidden = False
        _AppendOnly = False
        _ReadOnlyField = False
        _RichText = False
        _Percentage = False
        _Reorderable = False
        _Required = False
        _Indexed = False
        _sealed = False
        _Sortable = False
        _fillInField = False
        _webID = String.Empty
        _DoesAllowChoiceValueAdditionForcibily = False
        _showField = String.Empty
    End Sub

    ''' <summary>
    ''' Reads every property from the Field element in one pass. Absent string attributes come back
    ''' empty and absent Boolean ones False. The field type then selects one branch: choices, lookup
    ''' targets, Business Data settings or taxonomy settings. The outer Try logs and stops at the
    ''' first error not handled inside it, leaving the remaining properties at their defaults, so a
    ''' partly parsed field is still constructed.
    ''' </summary>
    Private Sub Init(ByVal elem As XmlElement)

        Try
            'Initializing the field properties
            Me._authoringInfo = CheckNullAndGetAttributeValue(FIELD_AUTHORINGINFO_ATTRIBUTE, elem)
            Me._Description = CheckNullAndGetAttributeValue(FIELD_DESCRIPTION_ATTRIBUTE, elem)
            Me._internalName = CheckNullAndGetAttributeValue(FIELD_NAME_ATTRIBUTE, elem)
            Me._Title = CheckNullAndGetAttributeValue(FIELD_DISPLAYNAME_ATTRIBUTE, elem)
            Me._type = CheckNullAndGetAttributeValue(FIELD_TYPE_ATTRIBUTE, elem)
            Me._format = CheckNullAndGetAttributeValue(FIELD_FORMAT_ATTRIBUTE, elem)
            Me._Decimals = CheckNullAndGetAttributeValue(FIELD_DECIMALS_ATTRIBUTE, elem)

            ' A missing ID attribute gets a fresh random Guid, and so does one that isn't a valid
            ' Guid (after logging), so ID is set whenever Init reaches this step.
            Try
                If String.IsNullOrEmpty(CheckNullAndGetAttributeValue(FIELD_ID_ATTRIBUTE, elem)) Then
                    Me._id = Guid.NewGuid()
                Else
                    Me._id = New Guid(CheckNullAndGetAttributeValue(FIELD_ID_ATTRIBUTE, elem))
                End If
            Catch ex As Exception
                Me._id = Guid.NewGuid()
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})
            End Try

            Me._resultType = CheckNullAndGetAttributeValue(FIELD_RESULTTYPE_ATTRIBUTE, elem)
            Me._fieldref = CheckNullAndGetAttributeValue(FIELD_FIELDREF_ATTRIBUTE, elem)
            Me._groups = CheckNullAndGetAttributeValue(FIELD_GROUP_ATTRIBUTE, elem)
            Me._min = CheckNullAndGetAttributeValue(FIELD_MIN_ATTRIBUTE, elem)
            Me._max = CheckNullAndGetAttributeValue(FIELD_MAX_ATTRIBUTE, elem)
            Me._sourceID = CheckNullAndGetAttributeValue(FIELD_SOURCEID_ATTRIBUTE, elem)
            Me._webID = CheckNullAndGetAttributeValue(FIELD_WEBID_ATTRIBUTE, elem)
            Me._canToggleHidden = CheckNullAndGetAttributeBooleanValue(FIELD_CANTOGGLEHIDDEN_ATTRIBUTE, elem)
            Me._filterable = CheckNullAndGetAttributeBooleanValue(FIELD_FILTERABLE_ATTRIBUTE, elem)
            ' Without an explicit FromBaseType attribute, a field whose SourceID is the SharePoint
            ' v3 schema namespace string counts as coming from the base type.
            If elem.HasAttribute(FIELD_FROMBASETYPE_ATTRIBUTE) Then
                Me._fromBaseType = CheckNullAndGetAttributeBooleanValue(FIELD_FROMBASETYPE_ATTRIBUTE, elem)
            Else
                Me._fromBaseType = String.Equals(Me._sourceID, "http://schemas.microsoft.com/sharepoint/v3", StringComparison.InvariantCultureIgnoreCase)
            End If
            Me._Hidden = CheckNullAndGetAttributeBooleanValue(FIELD_HIDDEN_ATTRIBUTE, elem)
            Me._AppendOnly = CheckNullAndGetAttributeBooleanValue(FIELD_APPENDONLY_ATTRIBUTE, elem)
            Me._ReadOnlyField = CheckNullAndGetAttributeBooleanValue(FIELD_READONLY_ATTRIBUTE, elem)
            Me._RichText = CheckNullAndGetAttributeBooleanValue(FIELD_RICHTEXT_ATTRIBUTE, elem)
            Me._Percentage = CheckNullAndGetAttributeBooleanValue(FIELD_PERCENTAGE_ATTRIBUTE, elem)
            Me._Reorderable = CheckNullAndGetAttributeBooleanValue(FIELD_REORDERABLE_ATTRIBUTE, elem)
            Me._Required = CheckNullAndGetAttributeBooleanValue(FIELD_REQUIRED_ATTRIBUTE, elem)
            Me._Indexed = CheckNullAndGetAttributeBooleanValue(FIELD_INDEXED_ATTRIBUTE, elem)
            Me._sealed = CheckNullAndGetAttributeBooleanValue(FIELD_SEALED_ATTRIBUTE, elem)
            Me._Sortable = CheckNullAndGetAttributeBooleanValue(FIELD_SORTABLE_ATTRIBUTE, elem)
            Me._fillInField = CheckNullAndGetAttributeBooleanValue(FIELD_FILLIN_ATTRIBUTE, elem)

            ' Picture and Thumbnail fields keep their ShowField; for every other type ShowField
            ' stays empty from ClearMembers.
            If (Type = FieldTypeKeys.FieldTypeName_Picture OrElse Type = FieldTypeKeys.FieldTypeName_Thumbnail) Then

                Me._showField = String.Empty
                If elem.HasAttribute(FieldElementKeys.ATTR_ShowField) Then
                    Me._showField = CheckNullAndGetAttributeValue(FieldElementKeys.ATTR_ShowField, elem)
                End If
            End If

            ' Choice, multi-line text and multi-choice fields get a choices collection, which is
            ' empty when the element has no choices child. Choices is therefore non-Nothing for
            ' these types once this branch runs.
            If Type = FieldTypeKeys.FieldTypeName_Choice OrElse Type = FieldTypeKeys.FieldTypeName_MultipleLineOfText OrElse Type = FieldTypeKeys.FieldTypeName_MultipleChoice Then

                If Me._Web.FillInFieldAppend = FillInFieldAppendType.AlwaysAddNewValues Then
                    'Assuming all the Choice fields allow fill in as True 
                    Me._fillInField = True
                End If

                Me._choices = New Specialized.StringCollection

                Dim choicesNode As XmlElement = elem(FieldElementKeys.ELEM_CHOICES_ELEMENT)
                If choicesNode IsNot Nothing Then

                    For Each choiceNode As XmlElement In choicesNode

                        Try
                            ' Choice text is trimmed. A choice that can't be added is logged and
                            ' skipped.
                            Me._choices.Add(choiceNode.InnerText.Trim())
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_ADD_CHOICES, ex.Message})
                        End Try

                    Next

                End If
            ElseIf Type = FieldTypeKeys.FieldTypeName_Lookup OrElse Type = FieldTypeKeys.FieldTypeName_LookupMult OrElse Type = FieldTypeKeys.FieldTypeName_LookupAndGroup Then

                ' Lookup branch: the target list and display column come from the List and
                ' ShowField attributes, each left empty when absent.
                Try

                    Me._lookupListGuid = String.Empty
                    Me._lookupShowField = String.Empty

                    If elem.HasAttribute(FieldElementKeys.ATTR_List) Then
                        Me._lookupListGuid = CheckNullAndGetAttributeValue(FieldElementKeys.ATTR_List, elem)
                    End If

                    If elem.HasAttribute(FieldElementKeys.ATTR_ShowField) Then
                        Me._lookupShowField = CheckNullAndGetAttributeValue(FieldElementKeys.ATTR_ShowField, elem)
                    End If

                    ' For list fields, a List attribute equal to ATTR_LIST_OTHER is replaced by
                    ' the parent list's own ID. A web-level field keeps the attribute value
                    ' unchanged.
                    If String.Equals(Me._lookupListGuid, FieldElementKeys.ATTR_LIST_OTHER, System.StringComparison.InvariantCultureIgnoreCase) Then
                        If Not Me._parentList Is Nothing Then
                            Me._lookupListGuid = Me.ParentList.ID.ToString()
                        End If
                    End If


                    'Check if the list is a LookupAndGroup field type from the lookup options 

                    If Type = FieldTypeKeys.FieldTypeName_LookupAndGroup Then
                        ' LookupAndGroup is stored as Lookup, or as LookupMult when the Mult
                        ' attribute parses as True; an unparseable Mult counts as False. Type
                        ' reports Lookup or LookupMult from here on.
                        Me._type = FieldTypeKeys.FieldTypeName_Lookup
                        If (elem.HasAttribute(FieldElementKeys.ATTR_MULTI)) Then
                            Dim MultiValue As Boolean = False
                            If Boolean.TryParse(Me._fieldNode.Attributes(FieldElementKeys.ATTR_MULTI).Value, MultiValue) = False Then
                                MultiValue = False
                            End If

                            If (MultiValue = True) Then
                                Me._type = FieldTypeKeys.FieldTypeName_LookupMult
                            End If
                        End If
                    End If

                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_ASSIGNING_LOOKUPFIELD_PROPERTIES, ex.Message})
                End Try
                'End of If Lookup checking

            ElseIf Type = FieldTypeKeys.FieldTypeName_BusinessData Then
                'Handle the BDC Field scenario and Property extraction in this block

                Try
                    ' Business Data branch: the LOB instance, entity, namespace and related field
                    ' are copied only when present, so absent ones stay empty from their
                    ' declarations.
                    If elem.HasAttribute(XmlElementkeys.Attr_LobSystemInstanceID) Then
                        Me._lobSystemInstance = elem.Attributes(XmlElementkeys.Attr_LobSystemInstanceID).Value
                    End If


                    If elem.HasAttribute(SPConstants.ATTRIBUTE_LOB_ENTITY_NAME) Then
                        Me._lobEntityName = elem.Attributes(SPConstants.ATTRIBUTE_LOB_ENTITY_NAME).Value
                    End If

                    If elem.HasAttribute(XmlElementKeys.Attr_EntityNameSpace) Then
                        Me._lobEntityNameSpace = elem.Attributes(XmlElementKeys.Attr_EntityNameSpace).Value
                    End If

                    If elem.HasAttribute(XmlElementKeys.Attr_RelatedField) Then
                        Me._relatedField = elem.Attributes(XmlElementKeys.Attr_RelatedField).Value
                    End If

                    Me._bdcSecondaryFields = New System.Collections.Generic.Dictionary(Of String, String)

                    Dim secondaryFieldIds As String = Nothing
                    Dim seconaryFieldNames As String = Nothing
                    ' Secondary fields are parsed only when both the ID and name attributes exist
                    ' and are non-empty. Otherwise the dictionary stays empty rather than Nothing.
                    If elem.HasAttribute(XmlElementKeys.Attr_SecondaryFieldsId) And elem.HasAttribute(XmlElementKeys.Attr_SecondaryFieldNames) Then

                        secondaryFieldIds = elem.Attributes(XmlElementKeys.Attr_SecondaryFieldsId).Value
                        seconaryFieldNames = elem.Attributes(XmlElementKeys.Attr_SecondaryFieldNames).Value

                        Me._bdcSecondaryFields = New System.Collections.Generic.Dictionary(Of String, String)
                        If Not (String.IsNullOrEmpty(secondaryFieldIds)) AndAlso Not (String.IsNullOrEmpty(seconaryFieldNames)) Then

                            ' How the two strings are encoded depends on the web's version family.
                            ' For 2003 the step is logged as unsupported, 2007 uses
                            ' colon-separated lists, and 2010 and 2013 use the length-prefixed
                            ' form. Any other family adds nothing. The family is read through
                            ' ParentList, so this step needs a list field; for a web-level field
                            ' the error goes to the surrounding catch block.
                            Select Case Me.ParentList.ParentWeb.Version.Family
                                Case SPVersionFamily.SharePoint2003

                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_SECONDARY_FIELDS_NOT_SUPPORTED_SP2003})

                                Case SPVersionFamily.SharePoint2007

                                    Me.AddToSecondaryFieldsSP2007(secondaryFieldIds, seconaryFieldNames)

                                Case SPVersionFamily.SharePoint2010, SPVersionFamily.SharePoint2013

                                    Me.AddToSecondaryFieldsSP2010(secondaryFieldIds, seconaryFieldNames)

                            End Select
                        End If
                    End If


                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_ASSIGNING_BDC_PROPERTIES, FieldTypeKeys.FieldTypeName_BusinessData, ex.Message})
                End Try
                'End of the BDC Code

            ElseIf Type = FieldTypeKeys.FieldTypeName_TaxonomyFieldType Or Type = FieldTypeKeys.FieldTypeName_TaxonomyMultyFieldType Then
                'Getting TaxonomyFeature specific fields.

                Me._hiddenNoteFieldID = String.Empty
                ' Taxonomy branch: all taxonomy settings start empty and are filled only when the
                ' element has a List attribute.
                Me._taxonomyHiddenNoteFieldInternalName = String.Empty

                Me._lookupListGuid = String.Empty
                Me._lookupShowField = String.Empty

                'Get the local list Guid
                If elem.HasAttribute(FieldElementKeys.ATTR_List) Then
                    Me._lookupListGuid = CheckNullAndGetAttributeValue(FieldElementKeys.ATTR_List, elem)
                    ' That list's display column is fixed to LIST_TITLE_FIELD. Fill-in starts as
                    ' False until a property or the web setting changes it.
                    Me._lookupShowField = LIST_TITLE_FIELD
                    Me._allowTFillInChoice = False

                    ' Each Property element is expected to have Name and Value children. A
                    ' property missing either one throws, is logged, and the loop moves on. Names
                    ' are compared exactly with the PropertyKeys constants, and a later duplicate
                    ' overwrites an earlier value. Property_SSPgd fills TaxonomySspID, while
                    ' Property_SSPId fills TermSetID.
                    For Each xmlNode As XmlElement In elem.GetElementsByTagName(FieldElementKeys.ELEM_PRPORPERY)

                        Try
                            Dim propertyNode As XmlElement = xmlNode(FIELD_NAME_ATTRIBUTE)
                            Dim valueNode As XmlElement = xmlNode(FieldElementKeys.ELEM_Value)

                            If propertyNode.InnerText = PropertyKeys.Property_SSPgd Then
                                Me._taxonomySspID = valueNode.InnerText.Trim()
                            End If

                            If propertyNode.InnerText = PropertyKeys.Property_SSPId Then
                                Me._termSetID = valueNode.InnerText.Trim()
                            End If

                            If propertyNode.InnerText = PropertyKeys.Property_HiddenNoteField Then
                                Me._hiddenNoteFieldID = valueNode.InnerText.Trim()
                            End If

                            If propertyNode.InnerText = PropertyKeys.Property_AllowFillInChoice Then
                                If Boolean.TryParse(valueNode.InnerText, Me._allowTFillInChoice) = False Then
                                    Me._allowTFillInChoice = False
                                End If
                            End If

                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.Err_fetching_termsetproperty, ex.Message})
                        End Try
                    Next

                    ' The web-wide FillInFieldAppend setting overrides the field's own
                    ' AllowFillInChoice property. DoNotAddNewValues forces False,
                    ' AlwaysAddNewValues forces True, and any other setting keeps the property's
                    ' value.
                    Select Case Me._Web.FillInFieldAppend
                        Case FillInFieldAppendType.DoNotAddNewValues
                            Me._allowTFillInChoice = False
                        Case FillInFieldAppendType.AlwaysAddNewValues
                            Me._allowTFillInChoice = True
                    End Select
                    ' The hidden note field's internal name is looked up in the list XML only when
                    ' a hidden field ID was found and this is a list field.
                    If String.IsNullOrEmpty(Me._hiddenNoteFieldID) = False AndAlso (Me._listNode IsNot Nothing) Then
                        Me._taxonomyHiddenNoteFieldInternalName = GetHiddenNoteFieldInternalName(Me._hiddenNoteFieldID, Me._listNode)
                    End If


                    ' The term service keeps a reference to this field and reads TermSetID and
                    ' TaxonomySspID from it on every call, so those values come from the property
                    ' loop above.
                    Me._TermService = New TaxonomyServiceConsumer(Me)

                End If
            End If

            ' The LOB field attribute is read for every field type. A field that is not of type
            ' BusinessData but has this attribute counts as IsBdcAssociatedField.
            If elem.HasAttribute(FIELD_LOBFIELD_ATTRIBUTE) Then
                Me._bdcField = elem.Attributes(FIELD_LOBFIELD_ATTRIBUTE).Value
            End If


            'Extracting the default value from the DefaultValue node
            Dim defaultValueEle As XmlElement = elem(FieldElementKeys.ELEM_DefaultValue)
            ' elem(name) returns the first child element with that name, so only the first
            ' DefaultValue child is used, and its inner text is kept untrimmed.
            If defaultValueEle IsNot Nothing Then

                If String.Equals(defaultValueEle.Name, FieldElementKeys.ELEM_DefaultValue) Then
                    Me._defaultValue = defaultValueEle.InnerText
                End If

            End If

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})
        End Try

    End Sub


    ''' <summary>
    ''' Case-insensitive, culture-invariant membership test that also reports the stored spelling.
    ''' targetValue is trimmed first, and a blank target returns True with an empty choiceValue
    ''' without reading values. Otherwise each choice is trimmed and compared: choices {' Red '}
    ''' with target 'red ' give True and choiceValue 'Red'. Without a match the result is False and
    ''' choiceValue is the trimmed target. values must not be Nothing when the target is non-blank.
    ''' </summary>
    Public Shared Function ContainsCaseInSensitive(values As Specialized.StringCollection, targetValue As String, ByRef choiceValue As String) As Boolean
        Dim result As Boolean = False
        targetValue = targetValue.Trim()
        choiceValue = targetValue
        If String.IsNullOrEmpty(targetValue) Then
            choiceValue = targetValue
            Return True
        End If

        Dim choicesEnumerator As Specialized.StringEnumerator = values.GetEnumerator()

        While choicesEnumerator.MoveNext()
            Dim choiceValueEachItem As String = choicesEnumerator.Current
            If [String].Compare(choiceValueEachItem.Trim(), targetValue, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                choiceValue = choiceValueEachItem.Trim()
                Return True
            End If
        End While

        Return (result)
    End Function


    ''' <summary>
    ''' Translates a lookup value into the target list's display text. The return value is an error
    ''' message, empty on success, and the display text comes back in ActualValue. A numeric id is
    ''' fetched as an item ID. Any other id is treated as display text already and is kept only if
    ''' GetIDForColumnValue reports no error. An invalid LookupListGuid returns empty with
    ''' ActualValue empty. Faults and other exceptions are logged and returned as message text.
    ''' </summary>
    Friend Function GetLookupItemListBasedOnID(id As String, ByRef ActualValue As String) As String
        Dim returnValue As String = String.Empty
        Dim lists As ListManagement.Lists = Nothing

        Dim viewFieldsDoc As XmlDocument

        Dim queryNode As XmlNode
        Dim viewFieldNode As XmlNode
        Dim listOptionsNode As XmlNode
        Dim itemXmlNode As XmlNode

        Dim columnValueTarget As String = String.Empty
        Dim showColumn As String = String.Empty
        ActualValue = String.Empty

        If IsValidLookupList = True Then
            Dim columnIDValue As Integer = -1
            ' At or above the SharePoint2003 family, the Lists web service handles the lookup and
            ' every path of this Try returns. The CSOM block after End If therefore runs only for
            ' families that compare lower.
            If ((Me.ParentWeb.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2003)) Then
                Try
                    If Integer.TryParse(id, columnIDValue) = True Then
                        If (String.IsNullOrEmpty(LookupListGuid) OrElse String.IsNullOrEmpty(LookupShowField)) Then
                            returnValue = ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & id & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
                        Else
                            Dim itemsDoc As XmlDocument = New XmlDocument()
                            viewFieldsDoc = New XmlDocument()


                            ' The id is HTML-encoded because it is spliced into the CAML InnerXml,
                            ' where an unencoded '<' or '&' would break the query XML.
                            columnValueTarget = System.Web.HttpUtility.HtmlEncode(id)
                            showColumn = LookupShowField

                            queryNode = itemsDoc.CreateElement("Query")
                            queryNode.InnerXml = ElementKeys.QUERY_WHERE_BEGIN & FIELD_ID_ATTRIBUTE & ElementKeys.QUERY_WHERE_MIDDLE & columnValueTarget & ElementKeys.QUERY_WHERE_END
                            viewFieldNode = itemsDoc.CreateElement("View")
                            viewFieldNode.InnerXml = ElementKeys.QUERY_OPTION_VIEWFIELDS_BEGIN & showColumn & ElementKeys.QUERY_OPTION_VIEWFIELDS_END

                            listOptionsNode = itemsDoc.CreateElement(ListManagement.ListsSoapWrapper.LISTOPTIONSNODE)
                            listOptionsNode.InnerXml = ListManagement.ListsSoapWrapper.LISTOPTIONSNODE_XML
                            lists = New ListManagement.Lists()
                            lists.Url = ParentList.ParentWeb.Url & ListManagement.ListsSoapWrapper.SPListWebService

                            lists.Credentials = ParentList.ParentWeb.RequestManager.Credentials
                            ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, ParentList.ParentWeb.Url)
                            itemXmlNode = lists.GetListItems(LookupListGuid, Nothing, queryNode, viewFieldNode, ListManagement.ListsSoapWrapper.MAXROWS, listOptionsNode, Nothing)

                            viewFieldsDoc.LoadXml(ElementKeys.ELEM_DOCELEMENT_BEGIN & itemXmlNode.OuterXml)
                            Dim itemsRoot As XmlElement = viewFieldsDoc.DocumentElement(ElementKeys.ELEM_DATA_ELEMENT_BEGIN_ELEM)
                            Dim lockAttribName As String = ElementKeys.ELEM_AttributeSTRING_BEGIN & showColumn
                            ' Only the first row is read. If that row lacks the display column
                            ' attribute, or no rows come back, ActualValue stays empty.
                            For Each rowNode As XmlElement In itemsRoot.ChildNodes
                                If rowNode.HasAttribute(lockAttribName) = False Then Exit For
                                ActualValue = rowNode.Attributes(lockAttribName).Value
                                Exit For
                            Next

                        End If

                    Else
                        ' GetIDForColumnValue receives id ByRef and overwrites this method's local
                        ' copy with the found item ID or SPID_NOTFOUND. The caller's id is
                        ' unaffected because this parameter is ByVal. Only the error text it
                        ' returns decides whether ActualValue is cleared.
                        ActualValue = id
                        If Not String.IsNullOrEmpty(GetIDForColumnValue(ActualValue, id)) Then
                            ActualValue = String.Empty
                        End If
                    End If

                    Return returnValue

                Catch ex As System.Web.Services.Protocols.SoapException
                    ' Faults and other errors are logged and returned as message text. ActualValue
                    ' keeps whatever it held when the failure happened.
                    returnValue = FaultText(ex) & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & id & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {returnValue, id, LookupListGuid})
                    Return returnValue
                Catch ex1 As Exception
                    returnValue = ex1.Message & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & id & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {returnValue})
                    Return returnValue
                Finally
                    If lists IsNot Nothing Then
                        lists.Dispose()
                        lists = Nothing
                    End If

                    viewFieldsDoc = Nothing
                    viewFieldNode = Nothing
                    listOptionsNode = Nothing
                    queryNode = Nothing
                    itemXmlNode = Nothing

                End Try

            End If

            Try

                showColumn = LookupShowField
                columnValueTarget = System.Web.HttpUtility.HtmlEncode(id)

                If Integer.TryParse(id, columnIDValue) = True Then
                    If (String.IsNullOrEmpty(LookupListGuid) OrElse String.IsNullOrEmpty(LookupShowField)) Then
                        returnValue = ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & id & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
                    Else
                        ' The CSOM helper receives the HTML-encoded id and returns the display
                        ' text directly.
                        ActualValue = ParentWeb.RequestManager.CSOM.GetLookupItemListBasedOnID(columnValueTarget, ParentWeb, LookupListGuid, LookupShowField)
                    End If
                Else
                    ActualValue = id
                    If Not String.IsNullOrEmpty(GetIDForColumnValue(ActualValue, id)) Then
                        ActualValue = String.Empty
                    End If
                End If

                Return returnValue

            Catch ex As System.Web.Services.Protocols.SoapException
                returnValue = FaultText(ex) & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & id & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {returnValue, id, LookupListGuid})
                Return returnValue
            Catch ex1 As Exception
                returnValue = ex1.Message & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & id & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {returnValue})
                Return returnValue
            Finally
                If lists IsNot Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
                viewFieldsDoc = Nothing
                viewFieldNode = Nothing
                listOptionsNode = Nothing
                queryNode = Nothing
                itemXmlNode = Nothing

            End Try

        End If
        ' Reached only when LookupListGuid is not a valid Guid, and returns empty.
        Return returnValue
    End Function


    ''' <summary>
    ''' Finds the ID of the first target-list item whose display column equals columnValue and
    ''' returns it through id. The function result is an error message, empty on success. id starts
    ''' as SPID_NOTFOUND and keeps that value when nothing matches. A missing LookupListGuid or
    ''' LookupShowField returns a message without running a query.
    ''' </summary>
    Public Function GetIDForColumnValue(columnValue As String, ByRef id As String) As String
        'To Check the IsValidLookupList 
        Dim returnValue As String = String.Empty
        Dim lists As ListManagement.Lists = Nothing

        Dim lookupDoc As XmlDocument
        Dim querySource As XmlDocument

        Dim qNode As XmlNode
        Dim vNode As XmlNode
        Dim listOptionsNode As XmlNode
        Dim itemXmlNode As XmlNode

        Dim columnValueTarget As String = String.Empty
        id = SPID_NOTFOUND
        Try
            If (String.IsNullOrEmpty(LookupListGuid) OrElse String.IsNullOrEmpty(LookupShowField)) Then
                returnValue = ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & columnValue & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
            Else
                ' Same family split as GetLookupItemListBasedOnID, but the family is read from
                ' ParentWeb.Version rather than from the request manager.
                If ((Me.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2003)) Then
                    lookupDoc = New XmlDocument()
                    querySource = New XmlDocument()

                    columnValueTarget = System.Web.HttpUtility.HtmlEncode(columnValue)

                    qNode = lookupDoc.CreateElement("Query")

                    ' If IsLookupCachingRequired has recorded a DateTime display field, the value
                    ' is parsed in the containing list's locale and compared as a date without
                    ' time. Otherwise the HTML-encoded text is compared as Text. On a failed
                    ' parse, TryParse sets the value to DateTime.MinValue, and that value is
                    ' formatted into the query.
                    If Me._lookupField IsNot Nothing AndAlso Me._lookupField.Type = FieldTypeKeys.FieldTypeName_DateTime Then
                        Try
                            Dim targetDateTimeValue As DateTime = DateTime.Now
                            Dim ci As Globalization.CultureInfo = New Globalization.CultureInfo(Me._ContainingList.Locale)
                            Dim isValidDate As Boolean = DateTime.TryParse(columnValueTarget, ci, Globalization.DateTimeStyles.None, targetDateTimeValue)
                            qNode.InnerXml = "<Eq><FieldRef Name='" & LookupShowField & "' /><Value IncludeTimeValue='false' Type='Text'>" & targetDateTimeValue.ToString(ElementKeys.QUERY_WHERE_DATETIME_VALUE_COMPARISON_FORMAT) & "</Value></Eq>"
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.Err_generic1, columnValueTarget, ex.Message})
                        End Try
                    Else
                        qNode.InnerXml = "<Eq><FieldRef Name='" & LookupShowField & "'></FieldRef><Value Type='Text'>" & columnValueTarget & "</Value></Eq>"
                    End If

                    vNode = lookupDoc.CreateElement("View")
                    vNode.InnerXml = ""

                    listOptionsNode = lookupDoc.CreateElement(ListManagement.ListsSoapWrapper.LISTOPTIONSNODE)
                    listOptionsNode.InnerXml = ListManagement.ListsSoapWrapper.LISTOPTIONSNODE_XML
                    lists = New ListManagement.Lists()
                    lists.Url = ParentList.ParentWeb.Url & ListManagement.ListsSoapWrapper.SPListWebService

                    lists.Credentials = ParentList.ParentWeb.RequestManager.Credentials
                    ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, ParentList.ParentWeb.Url)
                    itemXmlNode = lists.GetListItems(LookupListGuid, Nothing, qNode, vNode, ListManagement.ListsSoapWrapper.MAXROWS, listOptionsNode, Nothing)

                    querySource.LoadXml(ElementKeys.ELEM_DOCELEMENT_BEGIN & itemXmlNode.OuterXml)
                    Dim itemsRoot As XmlElement = querySource.DocumentElement(ElementKeys.ELEM_DATA_ELEMENT_BEGIN_ELEM)
                    ' Only the first returned row is read. With no rows, id keeps SPID_NOTFOUND.
                    For Each rowNode As XmlElement In itemsRoot.ChildNodes
                        id = rowNode.Attributes(ElementKeys.ELEM_LOOKUPVALUEMAPKEY).Value
                        Exit For
                    Next
                Else

                    ' For version families below SharePoint2003, the same comparison is built as a
                    ' string and run through the CSOM helper, which sets id directly.
                    Dim myquery As String = String.Empty
                    columnValueTarget = System.Web.HttpUtility.HtmlEncode(columnValue)

                    If Me._lookupField IsNot Nothing AndAlso Me._lookupField.Type = FieldTypeKeys.FieldTypeName_DateTime Then
                        Try
                            Dim targetDateTimeValue As DateTime = DateTime.Now
                            Dim ci As Globalization.CultureInfo = New Globalization.CultureInfo(Me._ContainingList.Locale)
                            Dim isValidDate As Boolean = DateTime.TryParse(columnValueTarget, ci, Globalization.DateTimeStyles.None, targetDateTimeValue)
                            myquery = "<Eq><FieldRef Name='" & LookupShowField & "' /><Value IncludeTimeValue='false' Type='Text'>" & targetDateTimeValue.ToString(ElementKeys.QUERY_WHERE_DATETIME_VALUE_COMPARISON_FORMAT) & "</Value></Eq>"
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.Err_generic1, columnValueTarget, ex.Message})
                        End Try
                    Else
                        myquery = "<Eq><FieldRef Name='" & LookupShowField & "'></FieldRef><Value Type='Text'>" & columnValueTarget & "</Value></Eq>"
                    End If


                    id = ParentWeb.RequestManager.CSOM.GetItemIDforColumnValue(ParentWeb, LookupListGuid, myquery)
                End If
            End If

            Return (returnValue)

        Catch ex As System.Web.Services.Protocols.SoapException
            returnValue = FaultText(ex) & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & columnValue & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {returnValue})
            Return (returnValue)
        Catch ex1 As Exception
            returnValue = ex1.Message & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & columnValue & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {returnValue})
            Return (returnValue)
        Finally

            If lists IsNot Nothing Then
                lists.Dispose()
                lists = Nothing
            End If
            lookupDoc = Nothing
            querySource = Nothing
            vNode = Nothing
            listOptionsNode = Nothing
            qNode = Nothing
            itemXmlNode = Nothing

        End Try


    End Function

    ''' <summary>
    ''' Decides once per field whether lookups against the target list need caching. Only lookup and
    ''' multi-lookup fields on 2010-or-later webs qualify, and they need a target list and display
    ''' column. The target list must exist and its display field must be found. If that field is
    ''' unindexed and the list holds more items than its throttle limit, for example 8000 against
    ''' 5000, the answer comes from the probe IsLookupItemDisplayFieldUnindexed. Every other path,
    ''' including errors, caches False.
    ''' </summary>
    Public ReadOnly Property IsLookupCachingRequired() As Boolean
        Get
            Dim returnValue As Boolean = False
            If Me._fetchedLookupCount Then
                returnValue = Me._isLookupCachingRequired
                Return Me._isLookupCachingRequired
            Else


                Try
                    If (Not ((Me._ContainingList) Is Nothing)) Then
                        If (Me._ContainingList.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010) Then
                            If Me.Type = FieldTypeKeys.FieldTypeName_Lookup Or Me.Type = FieldTypeKeys.FieldTypeName_LookupMult Then
                                If (String.IsNullOrEmpty(Me.LookupListGuid) = False AndAlso String.IsNullOrEmpty(Me.LookupShowField) = False) Then
                                    Dim lookupItemList As SPList = Me._ContainingList.ParentWeb.GetListbyID(Me.LookupListGuid)
                                    If (lookupItemList IsNot Nothing) Then
                                        Dim ListItemCount As Integer = lookupItemList.ItemCount
                                        Dim maxItemThreshold As Integer = lookupItemList.MaxItemsPerThrottledOperation

                                        Dim targetField As SPField = lookupItemList.Fields(Me.LookupShowField)
                                        If targetField IsNot Nothing Then
                                            Dim ItemIsIndexed As Boolean = targetField.Indexed
                                            Dim ItemTitle As String = targetField.Title

                                            ' Recorded whenever the display field is found, so
                                            ' GetIDForColumnValue can use its type even when
                                            ' caching isn't required.
                                            Me._lookupField = targetField
                                            If ItemIsIndexed = False AndAlso ListItemCount > maxItemThreshold Then
                                                Me._fetchedLookupCount = True
                                                Me._isLookupCachingRequired = Me.IsLookupItemDisplayFieldUnindexed()
                                                ' This outcome is written through WriteError with
                                                ' the field, list and count details, whichever way
                                                ' the probe answers.
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {CStr(Me._isLookupCachingRequired), Title, LookupListGuid, LookupShowField, ItemTitle, CStr(ItemIsIndexed), CStr(ListItemCount), CStr(maxItemThreshold)})

                                            Else
                                                Me._fetchedLookupCount = True
                                                Me._isLookupCachingRequired = False
                                            End If
                                        Else
                                            Me._fetchedLookupCount = True
                                            Me._isLookupCachingRequired = False
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_LOOKUP_DISPLAYFIELD_NULL, "", LookupListGuid, LookupShowField})
                                        End If

                                    Else
                                        Me._fetchedLookupCount = True
                                        Me._isLookupCachingRequired = False
                                    End If

                                Else
                                    Me._fetchedLookupCount = True
                                    Me._isLookupCachingRequired = False
                                End If
                            Else
                                Me._fetchedLookupCount = True
                                Me._isLookupCachingRequired = False
                            End If

                        Else
                            Me._fetchedLookupCount = True
                            Me._isLookupCachingRequired = False
                        End If

                    Else
                        Me._fetchedLookupCount = True
                        Me._isLookupCachingRequired = False
                    End If

                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})
                    Me._fetchedLookupCount = True
                    Me._isLookupCachingRequired = False
                End Try

                Return (Me._isLookupCachingRequired)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Probes the target list with a query on the display column. It returns True only when the
    ''' server answers with a SOAP fault whose last detail element's text equals
    ''' ERR_SPDONOT_SUPPORT_CAML. A successful query, missing lookup settings, or any other error
    ''' gives False. The row read from a successful reply doesn't affect the result.
    ''' </summary>
    Friend Function IsLookupItemDisplayFieldUnindexed() As Boolean
        Dim result As Boolean = False
        Dim lists As ListManagement.Lists = Nothing
        Dim lookupDoc As XmlDocument
        Dim querySource As XmlDocument
        Dim qNode As XmlNode, vNode As XmlNode, listOptionsNode As XmlNode, itemXmlNode As XmlNode
        Dim strEx As String = String.Empty
        Dim columnValueTarget As String = String.Empty
        Dim viewStr As String = ListManagement.ListsSoapWrapper.MAXROWS

        Dim idString As String = ""

        Try
            If (String.IsNullOrEmpty(LookupListGuid) OrElse String.IsNullOrEmpty(LookupShowField)) Then
                result = False
            Else

                lookupDoc = New XmlDocument()
                querySource = New XmlDocument()

                ' MAXROWS serves both as the probe's comparison value and as the row limit passed
                ' to GetListItems.
                columnValueTarget = System.Web.HttpUtility.HtmlEncode(viewStr)
                qNode = lookupDoc.CreateElement("Query")
                qNode.InnerXml = ElementKeys.QUERY_WHERE_BEGIN & LookupShowField & ElementKeys.QUERY_WHERE_MIDDLE & columnValueTarget & ElementKeys.QUERY_WHERE_END

                vNode = lookupDoc.CreateElement("View")
                vNode.InnerXml = ""

                listOptionsNode = lookupDoc.CreateElement(ListManagement.ListsSoapWrapper.LISTOPTIONSNODE)
                listOptionsNode.InnerXml = ListManagement.ListsSoapWrapper.LISTOPTIONSNODE_XML
                lists = New ListManagement.Lists()
                lists.Url = ParentList.ParentWeb.Url & ListManagement.ListsSoapWrapper.SPListWebService

                lists.Credentials = ParentList.ParentWeb.RequestManager.Credentials
                ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, ParentList.ParentWeb.Url)
                itemXmlNode = lists.GetListItems(LookupListGuid, Nothing, qNode, vNode, ListManagement.ListsSoapWrapper.MAXROWS, listOptionsNode, Nothing)
                querySource.LoadXml(ElementKeys.ELEM_DOCELEMENT_BEGIN & itemXmlNode.OuterXml)

                Dim itemsRoot As XmlElement = querySource.DocumentElement(ElementKeys.ELEM_DATA_ELEMENT_BEGIN_ELEM)

                For Each rowNode As XmlElement In itemsRoot.ChildNodes
                    idString = rowNode.Attributes(ElementKeys.ELEM_LOOKUPVALUEMAPKEY).Value
                    Exit For
                Next

            End If


        Catch ex As System.Web.Services.Protocols.SoapException
            strEx = FaultText(ex) & ErrorMessageKeys.ERR_FETCHING_LOOKUPITEMCOLLECTION_1 & DisplayName & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 & viewStr & ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {strEx})
            Dim xmlEle As XmlElement = DirectCast(ex.Detail.LastChild, XmlElement)
            If (xmlEle IsNot Nothing) Then
                If xmlEle.InnerText = ErrorMessageKeys.ERR_SPDONOT_SUPPORT_CAML Then
                    result = True
                End If
            End If


        Catch ex1 As Exception
            result = False
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex1.Message})

        Finally
            If lists IsNot Nothing Then
                lists.Dispose()
                lists = Nothing
            End If

            lookupDoc = Nothing
            querySource = Nothing
            vNode = Nothing
            listOptionsNode = Nothing
            qNode = Nothing
            itemXmlNode = Nothing
        End Try

        Return result
    End Function

#Region "HiddenNoteValue getter "

    ''' <summary>
    ''' Finds the internal name of the hidden Note field for a taxonomy field. It scans the children
    ''' of the first element found by the ELEM_CUSTOMPROPERTIES_ELEMENT tag search in the list XML.
    ''' It looks for a child whose type is Note and whose ID equals hiddenFieldId as an exact,
    ''' case-sensitive string, and returns that child's Name. Children missing an attribute are
    ''' logged and skipped. If the list XML has no such element, or no child matches, the result is
    ''' empty.
    ''' </summary>
    Private Function GetHiddenNoteFieldInternalName(hiddenFieldId As String, listNode As System.Xml.XmlElement) As String
        Dim hiddenNodeValue As String = String.Empty

        Try
            If Me.ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then

                For Each propertyNode As XmlElement In listNode.GetElementsByTagName(FieldElementKeys.ELEM_CUSTOMPROPERTIES_ELEMENT)(0)

                    Try

                        Dim typeValue As String = propertyNode.Attributes(FIELD_TYPE_ATTRIBUTE).Value
                        Dim fieldIDValue As String = propertyNode.Attributes(FIELD_ID_ATTRIBUTE).Value

                        If typeValue = FieldTypeKeys.FieldTypeName_Note AndAlso fieldIDValue = hiddenFieldId Then

                            hiddenNodeValue = propertyNode.Attributes(FIELD_NAME_ATTRIBUTE).Value

                            Exit For

                        End If

                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_ASSIGN_HIDDEN_NOTE_FIELD, ex.Message})

                    End Try

                Next
            Else

                For Each propertyNode As XmlElement In listNode.GetElementsByTagName(FieldElementKeys.ELEM_CUSTOMPROPERTIES_ELEMENT)(0)

                    Try

                        Dim typeValue As String = propertyNode.Attributes(FIELD_TYPE_ATTRIBUTE).Value
                        Dim fieldIDValue As String = propertyNode.Attributes(FIELD_ID_ATTRIBUTE).Value

                        If typeValue = FieldTypeKeys.FieldTypeName_Note AndAlso fieldIDValue = hiddenFieldId Then

                            hiddenNodeValue = propertyNode.Attributes(FIELD_NAME_ATTRIBUTE).Value

                            Exit For

                        End If

                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ErrorMessageKeys.ERR_ASSIGN_HIDDEN_NOTE_FIELD, ex.Message})

                    End Try

                Next
            End If

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassName, MethodName, New String() {ex.Message})

        End Try

        Return hiddenNodeValue

    End Function

    ''' <summary>
    ''' An absent attribute and an empty one both give an empty string, so callers cannot tell the
    ''' two apart.
    ''' </summary>
    Private Function CheckNullAndGetAttributeValue(attributeString As String, node As System.Xml.XmlElement) As String

        Dim returnValue As String = String.Empty

        If node.HasAttribute(attributeString) Then
            returnValue = node.Attributes(attributeString).Value

        Else
            returnValue = String.Empty

        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Boolean.TryParse ignores case and surrounding spaces, so 'TRUE' and ' false ' parse. '1' or
    ''' 'yes' give False, as does a missing attribute.
    ''' </summary>
    Private Function CheckNullAndGetAttributeBooleanValue(attributeString As String, node As System.Xml.XmlElement) As Boolean

        Dim returnValue As Boolean = False

        Try
            If node.HasAttribute(attributeString) Then
                If Boolean.TryParse(node.Attributes(attributeString).Value, returnValue) = False Then
                    returnValue = False
                End If
            End If
        Catch

        End Try

        Return returnValue

    End Function


#End Region

#Region "Members for this Class Element, Value and Attribute constants, property member declaration "
    Private _termStoreID As String = String.Empty

    Private _listID As String = String.Empty
    Private _termSetID As String = String.Empty
    ''' <summary>
    ''' Taxonomy fill-in flag read from the AllowFillInChoice property, which the web's
    ''' FillInFieldAppend setting overrides in Init.
    ''' </summary>
    Private _allowTFillInChoice As Boolean = False
    Private _taxonomySspID As String = String.Empty
    Private _hiddenNoteFieldID As String = String.Empty
    Private _taxonomyHiddenNoteFieldInternalName As String = String.Empty
    ''' <summary>
    ''' Created in Init only for taxonomy fields with a List attribute. While it is Nothing,
    ''' GetTermPathByGuid and GetTermSetName return Nothing.
    ''' </summary>
    Private _TermService As TaxonomyServiceConsumer

#End Region

End Class

End Namespace 'End of Namespace Pelvera.DocKIT.Utilities
