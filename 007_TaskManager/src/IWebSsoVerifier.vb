' Declares a WCF service contract for checking sites: whether the service is mounted, a greeting,
' and whether a site is active or alive at a given login URL. It also reads, lists and deletes
' stored FederatedSiteActivity records and offers Close.
Imports System.ServiceModel

<ServiceContract> _
Public Interface IWebSsoVerifier

   <OperationContract> _
   Function IsMounted() As Boolean

   <OperationContract> _
   Function Greetings() As String

   <OperationContract> _
   Function IsActive(ByVal siteUrl As String) As Boolean

   <OperationContract> _
   Function IsAlive(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean

   <OperationContract> _
   Function GetSiteActivity(ByVal siteUrl As String) As FederatedSiteActivity

   <OperationContract> _
   Function GetAllSiteActivities() As Dictionary(Of String, FederatedSiteActivity)

   <OperationContract> _
   Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean

   <OperationContract> _
   Function DeleteAllSiteActivities() As Boolean

   <OperationContract> _
   Function Close() As Boolean

End Interface
