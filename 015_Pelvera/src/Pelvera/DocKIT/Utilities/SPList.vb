Imports System.Xml

Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.Schema

Namespace Pelvera.DocKIT.Utilities
	''' <summary>
	''' Represents a list or document library on the SharePoint site.
	''' </summary>
	Public Class SPList
		Implements IDisposable
		Implements IRemoteObject
		Implements ICopyable(Of SPList, ListCreateSchema, ListUpdateSchema)

		Private _ParentWeb As SPWeb
		''' <summary>
		''' Returns the Web where this list is contained.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ParentWeb() As SPWeb
			Get
				Return _ParentWeb
			End Get
		End Property

		''' <summary>
		''' Holds the Fields element of the last parsed schema; Nothing until a schema with that
		''' element is parsed.
		''' </summary>
		Private _fieldsXml As XmlElement
		''' <summary>
		''' Returns list schema
		''' </summary>
		''' <value>XmlElement</value>
		''' <returns>XmlElement</returns>
		''' <remarks></remarks>
		Public Overloads ReadOnly Property fieldsXml() As System.Xml.XmlElement
			Get
				Return _fieldsXml
			End Get
		End Property

		Private _Root As SPFolder = Nothing
		''' <summary>
		''' Returns the root folder of the list
		''' </summary>
		''' <returns> </returns>
		''' <remarks></remarks>
		Public ReadOnly Property Root() As SPFolder
			Get
				If _Root Is Nothing Then
					' Built once, on first access, from OriginalServerRelativeUrl, which is the
					' list's own path. ServerRelativeUrl would give the parent web path instead.
					_Root = New SPFolder(String.Empty, Me.OriginalServerRelativeUrl, Nothing, Me)
				End If
				Return _Root
			End Get
		End Property


		Dim welcomePage As String
		''' <summary>
		''' Returns the welcome page url for this list
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property WelcomePageUrl() As String
			Get
				' For versions after SP2007, every read makes a server round trip through the
				' parent web's ClientContext, and nothing is reused between calls. For SP2007 and
				' earlier, no request is made and the field's current value is returned.
				If ParentWeb.RequestManager.VersionFamily > SPFamily.SP2007 Then

					Dim _currentClientContext As Microsoft.SharePoint.Client.ClientContext = ParentWeb.ClientContext
					Dim _currentList As Microsoft.SharePoint.Client.List = _currentClientContext.Web.Lists.GetById(Me.ID)

					' Only RootFolder is requested; WelcomePage is read from it after
					' ExecuteQuery.
					_currentClientContext.Load(_currentList, Function(list) list.RootFolder)
					_currentClientContext.ExecuteQuery()

					welcomePage = _currentList.RootFolder.WelcomePage

				End If

				Return welcomePage

			End Get

		End Property

		Dim _Fields As SPFieldCollection
		''' <summary>
		''' Returns the collection of fields defined for this list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Fields() As SPFieldCollection
			Get
				' Get the collection if not initialized through constructor
				If _Fields Is Nothing Then
					' Before SP2010, the SOAP schema goes through AssignListProperties. That call
					' reassigns every list property from the schema, not just the fields.
					If ParentWeb.RequestManager.VersionFamily < SPFamily.SP2010 Then

						Dim resultListSchema As XmlElement = ParentWeb.RequestManager.Soap.GetList(ParentWeb.Url, Me.ID, Me.Title, False)
						AssignListProperties(resultListSchema) 'Assign Value in fields array

						LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", "Fields_Get", resultListSchema.OuterXml)
					Else

						Dim _fieldsXmlNode As XmlElement = ParentWeb.RequestManager.CSOM.GetListSchema(Me.ParentWeb, Me.ID.ToString())
						' Later versions rebuild only the fields and the moderation status table
						' from the CSOM result.
						assignFields(_fieldsXmlNode)
					End If
				End If
				' May be Nothing when the server returns a node without children.
				Return _Fields
			End Get
		End Property

		Dim _Views As SPViewCollection
		''' <summary>
		''' Returns the collection of views for the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Views() As SPViewCollection
			Get
				Dim viewCollection As SPViewCollection = _Views
				Try
					If viewCollection Is Nothing Then
						' The collection is cached only after the request succeeds. If the
						' request fails, the exception is logged, the unpopulated collection is
						' returned, and the next call tries again.
						viewCollection = New SPViewCollection(ParentWeb.Url, Me)
						ParentWeb.RequestManager.SendRequest(Pelvera.DocKIT.Utilities.RequestManagement.RequestType.CollectViewWithXmlResult, viewCollection, False, "")
						_Views = viewCollection
					End If
				Catch ex As Exception

					LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", "Views_Get", ex.Message)

				End Try
				Return viewCollection
			End Get
		End Property

		Private _ContentTypes As SPContentTypeCollection = Nothing
		''' <summary>
		''' Get collection of contentType avalible in list
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ContentTypes() As SPContentTypeCollection
			Get
				If _ContentTypes Is Nothing Then
					' Cached before EnsureContentTypes runs. If that throws, the caller gets the
					' exception, and later reads return the cached collection without loading
					' again until ResetContentTypes clears it.
					_ContentTypes = New SPContentTypeCollection(Me)
					_ContentTypes.EnsureContentTypes()
				End If
				Return _ContentTypes
			End Get
		End Property

		Private _CSOMList As Microsoft.SharePoint.Client.List
		''' <summary>
		''' Returns Related CSOM Object
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property CSOMList() As Microsoft.SharePoint.Client.List
			Get
				Return _CSOMList
			End Get
		End Property

		''' <summary>
		''' Requeries content types used
		''' </summary>
		''' <remarks></remarks>
		Public Sub ResetContentTypes()
			Try
				' Clearing the cache is enough; the next ContentTypes read builds and loads a new
				' collection.
				_ContentTypes = Nothing
			Catch ex As Exception

				LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", "ResetContentTypes", ex.Message)

			End Try
		End Sub

		Private _AllowDeletion As Boolean
		' Specifies whether the folder can be deleted.
		''' <summary>
		''' Returns true if the folder can be deleted; false if it cannot be deleted.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property AllowDeletion() As Boolean
			Get
				Return _AllowDeletion
			End Get
		End Property

		Private _AllowMultiResponses As Boolean
		''' <summary>
		''' return true when list has AllowMultiResponses properties value true otherwise false
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property AllowMultiResponses() As Boolean
			Get
				Return _AllowMultiResponses
			End Get
			Set(ByVal Value As Boolean)
			End Set
		End Property

		Private _ShowUser As Boolean
		''' <summary>
		''' Shows User Name on Web UI
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property ShowUser() As Boolean
			Get
				Return _ShowUser
			End Get
			Set(ByVal Value As Boolean)
			End Set
		End Property

		Private _AnonymousPermMask As Integer
		' Specifies the anonymous permissions as a bit-mask value.
		''' <summary>
		''' Returns the anonymous permissions as a bit-mask value.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property AnonymousPermMask() As Integer
			Get
				Return _AnonymousPermMask
			End Get
		End Property

		Private _Author As String
		' Specifies the developer of the solution in which the script exists.
		''' <summary>
		''' Returns the developer of the solution in which the script exists.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Author() As String
			Get
				Return _Author
			End Get
		End Property

		Private _BaseType As Integer
		' Specifies the base template for the list.
		''' <summary>
		''' Returns the base template for the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property BaseType() As Integer
			Get
				Return _BaseType
			End Get
		End Property

		Private _ModerationStatusTable As Dictionary(Of String, Integer)
		''' <summary>
		''' Collection of moderation status against it's String representation
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ModerationStatusTable() As Dictionary(Of String, Integer)
			Get
				Return _ModerationStatusTable
			End Get
		End Property

		Private _Created As DateTime
		' Specifies the date and time when the site was created.
		''' <summary>
		''' Returns the date and time when the site was created.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Created() As DateTime
			Get
				Return _Created
			End Get
		End Property

		Private _DefaultViewUrl As String
		' Specifies the URL of the default view without the server name. If there is no default view, 
		' this value is used to view the combined complete list. 
		''' <summary>
		''' Returns the URL of the default view without the server name. If there is no default view, 
		''' this value is used to view the combined complete list. 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property DefaultViewUrl() As String
			Get
				Return _DefaultViewUrl
			End Get
		End Property

		Private _Description As String
		' Specifies the description of the list.
		''' <summary>
		''' Returns the description of the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Description() As String
			Get
				Return _Description
			End Get
		End Property

		Private _Direction As String
		' Specifies the reading order of this list.
		''' <summary>
		''' Returns the reading order of this list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Direction() As String
			Get
				Return _Direction
			End Get
		End Property

		Private _DocTemplateUrl As String
		' Identical to the dtu argument. Specifies the URL of the list template used to create 
		' new pages in the current list.
		''' <summary>
		''' Returns the URL of the list template used to create new pages in the current list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property DocTemplateUrl() As String
			Get
				Return _DocTemplateUrl
			End Get
		End Property

		Private _EmailInsertsFolder As String
		' Specifies the URL of the email directory for the current list.
		''' <summary>
		''' Returns the URL of the email directory for the current list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EmailInsertsFolder() As String
			Get
				Return _EmailInsertsFolder
			End Get
		End Property

		Private _EnableAttachments As Boolean
		' Specifies whether the list supports attachments.
		''' <summary>
		''' Returns true if the list supports attachments; false if it does not.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EnableAttachments() As Boolean
			Get
				Return _EnableAttachments
			End Get
		End Property

		''' <summary>
		''' Returns true if list item from this list can have attachments; false if it cannot have attachments.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property CanItemContainAttachments() As Boolean
			Get
				' refer http://msdn.microsoft.com/en-us/library/office/microsoft.sharepoint.splist._properties.aspx
				Return Not (_BaseType = 4) And Not (_ServerTemplate = 102)
			End Get
		End Property

		Private _EnableModeration As Boolean
		' Specifies whether moderation is enabled for a list. 
		''' <summary>
		''' Returns true if moderation is enabled for a list; false if it cannot.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EnableModeration() As Boolean
			Get
				Return _EnableModeration
			End Get
		End Property

		Private _DraftVersionVisibility As DraftVisibilityType = DraftVisibilityType.Reader
		''' <summary>
		''' Specifies whether draft items are visible.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>See the DraftVisibilityType enumeration.</remarks>
		Public ReadOnly Property DraftVersionVisibility() As DraftVisibilityType
			Get
				Return _DraftVersionVisibility
			End Get
		End Property

		' Work on UTC regardless of what is set at web level
		Public Property DateTimeMetadataValueKind As DateTimeKind = DateTimeKind.Utc

		' Suppresses warnings regarding null values when the fast handler methods are used.
		Dim _SuppressWarningForEmptyValue As Boolean = True
		Public Property SuppressWarningForEmptyValue As Boolean
			Get
				Return _SuppressWarningForEmptyValue
			End Get
			Set(value As Boolean)
				_SuppressWarningForEmptyValue = value
			End Set
		End Property

		Private _EnableVersioning As Boolean
		' Specifies whether versioning is enabled for the list.
		''' <summary>
		''' Returns true if versioning is enabled for the list; false it versioning is not enabled.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EnableVersioning() As Boolean
			Get
				Return _EnableVersioning
			End Get
		End Property


		Private _EntityName As String
		''' <summary>
		''' Gets value of Enity name for the External List.
		''' </summary>
		Public ReadOnly Property EntityName() As String
			Get
				Return _EntityName
			End Get
		End Property

		Private _EnableMinorVersion As Boolean
		' Specifies whether minor versions are enabled for the list.
		''' <summary>
		''' Returns true if it enable to set major and minor version for the list; false it can't be set major and minor versions.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EnableMinorVersion() As Boolean
			Get
				Return _EnableMinorVersion
			End Get
		End Property

		Private _MajorVersionLimit As Integer
		' Specifies whether major version limit is set for the list.
		''' <summary>
		''' Returns number of major versions allowed; 0 is returned if no limit exists
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property MajorVersionLimit() As Integer
			Get
				Return _MajorVersionLimit
			End Get
		End Property

		Private _MajorWithMinorVersionsLimit As Integer
		''' <summary>
		''' Returns number of major versions that can have minor versions; 0 is returned if no limit exists
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property MajorWithMinorVersionsLimit() As Integer
			Get
				Return _MajorWithMinorVersionsLimit
			End Get
		End Property

		Private _EnablePeopleSelector As Boolean
		' Specifies whether people can use the people picker control during new item insertion
		' and item update.
		''' <summary>
		''' Returns true if people can use the people picker control during new item insertion
		''' and item update; false if not.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EnablePeopleSelector() As Boolean
			Get
				Return _EnablePeopleSelector
			End Get
		End Property

		Private _EnableFolderCreation As Boolean
		' Specifies whether a folder can be created.
		''' <summary>
		''' Returns true if a folder can be created; false if it cannot be created.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EnableFolderCreation() As Boolean
			Get
				Return _EnableFolderCreation
			End Get
		End Property

		Private _ExcludeFromOfflineClient As Boolean
		' Specifies whether the list will be available for synchronization with an 
		' offline client, such as Microsoft Outlook 2003.
		''' <summary>
		''' Returns true if the list will be available for synchronization with an 
		''' offline client such as Microsoft Outlook 2003; false if it will not be
		''' available for synchronization with such a client.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ExcludeFromOfflineClient() As Boolean
			Get
				Return _ExcludeFromOfflineClient
			End Get
		End Property

		Private _SendToLocationUrl As String
		' Specifies the location that a list item is sent.
		''' <summary>
		''' Returns the location that a list item is sent.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property SendToLocationUrl() As String
			Get
				Return _SendToLocationUrl
			End Get
		End Property

		Private _OnQuickLaunch As Boolean = True
		' Specifies whether the list appears on the quick launch bar. 
		''' <summary>
		''' Returns true if the item appears on the quick launch bar; false it does not appear 
		''' on the quick launch bar.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property OnQuickLaunch() As Boolean
			Get
				Return _OnQuickLaunch
			End Get
		End Property

		Private _AllowContentTypes As Boolean = False
		''' <summary>
		''' Returns true if a content type can be added; false if a content type cannot be added
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property AllowContentTypes() As Boolean
			Get
				Return _AllowContentTypes
			End Get
		End Property

		Private _EventSinkAssembly As String
		' Specifies the assembly name of the event handlers assembly.
		''' <summary>
		''' Returns the assembly name of the event handlers assembly.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EventSinkAssembly() As String
			Get
				Return _EventSinkAssembly
			End Get
		End Property

		Private _EventSinkClass As String
		' Specifies the class of the event handlers assembly.
		''' <summary>
		''' Returns the class of the event handlers assembly.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EventSinkClass() As String
			Get
				Return _EventSinkClass
			End Get
		End Property

		Private _EventSinkData As String
		' Specifies the additional XML information required by this specific event handlers assembly.
		''' <summary>
		''' Returns the additional XML information required by this specific event handlers assembly.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property EventSinkData() As String
			Get
				Return _EventSinkData
			End Get
		End Property

		Private _RequireCheckOut As Boolean
		' Specifies whether a user must check out the content for the list.
		''' <summary>
		''' Returns true if the user must check out the content for the list; otherwise, it returns false.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property RequireCheckOut() As Boolean
			Get
				Return _RequireCheckOut
			End Get
		End Property

		Private _Flags As Integer
		' Specifies additional options for the list.
		''' <summary>
		''' Returns additional options for the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Flags() As Integer
			Get
				Return _Flags
			End Get
		End Property

		Private _IsHidden As Boolean
		' Specifies whether the list is hidden.
		''' <summary>
		''' Returns true if the list is hidden; false if it is visible.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property IsHidden() As Boolean
			Get
				Return _IsHidden
			End Get
		End Property

		Private _ID As Guid
		' Specifies the GUID of the list.
		''' <summary>
		''' Returns the GUID of the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ID() As Guid
			Get
				Return _ID
			End Get
		End Property

		Private _ImageUrl As String
		' Specifies the browser-based URL identifying this list.
		''' <summary>
		''' Returns the browser-based URL identifying this list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ImageUrl() As String
			Get
				Return _ImageUrl
			End Get
		End Property

		Private _ItemCount As Integer
		' Specifies the number of list items in the folder.
		''' <summary>
		''' Returns the number of list items in the folder.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ItemCount() As Integer
			Get
				Return _ItemCount
			End Get
		End Property

		Private _MaxItemsPerThrottledOperation As Integer
		''' <summary>
		''' Specifies the default maximum number of items that database operations can process at one time
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property MaxItemsPerThrottledOperation() As Integer
			Get
				Return _MaxItemsPerThrottledOperation
			End Get
		End Property

		Private _LastDeleted As DateTime
		' Specifies the last time when a list item was deleted in the folder.
		''' <summary>
		''' Returns the last time when a list item was deleted in the folder.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property LastDeleted() As DateTime
			Get
				Return _LastDeleted
			End Get
		End Property

		Private _Modified As DateTime
		' Specifies the last time when the object was modified. SharePoint Foundation does not 
		' update the object's last modified time as a result of adding, deleting, or modifying the 
		' object's child objects, such as attachments.
		''' <summary>
		''' Returns the last time when the object was modified. Microsoft Windows SharePoint Services 2003 
		''' does not update the object's last modified time as a result of adding, deleting, or 
		''' modifying the object's child objects, such as attachments.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Modified() As DateTime
			Get
				' Fetch the last modified date through the getListMetadata CSOM method for SP2010 and later
				If ParentWeb.Version.Family > SPFamily.SP2007 Then
					' Refresh List properties and get the last modified date 
					ParentWeb.RequestManager.CSOM.CollectListMetadata(ParentWeb, Me.ID, _AllowContentTypes, _OnQuickLaunch, _Modified)
				Else
					' Every read makes a request. For SP2007 and earlier the list is found by
					' Title, not ID, and when the call returns Nothing the previous _Modified
					' value is returned.
					Dim sp2007List As SiteDataManagement._sListMetadata = ParentWeb.RequestManager.Soap.GetListMetadata(ParentWeb.Url, Me.Title)
					If sp2007List IsNot Nothing Then
						_Modified = sp2007List.LastModified
					End If
				End If
				Return _Modified
			End Get
		End Property

		Private _MultipleDataList As Boolean
		' Specifies whether the Web front-end should render the list as multiple datalists (one for 
		' each item) or a single one.
		''' <summary>
		''' Returns true if the Web front-end should render the list as multiple datalists 
		''' (one for each item); false if render the list as a single datalist.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property MultipleDataList() As Boolean
			Get
				Return _MultipleDataList
			End Get
		End Property

		Private _Name As String
		' Specifies the name of the list.
		''' <summary>
		''' Returns the name of the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Name() As String
			Get
				Return _Name
			End Get
		End Property

		Private _Ordered As Boolean
		' Specifies whether the folder is ordered.
		''' <summary>
		''' Returns true if the folder is ordered; false it is not ordered.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Ordered() As Boolean
			Get
				Return _Ordered
			End Get
		End Property

		Private _ReadSecurity As Integer
		' Specifies whether the permissions of the user who created the document take precedence.
		''' <summary>
		''' Returns true if the permissions of the user who created the document take precedence;
		''' false if not.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ReadSecurity() As Integer
			Get
				Return _ReadSecurity
			End Get
		End Property

		' Url of the root folder, used to derive the server relative url when no default view exists
		Private _RootFolderUrl As String

		''' <summary>
		''' Returns whether the list has a unique role assignment.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function HasUniqueRoleAssignment() As Boolean
			' Stays False when neither branch runs.
			Dim inheritedSecurity As Boolean = False

			' Consider the 2010 list permission inheritance status.
			If Me.ParentWeb.Version.Family >= SPFamily.SP2010 Then
				inheritedSecurity = Not Me.ParentWeb.RequestManager.CSOM.HasListUniquePermissions(Me.ParentWeb, Me.ID)
			Else

				If Me.ParentWeb.Version.Family <= SPFamily.SP2007 Then
					' For SP2007 and earlier the SOAP InheritedSecurity flag is negated, so True means the
					' list does not inherit. The SP2010-and-later branch returns the CSOM result
					' as it is.
					inheritedSecurity = Not Me.ParentWeb.RequestManager.Soap.GetListMetadata(Me.ParentWeb.Url, Me.Title).InheritedSecurity
				End If
			End If
			Return inheritedSecurity
		End Function

		Private _ServerTemplate As Integer
		' Specifies the type of list in the SharePoint site.
		''' <summary>
		''' Returns the type of list in the SharePoint site.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ServerTemplate() As Integer
			Get
				Return _ServerTemplate
			End Get
		End Property

		Private _ThumbnailSize As Integer
		' Specifies the size in bytes of the thumbnail image recorded. This mechanism creates
		' an image that is scaled down proportionally if needed and centered to fill the requested
		' dimensions.
		''' <summary>
		''' Returns the size in bytes of the thumbnail image recorded. This mechanism creates
		''' an image that is scaled down proportionally if needed and centered to fill the 
		''' requested dimensions.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ThumbnailSize() As Integer
			Get
				Return _ThumbnailSize
			End Get
		End Property

		Private _ClientContext As Microsoft.SharePoint.Client.ClientContext
		''' <summary>
		''' Gets the platform specific ClientContext object
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public ReadOnly Property ClientContext As Microsoft.SharePoint.Client.ClientContext
			Get
				Return _ClientContext
			End Get

		End Property

		Private _Title As String
		' Specifies the display name of the object.
		''' <summary>
		''' Returns the display name of the object.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Title() As String
			Get
				Return _Title
			End Get
		End Property

		Private _Version As Integer
		' Specifies the version of Windows SharePoint Services that last updated the object.
		''' <summary>
		''' Returns the version of Windows SharePoint Services that last updated the object.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Version() As Integer
			Get
				Return _Version
			End Get
		End Property

		Private _WebImageHeight As Integer
		' Specifies the height in pixels of the thumbnail image.
		''' <summary>
		''' Returns the height in pixels of the thumbnail image.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property WebImageHeight() As Integer
			Get
				Return _WebImageHeight
			End Get
		End Property

		Private _WebImageWidth As Integer
		' Specifies the width in pixels of the thumbnail image.
		''' <summary>
		''' Returns the width in pixels of the thumbnail image.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property WebImageWidth() As Integer
			Get
				Return _WebImageWidth
			End Get
		End Property

		Private _WriteSecurity As Integer
		' Specifies whether a user needs to present information that identifies the person making 
		' changes to a list or document.
		' 0=None, 1=Write,2=Presentsidentity. If the WriteSecurity property is set to 1, 
		' a warning is displayed that identifies the user making the change. If it is set to 0, the 
		' warning is not displayed.
		''' <summary>
		''' Returns whether a user needs to present information that identifies the person making 
		''' changes to a list or document. 0=None, 1=Write.2=Presentsidentity.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property WriteSecurity() As Integer
			Get
				Return _WriteSecurity
			End Get
		End Property

		Private _WebFullUrl As String
		' Specifies a string containing the URL to the parent Web.
		''' <summary>
		''' Returns a string containing the URL to the Site containing List.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property WebFullUrl() As String
			Get
				Return _WebFullUrl
			End Get
		End Property

		Private _Locale As Integer
		' Specifies the LCID value of the list.
		''' <summary>
		''' Returns the LCID value of the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Locale() As Integer
			Get
				Return _Locale
			End Get
		End Property

		Private _Language As Integer
		' Specifies the language of the list.
		''' <summary>
		''' Returns the language of the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Language() As Integer
			Get
				Return _Language
			End Get
		End Property

		Private _TimeZone As Integer
		' Specifies the LCID value for the time zone for the list.
		''' <summary>
		''' Returns the LCID value for the time zone for the list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property TimeZone() As Integer
			Get
				Return _TimeZone
			End Get
		End Property

		Private _CalendarType As Int16 = 1
		' Specifies the type of calendar used for this list. 

		''' <summary>
		''' Returns the type of calendar used for this list. 
		''' </summary> 
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property CalendarType() As Int16
			Get
				Return _CalendarType
			End Get
		End Property

		Private _TimeFormat As Boolean = False
		' Specifies the time format.
		''' <summary>
		''' Returns the time format.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property TimeFormat() As Boolean
			Get
				Return _TimeFormat
			End Get
		End Property

		Private _ServerRelativeUrl As String
		Public ReadOnly Property ServerRelativeUrl() As String
			Get
				Return _ServerRelativeUrl
			End Get
		End Property
		Private _OriginalServerRelativeUrl As String
		Public ReadOnly Property OriginalServerRelativeUrl() As String
			Get
				Return _OriginalServerRelativeUrl
			End Get
		End Property
		Private _absoluteUrl As String
		Public ReadOnly Property AbsoluteUrl() As String
			Get
				Return _absoluteUrl
			End Get
		End Property
		Private _DateMask As String = CommonConstants.EmptyString
		''' <summary>
		''' Date mask of date time column
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property DateMask() As String
			Get
				Return _DateMask
			End Get
			Set(ByVal Value As String)
				_DateMask = Value
			End Set
		End Property

		Private _TimeMask As String = CommonConstants.EmptyString
		''' <summary>
		''' Time Mask of date time field
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property TimeMask() As String
			Get
				Return _TimeMask
			End Get
			Set(ByVal Value As String)
				_TimeMask = Value
			End Set
		End Property

		Private _UserValueType As UserIDQueryType = UserIDQueryType.Automatic
		Public Property UserValueType() As UserIDQueryType
			Get
				Return _UserValueType
			End Get
			Set(value As UserIDQueryType)
				_UserValueType = value
			End Set
		End Property

		' Controls the number of results returned by the server call for TaxonomyFields
		Private _NumOfTaxonomyFieldCollectionItems As Integer = 100
		''' <summary>
		''' The setter stores any value as given, with no range check.
		''' </summary>
		Public Property MaxTaxonomyCollectionResultSize() As Integer
			Get
				Return _NumOfTaxonomyFieldCollectionItems
			End Get
			Set(ByVal value As Integer)
				_NumOfTaxonomyFieldCollectionItems = value
			End Set
		End Property

		' Holds folder URL and ID
		Dim _FolderIDCollection As Dictionary(Of String, String) = New Dictionary(Of String, String)
		''' <summary>
		''' The setter swaps the whole dictionary, so references taken earlier still point to the
		''' old one. Keys use the default comparer, so URL lookups are case-sensitive.
		''' </summary>
		Public Property FolderIDCollection() As Dictionary(Of String, String)
			Get
				Return _FolderIDCollection
			End Get
			Set(value As Dictionary(Of String, String))
				_FolderIDCollection = value
			End Set
		End Property

		Private _IsDropOffLibrary As Boolean = False
		Public Property IsDropOffLibrary() As Boolean
			Get
				Return _IsDropOffLibrary
			End Get
			Set(value As Boolean)
				_IsDropOffLibrary = value
			End Set
		End Property

		' Provision to get effective base permission
		Private EffectivePermission As Microsoft.SharePoint.Client.BasePermissions
		Public ReadOnly Property EffectiveBasePermissions As Microsoft.SharePoint.Client.BasePermissions
			Get
				Return EffectivePermission
			End Get
		End Property

		Private _ValidationMessage As String
		''' <summary>
		''' Specifies the user message provided for the validation.
		''' </summary>
		Public ReadOnly Property ValidationMessage() As String
			Get
				Return _ValidationMessage
			End Get
		End Property
		' Specifies whether to load child item's metadata.
		Private _LoadSubItemsMetadata As Boolean = False

		Public Property IsLoadSubItemsMetadata As Boolean
			Get
				Return _LoadSubItemsMetadata
			End Get
			Set(value As Boolean)
				_LoadSubItemsMetadata = value
			End Set
		End Property

		' Sets all the member variables to empty/nothing.
		Private Sub ResetAllVariables()
			' Fields not listed here keep their declared initial values, among them the version
			' limits, the moderation status table, OriginalServerRelativeUrl, AbsoluteUrl,
			' CalendarType and OnQuickLaunch.
			_fieldsXml = Nothing
			_AllowDeletion = False
			_AllowMultiResponses = False
			' Nothing assigned to a value type gives its default: 0 for Integer, False for
			' Boolean, DateTime.MinValue for DateTime.
			_AnonymousPermMask = Nothing
			_Author = String.Empty
			_BaseType = Nothing
			_EnablePeopleSelector = False
			_EnableFolderCreation = False
			_ExcludeFromOfflineClient = False
			_SendToLocationUrl = String.Empty
			_Created = Nothing
			_DefaultViewUrl = String.Empty
			_Description = String.Empty
			_Direction = String.Empty
			_DocTemplateUrl = String.Empty
			_EmailInsertsFolder = String.Empty
			_EnableAttachments = Nothing
			_EnableModeration = Nothing
			_EnableVersioning = False
			_EnableMinorVersion = False
			_EventSinkAssembly = String.Empty
			_RequireCheckOut = Nothing
			_EventSinkClass = String.Empty
			_EventSinkData = String.Empty
			_Flags = Nothing
			_IsHidden = Nothing
			_ID = Guid.Empty
			_ImageUrl = String.Empty
			_ItemCount = Nothing
			' Same default that AssignListProperties uses when the attribute is missing or not a
			' number.
			_MaxItemsPerThrottledOperation = 5000
			_LastDeleted = Nothing
			_Modified = Nothing
			_MultipleDataList = Nothing
			_Name = String.Empty
			_Ordered = Nothing
			_ReadSecurity = Nothing
			_RootFolderUrl = String.Empty
			_ServerTemplate = Nothing
			_ShowUser = False
			_ThumbnailSize = Nothing
			_Title = String.Empty
			_Version = Nothing
			_WebImageHeight = Nothing
			_WebImageWidth = Nothing
			_WriteSecurity = Nothing
			_WebFullUrl = CommonConstants.Slash
			' Locale, language and time zone keep these values when the schema has no locale
			' element.
			_Locale = 1033
			_Language = 1033
			_TimeZone = -330
			' A slash is what the URL helpers treat as a root-level web.
			_ServerRelativeUrl = CommonConstants.Slash
			_EntityName = String.Empty

		End Sub

		''' <summary>
		''' Gets the folder with the specified URL.
		''' </summary>
		''' <param name="url">Server-relative or absolute URL of the folder to retrieve</param>
		''' <returns>Folder object or null if the folder does not exist</returns>
		Public Overloads Function GetFolder(ByVal url As String) As SPFolder
			Dim SiteRelativeUrl As String = url
			If SiteRelativeUrl.StartsWith(Me.ParentWeb.Url, StringComparison.InvariantCultureIgnoreCase) Then
				SiteRelativeUrl = SiteRelativeUrl.Substring(Me.ParentWeb.Url.Length)
				' A slash means a root-level web, where the cut remainder is already
				' server-relative.
				If (Me.ServerRelativeUrl <> CommonConstants.Slash) Then
					SiteRelativeUrl = Me.ServerRelativeUrl + SiteRelativeUrl
				End If
			End If

			' The name is the text after the last slash, "F1" in the example above. With no slash
			' it is the whole string; with a trailing slash it is empty.
			Dim folderName As String = SiteRelativeUrl.Substring(SiteRelativeUrl.LastIndexOf(CommonConstants.Slash) + 1)

			' No server call and no existence check happen here, so a new SPFolder is always
			' returned, never Nothing.
			Return GetFastFolder(folderName, SiteRelativeUrl)

		End Function

		''' <summary>
		''' Gets the fast folder with the specified URL.
		''' </summary>
		''' <param name="folderName">Name of the folder</param>
		''' <param name="siteRelativeUrl">URL (site-relative) of the folder to retrieve</param>
		''' <returns>Folder object</returns>
		Public Overloads Function GetFastFolder(ByVal folderName As String, ByVal siteRelativeUrl As String) As SPFolder
			' Only builds the wrapper; nothing is fetched here.
			Return New SPFolder(folderName, siteRelativeUrl, Nothing, Me)
		End Function

		''' <summary>
		''' Gets the item with the specified URL
		''' </summary>
		''' <param name="url">Server relative or absolute URL of the item to retrieve</param>
		''' <returns>ListItem object or null if the item does not exist</returns>
		Public Overloads Function GetItem(ByVal url As String) As SPListItem
			' Same URL rules as GetFolder, and likewise always a new object.
			Dim SiteRelativeUrl As String = url
			If SiteRelativeUrl.StartsWith(Me.ParentWeb.Url, StringComparison.InvariantCultureIgnoreCase) Then
				SiteRelativeUrl = SiteRelativeUrl.Substring(Me.ParentWeb.Url.Length)
				If (Me.ServerRelativeUrl <> CommonConstants.Slash) Then
					SiteRelativeUrl = Me.ServerRelativeUrl + SiteRelativeUrl
				End If
			End If

			Dim itemName As String = SiteRelativeUrl.Substring(SiteRelativeUrl.LastIndexOf(CommonConstants.Slash) + 1)

			Return GetFastItem(itemName, SiteRelativeUrl)
		End Function

		''' <summary>
		''' Gets the file with the specified URL
		''' </summary>
		''' <param name="url">Server relative or absolute URL of the file to retrieve</param>
		''' <returns></returns>
		Public Overloads Function GetFile(ByVal url As String) As SPFile
			' Same URL rules as GetFolder; always returns a new SPFile.
			Dim SiteRelativeUrl As String = url

			If SiteRelativeUrl.StartsWith(Me.ParentWeb.Url, StringComparison.InvariantCultureIgnoreCase) Then
				SiteRelativeUrl = SiteRelativeUrl.Substring(Me.ParentWeb.Url.Length)
				If (Me.ServerRelativeUrl <> CommonConstants.Slash) Then
					SiteRelativeUrl = Me.ServerRelativeUrl + SiteRelativeUrl
				End If
			End If

			Dim fileName As String = SiteRelativeUrl.Substring(SiteRelativeUrl.LastIndexOf(CommonConstants.Slash) + 1)

			Return GetFastFile(fileName, SiteRelativeUrl)
		End Function

		''' <summary>
		''' Gets the fast file with the specified URL.
		''' </summary>
		''' <param name="fileName">Name of the file</param>
		''' <param name="siteRelativeUrl">URL (site-relative) of the file to retrieve</param>
		''' <returns>File object</returns>
		Public Overloads Function GetFastFile(ByVal fileName As String, ByVal siteRelativeUrl As String) As SPFile
			Return New SPFile(fileName, siteRelativeUrl, Nothing, Me)
		End Function

		''' <summary>
		''' Gets the item with the specified XmlElement
		''' </summary>
		''' <param name="itemNode">XmlElement</param>
		''' <returns></returns>
		Public Overloads Function GetItem(itemNode As XmlElement) As SPListItem
			Return New SPListItem(itemNode, Nothing, Me)
		End Function

		''' <summary>
		''' Gets the item with the specified URL. 
		''' </summary>
		''' <param name="itemName"></param>
		''' <param name="siteRelativeUrl"></param>
		''' <param name="itemId"></param>
		''' <returns></returns>
		Public Overloads Function GetFastItem(ByVal itemName As String, ByVal siteRelativeUrl As String, Optional itemId As Integer = 0) As SPListItem
			'Overloading function to get SPListItem using its ID to retrieve data from sharepoint 
			'to reduce number of call to server
			Return New SPListItem(itemName, siteRelativeUrl, itemId, Nothing, Me)
		End Function

		''' <summary>
		''' Returns list item with specified values
		''' </summary>
		''' <param name="itemName"></param>
		''' <param name="siteRelativeUrl"></param>
		''' <param name="fieldValuesText"></param>
		''' <param name="fieldValues"></param>
		''' <param name="itemId"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overloads Function GetFastItem(ByVal itemName As String, ByVal siteRelativeUrl As String, ByVal fieldValuesText As Dictionary(Of String, String), ByVal fieldValues As Dictionary(Of String, Object), Optional itemId As Integer = 0) As SPListItem
			'Overloading function to get SPListItem using its ID to retrieve data from sharepoint 
			'to reduce number of call to server
			Return New SPListItem(itemName, siteRelativeUrl, itemId, fieldValuesText, fieldValues, Nothing, Me)

		End Function

		''' <summary>
		''' Seek Yes/No on given String
		''' </summary>
		''' <param name="attributeName"></param>
		''' <param name="objectNode"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Function GetBooleanAttribute(ByVal attributeName As String, ByVal objectNode As XmlElement) As Boolean
			Dim result As Boolean = Nothing
			' A missing attribute gives False; only a value equal to CommonConstants.BooleanTrue,
			' ignoring case, gives True.
			If objectNode.HasAttribute(attributeName) Then
				result = (String.Compare(objectNode.Attributes(attributeName).Value, CommonConstants.BooleanTrue, True) = 0)
			End If
			Return result

		End Function

		''' <summary>
		''' Returns the Approval status of the list item
		''' </summary>
		''' <param name="approvalStatus"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetApprovalStatusText(ByVal approvalStatus As Integer) As String
			' Maps a moderation status code to text. With a table from the schema, the key whose
			' value equals the code is used. Codes 0 to 4 without an entry fall back to the text
			' for 2, and then to an empty string. Other codes come back as their decimal text.
			' Example: with table {"Approved":0, "Pending":2}, code 1 gives "Pending" and code 7
			' gives "7".
			Dim moderationStatusText As String
			If ModerationStatusTable IsNot Nothing Then
				Select Case approvalStatus

					Case 0
						' IIf evaluates every argument, so each lookup runs even when its result
						' is unused. These lookups do not throw, because FirstOrDefault over
						' KeyValuePair items returns a default pair whose Key is Nothing.
						moderationStatusText = CStr(IIf(Me.ModerationStatusTable.ContainsValue(0), _
							(From keyVS In Me.ModerationStatusTable Where keyVS.Value = 0).FirstOrDefault().Key, _
							IIf(Me.ModerationStatusTable.ContainsValue(2), (From keyVS In Me.ModerationStatusTable Where keyVS.Value = 2).FirstOrDefault().Key, String.Empty)))

					Case 1
						moderationStatusText = CStr(IIf(Me.ModerationStatusTable.ContainsValue(1), _
							(From keyVS In Me.ModerationStatusTable Where keyVS.Value = 1).FirstOrDefault().Key, _
							IIf(Me.ModerationStatusTable.ContainsValue(2), (From keyVS In Me.ModerationStatusTable Where keyVS.Value = 2).FirstOrDefault().Key, String.Empty)))

					Case 2
						moderationStatusText = CStr(IIf(Me.ModerationStatusTable.ContainsValue(2), _
							(From keyVS In Me.ModerationStatusTable Where keyVS.Value = 2).FirstOrDefault().Key, _
							IIf(Me.ModerationStatusTable.ContainsValue(2), (From keyVS In Me.ModerationStatusTable Where keyVS.Value = 2).FirstOrDefault().Key, String.Empty)))

					Case 3
						moderationStatusText = CStr(IIf(Me.ModerationStatusTable.ContainsValue(3), _
							(From keyVS In Me.ModerationStatusTable Where keyVS.Value = 3).FirstOrDefault().Key, _
							IIf(Me.ModerationStatusTable.ContainsValue(2), (From keyVS In Me.ModerationStatusTable Where keyVS.Value = 2).FirstOrDefault().Key, String.Empty)))

					Case 4
						moderationStatusText = CStr(IIf(Me.ModerationStatusTable.ContainsValue(4), _
							(From keyVS In Me.ModerationStatusTable Where keyVS.Value = 4).FirstOrDefault().Key, _
							IIf(Me.ModerationStatusTable.ContainsValue(2), (From keyVS In Me.ModerationStatusTable Where keyVS.Value = 2).FirstOrDefault().Key, String.Empty)))

					Case Else
						moderationStatusText = CStr(approvalStatus)

				End Select
			Else
				' With no table (no moderation status field was parsed), fixed key names are
				' returned instead of text from the list.
				Select Case approvalStatus

					Case 0
						moderationStatusText = "ModerationStatusText_Approved"

					Case 1
						moderationStatusText = "ModerationStatusText_Rejected"

					Case 2
						moderationStatusText = "ModerationStatusText_Pending"

					Case 3
						moderationStatusText = "ModerationStatusText_Scheduled"

					Case 4
						moderationStatusText = "ModerationStatusText_Draft"

					Case Else
						moderationStatusText = CStr(approvalStatus)

				End Select
			End If

			Return moderationStatusText
		End Function

		''' <summary>
		''' Seek Integer value from XmlElement
		''' </summary>
		''' <param name="attributeName"></param>
		''' <param name="objectNode"></param>
		''' <param name="defaultValue"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Function GetIntegerAttribute(ByVal attributeName As String, _
		ByVal objectNode As XmlElement, _
		Optional ByVal defaultValue As Integer = Nothing) As Integer

			Dim intString As String = String.Empty
			Dim result As Integer = defaultValue
			If objectNode.HasAttribute(attributeName) Then
				' TryParse writes 0 into result when it fails, so the default has to be restored.
				' A missing attribute also gives the default, which is 0 unless one is passed.
				If Not Integer.TryParse(objectNode.Attributes(attributeName).Value, result) Then
					result = defaultValue
				End If
			End If
			Return result
		End Function

		''' <summary>
		''' Seek String from XmlElement
		''' </summary>
		''' <param name="attributeName"></param>
		''' <param name="objectNode"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Function GetStringAttribute(ByVal attributeName As String, ByVal objectNode As XmlElement) As String
			' Never returns Nothing: a missing attribute gives an empty string.
			Dim result As String = String.Empty
			If objectNode.HasAttribute(attributeName) Then
				result = objectNode.Attributes(attributeName).Value
			End If
			Return result

		End Function

		''' <summary>
		''' Assigning XmlElement values to  class member
		''' </summary>
		''' <param name="objectNode"></param>
		''' <remarks></remarks>
		Private Sub assignFields(ByVal objectNode As XmlNode)
			' helper variable to store the current Field object
			Dim field As SPField

			Dim fieldNode As XmlNode
			' A node without children leaves _Fields as it was, which is Nothing on first use, so
			' the Fields getter repeats the request on the next access.
			If objectNode.ChildNodes.Count > 0 Then
				fieldNode = objectNode.Item("Fields")
				_Fields = New SPFieldCollection(Me)
				field = Nothing

				Try
					If fieldNode IsNot Nothing Then
						_fieldsXml = DirectCast(fieldNode, XmlElement)

					End If
				Catch ex As Exception

					LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", "Fields_Get", CommonConstants.ERR_LIST_BUILD_SCHEMA_FAIL, ex.Message)
				End Try
				' Loop and add field definitions to the collection
				For Each item As XmlElement In fieldNode.ChildNodes
					' Each field is parsed in its own Try, so one malformed field is logged with
					' its XML and skipped while the rest are still added.
					Try
						field = New SPField(Me, item, DirectCast(objectNode, XmlElement))

						' adds the field object to collection
						_Fields.Add(field)

						' Populate the Moderation status table.
						If field.InternalName = ModerationStatusFieldName Then
							' The table is rebuilt for every field with the moderation status
							' name; if there are several, the last one wins.
							_ModerationStatusTable = New Dictionary(Of String, Integer)
							Try
								For Each value As XmlElement In item.Item(SiteDataConstants.CHOICE_ELEMENT).ChildNodes

									Dim _value As String = value.InnerText.Trim()
									' The key is the integer before the first
									' CommonConstants.Hyphen. Text without it makes IndexOf return
									' -1 and Substring throw, which stops the loop and keeps the
									' entries added so far.
									Dim _validStatusKey As Integer = Convert.ToInt32(_value.Substring(0, _value.IndexOf(CommonConstants.Hyphen)))
									Dim _validStatus As String = SPFile.TrimTaggedID(_value)
									' Dictionary.Add throws on a repeated status text, which also
									' stops the loop with the earlier entries kept.
									_ModerationStatusTable.Add(_validStatus, _validStatusKey)
								Next value

							Catch ex As Exception

								LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", ERR_FIELD_BUILD_SCHEMA_FAIL, ex.Message)
							End Try
						End If

					Catch ex As Exception

						LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", CommonConstants.ERR_FIELD_BUILD_SCHEMA_FAIL, ex.Message, item.OuterXml)
					End Try
				Next item
			End If

		End Sub

		''' <summary>
		''' Assigning XmlElement values to  class member
		''' </summary>
		''' <param name="objectNode"></param>
		''' <remarks></remarks>
		Private Sub AssignListProperties(ByVal objectNode As XmlElement)

			' Windows SharePoint Services object model properties

			_AllowDeletion = GetBooleanAttribute("AllowDeletion", objectNode)
			_AllowMultiResponses = GetBooleanAttribute("AllowMultiResponses", objectNode)

			_AnonymousPermMask = GetIntegerAttribute("AnonymousPermMask", objectNode)
			_Author = GetStringAttribute("Author", objectNode)
			_BaseType = GetIntegerAttribute(CommonConstants.BaseType, objectNode)

			' Created, LastDeleted and Modified are not read from the schema; they take the local
			' time of parsing.
			_Created = DateTime.Now
			_DefaultViewUrl = GetStringAttribute("DefaultViewUrl", objectNode)
			_Description = GetStringAttribute(CommonConstants.Description, objectNode)
			_Direction = GetStringAttribute("Direction", objectNode)
			_DocTemplateUrl = GetStringAttribute("DocTemplateUrl", objectNode)
			_EmailInsertsFolder = GetStringAttribute("EmailInsertsFolder", objectNode)
			_EnableAttachments = GetBooleanAttribute("EnableAttachments", objectNode)
			_EnableModeration = GetBooleanAttribute("EnableModeration", objectNode)
			_EnableVersioning = GetBooleanAttribute("EnableVersioning", objectNode)
			_EnableMinorVersion = GetBooleanAttribute("EnableMinorVersions", objectNode)
			_MajorVersionLimit = GetIntegerAttribute(CommonConstants.EnableVersionCount, objectNode)
			_MajorWithMinorVersionsLimit = GetIntegerAttribute(EnableMinorVersionCount, objectNode)
			_EventSinkAssembly = GetStringAttribute("EventSinkAssembly", objectNode)
			_RequireCheckOut = GetBooleanAttribute("ForceCheckout", objectNode)
			_EnablePeopleSelector = GetBooleanAttribute(CommonConstants.EnablePeopleSelector, objectNode)
			_EnableFolderCreation = GetBooleanAttribute(CommonConstants.EnableFolderCreation, objectNode)
			_ExcludeFromOfflineClient = GetBooleanAttribute(CommonConstants.ExcludeFromOfflineClient, objectNode)
			_SendToLocationUrl = GetStringAttribute(CommonConstants.SendToLocationUrl, objectNode)
			_EventSinkClass = GetStringAttribute("EventSinkClass", objectNode)
			_EventSinkData = GetStringAttribute("EventSinkData", objectNode)
			_Flags = GetIntegerAttribute("Flags", objectNode)
			_IsHidden = GetBooleanAttribute("Hidden", objectNode)
			' The ID attribute must hold a GUID. A missing attribute yields an empty string, New
			' Guid then throws FormatException, and nothing here catches it, so construction ends.
			_ID = New Guid(GetStringAttribute(CommonConstants.ID, objectNode))
			_ImageUrl = GetStringAttribute("ImageUrl", objectNode)
			_ItemCount = GetIntegerAttribute("ItemCount", objectNode)
			_MaxItemsPerThrottledOperation = GetIntegerAttribute("MaxItemsPerThrottledOperation", objectNode, 5000)
			_LastDeleted = DateTime.Now
			_Modified = DateTime.Now
			_MultipleDataList = GetBooleanAttribute("MultipleDataList", objectNode)
			_Name = GetStringAttribute(CommonConstants.Name, objectNode)
			_Ordered = GetBooleanAttribute("Ordered", objectNode)
			' ReadSecurity must be present and numeric. CInt of the empty string returned for a
			' missing attribute throws, and nothing here catches it.
			_ReadSecurity = CInt(GetStringAttribute("ReadSecurity", objectNode))
			_RootFolderUrl = GetStringAttribute("RootFolder", objectNode)
			_ServerTemplate = GetIntegerAttribute("ServerTemplate", objectNode)
			_ShowUser = GetBooleanAttribute("ShowUser", objectNode)
			_ThumbnailSize = GetIntegerAttribute("ThumbnailSize", objectNode)
			_Title = GetStringAttribute(CommonConstants.Title, objectNode)
			_Version = GetIntegerAttribute(CommonConstants.Version, objectNode)
			_WebImageHeight = GetIntegerAttribute("WebImageHeight", objectNode)
			_WebImageWidth = GetIntegerAttribute("WebImageWidth", objectNode)
			_WriteSecurity = GetIntegerAttribute("WriteSecurity", objectNode)

			_WebFullUrl = GetStringAttribute("WebFullUrl", objectNode)

			' Runs only when the schema lacks WebFullUrl. Each Substring up to LastIndexOf(Slash)
			' drops one trailing segment: first the default view page, then any page still ending
			' in CommonConstants.AspxExt, then the library folder for BaseType 1. Other base types
			' cut at the last CommonConstants.Period instead, or give an empty result when there is
			' none. This block is outside any Try, so a URL without a searched slash makes
			' Substring throw out of the constructor.
			If (_WebFullUrl = String.Empty) AndAlso (Not String.IsNullOrEmpty(_DefaultViewUrl)) Then
				Dim potentialWebUrl As String = String.Empty
				If (Me.DefaultViewUrl.EndsWith(CommonConstants.DefaultViewPage, StringComparison.InvariantCultureIgnoreCase)) Then
					potentialWebUrl = Me.DefaultViewUrl.Substring(0, Me.DefaultViewUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
				Else
					potentialWebUrl = Me.DefaultViewUrl
				End If
				If (potentialWebUrl.EndsWith(CommonConstants.AspxExt)) Then
					potentialWebUrl = potentialWebUrl.Substring(0, potentialWebUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
				End If
				If (BaseType = 1) Then 'Special Case for Documents Library
					_WebFullUrl = potentialWebUrl.Substring(0, potentialWebUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
				Else
					_WebFullUrl = potentialWebUrl.Substring(0, Math.Max(0, potentialWebUrl.LastIndexOf(CommonConstants.Period, StringComparison.InvariantCultureIgnoreCase))).Trim()
				End If
				' An empty result becomes a slash, matching the ResetAllVariables default.
				If _WebFullUrl = String.Empty Then
					_WebFullUrl = CommonConstants.Slash
				End If
			End If

			Try
				' A default view URL that is empty or just a slash cannot yield the list path, so
				' the path is requested from the server instead.
				If Not String.IsNullOrEmpty(_DefaultViewUrl) AndAlso Not String.Equals(_DefaultViewUrl, CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase) Then
					If (Me.DefaultViewUrl.EndsWith(CommonConstants.DefaultViewPage, StringComparison.InvariantCultureIgnoreCase)) Then
						Me._ServerRelativeUrl = Me.DefaultViewUrl.Substring(0, Me.DefaultViewUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
					Else
						Me._ServerRelativeUrl = Me.DefaultViewUrl
					End If
				Else
					_ServerRelativeUrl = GetServerRelativeUrl()
				End If
				If Not String.IsNullOrEmpty(_ServerRelativeUrl) Then
					' This check runs after the default view page is stripped, so a path still
					' ending in CommonConstants.AllItems loses one more segment.
					If (_ServerRelativeUrl.EndsWith(CommonConstants.AllItems)) Then
						_ServerRelativeUrl = _ServerRelativeUrl.Substring(0, _ServerRelativeUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
					End If
					' originalSRU keeps the list's own path before the last segment is dropped
					' below. Root, OriginalServerRelativeUrl and AbsoluteUrl all use this
					' untrimmed form.
					Dim originalSRU As String = _ServerRelativeUrl
					_OriginalServerRelativeUrl = originalSRU
					If Not String.IsNullOrEmpty(_ServerRelativeUrl) Then
						' Dropping the last segment turns the list path into the parent web's
						' server-relative path. For example, "/sites/a/Docs" becomes "/sites/a",
						' and "/Docs" becomes an empty string. GetFolder, GetItem and GetFile use
						' this value as their prefix.
						_ServerRelativeUrl = _ServerRelativeUrl.Substring(0, _ServerRelativeUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
					End If
					' An empty parent path becomes a slash, which the URL helpers treat as a web
					' at the server root.
					If String.IsNullOrEmpty(_ServerRelativeUrl) Then
						_ServerRelativeUrl = CommonConstants.Slash
					End If
					If (Me.BaseType = 0) Then
						' For BaseType 0, a parent path ending in
						' CommonConstants.ExternalListDisplayFormName loses that segment too.
						If (_ServerRelativeUrl.EndsWith(CommonConstants.ExternalListDisplayFormName, StringComparison.InvariantCultureIgnoreCase)) Then
							_ServerRelativeUrl = _ServerRelativeUrl.Substring(0, _ServerRelativeUrl.LastIndexOf(CommonConstants.Slash))
						End If
					End If

					' Absolute url of the list
					If (Me.ParentWeb.Url.EndsWith(_WebFullUrl, True, System.Globalization.CultureInfo.InvariantCulture)) Then
						Me._absoluteUrl = String.Concat(Me.ParentWeb.Url.Remove(Me.ParentWeb.Url.LastIndexOf(_WebFullUrl, StringComparison.InvariantCultureIgnoreCase)), originalSRU)
					Else
						Me._absoluteUrl = String.Concat(Me.ParentWeb.Url, originalSRU)
					End If
				Else
					LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", CommonConstants.ERR_LIST_SERVER_RELATIVE_URL_NOT_CORRECT, "List: " + Me._Title)
				End If
			Catch ex As Exception

				LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", CommonConstants.ERR_LIST_BUILD_SCHEMA_FAIL, ex.Message)

			End Try

			If (Me._ServerTemplate = 117) Then '117 is server template id for workflow history list
				Try
					Me.ParentWeb.WorkflowLibraryName = Me._Title
				Catch ex As Exception

					LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", CommonConstants.ERR_LIST_WORKFLOW_HISTORY_CAN_NOT_SET_URL, Me._OriginalServerRelativeUrl, ex.Message)

				End Try
			End If

			' Needs _ID, which is assigned above, so this call has to stay after the ID line.
			If Me.ParentWeb.Version.Family > SPFamily.SP2007 Then
				CollectListMetadata()
			End If

			' Refreshing the List values. Initializing the variables
			Dim fieldNode As XmlElement = Nothing
			Dim localeNode As XmlElement = Nothing
			Dim defaultViewSection As XmlElement = Nothing
			Dim calculatedValidation As XmlElement = Nothing
			Dim currentListDefinition As XmlElement = Nothing

			Try
				' Every exception from here to the end of the Try is swallowed by the empty Catch.
				' The steps after the failing one are skipped, and values already assigned are
				' kept. For example, a locale element lacking one of its five tags stops the
				' default view, definition and validation steps.
				If (objectNode.ChildNodes.Count > 0) Then

					' Get the Fields tag
					fieldNode = objectNode.Item(SiteDataConstants.FIELDS)

					Try
						If fieldNode IsNot Nothing Then
							' Building schema for fields
							_fieldsXml = fieldNode
						End If

					Catch ex As Exception

						LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", CommonConstants.ERR_LIST_BUILD_SCHEMA_FAIL, ex.Message)
					End Try
					' A missing Fields element leaves _Fields untouched; when the element is
					' present, the collection is replaced.
					If fieldNode IsNot Nothing Then
						_Fields = New SPFieldCollection(Me)
						Dim field As SPField = Nothing
						' Loop and add field definitions to the collection
						For Each item As XmlElement In fieldNode.ChildNodes
							Try
								field = New SPField(Me, item, objectNode)
								_Fields.Add(field)

								' Populate the Moderation status table.
								If field.InternalName = ModerationStatusFieldName Then
									_ModerationStatusTable = New Dictionary(Of String, Integer)
									Try
										' Same parsing and failure rules as in assignFields: the
										' key comes before the first hyphen constant, and the loop
										' stops at the first bad or repeated entry.
										For Each value As XmlElement In item.Item(SiteDataConstants.CHOICE_ELEMENT).ChildNodes
											Dim moderationStatus As String = value.InnerText.Trim()
											Dim statusKey As Integer = Convert.ToInt32(moderationStatus.Substring(0, moderationStatus.IndexOf(CommonConstants.Hyphen)))
											Dim moderationStatusText As String = SPFile.TrimTaggedID(moderationStatus)
											_ModerationStatusTable.Add(moderationStatusText, statusKey)
										Next value

									Catch ex As Exception

										LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", ERR_FIELD_BUILD_SCHEMA_FAIL, ex.Message)
									End Try
								End If

							Catch ex As Exception

								LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPList", ": build field: ", CommonConstants.ERR_FIELD_BUILD_SCHEMA_FAIL, ex.Message, item.OuterXml)
							End Try
						Next item
					End If
					' Get Locale information

					localeNode = objectNode.Item(CommonConstants.FROM_ID)
					If Not localeNode Is Nothing Then

						' GetElementsByTagName searches all descendants, and (0) takes the first
						' match in document order. A missing tag gives Nothing, and the InnerXml
						' read then throws.
						_Locale = Convert.ToInt32(localeNode.GetElementsByTagName(CommonConstants.Locale)(0).InnerXml)
						_TimeZone = Convert.ToInt32(localeNode.GetElementsByTagName(CommonConstants.TimeZone)(0).InnerXml)
						_Language = Convert.ToInt32(localeNode.GetElementsByTagName(CommonConstants.LanguageCode)(0).InnerXml)

						'Calendar Type
						_CalendarType = Convert.ToInt16(localeNode.GetElementsByTagName(CommonConstants.CalendarType)(0).InnerText)

						'Time format
						_TimeFormat = Convert.ToBoolean(localeNode.GetElementsByTagName(CommonConstants.TimeInFormat)(0).InnerText)

					End If

					' Default view section; if it is missing, derive the url from the root folder
					defaultViewSection = objectNode.Item(CommonConstants.DefaultViews)
					' When the schema has child nodes, this section overwrites the trimmed
					' _ServerRelativeUrl computed above. A default view element puts its text in
					' as is; a missing section puts in the root folder form, without the segment
					' trimming. _OriginalServerRelativeUrl and _absoluteUrl keep their earlier
					' values.
					If defaultViewSection IsNot Nothing Then
						Dim defaultView As XmlElement = defaultViewSection.Item(CommonConstants.DefaultView)
						If defaultView IsNot Nothing Then
							_ServerRelativeUrl = defaultView.InnerText
						End If

					Else
						_ServerRelativeUrl = HttpRequestManager.GetServerRelativeUrl(_RootFolderUrl)
					End If

					' Definition tag
					currentListDefinition = objectNode.Item(CommonConstants.ListDefinition)
					If Not currentListDefinition Is Nothing Then
						' if currentListDefinition is defined, check for the subscript 'Title'
						For Each defnType As XmlElement In currentListDefinition.ChildNodes
							' The match on Name is case-sensitive. If several children match, the
							' last EntityName wins. Children without a Name attribute give an
							' empty string and never match.
							If GetStringAttribute("Name", defnType).Equals("Title") Then
								_EntityName = GetStringAttribute("EntityName", defnType)
							End If
						Next defnType

					End If

					calculatedValidation = objectNode.Item(CommonConstants.CALCULATED_VALIDATION)
					If calculatedValidation IsNot Nothing Then
						' Takes the first attribute of the first descendant with the same tag
						' name. If there is none, the indexer gives Nothing and the outer Catch
						' swallows the resulting exception.
						_ValidationMessage = calculatedValidation.GetElementsByTagName(CommonConstants.CALCULATED_VALIDATION)(0).Attributes(0).Value
					End If

				End If

			Catch ex As Exception

			Finally
				fieldNode = Nothing
			End Try

		End Sub

		''' <summary>
		''' Called only for versions after SP2007, and only after _ID is assigned.
		''' </summary>
		Private Sub CollectListMetadata()
			' Refresh List properties and get the last modified date 
			ParentWeb.RequestManager.CSOM.CollectListMetadata(ParentWeb, Me.ID, Me._AllowContentTypes, _
																					   Me._OnQuickLaunch, Me._Modified)
		End Sub

		''' <summary> Gets server relative url using getList csom method
		''' </summary>
		Private Function GetServerRelativeUrl() As String
			' SP2007 and earlier use the SOAP service, passing the ID as text.
			If Me.ParentWeb.Version.Family > SPFamily.SP2007 Then
				Return ParentWeb.RequestManager.CSOM.GetRootFolderUrl(Me.ParentWeb.Url, Me.ID)
			End If

			Return Me.ParentWeb.RequestManager.Soap.GetRootFolderUrl(Me.ParentWeb.Url, Me.ID.ToString())

		End Function

		''' <summary>
		''' Reads the CSOM properties directly, so the caller must have loaded them in the client
		''' context. An unloaded property throws PropertyOrFieldNotInitializedException, and nothing
		''' here catches it. Properties not set here keep their ResetAllVariables values.
		''' </summary>
		Private Sub AssignListProperties(ByVal csomListObject As Microsoft.SharePoint.Client.List)

			'Set baseType 'list type' variable
			_BaseType = csomListObject.BaseType
			' Specifies the time that the object was created.
			_Created = csomListObject.Created
			' Specifies the URL of the default view without the server name. If there is no default view, 
			' this value is used to view the combined complete list. 
			_DefaultViewUrl = csomListObject.DefaultViewUrl
			' Specifies the description of the list.
			_Description = csomListObject.Description
			' Specifies the reading order of this list.
			_Direction = csomListObject.Direction
			' Identical to the dtu argument. Specifies the URL of the list template used to create 
			' new pages in the current list.
			_DocTemplateUrl = csomListObject.DocumentTemplateUrl
			' Specifies whether the list supports attachments.
			_EnableAttachments = csomListObject.EnableAttachments
			' Specifies whether moderation is enabled for the list.
			_EnableModeration = csomListObject.EnableModeration
			' Specifies whether versioning is enabled for the list.
			_EnableVersioning = csomListObject.EnableVersioning
			' validate minor version to true or false
			_EnableMinorVersion = csomListObject.EnableMinorVersions
			' Specifies whether a user must check out the content for the list.
			_RequireCheckOut = csomListObject.ForceCheckout
			' Specifies whether a folder can be created.
			_EnableFolderCreation = csomListObject.EnableFolderCreation
			' Specifies whether the list is hidden.
			_IsHidden = csomListObject.Hidden
			_ID = csomListObject.Id
			' Specifies a string containing the URL for the list icon.
			_ImageUrl = csomListObject.ImageUrl
			' Specifies the number of items in a list.
			_ItemCount = csomListObject.ItemCount
			' Specifies the last time when a list item was deleted in the form.
			_LastDeleted = DateTime.Now
			' Specifies the last time when the object was modified.
			_Modified = csomListObject.LastItemModifiedDate
			' Specifies whether the Web front-end should render the list as multiple 
			' datalists (one for each item) or a single one.
			_MultipleDataList = csomListObject.MultipleDataList
			' Specifies the display name of the object.
			_Name = csomListObject.Title
			' Name and Title both take the list Title.
			_Title = csomListObject.Title
			_WebFullUrl = csomListObject.ParentWebUrl

			Try
				' Getting the server relative url as per DefaultViewUrl, so that a list item
				' can be fetched through its server relative url
				If (Not String.IsNullOrEmpty(Me._DefaultViewUrl)) Then
					' Same URL derivation as the XML path, but without the server fallback or the
					' external list trimming. With an empty DefaultViewUrl, ServerRelativeUrl
					' stays a slash while OriginalServerRelativeUrl and AbsoluteUrl stay Nothing.
					' Exceptions in this block are swallowed.
					If (Me.DefaultViewUrl.EndsWith(CommonConstants.DefaultViewPage, StringComparison.InvariantCultureIgnoreCase)) Then
						Me._ServerRelativeUrl = Me.DefaultViewUrl.Substring(0, Me.DefaultViewUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
					Else
						Me._ServerRelativeUrl = Me.DefaultViewUrl
					End If
					If (Me._ServerRelativeUrl.EndsWith(CommonConstants.AllItems)) Then
						Me._ServerRelativeUrl = Me._ServerRelativeUrl.Substring(0, Me._ServerRelativeUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
					End If
					Dim originalSRU As String = Me._ServerRelativeUrl
					Me._OriginalServerRelativeUrl = originalSRU
					' Recursive trim
					If Not String.IsNullOrEmpty(Me._ServerRelativeUrl) Then
						Me._ServerRelativeUrl = Me._ServerRelativeUrl.Substring(0, Me._ServerRelativeUrl.LastIndexOf(CommonConstants.Slash, StringComparison.InvariantCultureIgnoreCase)).Trim()
					End If
					If String.IsNullOrEmpty(Me._ServerRelativeUrl) Then
						Me._ServerRelativeUrl = CommonConstants.Slash
					End If
					' Same rebuilding rule as in the XML path.
					If (Me.ParentWeb.Url.EndsWith(_WebFullUrl, True, System.Globalization.CultureInfo.InvariantCulture)) Then
						Me._absoluteUrl = String.Concat(Me.ParentWeb.Url.Remove(Me.ParentWeb.Url.LastIndexOf(_WebFullUrl, StringComparison.InvariantCultureIgnoreCase)), originalSRU)
					Else
						Me._absoluteUrl = String.Concat(Me.ParentWeb.Url, originalSRU)
					End If
				End If

			Catch ex As Exception

			End Try

		End Sub ' AssignListProperties

		''' <summary>
		''' Implements the Dispose method of IDisposable
		''' </summary>
		''' <remarks></remarks>
		Protected Overridable Sub Dispose(disposing As Boolean)
			' No resources are present currently, hence no resource is being disposed of.
			If Not IsDisposed Then
				' Release resources.
			End If

			' No resources are held, so Dispose only records that it ran; repeated calls have no
			' further effect.
			IsDisposed = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub


		Dim IsDisposed As Boolean = False

		' The list node used to create this object
		Private _ListNode As XmlElement

		''' <summary>
		''' Creates and add the SPList object to parent site collection metadata class object
		''' </summary>
		''' <param name="listNode">List Node that needs to be used to create the list object.</param>
		''' <param name="parentWeb"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal listNode As XmlElement, ByVal parentWeb As SPWeb)

			' ResetAllVariables runs first so that values the parsing never touches, such as the
			' locale defaults and the slash URLs, are set. _ParentWeb must be assigned before
			' parsing, because parsing reads its URL, version and request manager.
			ResetAllVariables()
			_ParentWeb = parentWeb
			_ListNode = listNode
			AssignListProperties(listNode)

		End Sub

		''' <summary>
		''' Creates and add the SPList object to parent site collection metadata class object
		''' </summary>
		''' <param name="csomListObject">CSOM List Object that needs to be used to create the wrapper object.</param>
		''' <param name="parentWeb"></param>
		''' <remarks></remarks>
		Friend Sub New(ByVal csomListObject As Microsoft.SharePoint.Client.List, ByVal parentWeb As SPWeb)

			' _ParentWeb must be set before _ClientContext, which is taken from it, and before
			' parsing, which reads its URL.
			ResetAllVariables()
			_ParentWeb = parentWeb
			_CSOMList = csomListObject

			_ClientContext = Me.ParentWeb.ClientContext
			AssignListProperties(csomListObject)

		End Sub

		''' <summary>
		''' Only Title and ParentWeb are set. Every other property keeps its reset value, so ID is
		''' Guid.Empty.
		''' </summary>
		Friend Sub New(ByVal listName As String, ByVal parentWeb As SPWeb)

			ResetAllVariables()
			_Title = listName
			_ParentWeb = parentWeb
			_ListNode = Nothing

		End Sub

		''' <summary>
		''' Carries only Title, Description and ServerTemplate; every other setting travels through
		''' GetUpdateSchema.
		''' </summary>
		Public Function GetCreateSchema() As ListCreateSchema Implements ICopyable(Of SPList, ListCreateSchema, ListUpdateSchema).GetCreateSchema
			Return New ListCreateSchema(Title, Description, ServerTemplate)
		End Function

		''' <summary>
		''' ID always comes from this list, which is the copy target, while setting values come from
		''' source. Copy types other than the two handled return a schema with only ID set.
		''' </summary>
		Public Function GetUpdateSchema(source As SPList, copy As Pelvera.DocKIT.Utilities.RequestManagement.RemoteObjectCopyType) As ListUpdateSchema Implements ICopyable(Of SPList, ListCreateSchema, ListUpdateSchema).GetUpdateSchema
			Dim updateSchema As New ListUpdateSchema()

			updateSchema.ID = ID.ToString()

			Select Case copy
				Case RemoteObjectCopyType.Equivalent
					updateSchema.RequireCheckout = source.RequireCheckOut
					updateSchema.EnableAttachments = source.EnableAttachments
					updateSchema.EnableVersioning = source.EnableVersioning
					updateSchema.EnableMinorVersion = source.EnableMinorVersion
					updateSchema.EnableModeration = source.EnableModeration
					updateSchema.AllowMultiResponses = source.AllowMultiResponses
					updateSchema.MajorVersionLimit = source.MajorVersionLimit
					updateSchema.MajorWithMinorVersionsLimit = source.MajorWithMinorVersionsLimit
					updateSchema.OnQuickLaunch = source.OnQuickLaunch
					updateSchema.AllowContentTypes = source.AllowContentTypes

				Case RemoteObjectCopyType.DataLossSafe
					' Starts from this list's own current settings, not the source's, so what the
					' target already has is kept.
					updateSchema = Me.GetUpdateSchema(Me, RemoteObjectCopyType.Equivalent)

					' These three settings are only ever switched on here. If the source has one,
					' the target gets it; if not, the target keeps its own value. Example: a
					' target with versioning on and a source with it off keeps versioning on.
					If (source.EnableAttachments = True) Then
						updateSchema.EnableAttachments = True
					End If

					If (source.EnableVersioning = True) Then
						updateSchema.EnableVersioning = True
					End If

					If (source.EnableModeration = True) Then
						updateSchema.EnableModeration = True
					End If
			End Select

			Return updateSchema
		End Function

		''' <summary>
		''' Returns the RequestManager object of the parent web.
		''' </summary>
		''' <value></value>
		Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
			Get
				' Delegates to the parent web's request manager, so _ParentWeb must be set.
				Return _ParentWeb.RequestManager
			End Get
		End Property

	End Class
End Namespace
