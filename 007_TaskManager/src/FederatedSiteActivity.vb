' Carries a site's verification state as a WCF data contract: the UTC time it was last verified,
' its SiteStatus and its login URL. Each is a serialized data member backed by a private field,
' and SiteStatus serializes its members through EnumMember.
Imports System.Runtime.Serialization


<System.Runtime.Serialization.DataContractAttribute()>  _
Public Class FederatedSiteActivity
   
   Private _VerifiedTimeUtc As Date
   
   Private _IsActive As SiteStatus
   
   Private _LoginUrl As String
   
   <System.Runtime.Serialization.DataMemberAttribute()>  _
   Public Property VerifiedTimeUtc() As Date
      Get
         Return Me._VerifiedTimeUtc
      End Get
      Set
         Me._VerifiedTimeUtc = value
      End Set
   End Property
   
   <System.Runtime.Serialization.DataMemberAttribute()>  _
   Public Property IsActive() As SiteStatus
      Get
         Return Me._IsActive
      End Get
      Set
         Me._IsActive = value
      End Set
   End Property
   
   <System.Runtime.Serialization.DataMemberAttribute()>  _
   Public Property LoginUrl() As String
      Get
         Return Me._LoginUrl
      End Get
      Set
         Me._LoginUrl = value
      End Set
   End Property
End Class

<System.Runtime.Serialization.DataContractAttribute()>  _
Public Enum SiteStatus
   
   <System.Runtime.Serialization.EnumMemberAttribute()>  _
   NotYetVerified = 0
   
   <System.Runtime.Serialization.EnumMemberAttribute()>  _
   PersistentConnectivity = 1
   
   <System.Runtime.Serialization.EnumMemberAttribute()>  _
   Inactive = 2
End Enum
