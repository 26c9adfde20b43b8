' Represents one SharePoint group of an SPWeb, including its member users and, if requested, the
' role definitions bound to it. Four constructors build it from an XML group node, from plain
' values, from a CSOM Group, or from an existing SPGroup paired with its CSOM group. Members come
' from the UserGroup SOAP service through GetUserCollection, or from GetCSOMUsers for CSOM groups.
' Roles come from GetRoleCollection, which reads the parent web's CSOM role assignments on newer
' version families and otherwise calls the UserGroup SOAP service. Both fetch methods write the
' shared fields _members and _associatedRoles as well as returning them, and they log failures
' instead of throwing.
Imports System.Xml, Microsoft.VisualBasic, System.Net
Imports Pelvera.DocKIT.Utilities.RequestManagement.HttpRequestManager
Imports Pelvera.DocKIT.Core.Logging
Imports System.Web.Services.Protocols
Namespace Pelvera.DocKIT.Utilities
    Partial Public Class SPGroup

#Region " Private Members "

        Private _parentWeb As SPWeb
        Private _id As String
        Private _loginName As String
        Private _name As String
        Private _description As String
        Private _ownerIsUser As Boolean
        Private _groupNode As XmlElement
        Private _ownerID As String
        ''' <summary>
        ''' Starts as an empty list so Members is not Nothing if XML initialization fails before the
        ''' members are fetched; the constructors normally replace it.
        ''' </summary>
        Private _members As List(Of SPUser) = New List(Of SPUser)
        Private _isAssociatedRoleCacheRequired As Boolean
        Private _associatedRoles As SPRoleDefinitionCollection
        ''' <summary>
        ''' Set only by the two constructors that receive a CSOM group, and Nothing otherwise.
        ''' </summary>
        Private _csomGroup As Microsoft.SharePoint.Client.Group

#End Region

#Region " Constructors "

        Public Sub New(ByVal web As SPWeb, ByVal groupNode As XmlElement, Optional ByVal isAssociatedRoleCacheRequired As Boolean = True)
            _parentWeb = web
            ' Must be assigned before InitializeSPGroup, which reads it to decide whether to fetch
            ' roles.
            _isAssociatedRoleCacheRequired = isAssociatedRoleCacheRequired
            InitializeSPGroup(groupNode)
        End Sub

        ''' <summary>
        ''' Builds a group from known values and fetches its members and, if asked, its roles by
        ''' login name. _name and _description stay Nothing, which does not affect Name because Name
        ''' returns the login name.
        ''' </summary>
        Public Sub New(ByVal web As SPWeb, ByVal ID As String, ByVal loginName As String, ByVal displayName As String, ByVal ownerId As String, ByVal OwnerIsUser As Boolean, ByVal isAssociateRoleRequired As Boolean)
            _parentWeb = web
            ' _id is assigned before the fetches because GetRoleCollection's CSOM path also
            ' matches role-assignment members by this ID.
            _id = ID
            _loginName = loginName
            _ownerIsUser = OwnerIsUser
            _ownerID = ownerId
            _members = GetUserCollection(loginName)
            If isAssociateRoleRequired Then
                _associatedRoles = GetRoleCollection(loginName)
            End If

        End Sub


        ''' <summary>
        ''' Reads Id, LoginName, Title and Owner from the CSOM group, so those must already be
        ''' loaded on the client context, because CSOM throws when an unloaded property is read.
        ''' </summary>
        Public Sub New(ByVal web As SPWeb, ByVal group As Microsoft.SharePoint.Client.Group, ByVal isAssociateRoleRequired As Boolean)
            _parentWeb = web
            _id = group.Id.ToString
            _loginName = group.LoginName
            _name = group.Title
            _ownerID = group.Owner.Id.ToString
            _csomGroup = group
            ' The owner counts as a user only when its principal type is User; a group or any
            ' other principal type gives False.
            If group.Owner.PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType.User Then
                _ownerIsUser = True
            Else
                _ownerIsUser = False
            End If

            ' Roles are looked up before members; GetRoleCollection needs _id and _loginName, and
            ' both are set above.
            If isAssociateRoleRequired Then
                _associatedRoles = GetRoleCollection(_loginName)
            End If
            _members = GetCSOMUsers(group)

        End Sub
        ''' <summary>
        ''' Copies identity and owner from an already built SPGroup and attaches the CSOM group.
        ''' Because the source's Name returns its login name, both _loginName and _name get the
        ''' login name, and the description is not copied.
        ''' </summary>
        Public Sub New(ByVal web As SPWeb, ByVal group As SPGroup, ByVal groupcsom As Microsoft.SharePoint.Client.Group, ByVal isroleAssocuationRequired As Boolean)
            _parentWeb = web
            _id = group.ID
            _loginName = group.Name
            _name = group.Name
            _ownerID = group.OwnerID
            _ownerIsUser = group.OwnerIsUser
            _csomGroup = groupcsom
            If isroleAssocuationRequired Then
                _associatedRoles = GetRoleCollection(_loginName)
            End If
            ' Shares the source group's member list object instead of fetching it again, so a
            ' change to either group's Members list shows in both.
            _members = group.Members
        End Sub



#End Region

#Region " Properties "

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _parentWeb
            End Get
        End Property

        Public ReadOnly Property ID() As String
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' Returns the login name, not the _name title that the CSOM constructor sets.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _loginName
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property OwnerIsUser() As Boolean
            Get
                Return _ownerIsUser
            End Get
        End Property

        Public ReadOnly Property OwnerID() As String
            Get
                Return _ownerID
            End Get
        End Property

        Public ReadOnly Property Members() As List(Of SPUser)
            Get
                Return _members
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

        Public ReadOnly Property CSOMGroup() As Microsoft.SharePoint.Client.Group
            Get
                Return _csomGroup
            End Get
        End Property
#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Reads the attributes in order. A missing attribute throws a NullReferenceException that
        ''' is logged and stops the rest, so the later fields and the member and role fetches are
        ''' never done.
        ''' </summary>
        Private Sub InitializeSPGroup(ByVal e As XmlElement)
            Try
                _id = e.Attributes(ConstantString.Key_ID).Value
                _loginName = e.Attributes(ConstantString.Key_Name).Value
                _description = e.Attributes(ConstantString.Key_Description).Value
                ' The attribute text is converted to Boolean implicitly, so "True" or "False"
                ' works; text that does not convert throws into the catch and stops
                ' initialization.
                _ownerIsUser = e.Attributes(ConstantString.Key_IsUser).Value
                _ownerID = e.Attributes(ConstantString.Key_OID).Value
                _members = GetUserCollection(_loginName)
                If _isAssociatedRoleCacheRequired Then
                    _associatedRoles = GetRoleCollection(_loginName)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.InitializeSPUser, ConstantString.AnErrorOccuredWhileProcessingUserNode, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Creates a UserGroup SOAP client for the parent web's management URL with the web's
        ''' credentials and asks for the users of the named group. It wraps each User element as an
        ''' SPUser without fetching that user's roles (last argument False) and writes _members as
        ''' well as returning it.
        ''' </summary>
        Private Function GetUserCollection(ByVal loginName As String) As List(Of SPUser)
            Try
                Dim userGroup As UserGroupManagement.UserGroup = Nothing
                Dim usercollectionNode As XmlNode = Nothing
                Dim errorMessage As String = String.Empty
                Try
                    userGroup = New UserGroupManagement.UserGroup()
                    userGroup.Url = GetManagementUrl(_parentWeb.Url, ManagementType.UserGroup)
                    userGroup.Credentials = _parentWeb.RequestManager.Credentials
                    _parentWeb.RequestManager.AssociateCredentialConfiguration(CType(userGroup, System.Web.Services.Protocols.SoapHttpClientProtocol), _parentWeb.Url)
                    usercollectionNode = userGroup.GetUserCollectionFromGroup(loginName)
                    ' The list is reset only after the service call succeeds, so after a failed
                    ' call _members keeps its previous contents and those are returned.
                    _members = New List(Of SPUser)()
                    If Not usercollectionNode Is Nothing Then
                        Dim doc As New XmlDocument
                        ' Loading the node's OuterXml into a fresh document lets
                        ' GetElementsByTagName find User elements at any depth under the returned
                        ' node.
                        doc.LoadXml(usercollectionNode.OuterXml)
                        Dim userNode As XmlNode
                        For Each userNode In doc.GetElementsByTagName(ConstantString.User)
                            Dim user As New SPUser(_parentWeb, CType(userNode, XmlElement), False)
                            _members.Add(user)
                        Next
                    End If
                Catch servicex As Exception
                    errorMessage = ConstantString.AnErrorOccured & _parentWeb.Url & ConstantString.GettingRoleAssignmentForSubsite
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.ExceptionInSPGroupClass, errorMessage, loginName, servicex.Message)
                Finally
                    If Not userGroup Is Nothing Then
                        ' Disposed in Finally so the SOAP client is released whether or not the
                        ' call succeeded.
                        userGroup.Dispose()
                        userGroup = Nothing
                    End If
                End Try
                Return _members
            Catch ex As Exception
                ' Reached only if something outside the inner Try throws; the function then
                ' returns Nothing.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.ExceptionInSPGroupClass, ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Chooses between two paths by the web's version family. At or above
        ''' SPVersion.SPServicesDotNet2003SP1 it scans the web's already loaded CSOM role
        ''' assignments; below that it calls the UserGroup SOAP service. Either path stores the
        ''' result in _associatedRoles.
        ''' </summary>
        Private Function GetRoleCollection(ByVal loginName As String) As SPRoleDefinitionCollection

            If CInt(_parentWeb.Version.Family) >= SPVersion.SPServicesDotNet2003SP1 Then
                ' When RoleAssignmentsCSOM is Nothing, this path falls through, the function
                ' returns Nothing, and _associatedRoles is left unchanged.
                If Not _parentWeb.RoleAssignmentsCSOM Is Nothing Then
                    For Each roleAssignmentSuper As Microsoft.SharePoint.Client.RoleAssignment In _parentWeb.RoleAssignmentsCSOM
                        Dim grpLoginName As String = roleAssignmentSuper.Member.LoginName
                        Try
                            ' An assignment belongs to this group when its member's login name
                            ' equals the argument, ignoring case, or when its member ID matches
                            ' _id; for example, a member with ID 7 matches _id "7".
                            If String.Equals(grpLoginName, loginName, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(_id, roleAssignmentSuper.Member.Id.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                _associatedRoles = New SPRoleDefinitionCollection(_parentWeb)
                                For Each roleDefinition As Microsoft.SharePoint.Client.RoleDefinition In roleAssignmentSuper.RoleDefinitionBindings
                                    Dim spRoleDefinitionCSOM As New SPRoleDefinition(_parentWeb, roleDefinition)
                                    _associatedRoles.AddToCollection(spRoleDefinitionCSOM)
                                Next
                                ' Only the first matching assignment is used, and its bindings
                                ' replace any roles held before.
                                Exit For
                            End If
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.AnErrorOccuredWhileGettingRoleAssignment, ex.Message, _loginName)
                        End Try
                    Next

                    ' When no assignment matches, returns whatever _associatedRoles already held,
                    ' which may be Nothing.
                    Return _associatedRoles
                End If

            Else
                Try
                    Dim userGroup As UserGroupManagement.UserGroup = Nothing
                    Dim roleCollectionNode As XmlNode = Nothing
                    Dim errorMessage As String = String.Empty
                    Try
                        userGroup = New UserGroupManagement.UserGroup()
                        userGroup.Url = GetManagementUrl(_parentWeb.Url, ManagementType.UserGroup)
                        userGroup.Credentials = _parentWeb.RequestManager.Credentials
                        _parentWeb.RequestManager.AssociateCredentialConfiguration(CType(userGroup, System.Web.Services.Protocols.SoapHttpClientProtocol), _parentWeb.Url)
                        roleCollectionNode = userGroup.GetRoleCollectionFromGroup(loginName)
                        ' A fresh collection is created after the call, so a group with no roles
                        ' yields an empty collection rather than Nothing, while a failed call
                        ' keeps the previous value.
                        _associatedRoles = New SPRoleDefinitionCollection(ParentWeb)
                        If Not roleCollectionNode Is Nothing Then
                            Dim doc As New XmlDocument
                            doc.LoadXml(roleCollectionNode.OuterXml)
                            Dim roleNode As XmlNode
                            For Each roleNode In doc.GetElementsByTagName(ConstantString.Role)
                                ' Passing True makes SPRoleDefinition parse the permission mask as
                                ' an enum name or number instead of using CULng.
                                Dim roleDefinition As New SPRoleDefinition(_parentWeb, CType(roleNode, XmlElement), True)
                                _associatedRoles.AddToCollection(roleDefinition)
                            Next
                        End If
                    Catch ex As SoapException
                        errorMessage = ConstantString.AnErrorOccurredWhileGettingRoleAssignmentForGroup & loginName & ConstantString.GettingRoleAssignmentForSubsite
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.ErrorCollectingRoleAssignment, errorMessage, FaultText(ex))
                    Catch ex As Exception
                        errorMessage = ConstantString.AnErrorOccurredWhileGettingRoleAssignmentForGroup & loginName & ConstantString.GettingRoleAssignmentForSubsite
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.ErrorCollectingRoleAssignment, errorMessage, ex.Message)
                    Finally
                        If Not userGroup Is Nothing Then
                            userGroup.Dispose()
                            userGroup = Nothing
                        End If
                    End Try
                    ' Returned on both success and caught failure; only an error outside the inner
                    ' Try makes the function return Nothing.
                    Return _associatedRoles
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.UserTextStart, ConstantString.ErrorCollectingRoleAssignment, ex.Message)
                End Try
            End If

        End Function

#End Region


    End Class

End Namespace
