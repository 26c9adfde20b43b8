' Turns one column's XML schema element into read-only properties, parsing common attributes in
' the constructor and then branching on the Type attribute. Lookup and metadata columns get list
' and show-field references, choice and rating columns get their trimmed choices, term-set columns
' read settings from nested elements, and entity columns read external-data attributes. Secondary
' entity fields are decoded by one of two private parsers, chosen from the context's version
' family. The element is kept both as a string snapshot and as the live node, which Name,
' StaticName and Attributes read on demand. The context's Web later serves term lookups.
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
Partial Public Class SPFieldInfo
    Implements ISPFieldInfo

    ''' <summary>
    ''' Used only for its version family during construction and for its Web in GetAllMappedTerms.
    ''' </summary>
    Private ReadOnly _context As SPClaimsContext
    Private ReadOnly _schema As XmlElement
    Private ReadOnly _fieldTypeKind As String
    Private ReadOnly _fromBaseType As Boolean
    Private ReadOnly _hidden As Boolean
    Private ReadOnly _schemaXml As String
    Private ReadOnly _defaultValue As String = String.Empty
    Private ReadOnly _readOnlyField As Boolean
    Private ReadOnly _description As String = String.Empty
    Private ReadOnly _displayName As String
    Private ReadOnly _internalName As String
    Private ReadOnly _sspID As String
    Private ReadOnly _required As Boolean
    Private ReadOnly _fillInChoice As Boolean
    Private ReadOnly _id As Guid
    Private ReadOnly _enforceUniqueValues As Boolean
    Private ReadOnly _indexed As Boolean
    Private ReadOnly _decimals As String
    Private ReadOnly _sourceID As String
    Private ReadOnly _group As String
    Private ReadOnly _lookupListID As String = String.Empty
    Private ReadOnly _lookupShowField As String = String.Empty
    Private ReadOnly _lookupFieldRef As String = String.Empty
    Private ReadOnly _lobSystemInstanceName As String
    Private ReadOnly _lobEntityName As String
    Private ReadOnly _lobEntityNamespace As String
    Private ReadOnly _bcsRelatedField As String
    Private ReadOnly _bcsSecondaryFields As Dictionary(Of String, String)
    Private ReadOnly _choices As System.Collections.Specialized.StringCollection
    Private ReadOnly _dataList As List(Of String)

    Private _termSetId As String
    Private _bcsField As String
    Private _isBigLookup As Boolean = False

    Sub New(ByVal context As SPClaimsContext, ByVal fieldNode As System.Xml.XmlElement)

        Me._context = context

        Me._sourceID = String.Empty
        ' SourceID defaults to String.Empty, and both the base-type test and the lookup-list
        ' fallback below compare against it.
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_SOURCE_ID)) Then
            Me._sourceID = fieldNode.Attributes(SPConstants.ATTRIBUTE_SOURCE_ID).Value
        End If

        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_ID)) Then
            ' New Guid throws FormatException for text that is not a GUID; without the attribute,
            ' ID stays Guid.Empty.
            Me._id = New Guid(fieldNode.Attributes(SPConstants.ATTRIBUTE_ID).Value)
        End If

        ' An explicit attribute wins; otherwise the column counts as base-type only when its
        ' SourceID matches the pattern constant, ignoring case. Convert.ToBoolean accepts only
        ' True or False in any casing and throws on text such as 1.
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_FROM_BASE_TYPE)) Then
            Me._fromBaseType = System.Convert.ToBoolean(fieldNode.Attributes(SPConstants.ATTRIBUTE_FROM_BASE_TYPE).Value)
        Else
            Me._fromBaseType = String.Equals(Me._sourceID, SPConstants.ATTRIBUTE_SAMPLE_SHAREPOINT_PATTERN, StringComparison.InvariantCultureIgnoreCase)
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_GROUP)) Then
            Me._group = fieldNode.Attributes(SPConstants.ATTRIBUTE_GROUP).Value
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_HIDDEN)) Then
            Me._hidden = System.Convert.ToBoolean(fieldNode.Attributes(SPConstants.ATTRIBUTE_HIDDEN).Value)
        End If
        ' Type, like Name and DisplayName below, is required: a missing attribute makes the
        ' indexer return Nothing, and the constructor throws.
        Me._fieldTypeKind = fieldNode.Attributes(SPConstants.ATTRIBUTE_TYPE).Value
        Dim defaultValueNode As XmlElement = fieldNode(SPConstants.ELEMENT_DEFAULT)
        If Not defaultValueNode Is Nothing Then
            If defaultValueNode.Name = SPConstants.ELEMENT_DEFAULT Then
                ' InnerText joins the text of all descendants; with no such child element,
                ' DefaultValue stays String.Empty.
                Me._defaultValue = defaultValueNode.InnerText
            End If
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRUBUTE_READ_ONLY)) Then
            Me._readOnlyField = System.Convert.ToBoolean(fieldNode.Attributes(SPConstants.ATTRUBUTE_READ_ONLY).Value)
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_DESCRIPTION)) Then
            Me._description = fieldNode.Attributes(SPConstants.ATTRIBUTE_DESCRIPTION).Value
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_INDEXED)) Then
            ' CBool, unlike Convert.ToBoolean, also takes numeric text, so an attribute value of 1
            ' gives True and 0 gives False.
            Me._indexed = CBool(fieldNode.Attributes(SPConstants.ATTRIBUTE_INDEXED).Value)
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_ENFORCE_UNIQUE_VALUES)) Then
            Me._enforceUniqueValues = CBool(fieldNode.Attributes(SPConstants.ATTRIBUTE_ENFORCE_UNIQUE_VALUES).Value)
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_DECIMALS)) Then
            ' Decimals stays Nothing when the attribute is absent, unlike DefaultValue and
            ' Description, which start as String.Empty.
            Me._decimals = fieldNode.Attributes(SPConstants.ATTRIBUTE_DECIMALS).Value
        End If

        Me._internalName = fieldNode.Attributes(SPConstants.ATTRIBUTE_NAME).Value
        Me._displayName = fieldNode.Attributes(SPConstants.ATTRIBUTE_DISPLAY_NAME).Value
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_REIQUIRED)) Then
            Me._required = System.Convert.ToBoolean(fieldNode.Attributes(SPConstants.ATTRIBUTE_REIQUIRED).Value)
        End If
        If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_ALLOW_FILLIN_VALUE)) Then
            ' Term-set columns may overwrite this later from their open-term-set setting.
            Me._fillInChoice = System.Convert.ToBoolean(fieldNode.Attributes(SPConstants.ATTRIBUTE_ALLOW_FILLIN_VALUE).Value)
        End If

        ' Lookup, multi-value lookup and metadata columns keep their list, show-field and
        ' field-reference attributes; other types leave these at String.Empty from the field
        ' initializers.
        If (Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_LOOKUP OrElse Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_LOOKUPMULTI OrElse Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_METADATA) Then
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LIST)) Then
                Me._lookupListID = fieldNode.Attributes(SPConstants.ATTRIBUTE_LIST).Value
            End If
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_SHOW_FIELD)) Then
                Me._lookupShowField = fieldNode.Attributes(SPConstants.ATTRIBUTE_SHOW_FIELD).Value
            End If
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_CONTENT_TYPE_FIELD)) Then
                Me._lookupFieldRef = fieldNode.Attributes(SPConstants.ATTRIBUTE_CONTENT_TYPE_FIELD).Value
            End If
            ' When the list reference equals the site-collection placeholder constant, the
            ' column's SourceID is used as the list ID instead.
            If String.Equals(Me._lookupListID, SPConstants.ATTRIBUTE_SAMPLE_SHAREPOINT_SITECOLLECTIONGUID, StringComparison.InvariantCultureIgnoreCase) Then
                Me._lookupListID = Me._sourceID
            End If
        End If

        ' Choices stays Nothing for other types or when there is no choices element, and becomes
        ' an empty collection when that element has no children; each entry is trimmed, so " High
        ' " is stored as "High".
        If (Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_CHOICE OrElse Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_MULTICHOICE OrElse Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_RATING) Then
            Dim choicesNode As XmlElement = fieldNode(SPConstants.ELEMENT_CHOICES)
            If Not choicesNode Is Nothing Then
                Me._choices = New System.Collections.Specialized.StringCollection()
                For Each choiceNode As XmlElement In choicesNode
                    Me._choices.Add(choiceNode.InnerText.Trim())
                Next
            End If
        End If


        ' Term-set columns reuse the lookup fields: List becomes the list ID and the show field is
        ' fixed to a constant. The settings are read only when List is present.
        If Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_TERMSET Or Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_MULTITERMSET Then
            If fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LIST) Then
                Me._lookupListID = fieldNode.Attributes(SPConstants.ATTRIBUTE_LIST).Value
                Me._lookupShowField = SPConstants.ATTRIBUTE_VALUE_NAME
                ' GetElementsByTagName searches all descendants, not just direct children, and
                ' when a setting name repeats, the last one read wins.
                Dim childNodes As IEnumerator = fieldNode.GetElementsByTagName(SPConstants.ELEMENT_APPLICATION_SETTINGS).GetEnumerator()
                Dim microsoftSecondaryTermSetValue As String
                While childNodes.MoveNext()
                    Dim ChildNode As XmlElement = CType(childNodes.Current, XmlElement)
                    ' Each settings element needs a child element under this name, or InnerText is
                    ' read from Nothing and the constructor throws.
                    microsoftSecondaryTermSetValue = ChildNode(SPConstants.ATTRIBUTE_NAME).InnerText

                    If microsoftSecondaryTermSetValue = SPConstants.ATTRIBUTE_MICROSOFT_TAXONOMY_TERM_SET_TEXT_FIELD_ID Then
                        Me._sspID = ChildNode(SPConstants.ELEMENT_ROOT_VALUE).InnerText.Trim()
                    ElseIf microsoftSecondaryTermSetValue = SPConstants.ATTRIBUTE_MICROSOFT_TAXONOMY_TERM_SET_FIELD_ID Then
                        Me._termSetId = ChildNode(SPConstants.ELEMENT_ROOT_VALUE).InnerText.Trim()
                    ElseIf microsoftSecondaryTermSetValue = SPConstants.ATTRIBUTE_OPEN_TERM_SET Then
                        ' Overrides the fill-in flag parsed from the attribute earlier, using the
                        ' same strict True/False parsing.
                        Me._fillInChoice = Convert.ToBoolean(ChildNode(SPConstants.ELEMENT_ROOT_VALUE).InnerText.Trim())
                    End If
                End While
            End If
        End If

        If Me._fieldTypeKind = SPConstants.FIELDTYPE_KIND_ENTITY Then
            ' Each external-data attribute stays Nothing when absent.
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOB_SYSTM_INSTANCE_NAME)) Then
                Me._lobSystemInstanceName = fieldNode.Attributes(SPConstants.ATTRIBUTE_LOB_SYSTM_INSTANCE_NAME).Value
            End If
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOB_ENTITY_NAME)) Then
                Me._lobEntityName = fieldNode.Attributes(SPConstants.ATTRIBUTE_LOB_ENTITY_NAME).Value
            End If
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOB_ENTITY_NAMESPACE)) Then
                Me._lobEntityNamespace = fieldNode.Attributes(SPConstants.ATTRIBUTE_LOB_ENTITY_NAMESPACE).Value
            End If
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_RELATED_FIELD)) Then
                Me._bcsRelatedField = fieldNode.Attributes(SPConstants.ATTRIBUTE_RELATED_FIELD).Value
            End If
            ' Both attributes must be present; the dictionary then exists even when their values
            ' are empty, and without them BcsSecondaryFields stays Nothing.
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_SECONDARY_NAME) And fieldNode.HasAttribute(SPConstants.ATTRIBUTE_SECONDARY_VALUE)) Then
                Dim secondaryKeysList As String = fieldNode.Attributes(SPConstants.ATTRIBUTE_SECONDARY_NAME).Value
                Dim secondaryValuesList As String = fieldNode.Attributes(SPConstants.ATTRIBUTE_SECONDARY_VALUE).Value
                Me._bcsSecondaryFields = New Dictionary(Of String, String)
                If Not String.IsNullOrEmpty(secondaryKeysList) AndAlso Not String.IsNullOrEmpty(secondaryValuesList) Then
                    ' The version family picks the encoding: 2007 uses colon-separated lists, and
                    ' 2010, 2013 and 2016 share the delimited format. 2003 only logs an error, and
                    ' any other family leaves the dictionary empty.
                    Select Case Me._context.VersionFamily
                        Case SPVersionFamily.SharePoint2007
                            bcsSecondaryValuesFor2007(secondaryKeysList, secondaryValuesList)
                        Case SPVersionFamily.SharePoint2013, SPVersionFamily.SharePoint2010, SPVersionFamily.SharePoint2016
                            bcsSecondaryValuesFor2010(secondaryKeysList, secondaryValuesList)
                        Case SPVersionFamily.SharePoint2003
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, SPConstants.CLASS_TYPE_NAME_SPFiledInfo, SPConstants.Function_NAME_READ_BCS_ATTRIBUTE, SPConstants.ERROR_CODE_INVALID_VALUE)
                    End Select
                End If
            End If
            If (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_BCS_FIELD)) Then
                Me._bcsField = fieldNode.Attributes(SPConstants.ATTRIBUTE_BCS_FIELD).Value
            End If
        End If

        ' SchemaXml is a snapshot taken now, while Schema keeps the live element, so later edits
        ' to the element show up in Name, StaticName and Attributes but not in SchemaXml.
        Me._schemaXml = fieldNode.OuterXml
        Me._schema = fieldNode

    End Sub


    ''' <summary>
    ''' Pairs keys and values by position after splitting both on colons with empty entries dropped;
    ''' nothing is added unless both lists have the same non-zero length. Example: "A::B" and "1:2"
    ''' give A=1 and B=2. A repeated key makes Dictionary.Add throw out of the constructor.
    ''' </summary>
    Private Sub bcsSecondaryValuesFor2007(ByVal secondaryKeysList As String, ByVal secondaryValuesList As String)

        Dim secondaryKeysArr As String() = secondaryKeysList.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim secondaryValuesArr As String() = secondaryValuesList.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)

        If secondaryKeysArr.Length > 0 And secondaryKeysArr.Length = secondaryValuesArr.Length Then
            For i As Integer = 0 To CInt(secondaryKeysArr.Length - 1)
                Me._bcsSecondaryFields.Add(secondaryKeysArr(i), secondaryValuesArr(i))
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Decodes both attributes with convertBCSFieldFor2010 and pairs them by position under the
    ''' same equal-length rule as the 2007 parser. Keys are URL-encoded, so "Order Id" is stored as
    ''' "Order+Id".
    ''' </summary>
    Private Sub bcsSecondaryValuesFor2010(ByVal secondaryKeysList As String, ByVal secondaryValuesList As String)

        Dim secondaryKeysArr As String() = convertBCSFieldFor2010(secondaryKeysList)
        Dim secondaryValuesArr As String() = convertBCSFieldFor2010(secondaryValuesList)

        If secondaryKeysArr.Length > 0 And secondaryKeysArr.Length = secondaryValuesArr.Length Then
            For i As Integer = 0 To CInt(secondaryKeysArr.Length - 1)
                If secondaryKeysArr(i) IsNot Nothing AndAlso secondaryValuesArr(i) IsNot Nothing Then
                    Me._bcsSecondaryFields.Add(System.Web.HttpUtility.UrlEncode(secondaryKeysArr(i).ToString()), secondaryValuesArr(i))
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Unescapes percent-encoding and trims, then reads an integer L after the last delimiter and
    ''' returns the text between offset L and the delimiter, split on single spaces. For a
    ''' one-character delimiter, "K1 K2 V1 V2" followed by the delimiter and 6 puts the delimiter at
    ''' index 11. The position becomes 12, L is 6, the value length is 12 - 1 - 6 = 5, and the
    ''' result is "V1 V2", split into V1 and V2.
    ''' </summary>
    Private Function convertBCSFieldFor2010(ByVal secondryKeys As String) As String()

        Dim secondaryKeysList As New List(Of String)

        Dim bcsFieldValue As String = System.Uri.UnescapeDataString(secondryKeys.Trim())

        Dim stringBCSPropertyFieldPosition As Integer = 0

        Dim bcsPropertySplitLength As Integer = 0

        ' Without the delimiter the position stays 0, and the whole trimmed text must parse as an
        ' integer, or Int32.Parse throws FormatException.
        If (bcsFieldValue.Contains(SPConstants.XML_HASH_DELIMETER)) Then
            stringBCSPropertyFieldPosition = bcsFieldValue.LastIndexOf(SPConstants.XML_HASH_DELIMETER) + 1
        End If

        If bcsFieldValue.Length >= stringBCSPropertyFieldPosition Then
            bcsPropertySplitLength = Int32.Parse(bcsFieldValue.Substring(stringBCSPropertyFieldPosition).Trim())
        End If

        Dim bcsSecondaryLookupsList As String = ""
        If bcsPropertySplitLength >= 1 Then
            bcsSecondaryLookupsList = bcsFieldValue.Substring(0, bcsPropertySplitLength - 1).Trim()
        End If

        Dim bcsKeysArray As String() = bcsSecondaryLookupsList.Split(New Char() {" "c})

        Dim bcsValueLength As Integer = 0

        If stringBCSPropertyFieldPosition >= 1 Then
            ' The value length stays 0 when the delimiter sits at or before offset L; that yields
            ' an empty substring and so a one-element array holding an empty string.
            If stringBCSPropertyFieldPosition - 1 >= bcsPropertySplitLength Then
                bcsValueLength = stringBCSPropertyFieldPosition - 1 - bcsPropertySplitLength
            End If
        End If

        ' Split keeps empty entries, so consecutive spaces produce empty strings in the result.
        Dim bcsValuesArray As String() = bcsFieldValue.Substring(bcsPropertySplitLength, bcsValueLength).Trim().Split(New Char() {" "c})

        secondaryKeysList = bcsValuesArray.ToList()

        Return secondaryKeysList.ToArray()

    End Function
    ''' <summary>
    ''' SspId and TermSetId are set only from a term-set column's settings and are Nothing
    ''' otherwise.
    ''' </summary>
    Public ReadOnly Property SspId As String Implements ISPFieldInfo.SspId
        Get
            Return Me._sspID
        End Get
    End Property
    Public ReadOnly Property TermSetId As String Implements ISPFieldInfo.TermSetId
        Get
            Return Me._termSetId
        End Get
    End Property
    Public ReadOnly Property Required As Boolean Implements ISPFieldInfo.Required
        Get
            Return Me._required
        End Get
    End Property

    Public ReadOnly Property FillInChoice As Boolean Implements ISPFieldInfo.FillInChoice
        Get
            Return Me._fillInChoice
        End Get
    End Property

    Public ReadOnly Property DisplayName As String Implements ISPFieldInfo.DisplayName
        Get
            Return Me._displayName
        End Get
    End Property

    Public ReadOnly Property InternalName As String Implements ISPFieldInfo.InternalName
        Get
            Return Me._internalName
        End Get
    End Property
    Public ReadOnly Property Description As String Implements ISPFieldInfo.Description
        Get
            Return Me._description
        End Get
    End Property

    Public ReadOnly Property ReadOnlyField As Boolean Implements ISPFieldInfo.ReadOnlyField
        Get
            Return Me._readOnlyField
        End Get
    End Property
    ''' <summary>
    ''' A base-type column is never user-defined and a custom-type column always is; any other
    ''' column counts as user-defined only when it is not read-only. Example: a writable, non-custom
    ''' column not from the base type returns True, and the same column marked read-only returns
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsUserDefined As Boolean Implements ISPFieldInfo.IsUserDefined
        Get
            If Me.FromBaseType Then
                Return False
            ElseIf (Me.FieldTypeKind = SPConstants.FIELDTYPE_KIND_CUSTOM) Then
                Return True
            Else
                Return Not Me.ReadOnlyField
            End If
        End Get
    End Property
    Public ReadOnly Property DefaultValue As String Implements ISPFieldInfo.DefaultValue
        Get
            Return Me._defaultValue
        End Get
    End Property
    Public ReadOnly Property FieldTypeKind As String Implements ISPFieldInfo.FieldTypeKind
        Get
            Return Me._fieldTypeKind
        End Get
    End Property

    Public ReadOnly Property FromBaseType As Boolean Implements ISPFieldInfo.FromBaseType
        Get
            Return Me._fromBaseType
        End Get
    End Property
    Public ReadOnly Property Hidden As Boolean Implements ISPFieldInfo.Hidden
        Get
            Return Me._hidden
        End Get
    End Property
    ''' <summary>The column's schema element.</summary>
    Public ReadOnly Property Schema As XmlElement Implements ISPFieldInfo.Schema
        Get
            Return Me._schema
        End Get
    End Property
    ''' <summary>The schema's Name attribute, empty when it has none.</summary>
    Public ReadOnly Property Name As String Implements ISPFieldInfo.Name
        Get
            Return Me._schema.GetAttribute("Name")
        End Get
    End Property
    ''' <summary>The schema's StaticName attribute, empty when it has none.</summary>
    Public ReadOnly Property StaticName As String Implements ISPFieldInfo.StaticName
        Get
            Return Me._schema.GetAttribute("StaticName")
        End Get
    End Property
    ''' <summary>The schema element's attributes by name.</summary>
    Public ReadOnly Property Attributes As System.Collections.Specialized.NameValueCollection Implements ISPFieldInfo.Attributes
        Get
            ' A new collection is built on every read, so changes to it never reach the schema
            ' element; attributes are keyed by qualified name.
            Dim values As New System.Collections.Specialized.NameValueCollection()
            For Each attribute As XmlAttribute In Me._schema.Attributes
                values(attribute.Name) = attribute.Value
            Next
            Return values
        End Get
    End Property
    Public ReadOnly Property SchemaXml As String Implements ISPFieldInfo.SchemaXml
        Get
            Return Me._schemaXml
        End Get
    End Property
    ''' <summary>
    ''' For term-set columns this holds the List attribute, and for lookup columns it may hold
    ''' SourceID through the placeholder rule.
    ''' </summary>
    Public ReadOnly Property LookupListID As String Implements ISPFieldInfo.LookupListID
        Get
            Return Me._lookupListID
        End Get
    End Property
    Public ReadOnly Property LookupShowField As String Implements ISPFieldInfo.LookupShowField
        Get
            Return Me._lookupShowField
        End Get
    End Property
    Public ReadOnly Property LookupFieldRef As String Implements ISPFieldInfo.LookupFieldRef
        Get
            Return Me._lookupFieldRef
        End Get
    End Property
    ''' <summary>
    ''' Nothing unless the column is a choice, multi-choice or rating type with a choices element.
    ''' </summary>
    Public ReadOnly Property Choices As System.Collections.Specialized.StringCollection Implements ISPFieldInfo.Choices
        Get
            Return Me._choices
        End Get
    End Property

    Public ReadOnly Property ID As System.Guid Implements ISPFieldInfo.ID
        Get
            Return Me._id
        End Get
    End Property
    Public ReadOnly Property SourceID As String Implements ISPFieldInfo.SourceID
        Get
            Return Me._sourceID
        End Get
    End Property
    Public ReadOnly Property [Group] As String Implements ISPFieldInfo.Group
        Get
            Return Me._group
        End Get
    End Property

    Public ReadOnly Property EnforceUniqueValues As Boolean Implements ISPFieldInfo.EnforceUniqueValues
        Get
            Return Me._enforceUniqueValues
        End Get
    End Property
    Public ReadOnly Property Indexed As Boolean Implements ISPFieldInfo.Indexed
        Get
            Return Me._indexed
        End Get
    End Property
    Public ReadOnly Property LobSystemInstanceName As String Implements ISPFieldInfo.LobSystemInstanceName
        Get
            Return Me._lobSystemInstanceName
        End Get
    End Property
    Public ReadOnly Property LobEntityName As String Implements ISPFieldInfo.LobEntityName
        Get
            Return Me._lobEntityName
        End Get
    End Property
    Public ReadOnly Property LobEntityNamespace As String Implements ISPFieldInfo.LobEntityNamespace
        Get
            Return Me._lobEntityNamespace
        End Get
    End Property
    Public ReadOnly Property BcsRelatedField As String Implements ISPFieldInfo.BcsRelatedField
        Get
            Return Me._bcsRelatedField
        End Get
    End Property
    ''' <summary>
    ''' Nothing unless an entity column carries both secondary attributes.
    ''' </summary>
    Public ReadOnly Property BcsSecondaryFields As Dictionary(Of String, String) Implements ISPFieldInfo.BcsSecondaryFields
        Get
            Return Me._bcsSecondaryFields
        End Get
    End Property

    Public ReadOnly Property BcsField As String Implements ISPFieldInfo.BcsField
        Get
            Return Me._bcsField
        End Get
    End Property

    Public ReadOnly Property Decimals As String Implements ISPFieldInfo.Decimals
        Get
            Return Me._decimals
        End Get
    End Property

    ''' <summary>
    ''' Delegates to GetMappedTermSetAsync on the context's Web, passing this column, and returns
    ''' the resulting list as is.
    ''' </summary>
    Public Async Function GetAllMappedTerms() As Task(Of List(Of String)) Implements ISPFieldInfo.GetAllMappedTerms
        Dim mappedTerms = Await Me._context.Web.GetMappedTermSetAsync(Me)
        Return mappedTerms
    End Function

End Class
End Namespace
