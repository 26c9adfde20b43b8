' Turns a source field's schema XML into a field definition for a target list.
' GenerateFieldSchemaAsync chooses a path by field type. On the taxonomy-style path it looks up
' the source term set and matches it by name against the taxonomy details. It records the target
' term set and store on the public fields and points the schema at the target list, web and term
' IDs. On the external path it writes external entity attributes instead, and both paths hand the
' schema to CreateFieldSchema for wrapping.
Imports System.Linq
Imports System.Xml.Linq
Imports Pelvera.DocKIT.Core.Logging
Namespace Pelvera.DocKIT.Utilities
''' <summary>
''' Builds the schema of fields to be created in a target list.
''' </summary>
''' <remarks></remarks>
Public Class SPFieldCreatorInfo

  Private _sourceList As ISPListInfo
  Private _targetListName As String
  ''' <summary>
  ''' Only the taxonomy constructor sets this field, and it stays Nothing under the other
  ''' constructor, so lookup and multi-choice fields need an instance built with taxonomy details.
  ''' </summary>
  Private ReadOnly _taxonomy As List(Of TaxonomyDetails)
  ''' <summary>
  ''' Only the external-details constructor sets this field, and the external field path reads it.
  ''' </summary>
  Private ReadOnly _externalDetails As ExternalDetails

  ''' <summary>
  ''' Indicates whether the source term set is open
  ''' </summary>
  ''' <remarks></remarks>
  Public SourceTermSetIsOpened As Boolean = False

  ''' <summary>
  ''' Indicates whether the target term set is open for creation
  ''' </summary>
  ''' <remarks></remarks>
  Public TargetTermSetIsOpened As Boolean = False

  ''' <summary>
  ''' GUID of the target term set
  ''' </summary>
  ''' <remarks></remarks>
  Public TermSetGUID As String = ""

  ''' <summary>
  ''' GUID of the target term store
  ''' </summary>
  ''' <remarks></remarks>
  Public TermStoreGUID As String = ""


  ''' <summary>
  ''' Init	method for SPFieldCreatorInfo
  ''' </summary>
  ''' <param name="sourceList"></param>
  ''' <param name="targetListName"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal sourceList As ISPListInfo,
                 ByVal targetListName As String,
                 ByVal taxonomyDetails As List(Of TaxonomyDetails))
    _taxonomy = taxonomyDetails
    _sourceList = sourceList
    _targetListName = targetListName

  End Sub
  ''' <summary>
  ''' Init	method for SPFieldCreatorInfo
  ''' Initialization
  ''' </summary>
  ''' <param name="sourceList"></param>
  ''' <param name="targetListName"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal sourceList As ISPListInfo,
                 ByVal targetListName As String,
                 externalDetails As ExternalDetails)
    _externalDetails = externalDetails
    _sourceList = sourceList
    _targetListName = targetListName
  End Sub


  ''' <summary>
  ''' CreateFieldSchema method for SPFieldCreatorInfo
  ''' Creates field
  ''' </summary>
  ''' <param name="field"></param>
  ''' <returns>XElement</returns>
  ''' <remarks></remarks>
  Private Function CreateFieldSchema(ByVal field As XElement) As XElement

    ' Any failure below, including a Nothing field or a missing ID or Name attribute, is logged
    ' with an empty GUID and ends with Nothing being returned.
    Try

      Dim _displayNameElement As [XElement] = Nothing
      Dim _staticNameElement As [XElement] = Nothing
      Dim _typeElement As [XElement] = Nothing
      Dim _versionElement As [XElement] = Nothing
      Dim _idElement As [XElement] = Nothing
      Dim _groupElement As [XElement] = Nothing
      Dim _Fieldnode As XElement = Nothing
      ' The result wraps these children in this order: the ID, the source field element itself,
      ' static name, type, version, group and display name.
      Dim xmlNode As New XElement(Constants.FIELD)
      xmlNode.Add("")
      _idElement = New XElement(Constants.ID)
      _idElement.Add("")
      _staticNameElement = New XElement(Constants.[STATIC_NAME])
      _staticNameElement.Add("")
      _typeElement = New XElement(Constants.[TYPE])
      _typeElement.Add("")
      _versionElement = New XElement(Constants.[VERSION])
      _versionElement.Add("")
      _groupElement = New XElement(Constants.GROUP)
      _groupElement.Add("")
      _displayNameElement = New XElement(Constants.[DISPLAY_NAME])
      _displayNameElement.Add("")

      _Fieldnode = field
      ' ID and display name come from the source field's attributes, while version, type and group
      ' are fixed constants.
      _idElement.Value = _Fieldnode.Attribute(Constants.[ID]).Value
      _displayNameElement.Value = _Fieldnode.Attribute(Constants.NAME).Value
      _versionElement.Value = Constants.FIELD_LIST_VERSION

      _typeElement.Value = Constants.HIDDEN_FIELD_TYPE
      ' CStr on a missing attribute yields Nothing, so the static name falls back to the name
      ' attribute: a field named Region with no static-name attribute gets Region.
      _staticNameElement.Value = If(CStr(_Fieldnode.Attribute(Constants.[STATIC_NAME])), _Fieldnode.Attribute(Constants.NAME).Value)
      _groupElement.Value = Constants.HIDDEN_FIELD_GROUP

      'remove the ReadOnly attribute from the schema
      If _Fieldnode.Attributes(Constants.[ReadOnly]) IsNot Nothing Then
        ' The attribute is removed from the source element in place, before that element is nested
        ' in the wrapper.
        _Fieldnode.Attributes(Constants.[ReadOnly]).Remove()
      End If

      xmlNode.Add(_idElement)
      xmlNode.Add(_Fieldnode)
      xmlNode.Add(_staticNameElement)
      xmlNode.Add(_typeElement)
      xmlNode.Add(_versionElement)
      xmlNode.Add(_groupElement)
      xmlNode.Add(_displayNameElement)
      Return xmlNode
    Catch ex As Exception
      LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorMessages.EXCEP_LOGGER_TAG, ErrorMessages.CREATE_FIELD_SCHEMA_FAILED, ex.Message)
    End Try
    Return Nothing
  End Function
  ''' <summary>
  ''' Generates field schema asynchronously
  ''' </summary>
  ''' <param name="sourceField"></param>
  ''' <param name="targetWebId"></param>
  ''' <returns></returns>
  Public Async Function GenerateFieldSchemaAsync(sourceField As ISPFieldInfo,
                                           targetWebId As Guid,
                                           HiddenListId As Guid) As Threading.Tasks.Task(Of XElement)

    Dim _fieldsDetails As [XElement] = Nothing
    ' Only the two taxonomy-style kinds and the external kind parse a schema. Any other kind
    ' leaves the details Nothing, so CreateFieldSchema logs a failure and returns Nothing.
    Select Case sourceField.FieldTypeKind

      Case Constants.FIELDTYPE_LOOKUP, Constants.FIELDTYPE_MULTICHOICE

        Dim sourceTermSetInfo As TermSetInfo
        Dim id As String = sourceField.SspId
        Dim itemsetId = sourceField.TermSetId
        Dim targetTermStoreId As String = String.Empty
        Dim targetTermSetId As String = String.Empty

        sourceTermSetInfo = Await _sourceList.ParentWeb.GetTermSetAsync(sourceField)

        ' The source open flag is updated on every pass through this path, even when no target
        ' term set matches below.
        Me.SourceTermSetIsOpened = sourceTermSetInfo.IsOpen

        ' Term set names match case-insensitively under the invariant culture, and when names
        ' repeat the first entry wins.
        Dim targetTermSetdetails = Me._taxonomy.Where(
                                                             Function(e) String.Equals(e.TermSetName,
                                                                        sourceTermSetInfo.TermSetName,
                                                                        StringComparison.InvariantCultureIgnoreCase)
                                                    ).[Select](Function(v) v)

        ' Without a match the schema is never parsed, so the result is Nothing.
        ' TargetTermSetIsOpened, TermSetGUID and TermStoreGUID then keep whatever earlier calls
        ' left in them.
        If targetTermSetdetails.Count() > 0 Then

          targetTermStoreId = targetTermSetdetails.FirstOrDefault().TermStoreGUID
          targetTermSetId = targetTermSetdetails.FirstOrDefault().TermSetGUID

          Me.TargetTermSetIsOpened = targetTermSetdetails.FirstOrDefault().IsOpenForCreation
          Me.TermSetGUID = targetTermSetId
          Me.TermStoreGUID = targetTermStoreId
          _fieldsDetails = XElement.Parse(sourceField.SchemaXml)

          Dim _FieldNamespace As XNamespace = _fieldsDetails.GetDefaultNamespace()
          ' SetAttributeValue adds or replaces, so the schema ends up pointing at the hidden list
          ' ID, the target list name and the target web.
          _fieldsDetails.SetAttributeValue(Constants.SOURCEID, HiddenListId.ToString)

          Dim _showFieldNode As XElement = _fieldsDetails.Element(_FieldNamespace + Constants.SHOW_FIELD)
          _fieldsDetails.SetAttributeValue(Constants.LIST, Me._targetListName)
          _fieldsDetails.SetAttributeValue(Constants.WEB_ID, targetWebId.ToString)

          ' The walk goes from the show-field element to its command UI extension and then to its
          ' lookup-field child, using each level's own default namespace.
          If _showFieldNode IsNot Nothing Then
            _showFieldNode = _showFieldNode.Element(_FieldNamespace + Constants.COMMAND_UI_EXTENSION)
            Dim _connectorfieldNamespace As XNamespace = _showFieldNode.GetDefaultNamespace()
            Dim _ColumCollectionnode As XElement = _showFieldNode.Element(_connectorfieldNamespace + Constants.LOOKUP_FIELD)
            Dim _Rule_Prop_fieldnode As XNamespace = _ColumCollectionnode.GetDefaultNamespace()
            Dim _TNSRefId As String = _ColumCollectionnode.Element(_Rule_Prop_fieldnode + Constants.ID).Value
            ' Among the extension's children, the first whose ID child equals TERM_STORE gets its
            ' value set to the target store ID. The next block does the same for TERM_SET with the
            ' term set ID.
            Dim _TNSFieldNodes = _showFieldNode.Elements().Where(Function(e) e.Element(_Rule_Prop_fieldnode + Constants.ID).Value = Constants.TERM_STORE)
            Dim _TNSFieldRulesNumerable = _TNSFieldNodes.[Select](Function(r) r)
            If _TNSFieldRulesNumerable.Count > 0 Then
              _TNSFieldRulesNumerable.FirstOrDefault().Element(_Rule_Prop_fieldnode + Constants.VALUE).Value = targetTermStoreId
            End If

            Dim _ID_FIELDNodes = _showFieldNode.Elements().Where(Function(e) e.Element(_Rule_Prop_fieldnode + Constants.ID).Value = Constants.TERM_SET)
            Dim _ID_FieldRulesNumerable = _ID_FIELDNodes.[Select](Function(r) r)
            If _ID_FieldRulesNumerable.Count > 0 Then
              _ID_FieldRulesNumerable.FirstOrDefault().Element(_Rule_Prop_fieldnode + Constants.VALUE).Value = targetTermSetId
            End If

          End If
        End If

      Case Constants.LOBFIELDTYPE

        _fieldsDetails = XElement.Parse(sourceField.SchemaXml)
        ' Entity name, system instance, entity namespace and BDC field from the external details
        ' are written onto the parsed schema, replacing any existing values.
        _fieldsDetails.SetAttributeValue(Constants.ENTITYNAME, Me._externalDetails.EntityName)
        _fieldsDetails.SetAttributeValue(Constants.SYSTEMINSTANCE, Me._externalDetails.SystemInsance)
        _fieldsDetails.SetAttributeValue(Constants.ENITYNAMESPACE, Me._externalDetails.EntityNamespace)
        _fieldsDetails.SetAttributeValue(Constants.BDC_FIELD, Me._externalDetails.BdcField)

      Case Else

    End Select
    Return CreateFieldSchema(_fieldsDetails)

  End Function

End Class
End Namespace
