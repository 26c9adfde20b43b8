' Fetches alert details through a separate SPMetadataUpdaterService proxy, synchronously, unlike
' the task-based methods elsewhere in this class. The call is made only when the web's context
' reports a web service; every failure path is logged and ends in Nothing.
Imports Pelvera.Dockit
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.XPlicaListManagement12

Namespace SoapServices
    Partial Friend Class SoapListService

        'Get user alerts information.
        Friend Function GetAlerts(ByVal webInfo As Pelvera.DocKIT.Utilities.SPWebInfo) As Pelvera.DocKIT.Utilities.XPlicaListManagement12.AlertDetail()

            ' Without a web service the request is skipped and a "Not Authenticated!" error is
            ' logged.
            If (webInfo.Context.HasWebService) Then
                Try
                    Using spMetadataService As Pelvera.DocKIT.Utilities.XPlicaListManagement12.SPMetadataUpdaterService = New Pelvera.DocKIT.Utilities.XPlicaListManagement12.SPMetadataUpdaterService(Me.claimsContext)
                        ' The service address is the web URL with a fixed relative path appended.
                        spMetadataService.Url = webInfo.Url + $"/_vti_bin/XPlicaListManagement.asmx"
                        Dim returnValue As String = String.Empty
                        Return spMetadataService.GetAlerts(returnValue)
                    End Using
                Catch ex As Exception
                    ' Exceptions are logged and control falls through to the final Return, so
                    ' callers get Nothing both here and when no web service exists.
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError([Guid].Empty, $"SPDAS.WEBSERVICES.Rest.GetAlerts", $"Calling Web Service", ex.Message)
                End Try
            Else
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError([Guid].Empty, $"SPDAS.WEBSERVICES.Rest.GetAlerts", $"Calling Web Service", $"Not Authenticated!")
            End If
            Return Nothing

        End Function

    End Class
End Namespace
