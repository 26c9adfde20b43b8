Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>
    ''' A web service proxy whose requests can carry the header that tells a forms-authenticated
    ''' server the client accepts forms sign-in.
    ''' </summary>
    Public Interface IHttpWebRequestConfiguration
        WriteOnly Property IncludeFormsAuthAcceptedHeader As Boolean
    End Interface
End Namespace
