' Holds one SharePoint role definition, with its name, ID, role type, description, hidden flag,
' rights and permission masks, built from a request result, an XML Role node or a CSOM
' RoleDefinition. Which fields are filled depends on the constructor: only the request-result
' constructor sets rights and the member list, only the XML constructor's numeric path sets the
' permission-mask ID, and only the CSOM constructor keeps the CSOM BasePermissions. For one
' version family, members are gathered during construction by CollectRoleDefinitionMembers, either
' directly or through a CollectMember request that receives this instance.
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Core.Logging
Imports System.Xml
Imports System.Enum
Namespace Pelvera.DocKIT.Utilities
    Public Class SPRoleDefinition

#Region " Private Members "

        Private _parentWeb As SPWeb = Nothing
        Private _id As String = Nothing
        Private _name As String = Nothing
        Private _description As String = Nothing
        Private _permissions As SPBasePermission = SPBasePermission.EmptyMask
        Private _permissionMaskID As String = Nothing
        Private _rights As SPRights = SPRights.EmptyMask
        Private _roleType As SPRoleType = SPRoleType.None
        Private _hidden As Boolean = False
        ''' <summary>
        ''' Created only by the request-result constructor, so it is Nothing for instances built by
        ''' the other two.
        ''' </summary>
        Private _rdMembers As List(Of MemberCollectRequestResult)
        Private _isUserLogin As Boolean = False
        ''' <summary>
        ''' Filled by the CSOM constructor, or lazily by CSOMBasePermissions on first read.
        ''' </summary>
        Private _csomBasePermissions As Microsoft.SharePoint.Client.BasePermissions = Nothing


#End Region

#Region " Constructors "

        Friend Sub New(ByVal web As SPWeb, ByVal rolResult As RoleDefinitionRequestResult)
            _parentWeb = web
            _id = rolResult.MemberID
            _name = rolResult.RoleName
            _roleType = rolResult.RoleType
            _rights = rolResult.Rights
            _permissions = rolResult.Permissions
            _description = rolResult.Description
            _rdMembers = New List(Of MemberCollectRequestResult)()
            _isUserLogin = rolResult.IsUserLogin
            ' Members are collected only when the version family is SharePointPortalServer2003 and
            ' the web is not a portal subsite. _rdMembers and _isUserLogin must be set above this
            ' point because CollectRoleDefinitionMembers uses them.
            If _parentWeb.Version.Family = SPVersion.SharePointPortalServer2003 And _parentWeb.IsPortalSubsite = False Then
                CollectRoleDefinitionMembers()
            End If
        End Sub

        ''' <summary>
        ''' The Name, ID, RoleType and Description attributes are required, and with no Try here a
        ''' missing one throws to the caller. Hidden is optional and stays False when absent.
        ''' </summary>
        Friend Sub New(ByVal web As SPWeb, ByVal roleNode As XmlNode, Optional ByVal isFromSPContext As Boolean = False)
            _parentWeb = web
            _name = roleNode.Attributes(ConstantString.Key_Name).Value
            _id = roleNode.Attributes(ConstantString.Key_ID).Value
            _roleType = GetRoleType(roleNode.Attributes(ConstantString.Key_RoleType).Value)
            _description = roleNode.Attributes(ConstantString.Key_Description).Value
            If Not roleNode.Attributes(ConstantString.Key_Hidden) Is Nothing Then _hidden = Boolean.Parse(roleNode.Attributes(ConstantString.Key_Hidden).Value)
            ' Permission masks are read only for version families above
            ' SharePointPortalServer2003; older families keep EmptyMask.
            If _parentWeb.Version.Family > SPVersion.SharePointPortalServer2003 Then
                If isFromSPContext Then
                    ' Accepts an enum name or a numeric string, ignoring case; if parsing fails,
                    ' TryParse leaves _permissions at the enum's zero value and no error is
                    ' raised.
                    [Enum].TryParse(roleNode.Attributes(ConstantString.Key_PermissionMask).Value, True, _permissions)
                Else
                    ' Here the mask must be unsigned numeric text; for example, "3" yields the
                    ' value with bits 0 and 1 set. The raw text is kept for PermissionMaskId,
                    ' which stays Nothing on every other path.
                    _permissions = CType(CULng(roleNode.Attributes(ConstantString.Key_PermissionMask).Value), SPBasePermission)
                    _permissionMaskID = roleNode.Attributes(ConstantString.Key_PermissionMask).Value.ToString()
                End If
            End If
        End Sub

        ''' <summary>
        ''' _permissions and _rights stay EmptyMask here, because the CSOM permissions are kept in
        ''' _csomBasePermissions instead. The role type comes from the RoleTypeKind name passed
        ''' through GetRoleType.
        ''' </summary>
        Friend Sub New(ByVal web As SPWeb, ByVal rolResult As Microsoft.SharePoint.Client.RoleDefinition)
            _csomBasePermissions = rolResult.BasePermissions
            _parentWeb = web
            _name = rolResult.Name
            _id = rolResult.Id
            _description = rolResult.Description
            _hidden = rolResult.Hidden
            _roleType = GetRoleType(rolResult.RoleTypeKind.ToString())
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

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property Rights() As SPRights
            Get
                Return _rights
            End Get
            
        End Property

        Public ReadOnly Property RoleType() As SPRoleType
            Get
                Return _roleType
            End Get
        End Property

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _parentWeb
            End Get
        End Property

        Public ReadOnly Property BasePermissions() As SPBasePermission
            Get
                Return _permissions
            End Get
        End Property

        Public ReadOnly Property PermissionMaskId() As String
            Get
                Return _permissionMaskID
            End Get
        End Property

        Public ReadOnly Property Hidden() As Boolean
            Get
                Return _hidden
            End Get
        End Property

        Public ReadOnly Property RoleDefinitionMembers() As List(Of MemberCollectRequestResult)
            Get
                Return _rdMembers
            End Get
        End Property

        Public ReadOnly Property IsUserLogin() As Boolean
            Get
                Return _isUserLogin
            End Get
        End Property

        ''' <summary>
        ''' On an instance not built from CSOM, the first read fetches the definition by name
        ''' through the request manager's CSOM helper and caches its permissions; later reads return
        ''' the cached value.
        ''' </summary>
        Public ReadOnly Property CSOMBasePermissions() As Microsoft.SharePoint.Client.BasePermissions
            Get
                If _csomBasePermissions Is Nothing Then
                    Dim roleDefinition As Microsoft.SharePoint.Client.RoleDefinition = _parentWeb.RequestManager.CSOM.GetRoleDefinitionBasic(_parentWeb, _name)
                    _csomBasePermissions = roleDefinition.BasePermissions
                End If
                Return _csomBasePermissions
            End Get
        End Property

#End Region

#Region " Functions "

        ''' <summary>
        ''' Maps two accepted spellings per role type to one SPRoleType by exact string match; any
        ''' other string, including an unlisted CSOM kind name, gives None.
        ''' </summary>
        Public Function GetRoleType(ByVal roleType As String) As SPRoleType
            Select Case roleType
                Case ConstantString.Administrator, ConstantString.FullControl
                    Return SPRoleType.Administrator
                Case ConstantString.Design, ConstantString.WebDesigner
                    Return SPRoleType.WebDesigner
                Case ConstantString.Approve, ConstantString.Guest
                    Return SPRoleType.Guest
                Case ConstantString.Read, ConstantString.Reader
                    Return SPRoleType.Reader
                Case ConstantString.Contribute, ConstantString.Contributor
                    Return SPRoleType.Contributor
                Case Else
                    Return SPRoleType.None
            End Select
        End Function

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Does nothing when the name is empty. A user-login definition adds itself as a single
        ''' User member, which needs _id to be numeric text for CInt. Otherwise it sends a
        ''' CollectMember request carrying an SPPermissionFor2003 built from the web URL, the web
        ''' and this instance. Any error is logged, not thrown.
        ''' </summary>
        Private Sub CollectRoleDefinitionMembers()
            Dim reqPos As SPPermissionFor2003 = Nothing
            Try
                If _name <> String.Empty Then
                    If _isUserLogin Then
                        Dim m As New MemberCollectRequestResult(CInt(_id), _name, MemberCollectRequestResult.MemberType.User)
                        AddMembers(m)
                    Else
                        reqPos = New SPPermissionFor2003(_parentWeb.Url, _parentWeb, Me)
                        ParentWeb.RequestManager.SendRequest(RequestType.CollectMember, reqPos, True, "")
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.SPRoleDefinitionText, ConstantString.CollectRoleDefinitionMembers, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Public so code outside the class can append members. It works only once _rdMembers
        ''' exists; otherwise the add throws and the error is only logged.
        ''' </summary>
        Public Sub AddMembers(ByVal member As MemberCollectRequestResult)
            Try
                _rdMembers.Add(member)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ConstantString.SPRoleDefinitionText, ConstantString.AddMembers, ex.Message)
            End Try
        End Sub

#End Region

    End Class

End Namespace
