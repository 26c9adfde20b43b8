Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>
    ''' Addresses of a web's SharePoint services, and the URL and text encodings its requests use.
    ''' </summary>
    Partial Public Class HttpRequestManager

        ''' <summary>The web services a web offers under /_vti_bin.</summary>
        Public Enum ManagementType
            List
            Web
            Site
            SiteData
            Version
            View
            WebPart
            Forms
            Permission
            UserGroup
            AclManagement
            People
            TaxonomyService
            Workflow
        End Enum

        ''' <summary>
        ''' The address of a service of the web at webUrl, e.g. http://host/site/_vti_bin/Lists.asmx.
        ''' </summary>
        Public Shared Function GetManagementUrl(webUrl As String, type As ManagementType) As String
            Dim service As String
            Select Case type
                Case ManagementType.List : service = "Lists.asmx"
                Case ManagementType.Web : service = "Webs.asmx"
                Case ManagementType.Site : service = "Sites.asmx"
                Case ManagementType.SiteData : service = "SiteData.asmx"
                Case ManagementType.Version : service = "Versions.asmx"
                Case ManagementType.View : service = "Views.asmx"
                Case ManagementType.WebPart : service = "WebPartPages.asmx"
                Case ManagementType.Forms : service = "Forms.asmx"
                Case ManagementType.Permission : service = "Permissions.asmx"
                Case ManagementType.UserGroup, ManagementType.AclManagement : service = "UserGroup.asmx"
                Case ManagementType.People : service = "People.asmx"
                Case ManagementType.TaxonomyService : service = "TaxonomyClientService.asmx"
                Case Else : service = "Workflow.asmx"
            End Select
            Return webUrl.TrimEnd("/"c) & "/_vti_bin/" & service
        End Function

        Public Shared Function UrlEncode(value As String) As String
            Return Uri.EscapeDataString(value)
        End Function

        Public Shared Function UnescapeDataString(value As String) As String
            Return Uri.UnescapeDataString(value)
        End Function

        ''' <summary>
        ''' Decodes the HTML entities of a server reply. Servers that escape every non-ASCII
        ''' character send numeric entities, which are decoded the same way.
        ''' </summary>
        Public Shared Function HtmlDecode(value As String, largeCharacterSupport As Boolean) As String
            Return System.Net.WebUtility.HtmlDecode(value)
        End Function

    End Class
End Namespace
