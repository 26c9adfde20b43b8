' Represents one SharePoint user of an SPWeb, built from an XML User node or from plain values,
' with an empty constructor for callers that fill only the writable properties. Its role
' definitions are fetched by GetRoleCollection, which reads the parent web's CSOM role assignments
' on newer version families and otherwise calls the UserGroup SOAP service, leaving the result in
' _associatedRoles. AssociatedRights and AssocitedPermissions are only stored here for callers to
' set and read.
Imports System.Xml
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
    Public Class SPUser

#Region " Private Members "

        Private _parentWeb As SPWeb
        Private _id As String
        Private _name As String
        Private _loginName As String
        Private _notes As String
        Private _email As String
        Private _isSiteAdmin As Boolean
        Private _userNode As XmlElement
        Private _isDomainGroup As Boolean
        Private _associatedRoles As SPRoleDefinitionCollection
        ''' <summary>
        ''' Read only by InitializeSPUser, which decides from it whether to fetch roles.
        ''' </summary>
        Private _isAssociatedRoleCacheRequired As Boolean
        Private _associatedRights As SPRights
        Private _associatedPermissions As SPBasePermission

#End Region

#Region " Constructors "

        Public Sub New(ByVal web As SPWeb, ByVal userNode As XmlElement, Optional ByVal isAssociatedRoleCacheRequired As Boolean = True)
            _parentWeb = web
            _userNode = userNode
            ' Must be assigned before InitializeSPUser runs, since that method reads it.
            _isAssociatedRoleCacheRequired = isAssociatedRoleCacheRequired
            InitializeSPUser(_userNode)
        End Sub

        ''' <summary>
        ''' Takes the values as given and, if asked, looks up roles by login name; _isDomainGroup
        ''' stays False on this path.
        ''' </summary>
        Public Sub New(ByVal web As SPWeb, ByVal Id As String, ByVal name As String, ByVal loginName As String, ByVal issiteAdmin As Boolean, ByVal notes As String, ByVal email As String, ByVal isAssociateRoleRequired As Boolean)
            _parentWeb = web
            _name = name
            _loginName = loginName
            _notes = notes
            _email = email
            _isSiteAdmin = issiteAdmin
            ' _id must be set before GetRoleCollection, whose CSOM path also matches assignments
            ' by member ID.
            _id = Id
            If isAssociateRoleRequired Then
                ' The return value is discarded, but the roles still reach AssociatedRoles because
                ' GetRoleCollection assigns _associatedRoles itself.
                GetRoleCollection(loginName)
            End If

        End Sub

        ''' <summary>
        ''' Leaves every field at its default and fetches nothing.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property ID() As String
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property EmailId() As String
            Get
                Return _email
            End Get
        End Property

        Public ReadOnly Property LoginName() As String
            Get
                Return _loginName
            End Get
        End Property

        Public ReadOnly Property Notes() As String
            Get
                Return _notes
            End Get
        End Property

        Public ReadOnly Property IsSiteAdmin() As Boolean
            Get
                Return _isSiteAdmin
            End Get
        End Property

        Public ReadOnly Property IsDomainGroup() As Boolean
            Get
                Return _isDomainGroup
            End Get
        End Property

        Public Property AssociatedRoles() As SPRoleDefinitionCollection
            Get
                Return _associatedRoles
            End Get
            Set(ByVal value As SPRoleDefinitionCollection)
                _associatedRoles = value
            End Set
        End Property

        Public Property AssociatedRights() As SPRights
            Get
                Return _associatedRights
            End Get
            Set(ByVal value As SPRights)
                _associatedRights = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing in this class sets or reads this value apart from the property itself.
        ''' </summary>
        Public Property AssocitedPermissions() As SPBasePermission
            Get
                Return _associatedPermissions
            End Get
            Set(ByVal value As SPBasePermission)
                _associatedPermissions = value
            End Set
        End Property


#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Reads the attributes in order. A missing attribute throws a NullReferenceException that
        ''' is logged and leaves the remaining fields, including email and roles, unset.
        ''' </summary>
        Private Sub InitializeSPUser(ByVal e As XmlElement)
            Try
                _id = e.Attributes(ConstantString.Key_ID).Value
                _name = e.Attributes(ConstantString.Key_Name).Value
                _loginName = e.Attributes(ConstantString.Key_LoginName).Value
                _notes = e.Attributes(ConstantString.Key_Notes).Value
                ' The IsSiteAdmin and IsDomainGroup text is converted to Boolean implicitly; text
                ' that does not convert throws into the catch and stops initialization.
                _isSiteAdmin = e.Attributes(ConstantString.Key_IsSiteAdmin).Value
                _isDomainGroup = e.Attributes(ConstantString.Key_IsDomainGroup).Value
                _email = e.Attributes(ConstantString.Key_Email).Value
                If _isAssociatedRoleCacheRequired Then
                    _associatedRoles = GetRoleCollection(_loginName)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.InitializeSPUser, ConstantString.AnErrorOccuredWhileProcessingUserNode, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same two-path lookup as SPGroup's GetRoleCollection, but the CSOM path
        ''' matches on _loginName rather than the argument and the SOAP path queries roles per user.
        ''' Both paths write _associatedRoles as well as returning it.
        ''' </summary>
        Private Function GetRoleCollection(ByVal loginName As String) As SPRoleDefinitionCollection
            If CInt(_parentWeb.Version.Family) >= SPVersion.SPServicesDotNet2003SP1 Then
                ' If the web has no CSOM role assignments, nothing is changed and the function
                ' returns Nothing.
                If Not _parentWeb.RoleAssignmentsCSOM Is Nothing Then
                    For Each roleAssignmentSuper As Microsoft.SharePoint.Client.RoleAssignment In _parentWeb.RoleAssignmentsCSOM
                        Dim siteMemberName As String = roleAssignmentSuper.Member.LoginName

                        Try
                            ' Matches by login name, ignoring case, or by member ID against _id;
                            ' for example, a member with ID 12 matches a user whose _id is "12".
                            ' Exit For means only the first match is used.
                            If String.Equals(siteMemberName, _loginName, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(_id, roleAssignmentSuper.Member.Id.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                _associatedRoles = New SPRoleDefinitionCollection(_parentWeb)
                                For Each roleDefinition As Microsoft.SharePoint.Client.RoleDefinition In roleAssignmentSuper.RoleDefinitionBindings
                                    Dim spRoleDefinitionCSOM As New SPRoleDefinition(_parentWeb, roleDefinition)
                                    _associatedRoles.AddToCollection(spRoleDefinitionCSOM)
                                Next
                                Exit For
                            End If
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.AnErrorOccuredWhileGettingRoleAssignment, ex.Message, _loginName)
                        End Try

                    Next

                    ' When nothing matches, the previous _associatedRoles value is returned
                    ' unchanged.
                    Return _associatedRoles
                End If

            Else
                Try
                    Dim userGroup As UserGroupManagement.UserGroup = Nothing
                    Dim roleCollectionNode As XmlNode = Nothing
                    Dim errorMessage As String = String.Empty
                    Try
                        userGroup = New UserGroupManagement.UserGroup()
                        userGroup.Url = HttpRequestManager.GetManagementUrl(_parentWeb.Url, HttpRequestManager.ManagementType.UserGroup)
                        userGroup.Credentials = _parentWeb.RequestManager.Credentials
                        _parentWeb.RequestManager.AssociateCredentialConfiguration(CType(userGroup, System.Web.Services.Protocols.SoapHttpClientProtocol), _parentWeb.Url)
                        roleCollectionNode = userGroup.GetRoleCollectionFromUser(loginName)
                        ' Created after a successful call, so a user with no roles gets an empty
                        ' collection, while a failed call returns the old value.
                        _associatedRoles = New SPRoleDefinitionCollection(_parentWeb)
                        If Not roleCollectionNode Is Nothing Then
                            Dim doc As New XmlDocument
                            doc.LoadXml(roleCollectionNode.OuterXml)
                            Dim roleNode As XmlNode
                            For Each roleNode In doc.GetElementsByTagName(ConstantString.Role)
                                ' For the SharePointPortalServer2003 family every role node is
                                ' skipped, so the collection stays empty.
                                If CInt(_parentWeb.Version.Family) <> SPVersion.SharePointPortalServer2003 Then
                                    Dim roleDefinition As New SPRoleDefinition(_parentWeb, CType(roleNode, XmlElement), True)
                                    _associatedRoles.AddToCollection(roleDefinition)
                                End If
                            Next
                        End If
                    Catch servicex As Exception
                        errorMessage = ConstantString.AnErrorOccurredWhileGettingRoleAssignmentFor & loginName & ConstantString.GettingRoleAssignmentForSubsite
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.SPUserGetRoleCollectionText, ConstantString.ErrorCollectingRoleAssignment, errorMessage, servicex.Message)
                    Finally
                        ' Disposed in Finally so the SOAP client is released on both success and
                        ' failure.
                        If Not userGroup Is Nothing Then
                            userGroup.Dispose()
                            userGroup = Nothing
                        End If
                    End Try
                    Return _associatedRoles
                Catch ex As Exception
                    ' Reached only if something outside the inner Try throws; the function then
                    ' returns Nothing.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.SPUserGetRoleCollectionText, ConstantString.ErrorCollectingRoleAssignment, ex.Message)
                End Try
            End If
        End Function

#End Region

    End Class

End Namespace
