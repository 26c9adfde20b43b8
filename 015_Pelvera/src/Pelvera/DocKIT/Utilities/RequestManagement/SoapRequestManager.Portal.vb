Imports System.Net

Namespace Pelvera.DocKIT.Utilities.RequestManagement
    Partial Class SoapRequestManager

        ''' <summary>
        ''' Whether the web belongs to a portal: the top site answers its site administration page
        ''' (adminPageUrl, relative to the top site).
        ''' </summary>
        Friend Function GetPortalSubSite(topSiteUrl As String, adminPageUrl As String) As Boolean
            Try
                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(topSiteUrl.TrimEnd("/"c) & adminPageUrl), HttpWebRequest)
                request.Method = "HEAD"
                Me._requestManager.AssociateCredentialConfiguration(request)
                Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                    Return response.StatusCode = HttpStatusCode.OK
                End Using
            Catch ex As WebException
                Return False
            End Try
        End Function

    End Class
End Namespace
