Imports System.Net

Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>A web client whose requests carry the request manager's credentials and cookies.</summary>
    Friend Class CookedWebClient
        Inherits WebClient

        Public Property RequestManager As HttpRequestManager

        Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
            Dim request As WebRequest = MyBase.GetWebRequest(address)
            If RequestManager IsNot Nothing Then RequestManager.AssociateCredentialConfiguration(request)
            Return request
        End Function
    End Class
End Namespace
