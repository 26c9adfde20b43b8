Imports System.Xml
Imports Pelvera.DocKIT.Utilities.DocumentOptions
Imports System.Threading.Tasks

Namespace Pelvera.DocKIT.Utilities
	''' <summary>
	''' Represents a <see cref="SPView"/> object in cloud.
	''' </summary>
	Public Class SPViewInfo

		''' <summary>
		''' These four fields stay at their defaults until MountAsync has completed.
		''' </summary>
		Public Query As SPQuery
		Public ViewFields As List(Of String)
		Public RowLimit As Integer
		Public Paged As Boolean

		Private ReadOnly _title As String
		Private ReadOnly _id As Guid
		Private ReadOnly _type As String
		Private ReadOnly _url As String
		Private ReadOnly _hidden As Boolean
		Private ReadOnly _readOnly As Boolean
		Private ReadOnly _isDefaultView As Boolean
		Private ReadOnly _isPersonalView As Boolean
		Private ReadOnly _isMobileView As Boolean
		Private ReadOnly _isMobileDefaultView As Boolean
		Private ReadOnly _contentTypeId As String
		Private ReadOnly _scope As Integer
		Private ReadOnly _containingList As ISPListInfo
		Private ReadOnly _properties As XmlElement

		''' <summary>
		''' A missing attribute leaves its field at the type default: Nothing for text, Guid.Empty
		''' for Id, False for flags and 0 for Scope.
		''' </summary>
		Public Sub New(ByVal list As ISPListInfo, ByVal viewElement As XmlElement)
			_containingList = list
			_properties = viewElement

			If viewElement.HasAttribute(ViewAttributes.Title) Then
				_title = viewElement.Attributes(ViewAttributes.Title).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.Id) Then
				' New Guid throws a FormatException if the text is not a GUID.
				_id = New Guid(viewElement.Attributes(ViewAttributes.Id).Value)
			End If

			If viewElement.HasAttribute(ViewAttributes.Type) Then
				_type = viewElement.Attributes(ViewAttributes.Type).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.Url) Then
				_url = viewElement.Attributes(ViewAttributes.Url).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.Hidden) Then
				' The attribute text is converted to Boolean implicitly. Text that cannot convert
				' throws InvalidCastException.
				_hidden = viewElement.Attributes(ViewAttributes.Hidden).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.ReadOnly) Then
				_readOnly = viewElement.Attributes(ViewAttributes.ReadOnly).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.IsDefaultView) Then
				_isDefaultView = viewElement.Attributes(ViewAttributes.IsDefaultView).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.IsPersonalView) Then
				_isPersonalView = viewElement.Attributes(ViewAttributes.IsPersonalView).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.IsMobileView) Then
				_isMobileView = viewElement.Attributes(ViewAttributes.IsMobileView).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.IsMobileDefaultView) Then
				_isMobileDefaultView = viewElement.Attributes(ViewAttributes.IsMobileDefaultView).Value
			End If

			If viewElement.HasAttribute(ViewAttributes.ContentTypeId) Then
				_contentTypeId = viewElement.Attributes(ViewAttributes.ContentTypeId).Value
			End If

			' Scope codes: 0 when the attribute is absent or holds an unmatched value, 1 for the
			' default value, 2 for RecursiveAll and 3 for Recursive.
			_scope = 0 ' Default
			If viewElement.HasAttribute(ViewAttributes.Scope) Then
				Dim scopeString As String = viewElement.Attributes(ViewAttributes.Scope).Value
				If (scopeString = ViewScopeAttributes.DefaultValueOrEmpty) Then
					_scope = 1
				ElseIf (scopeString = ViewScopeAttributes.RecursiveAll) Then
					_scope = 2
				ElseIf (scopeString = ViewScopeAttributes.Recursive) Then
					_scope = 3
				End If
			End If
		End Sub

		''' <summary>
		''' Gets the SharePoint list to which this view belongs.
		''' </summary>
		Public ReadOnly Property ContainingList As ISPListInfo
			Get
				Return _containingList
			End Get
		End Property

		''' <summary>
		''' The view's element as the source gave it, with all its attributes and children.
		''' </summary>
		Public ReadOnly Property Properties As XmlElement
			Get
				Return _properties
			End Get
		End Property

		''' <summary>
		''' Gets the title of the view.
		''' </summary>
		Public ReadOnly Property Title As String
			Get
				Return _title
			End Get
		End Property

		''' <summary>
		''' Gets the view ID of the view.
		''' </summary>
		Public ReadOnly Property Id As Guid
			Get
				Return _id
			End Get
		End Property

		''' <summary>
		''' Gets the type of the view.
		''' </summary>
		Public ReadOnly Property Type As String
			Get
				Return _type
			End Get
		End Property

		''' <summary>
		''' Gets the URL of the view.
		''' </summary>
		Public ReadOnly Property Url As String
			Get
				Return _url
			End Get
		End Property

		''' <summary>
		''' Gets whether this view is hidden or not.
		''' </summary>
		Public ReadOnly Property Hidden As Boolean
			Get
				Return _hidden
			End Get
		End Property

		''' <summary>
		''' Gets the read-only property of the view.
		''' </summary>
		Public ReadOnly Property [ReadOnly] As Boolean
			Get
				Return _readOnly
			End Get
		End Property

		''' <summary>
		''' Gets whether this view is the default view.
		''' </summary>
		Public ReadOnly Property IsDefaultView As Boolean
			Get
				Return _isDefaultView
			End Get
		End Property

		''' <summary>
		''' Gets whether this view is a personal view.
		''' </summary>
		Public ReadOnly Property IsPersonalView As Boolean
			Get
				Return _isPersonalView
			End Get
		End Property

		''' <summary>
		''' Gets whether this view is mobile-friendly.
		''' </summary>
		Public ReadOnly Property IsMobileView As Boolean
			Get
				Return _isMobileView
			End Get
		End Property

		''' <summary>
		''' Gets whether this view is the default mobile-friendly view.
		''' </summary>
		Public ReadOnly Property IsMobileDefaultView As Boolean
			Get
				Return _isMobileDefaultView
			End Get
		End Property

		''' <summary>
		''' Gets the content type ID of the default content type for this view.
		''' </summary>
		Public ReadOnly Property ContentTypeId As String
			Get
				Return _contentTypeId
			End Get
		End Property

		''' <summary>
		''' Gets the scope of the view.
		''' </summary>
		Public ReadOnly Property Scope As Integer
			Get
				Return _scope
			End Get
		End Property

		''' <summary>
		''' Loads the view definition by Id, so Id must hold the real view GUID. Each call replaces
		''' Query. Paged and ViewFields change only when their nodes are present, so otherwise they
		''' keep earlier values or stay False and Nothing.
		''' </summary>
		Public Async Function MountAsync() As Task
			Dim mounter As New SoapServices.SoapListService(_containingList.Context)
			Dim viewCollectionNode As XmlNode = Await mounter.GetView(_containingList, Me.Id.ToString())
			' The XmlNode indexer returns the first child element with this name, or Nothing when
			' there is none.
			Dim viewQueryChildNode As XmlElement = viewCollectionNode(ViewsAttributes.Query)
			Query = New SPQuery()

			If viewQueryChildNode IsNot Nothing Then
				Query.Query = viewQueryChildNode.InnerXml
			Else
				Query.Query = ViewsAttributes.DefaultValueOrEmpty
			End If

			' RowLimit is 100 when the definition has no RowLimit element.
			RowLimit = 100
			Dim rowLimitChildNode As XmlElement = viewCollectionNode(ViewsAttributes.RowLimit)

			If rowLimitChildNode IsNot Nothing Then
				If rowLimitChildNode.InnerText IsNot Nothing Then
					' Empty or non-numeric text throws a FormatException. A value beyond the Int32
					' range throws an OverflowException.
					RowLimit = Convert.ToInt32(rowLimitChildNode.InnerText)
				Else
					RowLimit = 10
				End If

				If rowLimitChildNode.HasAttribute(ViewsAttributes.Paged) Then
					' The implicit string-to-Boolean conversion throws InvalidCastException on
					' text that is not a Boolean.
					Paged = rowLimitChildNode.Attributes(ViewsAttributes.Paged).Value
				End If
			End If

			Dim fieldsChildNode As XmlElement = viewCollectionNode(ViewsAttributes.ViewFields)
			If fieldsChildNode IsNot Nothing Then
				ViewFields = New List(Of String)()
				' Each child is cast to XmlElement, and each must carry the ViewAttributes.Id
				' attribute. Any other child node type fails the cast. A missing attribute fails
				' with a NullReferenceException.
				For Each fieldRefNode As XmlElement In fieldsChildNode.ChildNodes
					Dim fieldRef As String = fieldRefNode.Attributes(ViewAttributes.Id).Value
					ViewFields.Add(fieldRef)
				Next
			End If
		End Function
	End Class
End Namespace
