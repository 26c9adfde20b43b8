' Turns an XML role-definition element into a read-only permission-level object for a parent web,
' and pairs a principal with the role definitions bound to it. The constructor reads the element's
' attributes once and stores them in fields, which the properties then return unchanged.
' GetRoleType maps the role-type text to an SPRoleType. Base permissions are parsed from the XML
' only when the web's context reports a VersionFamily above zero.
Option Strict On


Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Utilities
Imports Microsoft.SharePoint.Client.WebParts
Imports System.Xml.Linq
Imports System.Security.Principal
Imports Pelvera.DocKIT.Utilities

Namespace Pelvera.DocKIT.Utilities

    Public Class SPPermissionLevelInfo
        Implements ISPRoleDefinition

        ''' <summary>
        ''' Taken from the parent web during construction; it decides whether base permissions are
        ''' read at all.
        ''' </summary>
        Private _context As SPClaimsContext
        Private _ID As String = Nothing
        Private _Name As String = Nothing
        Private _Description As String = Nothing
        ''' <summary>
        ''' Stays EmptyMask when VersionFamily is zero or below.
        ''' </summary>
        Private _basePermissions As SPBasePermission = SPBasePermission.EmptyMask
        Private _permissionMaskId As String = Nothing
        Private _Rights As SPRights = SPRights.EmptyMask
        Private _RoleType As SPRoleType = SPRoleType.None
        ''' <summary>
        ''' Stays False when the element has no hidden attribute.
        ''' </summary>
        Private _Hidden As Boolean = False

        Private _parentWeb As SPWebInfo

        ''' <summary>
        ''' The name, account-id, role-type and description attributes are required: a missing one
        ''' makes the attribute lookup return Nothing, and reading its Value then throws
        ''' NullReferenceException. The ID comes from the account-id attribute, not from a separate
        ''' id attribute.
        ''' </summary>
        Friend Sub New(ByVal web As SPWebInfo, ByVal roleElement As Xml.XmlElement)
            Me._parentWeb = web
            Me._context = web.Context
            Me._Name = roleElement.Attributes(CommonUtils.XML_NAME).Value
            Me._ID = roleElement.Attributes(CommonUtils.XML_ACCOUNT_ID).Value
            Me._RoleType = GetRoleType(roleElement.Attributes(CommonUtils.XML_ROLE_TYPE).Value)
            Me._Description = roleElement.Attributes(CommonUtils.XML_DESCRIPTION).Value
            ' The hidden attribute is optional, but when present Boolean.Parse throws
            ' FormatException unless the text is "True" or "False", ignoring case and surrounding
            ' spaces.
            If roleElement.Attributes(CommonUtils.XML_HIDDEN) IsNot Nothing Then
                Me._Hidden = Boolean.Parse(roleElement.Attributes(CommonUtils.XML_HIDDEN).Value)
            End If
            ' The parse ignores case and accepts comma-separated flag names. Its success flag is
            ' discarded, so unparsable text leaves the field at the enum's zero value instead of
            ' raising an error. The base-permission attribute must exist here, or reading its
            ' Value throws.
            If (Me._context.VersionFamily > 0) Then
                System.Enum.TryParse(roleElement.Attributes(CommonUtils.XML_BASE_PERMISSION).Value, True, Me._basePermissions)

            End If
        End Sub

        Public ReadOnly Property ID As String Implements ISPRoleDefinition.ID
            Get
                Return _ID
            End Get
        End Property

        Public ReadOnly Property Name As String Implements ISPRoleDefinition.Name
            Get
                Return Me._Name
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ISPRoleDefinition.Description
            Get
                Return Me._Description
            End Get
        End Property

        Public ReadOnly Property Rights As SPRights Implements ISPRoleDefinition.Rights
            Get
                Return Me._Rights
            End Get
        End Property


        Public ReadOnly Property RoleType As SPRoleType Implements ISPRoleDefinition.RoleType
            Get
                Return Me._RoleType
            End Get
        End Property

        Public ReadOnly Property ParentWeb As SPWebInfo Implements ISPRoleDefinition.ParentWeb
            Get
                Return Me._parentWeb
            End Get
        End Property

        Public ReadOnly Property BasePermissions As SPBasePermission Implements ISPRoleDefinition.BasePermissions
            Get
                Return Me._basePermissions
            End Get
        End Property

        Public ReadOnly Property PermissionMaskId As String Implements ISPRoleDefinition.PermissionMaskId
            Get
                Return Me._permissionMaskId
            End Get
        End Property

        Public ReadOnly Property Hidden As Boolean Implements ISPRoleDefinition.Hidden
            Get
                Return Me._Hidden
            End Get
        End Property

        ''' <summary>
        ''' Each role accepts either its CommonUtils constant or a second literal spelling. For
        ''' example, text equal to CommonUtils.XML_READER returns Reader. Any other text, including
        ''' Nothing, falls through to None.
        ''' </summary>
        Public Function GetRoleType(ByVal roleType As String) As SPRoleType
            Select Case roleType
                Case CommonUtils.XML_ADMINISTRATOR, "UNREADABLE_1"
                    Return SPRoleType.Administrator
                Case CommonUtils.XML_WEB_DESIGNER, "UNREADABLE_2"
                    Return SPRoleType.WebDesigner
                Case CommonUtils.XML_GUEST, "UNREADABLE_3"
                    Return SPRoleType.Guest
                Case CommonUtils.XML_READER, "UNREADABLE_4"
                    Return SPRoleType.Reader
                Case CommonUtils.XML_CONTRIBUTOR, "UNREADABLE_5"
                    Return SPRoleType.Contributor
                Case Else
                    Return SPRoleType.None
            End Select
        End Function


    End Class

    ''' <summary>
    ''' Holds one principal together with the role definitions bound to it.
    ''' </summary>
    Public Class RoleAssignmentInfo
        Private ReadOnly _mem As ISPPrincipal
        Private ReadOnly _roleDefinitionBindings As List(Of ISPRoleDefinition)

        ''' <summary>
        ''' The list is stored as given, not copied, so later changes the caller makes to it show
        ''' through RoleDefinitionBindings.
        ''' </summary>
        Friend Sub New(ByVal member As ISPPrincipal, ByVal roleDefinitionBindings As List(Of ISPRoleDefinition))
            _mem = member
            _roleDefinitionBindings = roleDefinitionBindings
        End Sub

        Public ReadOnly Property Member As ISPPrincipal
            Get
                Return _mem
            End Get
        End Property

        Public ReadOnly Property RoleDefinitionBindings As List(Of ISPRoleDefinition)
            Get
                Return _roleDefinitionBindings
            End Get
        End Property

    End Class

End Namespace
