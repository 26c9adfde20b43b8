Imports System.Xml
Imports Pelvera.DocKIT.Utilities.DocumentOptions

Namespace Pelvera.DocKIT.Utilities
	''' <summary>
	''' Represents a <see cref="SPPrincipal"/> object in SharePoint.
	''' </summary>
	Public Class SPPrincipal
		Implements ISPPrincipal
		Private ReadOnly _id As String
		Private ReadOnly _name As String
		Private ReadOnly _loginName As String
		Private ReadOnly _email As String
		Private ReadOnly _description As String
		Private ReadOnly _principalType As PrincipalType
		Private ReadOnly _context As SPClaimsContext

		''' <summary>
		''' Any attribute missing from the element is stored as an empty string, so the text
		''' properties never return Nothing.
		''' </summary>
		Friend Sub New(ByVal claimsContext As SPClaimsContext, ByVal principalElement As XmlElement)
			_context = claimsContext

			_id = ReadAttribute(SPPrincipalAttributes.Id, principalElement)
			_name = ReadAttribute(SPPrincipalAttributes.Title, principalElement)
			_loginName = ReadAttribute(SPPrincipalAttributes.LoginName, principalElement)
			_email = ReadAttribute(SPPrincipalAttributes.Email, principalElement)
			_description = ReadAttribute(SPPrincipalAttributes.Description, principalElement)
			' With no IsSecurityGroup attribute the principal is taken to be a SharePoint group.
			' With the attribute, it is either a security group or a user.
			If principalElement.HasAttribute(SPPrincipalAttributes.IsSecurityGroup) Then
				_principalType = ConvertToPrincipalType(principalElement.Attributes(SPPrincipalAttributes.IsSecurityGroup).Value)
			Else
				_principalType = PrincipalType.SharePointGroup
			End If
		End Sub

		''' <summary>
		''' Gets the ID of the principal.
		''' </summary>
		Public ReadOnly Property Id As String Implements ISPPrincipal.Id
			Get
				Return _id
			End Get
		End Property

		''' <summary>
		''' Gets the name of the principal.
		''' </summary>
		Public ReadOnly Property Name As String Implements ISPPrincipal.Name
			Get
				Return _name
			End Get
		End Property

		''' <summary>
		''' Gets the login name of the principal.
		''' </summary>
		Public ReadOnly Property LoginName As String Implements ISPPrincipal.LoginName
			Get
				Return _loginName
			End Get
		End Property

		''' <summary>
		''' Gets the email of the principal.
		''' </summary>
		Public ReadOnly Property Email As String Implements ISPPrincipal.Email
			Get
				Return _email
			End Get
		End Property

		''' <summary>
		''' Gets the description of the principal.
		''' </summary>
		Public ReadOnly Property Description As String Implements ISPPrincipal.Description
			Get
				Return _description
			End Get
		End Property

		''' <summary>
		''' Gets the SharePoint principal type.
		''' </summary>
		Public ReadOnly Property PrincipalType As PrincipalType Implements ISPPrincipal.PrincipalType
			Get
				Return _principalType
			End Get
		End Property

		''' <summary>
		''' Gets the SharePoint claims context object.
		''' </summary>
		Public ReadOnly Property Context As SPClaimsContext Implements ISPPrincipal.Context
			Get
				Return _context
			End Get
		End Property

		Private Function ConvertToPrincipalType(ByVal isSecurityGroup As String) As PrincipalType
			' Convert.ToBoolean accepts only "True" or "False", in any letter case. Any other
			' text, such as "1", throws a FormatException out of the constructor.
			Return If(Convert.ToBoolean(isSecurityGroup) = True, PrincipalType.SecurityGroup, PrincipalType.User)
		End Function

		''' <summary>
		''' Returns String.Empty rather than Nothing when the attribute is absent.
		''' </summary>
		Private Function ReadAttribute(ByVal attributeName As String, ByVal element As XmlElement) As String
			Return If(element.HasAttribute(attributeName), element.Attributes(attributeName).Value, String.Empty)
		End Function
	End Class

End Namespace
