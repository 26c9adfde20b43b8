' Models the views of a SharePoint list. An SPView is built either from a view's XML schema, which
' is parsed at once, or from only its name, ID and flags. In the second case Query, ViewFields,
' ViewData and AggregationData fetch the schema on first read, over SOAP for families up to 2007
' or through CSOM for later ones, and parse it with UpdateSPView. SPViewCollection receives views
' one at a time through OnCollect and finds them by position, title or ID, and
' SPViewFieldCollection holds a view's columns, looked up in the parent list's fields.
Imports System.Xml
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities
	Public Class SPView
		Private _name As String
		Private _id As Guid
		Private _type As String
		Private _url As String
		''' <summary>
		''' Only the XML constructor sets this; views made from a name and ID keep Nothing here even
		''' after a lazy fetch.
		''' </summary>
		Private _xml As XmlElement = Nothing
		Private _isDefaultView As Boolean
		Private _isRecursiveAll As Boolean
		Private _hidden As Boolean
		Private _baseViewID As Integer
		Private _rowLimit As Integer
		Private _paged As Boolean
		Private _personalView As Boolean
		Private _contentTypeId As String
		Private _isMobileView As Boolean
		Private _isMobileDefaultView As Boolean
		Private _scope As String
		''' <summary>
		''' The query, fields, view data and aggregation data below stay Nothing until a schema is
		''' parsed, and Nothing is what makes the matching property fetch one.
		''' </summary>
		Private _query As SPQuery
		Private _viewFields As SPViewFieldCollection
		Private _parentlist As SPList
		''' <summary>
		''' ViewData and AggregationData stay Nothing when the schema has no matching node, so every
		''' read of those properties fetches and parses the schema again.
		''' </summary>
		Private _viewData As String
		Private _aggregationData As String
		Private _toolbar As String

		''' <summary>
		''' ClearProperties resets _parentlist to Nothing, so the parent has to be assigned after it
		''' and before UpdateSPView, which reads _parentlist.ParentWeb when the schema has a Query
		''' node.
		''' </summary>
		Friend Sub New(xml As XmlElement, parentList As SPList)
			MyBase.New()
			ClearProperties()
			_xml = xml
			_parentlist = parentList
			UpdateSPView(xml)
		End Sub

		''' <summary>
		''' listId is parsed as this view's own ID, and OnCollect passes the view GUID here; text
		''' that is not a GUID makes the constructor throw. No schema is parsed, so the view's
		''' details load lazily later.
		''' </summary>
		Friend Sub New(viewName As String, listId As String, isDefaultView As Boolean, parentList As SPList, Optional isRecursiveAll As Boolean = False)
			MyBase.New()
			ClearProperties()
			_name = viewName
			_id = New Guid(listId)
			_isDefaultView = isDefaultView
			_parentlist = parentList
			_isRecursiveAll = isRecursiveAll
		End Sub

		Public ReadOnly Property Title() As String
			Get
				Return _name
			End Get
		End Property

		Public ReadOnly Property ID() As Guid
			Get
				Return _id
			End Get
		End Property

		Public ReadOnly Property Type() As String
			Get
				Return _type
			End Get
		End Property

		Public ReadOnly Property Url() As String
			Get
				Return _url
			End Get
		End Property

		Public ReadOnly Property xml() As XmlElement
			Get
				Return _xml
			End Get
		End Property

		Public ReadOnly Property IsDefaultView() As Boolean
			Get
				Return _isDefaultView
			End Get
		End Property

		Public ReadOnly Property IsRecursiveAll() As Boolean
			Get
				Return _isRecursiveAll
			End Get
		End Property

		Public ReadOnly Property Hidden() As Boolean
			Get
				Return _hidden
			End Get
		End Property

		Public ReadOnly Property BaseViewID() As Integer
			Get
				Return _baseViewID
			End Get
		End Property

		Public ReadOnly Property RowLimit() As Integer
			Get
				Return _rowLimit
			End Get
		End Property

		Public ReadOnly Property Paged() As Boolean
			Get
				Return _paged
			End Get
		End Property

		Public ReadOnly Property PersonalView() As Boolean
			Get
				Return _personalView
			End Get
		End Property

		Public ReadOnly Property ContentTypeID() As String
			Get
				Return _contentTypeId
			End Get
		End Property

		Public ReadOnly Property IsMobileView() As Boolean
			Get
				Return _isMobileView
			End Get
		End Property

		Public ReadOnly Property IsMobileDefaultView() As Boolean
			Get
				Return _isMobileDefaultView
			End Get
		End Property

		''' <summary>
		''' On first read this fetches the schema for the parent list and this ID and parses it,
		''' which also overwrites the title, flags and row limit. If the schema has no child nodes,
		''' _query is never set and Nothing is returned.
		''' </summary>
		Public ReadOnly Property Query() As SPQuery
			Get
				If _query Is Nothing Then
					Dim viewDocument As XmlElement
					' Families whose value is at most SharePoint2007 use SOAP GetView, and all
					' others use CSOM GetViewSchema.
					If _parentlist.ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
						viewDocument = DirectCast(ParentList.ParentWeb.RequestManager.Soap.GetView(ParentList.ParentWeb.Url, ParentList.ID, ID), XmlElement)
					Else
						viewDocument = ParentList.ParentWeb.RequestManager.CSOM.GetViewSchema(ParentList.ParentWeb, ParentList.ID, ID.ToString())
					End If
					UpdateSPView(viewDocument)
				End If
				Return _query
			End Get
		End Property

		''' <summary>
		''' Loads the same way as Query, and stays Nothing after a parse when the schema has no
		''' ViewFields node.
		''' </summary>
		Public ReadOnly Property ViewFields() As SPViewFieldCollection
			Get
				If _viewFields Is Nothing Then
					Dim viewDocument As XmlElement
					If _parentlist.ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
						viewDocument = DirectCast(ParentList.ParentWeb.RequestManager.Soap.GetView(ParentList.ParentWeb.Url, ParentList.ID, ID), XmlElement)
					Else
						viewDocument = ParentList.ParentWeb.RequestManager.CSOM.GetViewSchema(ParentList.ParentWeb, ParentList.ID, ID.ToString())
					End If
					UpdateSPView(viewDocument)
				End If
				Return _viewFields
			End Get
		End Property

		Public ReadOnly Property ViewData() As String
			Get
				If _viewData Is Nothing Then
					Dim viewDocument As XmlElement
					If _parentlist.ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
						viewDocument = DirectCast(ParentList.ParentWeb.RequestManager.Soap.GetView(ParentList.ParentWeb.Url, ParentList.ID, ID), XmlElement)
					Else
						viewDocument = ParentList.ParentWeb.RequestManager.CSOM.GetViewSchema(ParentList.ParentWeb, ParentList.ID, ID.ToString())
					End If
					UpdateSPView(viewDocument)
				End If
				Return _viewData
			End Get
		End Property

		Public ReadOnly Property AggregationData() As String
			Get
				If _aggregationData Is Nothing Then
					Dim viewDocument As XmlElement
					If _parentlist.ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
						viewDocument = DirectCast(ParentList.ParentWeb.RequestManager.Soap.GetView(ParentList.ParentWeb.Url, ParentList.ID, ID), XmlElement)
					Else
						viewDocument = ParentList.ParentWeb.RequestManager.CSOM.GetViewSchema(ParentList.ParentWeb, ParentList.ID, ID.ToString())
					End If
					UpdateSPView(viewDocument)
				End If
				Return _aggregationData
			End Get
		End Property

		Public ReadOnly Property ParentList() As SPList
			Get
				Return _parentlist
			End Get
		End Property

		''' <summary>
		''' _query, _viewData and _aggregationData are not reset; on a new instance they are already
		''' Nothing.
		''' </summary>
		Private Sub ClearProperties()
			_name = String.Empty
			_id = Guid.Empty
			_type = String.Empty
			_url = String.Empty
			_hidden = False
			_isDefaultView = False
			_isRecursiveAll = False
			_baseViewID = 0
			_rowLimit = 100
			_paged = False
			_viewFields = Nothing
			_parentlist = Nothing
		End Sub

		''' <summary>
		''' Copies the view's attributes, then its Query, ViewFields, RowLimit, ViewData and
		''' Aggregations child elements, into the fields. The attribute reads run before the Try, so
		''' a missing or malformed Name attribute or a non-numeric BaseViewID throws out to the
		''' constructor or property getter.
		''' </summary>
		Private Sub UpdateSPView(viewDocument As XmlElement)
			_name = GetStringAttributeValue(SharedValues.Attr_DisplayName, viewDocument)
			_id = New Guid(GetStringAttributeValue(SharedValues.Attr_Name, viewDocument))
			_type = GetStringAttributeValue(SharedValues.Attr_Type, viewDocument)
			_url = GetStringAttributeValue(SharedValues.Attr_Url, viewDocument)
			_hidden = GetBooleanAttributeValue(SharedValues.Attr_Hidden, viewDocument)
			_isDefaultView = GetBooleanAttributeValue(SharedValues.Attr_DefaultView, viewDocument)
			_personalView = GetBooleanAttributeValue(SharedValues.Attr_PersonalView, viewDocument)
			_contentTypeId = GetStringAttributeValue(SharedValues.Attr_ContentTypeId, viewDocument)
			_isMobileView = GetBooleanAttributeValue(SharedValues.Attr_MobileView, viewDocument)
			_isMobileDefaultView = GetBooleanAttributeValue(SharedValues.Attr_MobileDefaultView, viewDocument)

			' Hidden views are never marked recursive-all. For other views a missing Scope reads
			' as an empty string, so StartsWith never meets a null.
			If Not _hidden Then
				_isRecursiveAll = (GetStringAttributeValue(SharedValues.Attr_Scope, viewDocument).StartsWith(SharedValues.Attr_Value_RecursiveAll, StringComparison.InvariantCultureIgnoreCase))
			Else
				_isRecursiveAll = False
			End If

			If Not String.IsNullOrEmpty(GetStringAttributeValue(SharedValues.Attr_BaseViewID, viewDocument)) Then
				_baseViewID = System.Convert.ToInt32(GetStringAttributeValue(SharedValues.Attr_BaseViewID, viewDocument))
			End If

			' This is reset on each parse so that a schema without a RowLimit node yields 100 and
			' not a value from an earlier parse.
			_rowLimit = 100

			Dim queryNode As XmlElement = Nothing
			Dim viewFieldsNode As XmlElement = Nothing
			Dim rowLimitNode As XmlElement = Nothing
			Dim viewDataNode As XmlElement = Nothing
			Dim aggregationDataNode As XmlElement = Nothing

			Try
				' Any exception from here on ends parsing and is logged. Properties set before the
				' failure keep their new values and the rest keep their old ones.
				If viewDocument.ChildNodes.Count > 0 Then
					queryNode = DirectCast(viewDocument.Item(SharedValues.Node_Query), XmlElement)
					If queryNode IsNot Nothing Then
						_query = New SPQuery()
						Try
							' For families before 2007, the first ModerationFlag field reference
							' in OrderBy and the first in GroupBy are renamed to SharedFileIndex.
							' The XML is edited in place, so the change reaches both the stored
							' query text and the element passed in. The family here comes from the
							' web's Version and not from the request manager that the lazy getters
							' use.
							If _parentlist.ParentWeb.Version.Family < SPVersionFamily.SharePoint2007 Then
								Dim orderBy As XmlElement = DirectCast(queryNode.Item(SharedValues.Node_OrderBy), XmlElement)
								Dim groupBy As XmlElement = DirectCast(queryNode.Item(SharedValues.Node_GroupBy), XmlElement)
								If orderBy IsNot Nothing Then
									For Each fieldRef As XmlNode In orderBy.ChildNodes
										If fieldRef.Attributes(SharedValues.Attr_Name) IsNot Nothing AndAlso String.Equals(fieldRef.Attributes(SharedValues.Attr_Name).Value, SharedValues.InternalFieldName_ModerationFlag, StringComparison.InvariantCultureIgnoreCase) Then
											fieldRef.Attributes(SharedValues.Attr_Name).Value = SharedValues.InternalFieldName_SharedFileIndex
											Exit For
										End If
									Next
								End If

								If groupBy IsNot Nothing Then
									For Each fieldRef As XmlNode In groupBy.ChildNodes
										If fieldRef.Attributes(SharedValues.Attr_Name) IsNot Nothing AndAlso String.Equals(fieldRef.Attributes(SharedValues.Attr_Name).Value, SharedValues.InternalFieldName_ModerationFlag, StringComparison.InvariantCultureIgnoreCase) Then
											fieldRef.Attributes(SharedValues.Attr_Name).Value = SharedValues.InternalFieldName_SharedFileIndex
											Exit For
										End If
									Next
								End If
							End If
						Catch ex As Exception
							' A failed rename is only logged, and the query text is still stored
							' below.
							LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPView, SharedValues.Mtd_UpdateProperties, ex.Message, queryNode.InnerXml)
						End Try
						_query.Query = queryNode.InnerXml
					Else
						' Without a Query node the view still gets an SPQuery, with empty text.
						_query = New SPQuery()
						_query.Query = String.Empty
					End If
					viewFieldsNode = DirectCast(viewDocument.Item(SharedValues.Node_ViewFields), XmlElement)
					If viewFieldsNode IsNot Nothing Then
						' A new collection replaces any earlier one. Each child is cast to
						' XmlElement and has to carry a Name attribute; a non-element child or a
						' missing attribute throws and ends the parse in the outer Catch. Add
						' skips names that have no field in the parent list.
						_viewFields = New SPViewFieldCollection(Me)
						For Each _field As XmlElement In viewFieldsNode.ChildNodes
							_viewFields.Add(DirectCast(_field, XmlElement).Attributes(SharedValues.Attr_Name).Value)
						Next
					End If
					rowLimitNode = DirectCast(viewDocument.Item(SharedValues.Node_RowLimit), XmlElement)
					' Text that is not an integer throws, ending the parse and leaving the row
					' limit at 100 and Paged unchanged.
					If rowLimitNode IsNot Nothing Then
						If rowLimitNode.InnerText IsNot Nothing Then
							_rowLimit = System.Convert.ToInt32(rowLimitNode.InnerText)
						Else
							_rowLimit = 10
						End If
						' Paged is read as an attribute of the RowLimit element.
						_paged = GetBooleanAttributeValue(SharedValues.Node_Paged, rowLimitNode)
					End If
					viewDataNode = DirectCast(viewDocument.Item(SharedValues.Node_ViewData), XmlElement)
					If viewDataNode IsNot Nothing Then
						' InnerXml keeps the child markup but drops the ViewData element's own
						' tags.
						_viewData = viewDataNode.InnerXml
					End If
					aggregationDataNode = DirectCast(viewDocument.Item(SharedValues.Node_ViewAggregations), XmlElement)
					If aggregationDataNode IsNot Nothing Then
						_aggregationData = aggregationDataNode.InnerXml
					End If
				End If
			Catch ex As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPView, SharedValues.Mtd_UpdateProperties, ex.Message, _name)
			Finally
				viewFieldsNode = Nothing
				rowLimitNode = Nothing
			End Try
		End Sub

		''' <summary>
		''' A missing attribute gives String.Empty and not Nothing, so callers can call string
		''' methods on the result.
		''' </summary>
		Private Function GetStringAttributeValue(attributeName As String, viewDocument As XmlElement) As String
			Dim attrValue As String = String.Empty
			If viewDocument.HasAttribute(attributeName) Then
				attrValue = viewDocument.Attributes(attributeName).Value
			End If
			Return attrValue
		End Function

		Private Function GetBooleanAttributeValue(attributeName As String, viewDocument As XmlElement) As Boolean
			Dim attrValue As Boolean = False
			If viewDocument.HasAttribute(attributeName) Then
				' The match against Attr_Value_True ignores case; any other value, or a missing
				' attribute, gives False.
				attrValue = [String].Compare(viewDocument.Attributes(attributeName).Value, SharedValues.Attr_Value_True, True) = 0
			End If
			Return attrValue
		End Function
	End Class

	Partial Public Class SPViewCollection
		Inherits CollectionBase
		Implements IViewCollectRequest

		Private _url As String
		Private _listId As Guid
		Private m_DefaultView As SPView
		Private m_IsView As Boolean
		Private m_parentList As SPList

		''' <summary>
		''' This leaves the parent list Nothing, so views built by OnCollect have no parent. Their
		''' lazily loaded properties read ParentList.ParentWeb and cannot fetch a schema, so these
		''' views need the other constructor when those properties are needed.
		''' </summary>
		Public Sub New(url As String, listGuid As Guid)
			MyBase.New()
			_url = url
			_listId = listGuid
		End Sub

		Public Sub New(url As String, parentList As SPList)
			MyBase.New()
			_url = url
			_listId = parentList.ID
			m_parentList = parentList
		End Sub

		''' <summary>
		''' Turns one request result into a view. A ViewRequestResult gives a view with only its
		''' name, ID and flags, a ViewRequestResultEx gives one parsed from its XML node, and any
		''' other result adds nothing. The work is synchronous and a completed task is returned.
		''' When several views are flagged default, the last one collected becomes DefaultView.
		''' </summary>
		Public Function OnCollect(result As RequestResult) As Task Implements IViewCollectRequest.OnCollect
			Dim _view As SPView = Nothing
			If TypeOf result Is ViewRequestResult Then
				Dim requestResult As ViewRequestResult = DirectCast(result, ViewRequestResult)
				_view = New SPView(requestResult.ViewName, requestResult.ViewGuid.ToString(), requestResult.IsDefaultView, m_parentList, requestResult.IsRecursiveAll)
			ElseIf TypeOf result Is ViewRequestResultEx Then
				Dim _requestResult As ViewRequestResultEx = DirectCast(result, ViewRequestResultEx)
				_view = New SPView(_requestResult.ViewNode, m_parentList)
			End If
			If _view IsNot Nothing Then
				If _view.IsDefaultView Then
					m_DefaultView = _view
				End If
				InnerList.Add(_view)
			End If
			Return Task.FromResult(True)
		End Function

		Public ReadOnly Property ListGuid() As Guid Implements IViewCollectRequest.ListGuid
			Get
				Return _listId
			End Get
		End Property

		Public ReadOnly Property Url() As String Implements IViewCollectRequest.Url
			Get
				Return _url
			End Get
		End Property

		Default Public ReadOnly Property Item(index As Integer) As SPView
			Get
				Return DirectCast(InnerList(index), SPView)
			End Get
		End Property

		''' <summary>
		''' Matches Title case-sensitively and returns the first match, or Nothing.
		''' </summary>
		Default Public ReadOnly Property Item(viewName As String) As SPView
			Get
				Dim _view As SPView = Nothing
				For Each view As SPView In InnerList()
					If String.Equals(view.Title, viewName, StringComparison.InvariantCulture) Then
						_view = view
						Exit For
					End If
				Next
				Return _view
			End Get
		End Property

		Default Public ReadOnly Property Item(viewGuid As Guid) As SPView
			Get
				Dim view As SPView = Nothing
				For Each _view As SPView In InnerList
					If _view.ID.Equals(viewGuid) Then
						view = _view
						Exit For
					End If
				Next

				Return view
			End Get
		End Property

		''' <summary>
		''' Runs the same linear search as the Guid indexer but reports only whether a match exists.
		''' </summary>
		Public Function HasView(viewGuid As Guid) As Boolean
			Dim _hasView As Boolean = False
			For Each view As SPView In InnerList
				If view.ID.Equals(viewGuid) Then
					_hasView = True
					Exit For
				End If
			Next
			Return _hasView
		End Function

		Public ReadOnly Property DefaultView() As SPView
			Get
				Return m_DefaultView
			End Get
		End Property

		''' <summary>
		''' Matches by ID first and then by title, so a destination view with a different ID but the
		''' same title still counts as equivalent. Any exception, such as one from a Nothing
		''' sourceView, is logged and Nothing is returned.
		''' </summary>
		Public Function GetEquivalentView(sourceView As SPView) As SPView
			Dim _view As SPView = Nothing
			Dim _viewName As String = String.Empty
			Dim _viewguid As Guid = Guid.Empty
			Try
				_viewName = sourceView.Title
				_viewguid = sourceView.ID
				_view = Me(_viewguid)
				If _view Is Nothing Then
					_view = Me(_viewName)
				End If
			Catch ex As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPViewCollection, SharedValues.Mtd_GetEquivalentView, _viewName, ex.Message)
			End Try
			Return _view
		End Function

		''' <summary>
		''' Returns the source views that have no equivalent in destinationViews. The list exists
		''' before the loop, so a Nothing sourceViews is logged and an empty list is returned; a
		''' Nothing destinationViews makes each check throw, which is logged and leaves that view
		''' out.
		''' </summary>
		Public Shared Function GetUnavailableView(sourceViews As SPViewCollection, destinationViews As SPViewCollection) As List(Of SPView)
			Dim viewList As List(Of SPView) = Nothing
			Try
				viewList = New List(Of SPView)()
				For Each _view As SPView In sourceViews

					Try
						If destinationViews.GetEquivalentView(_view) Is Nothing Then
							viewList.Add(_view)
						End If
					Catch exception As Exception
						LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPViewCollection, SharedValues.Mtd_GetUnavailableView, SharedValues.ArgumentName_View, exception.Message)
					End Try
				Next
			Catch ex As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPViewCollection, SharedValues.Mtd_GetUnavailableView, ex.Message)
			End Try
			Return viewList
		End Function
	End Class

	''' <summary>
	''' Holds the SPField entries of one view; adding by name and looking up by name both match
	''' InternalName case-sensitively.
	''' </summary>
	Public Class SPViewFieldCollection
		Inherits CollectionBase

		Private _view As SPView
		Friend Sub New(view As SPView)
			_view = view
		End Sub

		''' <summary>
		''' Adds the given field as it is, without checking for duplicates or Nothing.
		''' </summary>
		Public Overloads Sub Add(field As SPField)
			InnerList.Add(field)
		End Sub

		Public Overloads Sub Add(internalName As String)
			' For families before 2007 a ModerationFlag name is stored as SharedFileIndex, which
			' matches the rename that UpdateSPView applies in OrderBy and GroupBy.
			If String.Equals(internalName, SharedValues.InternalFieldName_ModerationFlag, StringComparison.InvariantCultureIgnoreCase) AndAlso View.ParentList.ParentWeb.Version.Family < SPVersionFamily.SharePoint2007 Then
				internalName = SharedValues.InternalFieldName_SharedFileIndex
			End If
			Dim field As SPField = Nothing
			' Looks the name up in the parent list's fields and adds field.Clone() rather than the
			' list's instance. An unknown name adds nothing, and adding the same name twice adds
			' two entries.
			For Each _field As SPField In View.ParentList.Fields()
				If [String].Compare(_field.InternalName, internalName) = 0 Then
					field = _field
					Exit For
				End If
			Next
			If field IsNot Nothing Then
				InnerList.Add(field.Clone())
			End If
		End Sub

		''' <summary>
		''' ArrayList.Remove drops the first entry equal to field and does nothing when there is
		''' none.
		''' </summary>
		Public Overloads Sub Delete(field As SPField)
			InnerList.Remove(field)
		End Sub

		Public Overloads Sub Delete(internalName As String)
			Dim Field As SPField = Nothing
			For Each _field As SPField In InnerList()
				If [String].Compare(_field.InternalName, internalName) = 0 Then
					Field = _field
					Exit For
				End If
			Next
			' When no entry matches, Field is still Nothing and is passed on as it is.
			Delete(Field)
		End Sub

		Public Sub DeleteAll()
			InnerList.Clear()
		End Sub

		Public ReadOnly Property View() As SPView
			Get
				Return _view
			End Get
		End Property

		Default Public ReadOnly Property Item(index As Integer) As SPField
			Get
				Return DirectCast(InnerList(index), SPField)
			End Get
		End Property

		''' <summary>
		''' The name is used as given, without the ModerationFlag mapping that Add applies, so on
		''' pre-2007 families that name finds nothing and SharedFileIndex has to be looked up
		''' instead.
		''' </summary>
		Default Public ReadOnly Property Item(internalName As String) As SPField
			Get
				Dim _field As SPField = Nothing
				For Each column As SPField In InnerList
					If [String].Compare(column.InternalName, internalName) = 0 Then
						_field = column
						Exit For
					End If
				Next

				Return _field
			End Get
		End Property
	End Class
End Namespace
