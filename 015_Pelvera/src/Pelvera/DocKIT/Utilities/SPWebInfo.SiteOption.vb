Namespace Pelvera.DocKIT.Utilities

    Partial Class SPWebInfo
        ''' <summary>
        ''' The visible site templates the web offers in its language, read as SPWeb.AllWebTemplates
        ''' reads them: through CSOM from SharePoint 2010 on, else through the Sites web service.
        ''' </summary>
        Public Function GetWebTemplates() As Task(Of List(Of Templates))
            Dim manager As New HttpRequestManager(Context)
            Dim lcid As String = CStr(Language)
            If Context.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                Return Task.Run(Function() manager.CSOM.GetAvailableTemplateProperties(Url, lcid))
            End If
            Return Task.Run(Function() manager.Soap.GetAvailableTemplateProperties(Url, lcid))
        End Function
    End Class

End Namespace
