' Represents one version of a SharePoint file and exposes its metadata and content, built either
' from an XML element with a property table or from a client object model FileVersion. Both
' constructors first reset the fields and set the parent file, then load, because the loaders use
' the parent's list and web for culture, time zone and user lookups. The XML path copies the
' property table and writes derived values back into it (check-in comment, locale-formatted
' created date, size). Size, ContentTypeName, ApprovalStatus and ApproverComments read that table
' and cache what they find. Content downloads choose a route from the parent web's version family
' and the list's server template, and hand the work to the parent SPFile or its request manager.
#Region "Namespace Imports..."

Imports System.Xml
Imports Pelvera.DocKIT.Utilities.Formatting
Imports Microsoft.SharePoint.Client
Imports System.IO
Imports System.Net
Imports Pelvera.DocKIT.Utilities.Resources
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Core.Logging

#End Region

Namespace Pelvera.DocKIT.Utilities

    Public Class SPFileVersion : Implements IDisposable

#Region " Member Variables "

        Private _CheckInComment As String
        Private _Created As DateTime
        Private _CreatedBy As String
        ''' <summary>
        ''' Starts as the resource manager's empty-GUID string and keeps it until a loader finds an
        ''' author; InitializeMemberVariables does not reset it.
        ''' </summary>
        Private _AuthorID As String = DocKITResourceManager.GuidEmpty
        Private _SPFile As SPFile
        Private _ID As Version
        Private _Size As Integer
        Private _Url As String
        Private _Properties As Hashtable
        ''' <summary>
        ''' Version URL used by OpenBinary and WriteBinaryTo on family 2 and later; the XML loader
        ''' reads it from the same attribute as _Url, and the CSOM loader builds it from the web URL
        ''' plus the version's relative URL.
        ''' </summary>
        Private _strFileVerUrl As String = String.Empty
        ''' <summary>
        ''' These three caches use Nothing to mean "not looked up yet"; an empty string means a
        ''' lookup failed and was logged.
        ''' </summary>
        Private _contentType As String = Nothing
        Private _appStatus As String = Nothing
        Private _appComments As String = Nothing
        Private disposed As Boolean

#End Region

#Region "Constructor..."
        ''' <summary>
        ''' SetProperties must run before LoadFromXmlElement because the loader adds keys to
        ''' _Properties, and the parent file must be set first because date parsing and user lookups
        ''' go through it.
        ''' </summary>
        Friend Sub New(ByVal element As XmlElement, ByVal propertyTable As Hashtable, ByVal parentFile As SPFile)
            InitializeMemberVariables()
            Me._SPFile = parentFile
            SetProperties(propertyTable)
            LoadFromXmlElement(element)

        End Sub

        ''' <summary>
        ''' This path never sets _Properties, so it stays Nothing and the table-backed properties
        ''' fall back to their loaded fields or return Nothing.
        ''' </summary>
        Friend Sub New(ByVal version As Microsoft.SharePoint.Client.FileVersion, ByVal Spf As SPFile)
            InitializeMemberVariables()
            Me._SPFile = Spf
            LoadFromCSOMObj(version)


        End Sub

#End Region

#Region " Public Properties "

        Public ReadOnly Property CheckInComment() As String
            Get
                Return Me._CheckInComment
            End Get
        End Property

        Public ReadOnly Property Created() As DateTime
            Get
                Return Me._Created
            End Get
        End Property

        Public ReadOnly Property CreatedBy() As String
            Get
                Return Me._CreatedBy
            End Get
        End Property

        Public ReadOnly Property AuthorID() As String
            Get
                Return Me._AuthorID
            End Get
        End Property

        Public ReadOnly Property File() As SPFile
            Get
                Return Me._SPFile
            End Get
        End Property

        Public ReadOnly Property ID() As Version
            Get
                Return Me._ID
            End Get
        End Property

        Public ReadOnly Property IsWikiPage() As Boolean
            Get
                Dim bResult As Boolean
                ' Reads the parent file's property table, not this version's; the result is True
                ' only when the key exists and its value starts with the prefix.
                If _SPFile.Properties.ContainsKey(DocKITResourceManager.PWikiPropertyName) Then
                    If _SPFile.Properties(DocKITResourceManager.PWikiPropertyName).ToString().StartsWith(DocKITResourceManager.Pstring) Then
                        bResult = True
                    End If
                End If
                Return bResult
            End Get
        End Property

        Public ReadOnly Property Size() As Integer
            Get
                ' Zero counts as "not loaded", so the table entry is tried next; CType throws if
                ' that entry cannot convert to Integer.
                If Me._Size = 0 Then
                    If Me._Properties IsNot Nothing AndAlso Me._Properties.ContainsKey(DocKITResourceManager.PowsfilesizePropertyName) Then
                        Me._Size = CType(Me._Properties(DocKITResourceManager.PowsfilesizePropertyName), Integer)
                    End If
                End If
                Return Me._Size
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                Return Me._Url
            End Get
        End Property

        ''' <summary>
        ''' The setter replaces the table as a whole; content type and approval values that were
        ''' already cached are not recomputed from the new table.
        ''' </summary>
        Public Property [Properties]() As Hashtable
            Get
                Return Me._Properties
            End Get
            Set(ByVal Value As Hashtable)
                Me._Properties = Value
            End Set
        End Property

#End Region

#Region " Public Methods "

        Public Function OpenBinary() As Stream
            Dim oStream As Stream
            ' Routing example: on family 2 or later with server template 116, the HttpWeb overload
            ' is used; on other lists the version URL is streamed through the RPC manager; before
            ' family 2, the file is downloaded by its version label, such as "3.0".
            If Me.File.ParentWeb.Version.Family >= 2 Then
                If Me.File.ContainingList.ServerTemplate = 116 Then
                    oStream = openBinary(RequestManagement.ApplicationProtocolLayerType.HttpWeb)
                Else
                    Return Me._SPFile.RequestManager.Rpc.GetStreamForURL(_strFileVerUrl)
                End If
            Else
                oStream = Me._SPFile.DownloadFile(Me._ID.ToString)
            End If
            Return oStream
        End Function

        Public ReadOnly Property FileversionURl() As String
            Get
                Return _strFileVerUrl
            End Get
        End Property

        ''' <summary>
        ''' HttpRpc downloads by version label and HttpWeb hands off to the parent file's
        ''' OpenBinary; any other value returns an empty MemoryStream rewound to position 0.
        ''' </summary>
        Public Function OpenBinary(ByVal applicationProtocolType As Pelvera.DocKIT.Utilities.RequestManagement.ApplicationProtocolLayerType) As Stream
            Dim Stream As Stream
            Dim memoryFileStream As New MemoryStream()
            If applicationProtocolType = ApplicationProtocolLayerType.HttpRpc Then
                Stream = Me._SPFile.DownloadFile(Me._ID.ToString)
            ElseIf applicationProtocolType = ApplicationProtocolLayerType.HttpWeb Then
                Return Me._SPFile.OpenBinary(Me._ID.ToString, ApplicationProtocolLayerType.HttpWeb)
            Else
                memoryFileStream.Position = 0
                Stream = memoryFileStream
            End If
            Return Stream
        End Function

        Public Function GetServerResponseStream() As HttpWebResponse
            ' Asks the parent file for the server response of this version, identified by its
            ' version label string.
            Return Me._SPFile.GetServerResponse(Me._ID.ToString)
        End Function

        Public Function GetServerResponse() As HttpWebResponse
            ' Sends this version's Url through the web's RPC manager as an authentication test and
            ' returns the raw response.
            Return Me._SPFile.ParentWeb.RequestManager.Rpc.TestSiteUrlForAuthentication(Me.Url)
        End Function
        Public Function WriteBinaryTo(ByVal writer As BinaryWriter, ByVal protocolType As ApplicationProtocolLayerType) As Boolean
            ' Uses the same family split as OpenBinary but ignores the list template; the Boolean
            ' comes straight from whichever download call runs.
            If Me.File.ParentWeb.Version.Family >= 2 Then
                Return Me._SPFile.ParentWeb.RequestManager.Rpc.GetStreamForURL(_strFileVerUrl, writer)
            Else
                Return Me._SPFile.DownloadFile(Me._ID.ToString, writer)
            End If
        End Function

        Public ReadOnly Property ContentTypeName() As String
            Get
                ' The value is computed at most once: a missing key leaves Nothing, so the key is
                ' checked again on the next read, while an exception is logged and caches "" so it
                ' is not retried.
                If _contentType Is Nothing Then
                    Dim props As Hashtable = Me._Properties
                    Try
                        If props IsNot Nothing AndAlso props.ContainsKey(DocKITResourceManager.PVersionCType) Then
                            _contentType = props(DocKITResourceManager.PVersionCType).ToString()
                        End If
                    Catch e As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, DocKITResourceManager.FModuleNameFileVersion, DocKITResourceManager.PContentTypeName, e.Message)
                        _contentType = ""
                    Finally
                        props = Nothing
                    End Try
                End If
                Return _contentType
            End Get
        End Property


        Public ReadOnly Property ApprovalStatus() As String
            Get
                If _appStatus Is Nothing Then
                    Dim props As Hashtable = Me._Properties
                    Dim item As Integer = -1
                    Try
                        If props IsNot Nothing AndAlso props.ContainsKey(DocKITResourceManager.PVersionAppStatus) Then
                            ' Numeric statuses are turned into text by the containing list, and
                            ' anything else is returned as stored; for example "0" is passed as 0
                            ' to GetApprovalStatusText, while "Approved" is returned unchanged.
                            If Integer.TryParse(CStr(props(DocKITResourceManager.PVersionAppStatus)), item) Then
                                _appStatus = Me.File.ContainingList.GetApprovalStatusText(item)
                            Else
                                _appStatus = props(DocKITResourceManager.PVersionAppStatus).ToString()
                            End If
                        End If
                    Catch e As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, DocKITResourceManager.FModuleNameFileVersion, DocKITResourceManager.PApprovalStatus, e.Message)
                        _appStatus = ""
                    Finally
                        props = Nothing
                    End Try
                End If
                Return _appStatus
            End Get

        End Property

        Public ReadOnly Property ApproverComments() As String
            Get
                If _appComments Is Nothing Then
                    Dim props As Hashtable = Me._Properties
                    Try
                        ' Same caching rules as ContentTypeName: read from the table once, ""
                        ' after a logged failure.
                        If props IsNot Nothing AndAlso props.ContainsKey(DocKITResourceManager.PSharePointApprovalComment) Then
                            _appComments = props(DocKITResourceManager.PSharePointApprovalComment).ToString()
                        End If
                    Catch e As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, DocKITResourceManager.FModuleNameFileVersion, DocKITResourceManager.PApprovalStatus, e.Message)
                        _appComments = ""
                    Finally
                        props = Nothing
                    End Try
                End If
                Return _appComments
            End Get
        End Property

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Gives both constructors a known starting state; the lazy caches and _AuthorID are left
        ''' at their declared initial values.
        ''' </summary>
        Private Sub InitializeMemberVariables()

            Me._CheckInComment = String.Empty
            Me._Created = DateTime.MinValue
            Me._CreatedBy = String.Empty
            Me._SPFile = Nothing
            Me._ID = New Version(0, 0)
            Me._Size = 0
            Me._Url = String.Empty
            Me._Properties = Nothing

        End Sub

        Private Sub LoadFromXmlElement(ByVal node As XmlElement)

            ' Each exception is logged and swallowed, so the object keeps whatever fields were set
            ' before the failure; if the property table was Nothing, the first ContainsKey throws
            ' and only the check-in comment has been set.
            Try
                'get the values of attributes
                Me._CheckInComment = GetPropertyValue(DocKITResourceManager.PcheckinComment, node)
                'Fix for 18138 - Version Details web part - Added value of the  attribute 'comment' in property collection
                If Me._Properties.ContainsKey(DocKITResourceManager.PcheckinCommentForVersionPart) Then
                    ' The comment is also stored in the table so code that reads only the table
                    ' can show it.
                    Me._Properties(DocKITResourceManager.PcheckinCommentForVersionPart) = Me._CheckInComment
                Else
                    Me._Properties.Add(DocKITResourceManager.PcheckinCommentForVersionPart, Me._CheckInComment)
                End If
                'End fix 18138

                'Fixed(17515) URL hyper link is not valid when there is a special chracter in the file(#).
                'Fix for Bug ID 18789 -Version not opening in"Approve/Reject Versions" Web part
                Me._strFileVerUrl = GetPropertyValue(DocKITResourceManager.SharepointUrl, node)

                ' The created date is tried in order: the ISO attribute parsed with the list's
                ' culture, then the plain string attribute, then the current UTC time if both are
                ' blank or the second one fails to parse.
                Dim createdValue As String = GetPropertyValue(DocKITResourceManager.PCreatedISO, node)

                If Not String.IsNullOrWhiteSpace(createdValue) Then
                    ' Passing False for useUserOverride makes formatting follow the culture's
                    ' defaults rather than the server user's regional overrides.
                    Dim formatProvider As New System.Globalization.CultureInfo(Me._SPFile.ContainingList.Locale, False)
                    Me._Created = RpcRequestManager.GetDateObject(createdValue, formatProvider)

                    'Fix for 20755 -Version webpart-Created  attribute is displayed on SP2010, but do not display the created date according to the regional setings
                    'Modified the code so that the created date is displayed on the basis of culture
                    If Me._Properties.ContainsKey(DocKITResourceManager.PcreatedLocale) Then
                        ' Stores the date formatted in the list's culture so the table value
                        ' matches the site's regional settings.
                        Me._Properties(DocKITResourceManager.PcreatedLocale) = Me._Created.ToString(formatProvider.DateTimeFormat)
                    Else
                        Me._Properties.Add(DocKITResourceManager.PcreatedLocale, Me._Created.ToString(formatProvider.DateTimeFormat))
                    End If
                    'End Fix 20755
                Else
                    createdValue = GetPropertyValue(DocKITResourceManager.PcreatedStr, node)
                    If Not String.IsNullOrWhiteSpace(createdValue) Then
                        Dim formatProvider As New System.Globalization.CultureInfo(Me._SPFile.ContainingList.Locale, False)
                        If DateTime.TryParse(createdValue, formatProvider, System.Globalization.DateTimeStyles.None, Me._Created) Then
                            ' The parsed time is shifted by the list's TimeZone value, read as
                            ' minutes; for example -300 turns 10:00 into 05:00.
                            Me._Created = Me._Created.AddMinutes(Me.File.ContainingList.TimeZone)
                            'Fix for 20755 -Version webpart-Created  attribute is displayed on SP2010, but do not display the created date according to the regional setings
                            'Modified the code so that the created date is displayed on the basis of culture
                            If Me._Properties.ContainsKey(DocKITResourceManager.PcreatedLocale) Then
                                Me._Properties(DocKITResourceManager.PcreatedLocale) = Me._Created.ToString(formatProvider.DateTimeFormat)
                            Else
                                Me._Properties.Add(DocKITResourceManager.PcreatedLocale, Me._Created.ToString(formatProvider.DateTimeFormat))
                            End If
                        Else
                            Me._Created = DateTime.UtcNow
                        End If
                    Else
                        Me._Created = DateTime.UtcNow
                    End If
                End If

                Dim idXX As Integer = 0

                Me._CreatedBy = GetPropertyValue(DocKITResourceManager.PcreatedBy, node)
                ' A numeric attribute is treated as a user ID: "12" gives AuthorID "12", and the
                ' name is looked up from that ID.
                If Integer.TryParse(Me._CreatedBy, idXX) Then
                    Me._CreatedBy = Me._SPFile.ParentWeb.QueryUserName(CStr(idXX))
                    Me._AuthorID = CStr(idXX)
                Else
                    ' Otherwise the value is treated as a display name and resolved to an ID; the
                    ' name is queried again by ID only when it lacks the internal-name marker,
                    ' which avoids an extra server trip.
                    Me._AuthorID = Me._SPFile.ParentWeb.QueryUserID(Me.CreatedBy, UserIDQueryType.DisplayName, "")
                    'Make a CSOM call to fetch the userName if UserId is invalid for other Qitype.
                    'Makes a server trip without this check
                    If Not Me._CreatedBy.Contains(DocKITResourceManager.PinternalName) Then
                        Me._CreatedBy = Me._SPFile.ParentWeb.QueryUserName(Me._AuthorID)
                    End If
                End If

                Dim sID As String = GetPropertyValue(DocKITResourceManager.PID, node)

                ' The ID attribute may carry a leading type marker; Substring(1) drops exactly one
                ' character before the value is turned into a Version.
                If sID.StartsWith(DocKITResourceManager.datatypeString) Then
                    Me._ID = SPUtility.ConvertToVersion(sID.Substring(1))
                Else
                    Me._ID = SPUtility.ConvertToVersion(sID)
                End If

                ' A missing or non-numeric attribute gives 0, which Size then treats as "not
                ' loaded".
                Me._Size = GetIntPropertyValue(DocKITResourceManager.PowsfilesizePropertyAttribute, node)

                If Me._Properties.ContainsKey(DocKITResourceManager.PowsfilesizePropertyName) Then
                    ' Writing the size back keeps the table entry and the Size fallback in step.
                    Me._Properties(DocKITResourceManager.PowsfilesizePropertyName) = Me._Size
                Else
                    Me._Properties.Add(DocKITResourceManager.PowsfilesizePropertyName, Me._Size)
                End If
                Me._Url = GetPropertyValue(DocKITResourceManager.SharepointUrl, node)

            Catch e As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DocKITResourceManager.FModuleNameFileVersion, DocKITResourceManager.PLoadFromXmlElement, e.Message, e.StackTrace)
            End Try

        End Sub


        Private Sub LoadFromCSOMObj(ByVal version As Microsoft.SharePoint.Client.FileVersion)

            ' The Version constructor needs a major.minor label such as "2.0"; this loader has no
            ' Try block, so a failure here leaves the constructor.
            Me._ID = New Version(version.VersionLabel)
            Me._Created = version.Created
            Me._CheckInComment = version.CheckInComment

            'Fix for 14483 - Version Details Web Part shows incorrect file size for SP 2007
            If (Me._SPFile.ContainingList.ParentWeb.Version.Family > 2) Then
                Me._Size = version.Size
            End If

            ' Unlike the XML path, CreatedBy here holds the principal's login name rather than a
            ' resolved display name.
            Me._AuthorID = CStr(CType(version.CreatedBy, Microsoft.SharePoint.Client.Principal).Id)
            Me._CreatedBy = CType(version.CreatedBy, Microsoft.SharePoint.Client.Principal).LoginName
            ' The version URL is absolute: the web URL, a slash, then the version's relative URL,
            ' and _Url holds the same value.
            _strFileVerUrl = Me.File.ContainingList.ParentWeb.Url & DocKITResourceManager.Slash & version.Url
            Me._Url = _strFileVerUrl

        End Sub


        Private Sub SetProperties(ByVal props As Hashtable)
            Try
                If props IsNot Nothing Then
                    ' Hashtable.Clone is shallow, so keys added by the loader don't reach the
                    ' caller's table, but shared value objects are still shared.
                    Me._Properties = CType(props.Clone, Hashtable)
                Else
                    Me._Properties = Nothing
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DocKITResourceManager.FModuleNameFileVersion, DocKITResourceManager.PSetProperties, ex.Message)
            End Try
        End Sub

        Private Function GetPropertyValue(ByVal attrName As String, ByVal node As XmlElement) As String

            ' Returns an empty string rather than Nothing when the attribute is absent, so callers
            ' can use StartsWith and IsNullOrWhiteSpace without null checks.
            Dim attrValue As String = String.Empty

            If node.HasAttribute(attrName) Then
                attrValue = CType(node.Attributes(attrName).Value, String)
            End If

            Return attrValue

        End Function

        Private Function GetIntPropertyValue(ByVal attrName As String, ByVal node As XmlElement) As Integer
            Dim attribIntValue As String = String.Empty
            Dim attrResult As Integer = 0
            If node.HasAttribute(attrName) Then
                attribIntValue = CType(node.Attributes(attrName).Value, String)
            End If
            Try
                ' Convert.ToInt32 throws on an empty or non-numeric string, and the catch turns
                ' that into 0.
                attrResult = Convert.ToInt32(attribIntValue)
            Catch ex As Exception
                attrResult = 0
            End Try
            Return attrResult
        End Function

#Region " IDisposable Members "

        'Dispose resources
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
            End If
            Me.disposed = True
        End Sub

        ''' <summary>
        ''' Runs the overridable overload so derived classes can add cleanup, then suppresses
        ''' finalization for this instance.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me) 'No need to call finalize
        End Sub

#End Region

#End Region

    End Class

End Namespace
