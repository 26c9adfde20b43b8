' Converts column definitions from a source list or site into XML schema entries for a target
' site, and turns such entries back into column details or a SOAP request. AddFieldSchema and
' AddSiteFieldSchema take a source field and get an editable copy of its XML from GetFieldSchema.
' They then rewrite references to external entities, lookup lists, term sets and calculated
' settings into target-side values, using the passed mapping lists or, when IsMappingAvailable is
' set, the Target* properties. A resolved field is wrapped by CreateFieldSchema or
' CreateSiteFieldSchema and appended to FieldCollectionSchema, which later fields of the same run
' read back. GenerateSOMSchema reads a collected schema into sorted ColumnDetails and relies on
' the namespaces that earlier Add calls recorded for taxonomy and calculated columns.
' GenerateSOAPListField sends default nodes to the target list through the target web's SOAP
' request manager.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities
#Region "SPFieldCreator"
    Public Class SPFieldCreator
#Region "Decalrations"

        Private _sourceWeb As SPWeb
        Private _targetWeb As SPWeb
        Private _sourceList As SPList
        Private _targetList As SPList
        Private _targetListName As String
        ''' <summary>
        ''' Written as text into the FieldAction child of every wrapped entry. The constructors that
        ''' take a source set it to FieldDoNotCreater; the schema-only constructor leaves the enum's
        ''' default value.
        ''' </summary>
        Private _fieldAction As FieldAction

        ''' <summary>
        ''' Written as text into the Command child of every wrapped entry. It starts as
        ''' DonotOverwrite when a source is given and is not changed by any method shown here.
        ''' </summary>
        Private _command As Command
        ''' <summary>
        ''' Collection root that AddFieldSchema and AddSiteFieldSchema append wrapped entries to.
        ''' The Case Else branch of both methods searches it for an earlier primary field, so the
        ''' order in which fields are added matters.
        ''' </summary>
        Private _fieldcollectionSchema As XElement
        Private _stsProvider As StsProvider
        Private _credential As NetworkCredential = Nothing
        Private _soapRequestManager As SoapRequestManager
        Private _httpRequestManager As HttpRequestManager
        ''' <summary>
        ''' Mapping rows for external entities, matched by EntityName. A Nothing list makes external
        ''' and secondary-field columns fail to resolve without raising an error.
        ''' </summary>
        Private _externalDetails As New List(Of ExternalDetails)
        ''' <summary>
        ''' Term set mapping rows, matched by TermSetName without regard to case, that give the
        ''' target term set and term store GUIDs.
        ''' </summary>
        Private _taxonomyDetails As New List(Of TaxonomyDetails)
        ''' <summary>
        ''' Recorded by the taxonomy branch of either Add method from the field's default namespace,
        ''' and used later by GenerateSOMSchema to find the default child of taxonomy fields.
        ''' </summary>
        Private _taxonomyNamespace As XNamespace
        ''' <summary>
        ''' Recorded by the calculated branch of either Add method and read by GenerateSOMSchema for
        ''' calculated fields. It holds the namespace of the last calculated field processed.
        ''' </summary>
        Private _calculatedNamespace As XNamespace
        ''' <summary>
        ''' The fallback targets below are read only inside the mapping branches of the Add methods,
        ''' which run when _isMappingAvailable is True and the normal source-to-target match has
        ''' failed.
        ''' </summary>
        Private _targetLookupList As String
        Private _targetShowField As String
        Private _targetTermStore As String
        Private _targetTermset As String
        Private _targetTaxGroup As String
        Private _targetExternalContentType As String
        ''' <summary>
        ''' Set to True only by the web-to-web constructor that builds site columns.
        ''' </summary>
        Private _isSiteColumn As Boolean = False
        ''' <summary>
        ''' Turns on the second matching pass in the Add methods, which uses the Target* properties
        ''' after a name match against the mapping lists fails.
        ''' </summary>
        Private _isMappingAvailable As Boolean = False
        ''' <summary>
        ''' Field types that GetFieldSchema handles only by stripping version markup, without
        ''' rewriting term set properties.
        ''' </summary>
        Private _customFieldTypes As New List(Of String)
#End Region

        ''' <summary>
        ''' List-to-list setup. The source web comes from the source list, while the target web is
        ''' passed in separately, so the two lists may sit on different webs.
        ''' </summary>
        Public Sub New(ByVal sourceList As SPList, ByVal targetList As SPList, ByVal externalDetails As List(Of ExternalDetails), ByVal taxonomyDetails As List(Of TaxonomyDetails), ByVal targetWeb As SPWeb)
            _sourceList = sourceList
            _targetList = targetList
            _sourceWeb = _sourceList.ParentWeb
            _targetWeb = targetWeb
            _fieldAction = FieldAction.FieldDoNotCreater
            _command = Command.DonotOverwrite
            ' Starts an empty collection root named by labelexternal. GenerateSOAPListField builds
            ' its request root with the same name.
            _fieldcollectionSchema = New XElement(labelexternal, "")
            _externalDetails = externalDetails
            _taxonomyDetails = taxonomyDetails
            LoadCustomFieldTypes()
        End Sub

        ''' <summary>
        ''' Schema-only setup for a collection that already exists. The source list and source web
        ''' stay Nothing, so GetFieldSchema skips term set remapping, and CreateFieldSchema and the
        ''' lookup branches cannot be used from this instance.
        ''' </summary>
        Public Sub New(ByVal schema As XElement, ByVal targetList As SPList)
            _fieldcollectionSchema = schema
            _targetList = targetList
            _targetWeb = _targetList.ParentWeb
            LoadCustomFieldTypes()
        End Sub

        ''' <summary>
        ''' Like the list-to-list constructor, but it stores only the target list's name.
        ''' _targetList stays Nothing, so GenerateSOAPListField, which reads its URL and ID, cannot
        ''' run on this instance.
        ''' </summary>
        Public Sub New(ByVal sourceList As SPList, ByVal targetListName As String, ByVal externalDetails As List(Of ExternalDetails), ByVal taxonomyDetails As List(Of TaxonomyDetails), ByVal targetWeb As SPWeb)
            _sourceList = sourceList
            _targetListName = targetListName
            _sourceWeb = _sourceList.ParentWeb
            _targetWeb = targetWeb
            _fieldAction = FieldAction.FieldDoNotCreater
            _command = Command.DonotOverwrite
            _fieldcollectionSchema = New XElement(labelexternal, "")
            _externalDetails = externalDetails
            _taxonomyDetails = taxonomyDetails
            LoadCustomFieldTypes()
        End Sub

        ''' <summary>
        ''' Web-to-web setup for site columns. There is no source list, so AddSiteFieldSchema with
        ''' CreateSiteFieldSchema is the path to use; AddFieldSchema would read _sourceList for
        ''' computed fields and in CreateFieldSchema.
        ''' </summary>
        Public Sub New(ByVal sourceWeb As SPWeb, ByVal targetWeb As SPWeb, ByVal externalDetails As List(Of ExternalDetails), ByVal taxonomyDetails As List(Of TaxonomyDetails))
            _sourceWeb = sourceWeb
            _targetWeb = targetWeb
            _fieldAction = FieldAction.FieldDoNotCreater
            _command = Command.DonotOverwrite
            _fieldcollectionSchema = New XElement(labelexternal, "")
            _externalDetails = externalDetails
            _taxonomyDetails = taxonomyDetails
            _isSiteColumn = True
            LoadCustomFieldTypes()
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Exposes the accumulated collection. Replacing it changes both what later Add calls
        ''' append to and what their Case Else branch searches.
        ''' </summary>
        Public Property FieldCollectionSchema() As XElement
            Get
                Return _fieldcollectionSchema
            End Get
            Set(ByVal value As XElement)
                _fieldcollectionSchema = value
            End Set
        End Property

        ''' <summary>
        ''' Fallback show column. For lookups it is compared with display names in TargetLookupList
        ''' without regard to case; for external columns it must appear in the mapped entity's
        ''' SecondaryFields.
        ''' </summary>
        Public Property TargetShowField As String
            Get
                Return _targetShowField
            End Get
            Set(ByVal value As String)
                _targetShowField = value
            End Set
        End Property

        Public Property TargetTermStore As String
            Get
                Return _targetTermStore
            End Get
            Set(ByVal value As String)
                _targetTermStore = value
            End Set
        End Property

        ''' <summary>
        ''' Fallback term set name, matched without regard to case against _taxonomyDetails when the
        ''' source term set name has no match.
        ''' </summary>
        Public Property TargetTermset As String
            Get
                Return _targetTermset
            End Get
            Set(ByVal value As String)
                _targetTermset = value
            End Set
        End Property

        Public Property TargetTaxGroup As String
            Get
                Return _targetTaxGroup
            End Get
            Set(ByVal value As String)
                _targetTaxGroup = value
            End Set
        End Property

        ''' <summary>
        ''' Fallback external entity name, matched exactly against ExternalDetails.EntityName.
        ''' </summary>
        Public Property TargetExternalContentType As String
            Get
                Return _targetExternalContentType
            End Get
            Set(ByVal value As String)
                _targetExternalContentType = value
            End Set
        End Property

        ''' <summary>
        ''' Title of the target list used when a lookup's own list cannot be resolved on the target
        ''' web.
        ''' </summary>
        Public Property TargetLookupList As String
            Get
                Return _targetLookupList
            End Get
            Set(ByVal value As String)
                _targetLookupList = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set together with the Target* properties before an Add call for the fallback
        ''' matching to take part.
        ''' </summary>
        Public Property IsMappingAvailable As Boolean
            Get
                Return _isMappingAvailable
            End Get
            Set(ByVal value As Boolean)
                _isMappingAvailable = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Fills the list of field types that GetFieldSchema treats as custom. Clearing it first
        ''' keeps repeated calls from adding duplicates.
        ''' </summary>
        Private Sub LoadCustomFieldTypes()
            _customFieldTypes.Clear()
            _customFieldTypes.Add(LookupPickerWithMulti)
            _customFieldTypes.Add(CommaSeparatedChoices)
            _customFieldTypes.Add(InternalCommaSeparatedChoices)
            _customFieldTypes.Add(ExternalCommaSeparatedchoices)
            _customFieldTypes.Add(CustCommaSeparatedChoices)
            _customFieldTypes.Add(LookupMustExist)
            _customFieldTypes.Add(CalculatedNumber)
            _customFieldTypes.Add(BudgetDifference)
            _customFieldTypes.Add(Currency)
            _customFieldTypes.Add(UserMustExist)
            _customFieldTypes.Add(CustomUserField)
            _customFieldTypes.Add(LookupIDvalueandcount)
            _customFieldTypes.Add(LookupWithShowingIDandValue)
            _customFieldTypes.Add(Path)
            _customFieldTypes.Add(MetadataField)
            _customFieldTypes.Add(MetadataFieldMulti)
            _customFieldTypes.Add(HyperLink)
            _customFieldTypes.Add(AllDay)
            _customFieldTypes.Add(Time)
            _customFieldTypes.Add(DateAndTimeField)
            _customFieldTypes.Add(DateOnly)
            _customFieldTypes.Add(ImageOrCaptionField)
            _customFieldTypes.Add(CustomType)
            _customFieldTypes.Add(ComputedFieldType)
            _customFieldTypes.Add(InternalPoepoplePickerMulti)
            _customFieldTypes.Add(AnnotationType)
            _customFieldTypes.Add(AggregateField)
            _customFieldTypes.Add(ExternallookupColumn)
            _customFieldTypes.Add(ExternalSingleDropDown)
            _customFieldTypes.Add(ExternalMultiDrop)
            _customFieldTypes.Add(ExternalMultiPicker)
            _customFieldTypes.Add(LookupWithSecondaryFields)
            _customFieldTypes.Add(MultichoiceInternalIDAndValue1)
            _customFieldTypes.Add(LookupSeperateByCustomSymbol)
            _customFieldTypes.Add(AdditionalCustomType1)
            _customFieldTypes.Add(AdditionalCustomType2)
            _customFieldTypes.Add(AdditionalCustomType3)
        End Sub

        ' GenerateSOMSchema - To get column schema for customized columns in site object model
        '------------parameters
        ' fieldInfoSchema - XElement that holds the field definitions
        Public Function GenerateSOMSchema(ByVal fieldInfoSchema As XElement) As ColumnDetails()
            ' Builds one ColumnDetails per child of fieldInfoSchema from its default node, type,
            ' internal name and title. A field that throws is logged and skipped, and the result
            ' is Nothing when there is no input, no usable field or an outer failure.
            Dim columns As List(Of ColumnDetails) = New List(Of ColumnDetails)()
            ' Type, name and title children are looked up with no namespace; only the default node
            ' may sit in a namespace.
            Dim ns As XNamespace = XNamespace.None
            Try
                If fieldInfoSchema IsNot Nothing Then
                    For Each field As XElement In fieldInfoSchema.Elements()
                        Try
                            Dim fieldType As String = field.Element(ns + TypeElementName).Value
                            Dim defNode As XElement

                            ' Taxonomy and calculated default nodes are looked up in the namespace
                            ' the matching Add branch recorded, so one of the Add methods must
                            ' have handled such a field on this instance before this method runs.
                            If fieldType = TaxonomyMulti Or fieldType = TaxonomySingle Then
                                defNode = field.Element(_taxonomyNamespace + DefaultKeyname)
                            ElseIf fieldType = CalculatedFieldType Then
                                defNode = field.Element(_calculatedNamespace + DefaultKeyname)
                            Else
                                defNode = field.Element(ns + DefaultKeyname)
                            End If
                            ' Fallback when the namespaced lookup misses. XName.ToString gives
                            ' "{namespace}local", so a suffix test matches a DefaultKeyname child
                            ' in any namespace, and the first match wins.
                            If defNode Is Nothing Then
                                For Each fnode As XElement In field.Elements()
                                    If fnode.Name.ToString().EndsWith(DefaultKeyname, StringComparison.InvariantCultureIgnoreCase) Then
                                        defNode = fnode
                                        Exit For
                                    End If
                                Next
                            End If

                            LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldSchemaNode, New String() {field.ToString()})
                            Dim fieldName As String = String.Empty
                            Dim fieldTitle As String = String.Empty
                            ' A missing name or title is logged here and left empty, and the
                            ' column is still produced with empty strings.
                            Try
                                fieldName = field.Element(ns + InternalKeyName).Value
                                fieldTitle = field.Element(ns + TitleKeyName).Value
                            Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldvalueNode, New String() {ex.Message})
                            End Try
                            ' If no default node was found, the conversion fails and the outer
                            ' per-field catch logs the error and drops this field.
                            Dim column As ColumnDetails = New ColumnDetails(ToXmlElement(defNode), fieldTitle, fieldName)
                            columns.Add(column)
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldSchema, New String() {ex.Message})
                        End Try
                    Next
                    If columns.Count > 0 Then
                        ' OrderBy is stable, so computed columns move to the end while both groups
                        ' keep their input order. For example, types Text, Computed, Number come
                        ' out as Text, Number, Computed.
                        Dim sortColumns As IOrderedEnumerable(Of ColumnDetails) = columns.OrderBy(Function(columnDetail As ColumnDetails) GetSortOrder(columnDetail.Schema.Attributes(TypeAttributeName).Value))
                        Dim columnsInfo = From detail In sortColumns
                                          Select detail
                        If columnsInfo.Count() > 0 Then
                            Return columnsInfo.ToArray()
                        End If
                    End If
                Else
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldSchema, New String() {FieldInfo})
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldInfoError, New String() {ex.Message})
            End Try
            ' Reached on null input, when there are no columns, or after a logged failure; callers
            ' get Nothing, never an empty array.
            Return Nothing
        End Function

        ''' <summary>
        ''' Sort key for GenerateSOMSchema: 1 for the computed field type and 0 for every other
        ''' type, compared case-sensitively.
        ''' </summary>
        Private Function GetSortOrder(ByVal fieldType As String) As Integer
            If String.Equals(fieldType, ComputedFieldType) Then
                Return 1
            Else
                Return 0
            End If
        End Function

        ' GenerateSOAPListField - To get column schema for SOAP Column
        '------------parameters
        ' schema - Xelement object contains necessary information to create new List field
        Public Function GenerateSOAPListField(ByVal schema As XElement) As Boolean
            ' Sends the default nodes of a schema to the target list in one SOAP call. It returns
            ' True when the call succeeds or schema is Nothing, and False after any logged
            ' exception.
            Dim fieldDetails As XElement = Nothing
            Dim listFields As XElement = Nothing
            Dim index As Integer = 0
            Dim fieldNode As XElement
            Dim defaultNode As XElement
            Dim newElement As XmlElement
            Try
                If schema IsNot Nothing Then
                    fieldDetails = schema
                    ' Request root with the same labelexternal name as the collection root. Each
                    ' child of the input becomes one Field element under it.
                    listFields = New XElement(labelexternal, "")
                    Dim typeField As XElement = New XElement(labelexternal, "")
                    fieldNode = Nothing
                    defaultNode = Nothing
                    For Each column As XElement In fieldDetails.Elements()
                        fieldNode = New XElement("Field", "")
                        ' RowIndex is the zero-based position of the column in the input. For
                        ' example, the third child gets RowIndex "2".
                        fieldNode.SetAttributeValue("RowIndex", CStr(index))
                        If column.Element(DefaultKeyname) IsNot Nothing Then
                            defaultNode = column.Element(DefaultKeyname)
                            ' When a column has a DefaultKeyname child, a copy of it goes into the
                            ' Field, because LINQ to XML clones a node that already has a parent.
                            ' The input schema is left unchanged, and a Field without a default
                            ' child keeps only its RowIndex.
                            fieldNode.Add(defaultNode)
                            ' Every Field that carries a default node also gets the target list's
                            ' default view URL.
                            fieldNode.SetAttributeValue("DefaultViewColumn", _targetList.DefaultViewUrl)
                        End If
                        listFields.Add(fieldNode)
                        index = index + 1
                    Next
                    ' Converts to the DOM type the SOAP manager takes. The request is sent with
                    ' the target web URL and the list ID as text.
                    newElement = ToXmlElement(listFields)
                    ' When the schema has no columns, no request is sent and the method still
                    ' returns True.
                    If newElement.ChildNodes.Count <> 0 Then
                        _targetWeb.RequestManager.Soap.AddListFields(_targetWeb.Url, _targetList.ID.ToString(), newElement)
                    End If
                End If
                Return True
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, SoapRequestManage, New String() {FieldInSoap, ex.Message})
                Return False
            End Try
        End Function

        ' AddSiteFieldSchema - Get the SPField object and add the corresponsing schema to schema collection object
        '------------parameters
        ' sourceField - SPField object
        Public Function AddSiteFieldSchema(ByVal sourceField As SPField, ByRef errorMessage As String) As Boolean
            ' Site-column version of AddFieldSchema. It resolves the field's references for the
            ' target, appends a CreateSiteFieldSchema wrapper to the collection and returns True
            ' only when it resolves. On failure errorMessage usually explains why, but some paths
            ' leave it untouched.
            Dim targetSiteId As Guid
            Dim createSiteFields As XElement = Nothing
            Dim newFieldSchema As XElement = Nothing
            Dim isFieldAdded As Boolean = False
            Dim isEntityNameAvailable As Boolean = False
            LogService.ActiveLogWriter.WriteLine(Guid.Empty, FieldSchemaGeneration, Fieldnode, New String() {sourceField.FieldNode.OuterXml})
            ' The copy from GetFieldSchema is what the branches below edit; the source field node
            ' itself is not changed.
            newFieldSchema = GetFieldSchema(sourceField.FieldNode)
            Select Case sourceField.Type
                ' External (business data) column. A mapping row with the same entity name,
                ' compared case-sensitively, supplies only the entity namespace.
                Case CustomType
                    Dim lobEntityName As String = sourceField.LobEntityName
                    Dim lobEntityNamespace As String = sourceField.LobEntityNamespace
                    Dim lobSystemInstance As String = sourceField.LobSystemInstance
                    If Me._externalDetails IsNot Nothing Then
                        Dim matchedEntities = From entity As ExternalDetails In Me._externalDetails
                                              Where String.Equals(entity.EntityName, lobEntityName)
                                              Select entity
                        If matchedEntities.Count() > 0 Then
                            isEntityNameAvailable = True
                            Dim firstEntity As ExternalDetails = matchedEntities.First()
                            newFieldSchema.SetAttributeValue(EntityNamespace, firstEntity.EntityNamespace)
                        Else
                            ' Fallback: the column is pointed at the entity named by
                            ' TargetExternalContentType, and name, system instance and namespace
                            ' are all taken from that mapping row.
                            If _isMappingAvailable Then
                                Dim mappedEntities = From entity As ExternalDetails In Me._externalDetails
                                                     Where String.Equals(entity.EntityName, _targetExternalContentType)
                                                     Select entity
                                If mappedEntities.Count() > 0 Then
                                    Dim firstEntity As ExternalDetails = mappedEntities.First()
                                    newFieldSchema.SetAttributeValue(EntityName, firstEntity.EntityName)
                                    newFieldSchema.SetAttributeValue(SystemInstance, firstEntity.SystemInsance)
                                    newFieldSchema.SetAttributeValue(EntityNamespace, firstEntity.EntityNamespace)
                                    ' The mapped entity must list TargetShowField among its
                                    ' secondary fields. If it doesn't, the attributes above stay
                                    ' on the copy but the field is not added.
                                    If firstEntity.SecondaryFields.Contains(_targetShowField) Then
                                        newFieldSchema.SetAttributeValue(SecondaryField, _targetShowField)
                                        isEntityNameAvailable = True
                                    Else
                                        isEntityNameAvailable = False
                                        errorMessage = "Secondary field " + _targetShowField + " is not found in the External content type " + _targetExternalContentType + ". Refresh the external content type and check."
                                    End If
                                Else
                                    errorMessage = "The target external content type " + _targetExternalContentType + " is not found in the list GI Mapping Info."
                                End If
                            Else
                                errorMessage = "The Entity Namespace is not found in the list GI Mapping Info." + lobEntityName + "External content type mapping is not found"
                            End If
                        End If
                    Else
                        errorMessage = "The Entity Namespace is not found in the list GI Mapping Info." + lobEntityName + "External content type mapping is not found"
                    End If

                ' Lookup columns. The source lookup list is found by ID, its counterpart on the
                ' target web by the same title, and the schema is repointed at that list's
                ' internal name.
                Case LookupIDvalueandcount, LookupWithShowingIDandValue
                    Dim lookupListTitle As String = String.Empty
                    Dim lookupListId As String = sourceField.LookupListGuid
                    Dim lookupShowField As String = sourceField.LookupShowField
                    Dim lookupWeb As String = String.Empty
                    Dim sourceLookupWebId As String = sourceField.LookupWebID
                    ' The lookup list ID is passed as stored on the field; AddFieldSchema wraps it
                    ' with the curly separator constants first.
                    Dim sourceLookupList As SPList = _sourceWeb.GetListbyID(lookupListId)
                    If sourceLookupList IsNot Nothing Then
                        lookupListTitle = sourceLookupList.Title
                        Dim serverTemplate = sourceLookupList.ServerTemplate
                        Dim listInternalName As String = sourceLookupList.Name
                        Dim targetList As SPList = _targetWeb.GetListbyTitle(lookupListTitle)
                        Dim targetNewList As SPList = Nothing
                        If targetList IsNot Nothing Then
                            Dim targetListTitle As String = targetList.Title
                            targetNewList = _targetWeb.GetListbyTitle(targetListTitle)
                            ' Site lookups get the target web's ID as their web reference.
                            If sourceField.IsSiteLookup Then
                                newFieldSchema.SetAttributeValue(LookupWebIdAttribute, _targetWeb.ID.ToString())
                            End If
                            If targetNewList IsNot Nothing Then
                                newFieldSchema.SetAttributeValue(ListAttributeName, targetNewList.Name)
                            End If

                            ' The target list must contain a column whose internal name equals the
                            ' source show field, compared case-sensitively.
                            Dim matchedFields = From targetFieldRel As SPField In targetList.Fields
                                                Where String.Equals(targetFieldRel.InternalName, lookupShowField)
                                                Select targetFieldRel
                            If matchedFields.Count() > 0 Then
                                isEntityNameAvailable = True
                            Else
                                errorMessage = "The target list '" + lookupListTitle + "' does not contain the column '" + lookupShowField + "'."
                            End If
                        Else
                            errorMessage = "The target list '" + lookupListTitle + "' is not available in the target web."
                        End If
                    End If
                    ' Mapping fallback for a lookup that didn't resolve: use TargetLookupList and
                    ' find TargetShowField among its columns by display name, without regard to
                    ' case.
                    If isEntityNameAvailable = False Then
                        If _isMappingAvailable Then
                            Dim lookupTargetList As SPList = _targetWeb.GetListbyTitle(_targetLookupList)
                            If lookupTargetList IsNot Nothing Then
                                Dim targetListShowField As SPField = Nothing
                                Dim matchedColumns = From targetLookupColumn As SPField In lookupTargetList.Fields
                                                     Where String.Equals(targetLookupColumn.DisplayName, _targetShowField, StringComparison.InvariantCultureIgnoreCase)
                                                     Select targetLookupColumn
                                If matchedColumns.Count() > 0 Then
                                    targetListShowField = matchedColumns.First()
                                    ' ShowField is rewritten to the internal name of the matched
                                    ' column, because the mapping gives a display name.
                                    newFieldSchema.SetAttributeValue(ShowField, targetListShowField.InternalName)
                                    newFieldSchema.SetAttributeValue(ListAttributeName, lookupTargetList.Name)
                                    ' Clears the message left by the failed first pass, so a field
                                    ' that resolves here reports no error.
                                    errorMessage = ""
                                    isEntityNameAvailable = True
                                Else
                                    errorMessage = "The target list '" + _targetLookupList + "' does not contain the column '" + _targetShowField + "'."
                                End If
                            Else
                                errorMessage = "The target list '" + _targetLookupList + "' is not available in the target web."
                            End If
                        End If
                    End If

                ' Managed metadata columns. The term set is mapped by name, the List attribute is
                ' pointed at the target site's metadata storage list, and the term store and term
                ' set GUIDs are written into the custom properties.
                Case TaxonomyMulti, TaxonomySingle
                    Dim taxonomySspId As String = sourceField.TaxonomySspID
                    Dim termSetId As String = sourceField.TermSetID
                    Dim termSetGuid As String = String.Empty
                    Dim termStoreGuid As String = String.Empty
                    Dim metadataListId As String = String.Empty
                    Dim targetSite As SPWeb = Nothing
                    Dim targetSiteNamespace As XNamespace = newFieldSchema.GetDefaultNamespace()
                    ' Recorded for GenerateSOMSchema, which reads taxonomy default nodes in this
                    ' namespace.
                    _taxonomyNamespace = targetSiteNamespace
                    ' Finding the top-level site: from Family 2 upward it is fetched through CSOM
                    ' by URL; otherwise a web with no parent is its own root, and any other web
                    ' asks GetRootWeb.
                    If _targetWeb.Version.Family >= 2 Then
                        targetSite = CType(_targetWeb.RequestManager.CSOM.GetRootWeb(_targetWeb.Url), SPWeb)
                    ElseIf _targetWeb IsNot Nothing AndAlso _targetWeb.ParentWeb Is Nothing Then
                        targetSite = _targetWeb
                    Else
                        targetSite = _targetWeb.GetRootWeb(_targetWeb)
                    End If

                    If targetSite IsNot Nothing Then
                        ' The List attribute points at the MetadataStorageList of that site. It
                        ' stays empty when no site or no such list was found.
                        Dim metadataList As SPList = targetSite.GetListbyTitle(MetadataStorageList)
                        If metadataList IsNot Nothing Then
                            metadataListId = metadataList.ID.ToString()
                        End If
                        targetSiteId = targetSite.ID
                    End If
                    ' The source term set ID is turned into a name, because mapping rows are
                    ' matched by name, not by ID.
                    Dim termSetName As String = sourceField.GetTermSetName(termSetId)
                    Dim matchedTermsets = From taxmappingDetails As TaxonomyDetails In Me._taxonomyDetails
                                          Where String.Equals(taxmappingDetails.TermSetName, termSetName, StringComparison.InvariantCultureIgnoreCase)
                                          Select taxmappingDetails
                    ' The first row whose name matches, ignoring case, supplies both GUIDs; later
                    ' duplicates are ignored.
                    If matchedTermsets.Count() > 0 Then
                        Dim firstTermset As TaxonomyDetails = matchedTermsets.First()
                        termSetGuid = firstTermset.TermSetGUID
                        termStoreGuid = firstTermset.TermStoreGUID
                        isEntityNameAvailable = True
                    Else
                        If _isMappingAvailable Then
                            Dim mappedTermsets = From taxmappingDetails As TaxonomyDetails In Me._taxonomyDetails
                                                 Where String.Equals(taxmappingDetails.TermSetName, _targetTermset, StringComparison.InvariantCultureIgnoreCase)
                                                 Select taxmappingDetails
                            If mappedTermsets.Count() > 0 Then
                                Dim mappedTermset As TaxonomyDetails = mappedTermsets.First()
                                termSetGuid = mappedTermset.TermSetGUID
                                termStoreGuid = mappedTermset.TermStoreGUID
                                isEntityNameAvailable = True
                            Else
                                errorMessage = "The Termset '" + _targetTermset + "' is not available in the list GI Mapping Info."
                                isEntityNameAvailable = False
                            End If
                        Else
                            ' Without mapping, an empty source term set name gets its own message
                            ' so it is not reported as a missing mapping.
                            If String.IsNullOrEmpty(termSetName) Then
                                errorMessage = "The termset is blank in the source list."
                                isEntityNameAvailable = False
                            Else
                                errorMessage = "The Termset '" + termSetName + "' is not available in the list GI Mapping Info."
                                isEntityNameAvailable = False
                            End If
                        End If
                    End If
                    ' Written whether or not the term set resolved; it is empty when no root site
                    ' or storage list was found.
                    newFieldSchema.SetAttributeValue(ListAttributeName, metadataListId)
                    Dim customization As XElement = newFieldSchema.Element(targetSiteNamespace + CustomPropertiesKey)
                    If isEntityNameAvailable Then
                        ' In this site-column path SspId is set to the target web's ID, while
                        ' WebId gets the root site's ID, which stays at its Guid default when no
                        ' root site was found.
                        newFieldSchema.SetAttributeValue(SspIdAttribute, _targetWeb.ID.ToString())
                        newFieldSchema.SetAttributeValue(LookupWebIdAttribute, targetSiteId.ToString())
                        If customization IsNot Nothing Then
                            ' Drills from the custom-properties container into its property list.
                            ' Each property holds a name child and a value child in the property's
                            ' own namespace.
                            customization = customization.Element(targetSiteNamespace + CustomPropertyKey)
                            If customization IsNot Nothing Then
                                Dim customizationNamespace As XNamespace = customization.GetDefaultNamespace()
                                Dim firstProperty As XElement = customization.Element(customizationNamespace + PropertyKey)
                                Dim propertyNamespace As XNamespace = firstProperty.GetDefaultNamespace()
                                Dim keyName As String = firstProperty.Element(propertyNamespace + NameKey).Value
                                ' The property named by the SubitemPath constant receives the term
                                ' store GUID.
                                Dim termStoreProperties = From cusprop As XElement In customization.Elements()
                                                          Where cusprop.Element(propertyNamespace + NameKey).Value = SubitemPath
                                                          Select cusprop
                                If termStoreProperties.Count() > 0 Then
                                    termStoreProperties.First().Element(propertyNamespace + ValueKey).Value = termStoreGuid
                                End If
                                ' The property named by the Ancestors constant receives the term
                                ' set GUID. Only the first property with each name is changed.
                                Dim termSetProperties = From cusprop As XElement In customization.Elements()
                                                        Where cusprop.Element(propertyNamespace + NameKey).Value = Ancestors
                                                        Select cusprop
                                If termSetProperties.Count() > 0 Then
                                    termSetProperties.First().Element(propertyNamespace + ValueKey).Value = termSetGuid
                                    isEntityNameAvailable = True
                                End If
                            End If
                        End If
                    End If

                ' Calculated columns are always accepted; only their namespace is recorded, for
                ' GenerateSOMSchema.
                Case CalculatedFieldType
                    _calculatedNamespace = newFieldSchema.GetDefaultNamespace()
                    isEntityNameAvailable = True

                ' No branch body, so these types stay unresolved: AddSiteFieldSchema never adds
                ' them and leaves errorMessage as the caller passed it.
                Case ComputedFieldType, Path, MetadataField

                Case Else
                    ' A missing SecondaryField attribute converts to Nothing, which VB treats as
                    ' equal to an empty string, so ordinary columns are accepted here.
                    If CStr(newFieldSchema.Attribute(SecondaryField)) = String.Empty Then
                        isEntityNameAvailable = True
                    Else
                        ' A secondary column is accepted only with external mapping rows present;
                        ' without them it is rejected with no message.
                        If Me._externalDetails IsNot Nothing Then
                            Dim fieldReference As String = CStr(newFieldSchema.Attribute(FieldRefAttribute))
                            ' A FieldRef of the form primary:secondary splits at ':'. For example,
                            ' "Customer:City" gives primary "Customer" and secondary "City"; a
                            ' FieldRef without the separator is accepted.
                            If fieldReference.Contains(ColonSep) Then
                                Dim referenceParts As String() = fieldReference.Split(":"c)
                                Dim sourceFieldName As String = referenceParts(0)
                                Dim secondaryFieldName As String = referenceParts(1)
                                ' The primary column must already be in the collection, so it has
                                ' to be added before any of its secondary columns.
                                Dim relatedFields = From schemaElement As XElement In FieldCollectionSchema.Elements()
                                                    Where String.Equals(CStr(schemaElement.Element(DefaultKeyname).Attribute(FieldRefAttribute)), sourceFieldName, StringComparison.InvariantCultureIgnoreCase)
                                                    Select schemaElement
                                If relatedFields.Count() > 0 Then
                                    Dim relatedEntityName As String = CStr(relatedFields.First().Element(DefaultKeyname).Attribute(EntityName))
                                    ' Accepted when a mapping row has the primary column's entity
                                    ' name, ignoring case, and lists the secondary name, compared
                                    ' exactly.
                                    Dim matchedEntities = From detail As ExternalDetails In _externalDetails
                                                          Where String.Equals(detail.EntityName, relatedEntityName, StringComparison.InvariantCultureIgnoreCase) AndAlso detail.SecondaryFields.Contains(secondaryFieldName)
                                                          Select detail
                                    If matchedEntities.Count() > 0 Then
                                        isEntityNameAvailable = True
                                    End If
                                End If
                            Else
                                isEntityNameAvailable = True
                            End If
                        End If
                    End If
            End Select
            ' Only resolved fields are wrapped and appended; the Boolean result tells the caller
            ' whether the collection grew.
            If Equals(isEntityNameAvailable, True) Then
                createSiteFields = CreateSiteFieldSchema(newFieldSchema)
                _fieldcollectionSchema.Add(createSiteFields)
                isFieldAdded = True
            End If
            Return isFieldAdded
        End Function

        ''' <summary>
        ''' Copies a LINQ to XML element into a DOM element owned by a new XmlDocument, for APIs
        ''' that take XmlElement.
        ''' </summary>
        Private Function ToXmlElement(ByVal fieldInfoNode As XElement) As XmlElement
            Dim document As XmlDocument = New XmlDocument()
            Dim reader As XmlReader = fieldInfoNode.CreateReader()
            ' Positions the reader on the root element so that ReadNode reads that element and all
            ' its descendants.
            reader.MoveToContent()
            Return DirectCast(document.ReadNode(reader), XmlElement)
        End Function

        ''' <summary>
        ''' Returns an editable XElement copy of a field's XML, prepared in one of three ways by
        ''' field type. Custom types get version markup removed, taxonomy and calculated types are
        ''' copied as is, and all others have term set list and field IDs remapped to the target.
        ''' </summary>
        Private Function GetFieldSchema(ByVal fieldInfoNode As XmlElement) As XElement
            Dim result As XElement
            Dim fieldVersionRegex As String = FieldVersionPattern
            Dim targetTermsetList As SPList = Nothing
            Dim sourceTermsetList As SPList = Nothing
            ' The type attribute is compared case-sensitively against the custom type list.
            If _customFieldTypes.Contains(fieldInfoNode.Attributes(TypeAttributeName).Value) = False Then
                ' Taxonomy and calculated copies are left untouched here, because the Add methods
                ' rewrite them afterwards.
                If fieldInfoNode.Attributes(TypeAttributeName).Value = TaxonomyMulti OrElse fieldInfoNode.Attributes(TypeAttributeName).Value = TaxonomySingle OrElse fieldInfoNode.Attributes(TypeAttributeName).Value = CalculatedFieldType Then
                    result = XElement.Parse(fieldInfoNode.OuterXml)
                Else
                    ' The remaining types may carry a term set list reference in their custom
                    ' properties, which is repointed to the same-titled list on the target web.
                    Dim schemaElement As XElement = XElement.Parse(fieldInfoNode.OuterXml)
                    Try
                        Dim schemaNamespace As XNamespace = schemaElement.GetDefaultNamespace()
                        Dim customization As XElement = schemaElement.Element(schemaNamespace + CustomPropertiesKey)

                        If customization IsNot Nothing Then
                            customization = customization.Element(schemaNamespace + CustomPropertyKey)

                            If customization IsNot Nothing Then
                                Dim customizationNamespace As XNamespace = customization.GetDefaultNamespace()

                                For Each propertyElement As XElement In customization.Elements(customizationNamespace + PropertyKey)
                                    Dim propertyNamespace As XNamespace = propertyElement.GetDefaultNamespace()
                                    Dim keyName As String = propertyElement.Element(propertyNamespace + NameKey).Value

                                    ' The source list is looked up by the stored ID and its target
                                    ' counterpart by title. Both are kept for the labelexternal
                                    ' property that follows.
                                    If String.Equals(keyName, TermSetIdKey, StringComparison.InvariantCultureIgnoreCase) Then
                                        Dim valueElement As XElement = propertyElement.Element(propertyNamespace + ValueKey)
                                        Dim termsetListId As String = valueElement.Value

                                        If Not String.IsNullOrEmpty(termsetListId) AndAlso (_sourceWeb IsNot Nothing) AndAlso (_targetWeb IsNot Nothing) Then
                                            sourceTermsetList = _sourceWeb.GetListbyID(termsetListId)
                                            ' The list variables are set only while this property
                                            ' is handled, so field IDs are remapped only when the
                                            ' labelexternal property comes after it in document
                                            ' order.
                                            targetTermsetList = _targetWeb.GetListbyTitle(sourceTermsetList.Title)

                                            If targetTermsetList IsNot Nothing Then
                                                valueElement.Value = targetTermsetList.ID.ToString()
                                            Else
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, SourceMetadatTermsetList, New String() {})
                                            End If
                                        End If
                                    ElseIf String.Equals(keyName, labelexternal, StringComparison.InvariantCultureIgnoreCase) Then
                                        ' The labelexternal property holds source field IDs joined
                                        ' by the literal "01J". Each ID is parsed as a Guid,
                                        ' looked up in the source term set list, and replaced by
                                        ' the ID of the field with the same title in the target
                                        ' list.
                                        Dim fieldIdsElement As XElement = propertyElement.Element(propertyNamespace + ValueKey)
                                        Dim fieldIds As String = fieldIdsElement.Value

                                        If Not String.IsNullOrEmpty(fieldIds) Then
                                            ' Empty pieces, such as those made by a leading
                                            ' separator, are dropped by RemoveEmptyEntries.
                                            Dim sourceFieldIds As String() = fieldIds.Split(New String() {"01J"}, StringSplitOptions.RemoveEmptyEntries)
                                            Dim targetFieldIds As String = String.Empty

                                            For Each sourceFieldId As String In sourceFieldIds
                                                If Not String.IsNullOrEmpty(sourceFieldId) AndAlso (sourceTermsetList IsNot Nothing) AndAlso (targetTermsetList IsNot Nothing) Then
                                                    Dim sourceTermsetField As SPField = sourceTermsetList.Fields(New Guid(sourceFieldId))
                                                    Dim targetTermsetField As SPField = targetTermsetList.Fields(sourceTermsetField.Title)

                                                    If targetTermsetField IsNot Nothing Then
                                                        ' Each mapped ID is prefixed with the separator, so
                                                        ' the joined string starts with one extra "01J".
                                                        targetFieldIds += "01J" + targetTermsetField.ID.ToString()
                                                    Else
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, CommuonPopupDetails, New String() {})
                                                    End If
                                                End If
                                            Next

                                            If Not String.IsNullOrEmpty(targetFieldIds) Then
                                                ' Removes that leading separator. For example,
                                                ' "01JA01JB" becomes "A01JB". Source fields with no
                                                ' target match are simply left out.
                                                fieldIdsElement.Value = targetFieldIds.Substring(targetFieldIds.IndexOf("01J") + 3)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception
                        ' Any failure during remapping is logged, and the element is returned with
                        ' whatever edits were made before the error.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, SolookupList_GetTargetName, New String() {ex.Message})
                    End Try

                    result = schemaElement
                End If
            Else
                ' For custom types, every match of FieldVersionPattern is removed from the raw XML
                ' before it is parsed.
                result = XElement.Parse(Regex.Replace(fieldInfoNode.OuterXml, fieldVersionRegex, ""))
            End If

            Return result
        End Function

        ''' <summary>
        ''' List-column version of the resolution step. It resolves external, computed, lookup,
        ''' taxonomy, calculated and secondary columns, then appends a CreateFieldSchema wrapper and
        ''' returns True only when the field resolves. Its rules differ from AddSiteFieldSchema in
        ''' lookup ID format, case handling, computed-field checks and the SspId value.
        ''' </summary>
        Public Function AddFieldSchema(ByVal sourceField As SPField, ByRef errorMessage As String) As Boolean
            Dim targetSiteId As Guid
            Dim createFields As XElement = Nothing
            Dim newFieldSchema As XElement = Nothing
            Dim isFieldAdded As Boolean = False
            Dim isEntityNameAvailable As Boolean = False
            LogService.ActiveLogWriter.WriteLine(Guid.Empty, FieldSchemaGeneration, SiteColumnAvailable, New String() {sourceField.FieldNode.OuterXml})
            newFieldSchema = GetFieldSchema(sourceField.FieldNode)
            Select Case sourceField.Type
                Case CustomType
                    Dim lobEntityName As String = sourceField.LobEntityName
                    Dim lobEntityNamespace As String = sourceField.LobEntityNamespace
                    Dim lobSystemInstance As String = sourceField.LobSystemInstance
                    If Me._externalDetails IsNot Nothing Then
                        Dim matchedEntities = From entity As ExternalDetails In Me._externalDetails
                                              Where String.Equals(entity.EntityName, lobEntityName)
                                              Select entity
                        If matchedEntities.Count() > 0 Then
                            isEntityNameAvailable = True
                            Dim firstEntity As ExternalDetails = matchedEntities.First()
                            newFieldSchema.SetAttributeValue(EntityNamespace, firstEntity.EntityNamespace)
                        Else
                            If _isMappingAvailable Then
                                Dim mappedEntities = From entity As ExternalDetails In Me._externalDetails
                                                     Where String.Equals(entity.EntityName, _targetExternalContentType)
                                                     Select entity
                                If mappedEntities.Count() > 0 Then
                                    Dim firstEntity As ExternalDetails = mappedEntities.First()
                                    newFieldSchema.SetAttributeValue(EntityName, firstEntity.EntityName)
                                    newFieldSchema.SetAttributeValue(SystemInstance, firstEntity.SystemInsance)
                                    newFieldSchema.SetAttributeValue(EntityNamespace, firstEntity.EntityNamespace)
                                    If firstEntity.SecondaryFields.Contains(_targetShowField) Then
                                        newFieldSchema.SetAttributeValue(SecondaryField, _targetShowField)
                                        isEntityNameAvailable = True
                                    Else
                                        isEntityNameAvailable = False
                                        errorMessage = "Secondary field " + _targetShowField + " is not found in the External content type " + _targetExternalContentType + ". Refresh the external content type and check."
                                    End If
                                Else
                                    errorMessage = "The target external content type " + _targetExternalContentType + " is not found in the list GI Mapping Info."
                                End If
                            Else
                                errorMessage = "The target external content type " + lobEntityName + "External content type mapping is not found"
                            End If
                        End If
                    Else
                        errorMessage = "The target external content type " + lobEntityName + "External content type mapping is not found"
                    End If

                Case ComputedFieldType
                    ' When both elements exist, the text of the FormulaValue child is copied into
                    ' the ValuedCurrencyInternalName child.
                    If newFieldSchema.Element(ValuedCurrencyInternalName) IsNot Nothing AndAlso newFieldSchema.Element(FormulaValue) IsNot Nothing Then
                        newFieldSchema.Element(ValuedCurrencyInternalName).SetValue(newFieldSchema.Element(FormulaValue).Value)
                    End If
                    Dim choiceNode As XElement
                    Dim choiceCount As Integer
                    If newFieldSchema.Element(ChoiceElement) IsNot Nothing Then
                        choiceNode = newFieldSchema.Element(ChoiceElement)
                        choiceCount = choiceNode.Elements().Count()
                        ' Joins each field reference under the choice element to a source list
                        ' column by internal name against the reference's name attribute.
                        Dim matchedColumns = From column As SPField In _sourceList.Fields
                                             Join fieldRef As XElement In choiceNode.Elements() On column.InternalName Equals CStr(fieldRef.Attribute(NameKey))
                                             Select column.DisplayName
                        ' Every reference must match a source column. For example, three
                        ' references with only two matching columns give FieldMismatch and the
                        ' field is not added.
                        If Equals(matchedColumns.Count(), choiceCount) Then
                            isEntityNameAvailable = True
                        Else
                            errorMessage = FieldMismatch
                            isEntityNameAvailable = False
                        End If
                    Else
                        isEntityNameAvailable = True
                    End If

                Case LookupIDvalueandcount, LookupWithShowingIDandValue
                    Dim lookupListTitle As String = String.Empty
                    Dim lookupListId As String = sourceField.LookupListGuid
                    Dim lookupShowField As String = sourceField.LookupShowField
                    Dim listInternalName As String = String.Empty
                    ' Lookup IDs are compared and queried with the curly separators around them,
                    ' added here when the stored ID does not already start with the opening one.
                    If Not lookupListId.StartsWith(CurlySeperatorAndroid) Then
                        lookupListId = CurlySeperatorAndroid + lookupListId + CurlySeperatorIos
                    End If
                    Dim sourceLookupList As SPList = _sourceWeb.GetListbyID(lookupListId)
                    If sourceLookupList IsNot Nothing Then
                        lookupListTitle = sourceLookupList.Title
                        Dim serverTemplate = sourceLookupList.ServerTemplate
                        listInternalName = sourceLookupList.Name
                        Dim targetList As SPList = _targetWeb.GetListbyTitle(lookupListTitle)
                        If targetList IsNot Nothing Then
                            Dim targetListTitle As String = targetList.Title
                            If sourceField.IsSiteLookup Then
                                newFieldSchema.SetAttributeValue(LookupWebIdAttribute, _targetWeb.ID.ToString())
                            End If
                            newFieldSchema.SetAttributeValue(ListAttributeName, targetList.Name)
                            ' Unlike the site-column version, the show field is matched
                            ' case-insensitively, and the List attribute is set whenever the
                            ' target list exists.
                            Dim matchedFields = From targetFieldRel As SPField In targetList.Fields
                                                Where String.Equals(targetFieldRel.InternalName, lookupShowField, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(targetFieldRel.InternalName, lookupShowField, StringComparison.InvariantCultureIgnoreCase)
                                                Select targetFieldRel
                            If matchedFields.Count() > 0 Then
                                isEntityNameAvailable = True
                            Else
                                ' When no show column matches, the field is still accepted if the
                                ' source list's internal name equals the wrapped lookup ID.
                                If String.Equals(listInternalName, lookupListId, StringComparison.InvariantCultureIgnoreCase) Then
                                    isEntityNameAvailable = True
                                Else
                                    errorMessage = "The target list '" + lookupListTitle + "' does not contain a column related to '" + lookupShowField + "'."
                                End If
                            End If
                        Else
                            errorMessage = "The target list '" + lookupListTitle + "' is not available in the target web."
                        End If
                    End If
                    If isEntityNameAvailable = False Then
                        If _isMappingAvailable Then
                            Dim lookupTargetList As SPList = _targetWeb.GetListbyTitle(_targetLookupList)
                            If lookupTargetList IsNot Nothing Then
                                Dim targetListShowField As SPField = Nothing
                                Dim matchedColumns = From targetLookupColumn As SPField In lookupTargetList.Fields
                                                     Where String.Equals(targetLookupColumn.DisplayName, _targetShowField, StringComparison.InvariantCultureIgnoreCase)
                                                     Select targetLookupColumn
                                If matchedColumns.Count() > 0 Then
                                    targetListShowField = matchedColumns.First()
                                    newFieldSchema.SetAttributeValue(ShowField, targetListShowField.InternalName)
                                    newFieldSchema.SetAttributeValue(ListAttributeName, lookupTargetList.Name)
                                    errorMessage = ""
                                    isEntityNameAvailable = True
                                Else
                                    errorMessage = "The target list '" + _targetLookupList + "' does not contain a column related to '" + _targetShowField + "'."
                                End If
                            Else
                                errorMessage = "The target list '" + _targetLookupList + "' is not available in the target web."
                            End If
                        End If
                    End If

                Case TaxonomyMulti, TaxonomySingle
                    Dim taxonomySspId As String = sourceField.TaxonomySspID
                    Dim termSetId As String = sourceField.TermSetID
                    Dim termSetGuid As String = String.Empty
                    Dim termStoreGuid As String = String.Empty
                    Dim metadataListId As String = String.Empty
                    Dim targetSite As SPWeb = Nothing
                    Dim targetSiteNamespace As XNamespace = newFieldSchema.GetDefaultNamespace()
                    _taxonomyNamespace = targetSiteNamespace
                    ' No version check here: the top-level site is the target web itself when it
                    ' has no parent, otherwise whatever GetRootWeb returns.
                    If _targetWeb IsNot Nothing AndAlso _targetWeb.ParentWeb Is Nothing Then
                        targetSite = _targetWeb
                    Else
                        targetSite = _targetWeb.GetRootWeb(_targetWeb)
                    End If
                    If targetSite IsNot Nothing Then
                        ' The metadata storage list ID is read directly from the root site's list
                        ' with that title.
                        metadataListId = targetSite.GetListbyTitle(MetadataStorageList).ID.ToString()
                        targetSiteId = targetSite.ID
                    End If
                    Dim termSetName As String = sourceField.GetTermSetName(termSetId)
                    Dim matchedTermsets = From taxmappingDetails As TaxonomyDetails In Me._taxonomyDetails
                                          Where String.Equals(taxmappingDetails.TermSetName, termSetName, StringComparison.InvariantCultureIgnoreCase)
                                          Select taxmappingDetails
                    If matchedTermsets.Count() > 0 Then
                        Dim sourceMatchField As TaxonomyDetails = matchedTermsets.First()
                        termSetGuid = sourceMatchField.TermSetGUID
                        termStoreGuid = sourceMatchField.TermStoreGUID
                        isEntityNameAvailable = True
                    Else
                        If _isMappingAvailable Then
                            Dim mappedTermsets = From taxmappingDetails As TaxonomyDetails In Me._taxonomyDetails
                                                 Where String.Equals(taxmappingDetails.TermSetName, _targetTermset, StringComparison.InvariantCultureIgnoreCase)
                                                 Select taxmappingDetails
                            If mappedTermsets.Count() > 0 Then
                                Dim mappedTermset As TaxonomyDetails = mappedTermsets.First()
                                termSetGuid = mappedTermset.TermSetGUID
                                termStoreGuid = mappedTermset.TermStoreGUID
                                isEntityNameAvailable = True
                            Else
                                errorMessage = "The Termset '" + _targetTermset + "' is not available in the list GI Mapping Info."
                                isEntityNameAvailable = False
                            End If
                        Else
                            If String.IsNullOrEmpty(termSetName) Then
                                errorMessage = "The termset is blank in the source list."
                                isEntityNameAvailable = False
                            Else
                                errorMessage = "The Termset '" + termSetName + "' is not available in the list GI Mapping Info."
                                isEntityNameAvailable = False
                            End If
                        End If
                    End If
                    newFieldSchema.SetAttributeValue(ListAttributeName, metadataListId)
                    Dim customization As XElement = newFieldSchema.Element(targetSiteNamespace + CustomPropertiesKey)
                    If isEntityNameAvailable Then
                        ' In this list-column path SspId receives the mapped term store GUID, not
                        ' a web ID.
                        newFieldSchema.SetAttributeValue(SspIdAttribute, termStoreGuid)
                        newFieldSchema.SetAttributeValue(LookupWebIdAttribute, targetSiteId.ToString())
                        If customization IsNot Nothing Then
                            customization = customization.Element(targetSiteNamespace + CustomPropertyKey)
                            If customization IsNot Nothing Then
                                Dim customizationNamespace As XNamespace = customization.GetDefaultNamespace()
                                Dim firstProperty As XElement = customization.Element(customizationNamespace + PropertyKey)
                                Dim propertyNamespace As XNamespace = firstProperty.GetDefaultNamespace()
                                Dim keyValue As String = firstProperty.Element(propertyNamespace + NameKey).Value
                                Dim termStoreProperties = From cusprop As XElement In customization.Elements()
                                                          Where cusprop.Element(propertyNamespace + NameKey).Value = SubitemPath
                                                          Select cusprop
                                If termStoreProperties.Count() > 0 Then
                                    termStoreProperties.First().Element(propertyNamespace + ValueKey).Value = termStoreGuid
                                End If
                                Dim termSetProperties = From cusprop As XElement In customization.Elements()
                                                        Where cusprop.Element(propertyNamespace + NameKey).Value = Ancestors
                                                        Select cusprop
                                If termSetProperties.Count() > 0 Then
                                    termSetProperties.First().Element(propertyNamespace + ValueKey).Value = termSetGuid
                                    isEntityNameAvailable = True
                                End If
                            End If
                        End If
                    End If

                ' Calculated list columns also get SspId set to the source field's ID.
                Case CalculatedFieldType
                    _calculatedNamespace = newFieldSchema.GetDefaultNamespace()
                    newFieldSchema.SetAttributeValue(SspIdAttribute, sourceField.ID.ToString())
                    isEntityNameAvailable = True

                ' No branch body, so Path and MetadataField are never added by this method;
                ' computed fields, unlike in the site version, have their own branch above.
                Case Path, MetadataField

                Case Else
                    If CStr(newFieldSchema.Attribute(SecondaryField)) = String.Empty Then
                        isEntityNameAvailable = True
                    Else
                        If Me._externalDetails IsNot Nothing Then
                            Dim fieldReference As String = CStr(newFieldSchema.Attribute(FieldRefAttribute))
                            If fieldReference.Contains(ColonSep) Then
                                Dim referenceParts As String() = fieldReference.Split(":"c)
                                Dim sourceFieldName As String = referenceParts(0)
                                Dim secondaryFieldName As String = referenceParts(1)
                                Dim relatedFields = From schemaElement As XElement In FieldCollectionSchema.Elements()
                                                    Where String.Equals(CStr(schemaElement.Element(DefaultKeyname).Attribute(FieldRefAttribute)), sourceFieldName, StringComparison.InvariantCultureIgnoreCase)
                                                    Select schemaElement
                                If relatedFields.Count() > 0 Then
                                    Dim relatedEntityName As String = CStr(relatedFields.First().Element(DefaultKeyname).Attribute(EntityName))
                                    Dim matchedEntities = From detail As ExternalDetails In _externalDetails
                                                          Where String.Equals(detail.EntityName, relatedEntityName, StringComparison.InvariantCultureIgnoreCase) AndAlso detail.SecondaryFields.Contains(secondaryFieldName)
                                                          Select detail
                                    If matchedEntities.Count() > 0 Then
                                        isEntityNameAvailable = True
                                    End If
                                End If
                            Else
                                isEntityNameAvailable = True
                            End If
                        End If
                    End If
            End Select
            If Equals(isEntityNameAvailable, True) Then
                createFields = CreateFieldSchema(newFieldSchema)
                _fieldcollectionSchema.Add(createFields)
                isFieldAdded = True
            End If
            Return isFieldAdded
        End Function

        ' CreateSiteFieldSchema - To create the schema entry for a site column
        '------------parameters
        ' field - XElement that holds the column definition
        Private Function CreateSiteFieldSchema(ByVal field As XElement) As XElement
            ' Wraps a resolved site-column definition in a FieldElementName entry that holds its
            ' name, the definition, two flag children, the field action, the command and the type.
            ' It returns Nothing after a logged failure.
            Dim fieldElement As XElement = Nothing
            Dim createFields As XElement = Nothing
            Dim nameElement As XElement = Nothing
            Dim commandElement As XElement = Nothing
            Dim titleElement As XElement = Nothing
            Dim visibleElement As XElement = Nothing
            Dim actionElement As XElement = Nothing
            Dim typeElement As XElement = Nothing
            Dim defaultValue As String = TextField
            Try
                Dim fieldTags As XElement = New XElement(FieldElementName, "")
                nameElement = New XElement(NameKey, "")
                titleElement = New XElement(TitleKeyName, "")
                visibleElement = New XElement(InternalKeyName, "")
                actionElement = New XElement(FieldActionElementName, "")
                commandElement = New XElement(CommandElementName, "")
                typeElement = New XElement(TypeElementName, "")
                fieldElement = field
                nameElement.Value = CStr(fieldElement.Attribute(NameKey))
                typeElement.Value = CStr(fieldElement.Attribute(TypeAttributeName))
                actionElement.Value = _fieldAction.ToString()
                ' The column counts as associated when the source web's first content type has an
                ' AssociatedColumns key equal to the definition's RowIndex attribute.
                If _sourceWeb.ContentTypes.Count > 0 Then
                    Dim contentType As SPContentType = _sourceWeb.ContentTypes(0)
                    If contentType IsNot Nothing Then
                        ' Definitions without a RowIndex attribute never match, so their
                        ' InternalKeyName child keeps TextField.
                        Dim associatedColumns = From columnName As String In contentType.AssociatedColumns.Keys
                                                Where CStr(fieldElement.Attribute("RowIndex")) IsNot Nothing AndAlso String.Equals(columnName, CStr(fieldElement.Attribute("RowIndex")))
                                                Select columnName
                        If associatedColumns.Count() > 0 Then
                            defaultValue = Visible
                        End If
                    End If
                End If

                ' The InternalKeyName child carries this flag, Visible or TextField, not the
                ' column's internal name.
                visibleElement.Value = defaultValue
                ' Site columns have no default view to check, so the TitleKeyName child is always
                ' TextField here.
                titleElement.Value = TextField
                commandElement.Value = _command.ToString()
                ' Children are added in a fixed order: name, definition, title flag, visibility
                ' flag, action, command, type. The definition element itself is placed inside, not
                ' a copy.
                fieldTags.Add(nameElement)
                fieldTags.Add(fieldElement)
                fieldTags.Add(titleElement)
                fieldTags.Add(visibleElement)
                fieldTags.Add(actionElement)
                fieldTags.Add(commandElement)
                fieldTags.Add(typeElement)

                createFields = fieldTags
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldSetcions, New String() {FieldsAdd})
            End Try

            Return createFields
        End Function

        ' CreateFieldSchema - To create the schema from xml node to add in schema collection
        '------------parameters
        ' field - the xml node contains the details about the column
        Private Function CreateFieldSchema(ByVal field As XElement) As XElement
            ' List-column wrapper with the same layout as CreateSiteFieldSchema, but the flags
            ' come from the source list's first content type and its default view, and RowIndex is
            ' removed from the stored definition.
            Dim fieldElement As XElement = Nothing
            Dim createFields As XElement = Nothing
            Dim nameElement As XElement = Nothing
            Dim commandElement As XElement = Nothing
            Dim titleElement As XElement = Nothing
            Dim visibleElement As XElement = Nothing
            Dim actionElement As XElement = Nothing
            Dim typeElement As XElement = Nothing
            Dim defaultValue As String = TextField
            Try
                Dim fieldTags As XElement = New XElement(FieldElementName, "")
                nameElement = New XElement(NameKey, "")
                titleElement = New XElement(TitleKeyName, "")
                visibleElement = New XElement(InternalKeyName, "")
                actionElement = New XElement(FieldActionElementName, "")
                commandElement = New XElement(CommandElementName, "")
                typeElement = New XElement(TypeElementName, "")
                fieldElement = field
                nameElement.Value = CStr(fieldElement.Attribute(NameKey))
                typeElement.Value = CStr(fieldElement.Attribute(TypeAttributeName))
                actionElement.Value = _fieldAction.ToString()
                If _sourceList.ContentTypes.Count > 0 Then
                    Dim contentType As SPContentType = _sourceList.ContentTypes(0)
                    If contentType IsNot Nothing Then
                        Dim associatedColumns = From columnName As String In contentType.AssociatedColumns.Keys
                                                Where CStr(fieldElement.Attribute("RowIndex")) IsNot Nothing AndAlso String.Equals(columnName, CStr(fieldElement.Attribute("RowIndex")))
                                                Select columnName
                        If associatedColumns.Count() > 0 Then
                            defaultValue = Visible
                        End If
                    End If
                End If

                visibleElement.Value = defaultValue
                ' The TitleKeyName flag becomes Visible when the source list's default view has a
                ' column whose internal name exactly equals the definition's Name attribute.
                Dim viewColumns = From column As SPField In _sourceList.Views.DefaultView.ViewFields
                                  Where String.Equals(column.InternalName, CStr(fieldElement.Attribute(NameKey)))
                                  Select column
                If viewColumns.Count() > 0 Then
                    titleElement.Value = Visible
                Else
                    titleElement.Value = TextField
                End If
                commandElement.Value = _command.ToString()
                ' RowIndex is used above for the content type check and then removed, so it never
                ' reaches the stored definition.
                If fieldElement.Attributes("RowIndex") IsNot Nothing Then
                    fieldElement.Attributes("RowIndex").Remove()
                End If
                fieldTags.Add(nameElement)
                fieldTags.Add(fieldElement)
                fieldTags.Add(titleElement)
                fieldTags.Add(visibleElement)
                fieldTags.Add(actionElement)
                fieldTags.Add(commandElement)
                fieldTags.Add(typeElement)

                createFields = fieldTags
            Catch ex As Exception
                ' On failure the error is logged and Nothing is returned to AddFieldSchema.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FieldSchemaGeneration, FieldSchemaCreation, New String() {FieldsAdd})
            End Try

            Return createFields
        End Function

    End Class
#End Region
End Namespace
