' Holds a four-part SharePoint version number and derives both a version type and a product family
' from its major part, with the site type stored alongside. Instances can be created only inside
' the assembly. The numbers are fixed after construction, and SiteType can change only through its
' Friend setter.
Imports Pelvera.DocKIT.Core

Namespace Pelvera.DocKIT.Utilities
	Public Class SPVersion
		''' <summary>The families of the 2003 portal server and of the 2003 services with SP1, as the role and user readers compare them.</summary>
		Public Const SharePointPortalServer2003 As SPVersionFamily = SPVersionFamily.SharePoint2003
		Public Const SPServicesDotNet2003SP1 As SPVersionFamily = SPVersionFamily.SharePoint2003

		Private _major As Integer
		Private _minor As Integer
		Private _phase As Integer
		Private _increment As Integer

		Friend Sub New(major As Integer, minor As Integer, phase As Integer, increment As Integer)
			_major = major
			_minor = minor
			_phase = phase
			_increment = increment
		End Sub

		Public ReadOnly Property Major() As Integer
			Get
				Return _major
			End Get
		End Property

		Public ReadOnly Property Minor() As Integer
			Get
				Return _minor
			End Get
		End Property

		Public ReadOnly Property Phase() As Integer
			Get
				Return _phase
			End Get
		End Property

		Public ReadOnly Property Increment() As Integer
			Get
				Return _increment
			End Get
		End Property

		Public ReadOnly Property VersionType() As SPVersionType
			Get
				Dim _type As SPVersionType

				' Majors 6, 11, 12 and 14 map to a type. Case 13 is empty, so 13, like any major
				' not listed, returns the enum's default value.
				Select Case _major
					Case 6
						_type = SPVersionType.WSS_Version_2
					Case 11
						_type = SPVersionType.SPS_2003
					Case 12
						_type = SPVersionType.WSS_Version_3
					Case 13
					Case 14
						_type = SPVersionType.SFS_Version_4
				End Select

				Return _type
			End Get
		End Property

		''' <summary>
		''' This is declared Overloads rather than Overrides, so a call through an Object reference
		''' runs Object.ToString and not this format.
		''' </summary>
		Public Overridable Overloads Function ToString() As String
			Return String.Format(Text.StringFormat.GeneralVersion, _major, _minor, _phase, _increment)
		End Function

		Public ReadOnly Property Family() As SPVersionFamily
			Get
				Dim _versionFamily As SPVersionFamily

				' For example, major 12 gives 2007, 14 gives 2010, 15 or higher gives 2013, and 6,
				' 11 or 13 fall through to 2003.
				If _major = 12 Then
					_versionFamily = SPVersionFamily.SharePoint2007
				ElseIf _major = 14 Then
					_versionFamily = SPVersionFamily.SharePoint2010
				ElseIf _major >= 15 Then
					_versionFamily = SPVersionFamily.SharePoint2013
				Else
					_versionFamily = SPVersionFamily.SharePoint2003
				End If

				Return _versionFamily
			End Get
		End Property

		Private _siteType As SPSiteType = SPSiteType.Site

		Public Property SiteType() As SPSiteType
			Get
				Return _siteType
			End Get
			Friend Set(ByVal value As SPSiteType)
				_siteType = value
			End Set
		End Property
	End Class
End Namespace
