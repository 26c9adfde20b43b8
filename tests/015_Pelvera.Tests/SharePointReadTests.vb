Imports System.IO
Imports System.Net
Imports System.Threading
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports SharePointStandIn

' Runs 015's reading of a SharePoint site against the SharePoint stand-in server on loopback.
Public Class SharePointReadTests
    Implements IDisposable

    Private Const Farm As String = "{""Sites"":[{""RootWeb"":{""Title"":""Team"",""ServerRelativeUrl"":""/sites/team"",""Features"":[""" & SiteFeature & """],""Webs"":[{""Title"":""Projects"",""ServerRelativeUrl"":""/sites/team/projects"",""Features"":[""" & WebFeature & """]}]}}]}"
    Private Const SiteFeature As String = "B21B090C-C796-4B0F-AC0F-7EF1659C20AE"
    Private Const WebFeature As String = "94C94CA6-B32F-4DA9-A9E3-1F3D343D7ECB"

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "standin-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _server As StandInServer

    Public Sub New()
        ' The program opens its log before it connects; so do the tests, once.
        SyncLock GetType(LogService)
            If LogService.ActiveLogWriter Is Nothing Then LogService.CreateLogWriter(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "015-tests-" & Guid.NewGuid().ToString("N"))).FullName, "015_Pelvera.Tests", New Dictionary(Of String, String))
        End SyncLock
        Directory.CreateDirectory(_folder)
        _server = StandInServer.StartOnFreePort(_folder)
        _server.Seed(Farm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Function Connect() As SPClaimsContext
        Return SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team", New NetworkCredential("admin", "secret", "standin")).Result
    End Function

    ' The context signs in, learns the server's version and mounts the site's web.
    <Fact>
    Public Sub ContextConnectsToTheSite()
        Using context = Connect()
            Assert.Equal("Team", context.Web.Title)
            Assert.Equal(SPVersionFamily.SharePoint2016, context.VersionFamily)
        End Using
    End Sub

    ' The web's subwebs and columns come back through the web services.
    <Fact>
    Public Sub WebReadsItsSubwebsAndColumns()
        Using context = Connect()
            Dim subwebs As New List(Of String)
            context.Web.GetWebTraversorAsync(Function(web)
                                                 subwebs.Add(web.Title)
                                                 Return Task.CompletedTask
                                             End Function, CancellationToken.None).Wait()
            Assert.Equal({"Projects"}, subwebs)

            Dim columns As New List(Of String)
            context.Web.GetFieldsAsync(Function(field)
                                           columns.Add(field.InternalName)
                                           Return Task.CompletedTask
                                       End Function, CancellationToken.None).Wait()
            Assert.Contains("Title", columns)
        End Using
    End Sub

    ' A subweb's own features and its site collection's come back apart, with their scope.
    <Fact>
    Public Sub WebReadsItsOwnAndItsSiteFeatures()
        Using context = SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team/projects", New NetworkCredential("admin", "secret", "standin")).Result
            Dim webFeatures As New List(Of String)
            Dim siteFeatures As New List(Of String)
            context.Web.GetActivatedWebFeaturesAsync(Function(id)
                                                         webFeatures.Add(id)
                                                         Return Task.CompletedTask
                                                     End Function, CancellationToken.None).Wait()
            context.Web.GetActivatedSiteFeaturesAsync(Function(id)
                                                          siteFeatures.Add(id)
                                                          Return Task.CompletedTask
                                                      End Function, CancellationToken.None).Wait()
            Assert.Equal({WebFeature}, webFeatures)
            Assert.Equal({SiteFeature}, siteFeatures)
        End Using
    End Sub

    ' The list templates the site offers.
    <Fact>
    Public Sub WebListsItsListTemplates()
        Using context = Connect()
            Dim templates = context.Web.GetListTemplates().Result
            Dim library = Assert.Single(templates, Function(t) t.TemplateType = 101)
            Assert.Equal("Document Library", library.TemplateDisplayName)
            Assert.Equal("DocumentLibrary", library.TemlateName)
        End Using
    End Sub

    ' The web's role assignments, each with its member, come back through the client object model.
    <Fact>
    Public Sub WebReadsItsRoleAssignments()
        Using context = Connect()
            Dim members As New List(Of String)
            context.Web.GetRoleAssignmentsUsingCsomAsync(Function(assignment)
                                                             members.Add(assignment.Member.Title)
                                                             Return Task.CompletedTask
                                                         End Function, CancellationToken.None).Wait()
            Assert.Equal({"Team Owners", "Team Visitors", "Team Members"}, members)
        End Using
    End Sub

    ' A web that cannot be reached gives no web, in both web models.
    <Fact>
    Public Sub AnUnreachableWebGivesNoWeb()
        Using context = Connect()
            Assert.Null(context.Web.GetRemoteWeb("http://127.0.0.1:1/sites/none"))
            Assert.Null(New RequestManagement.HttpRequestManager(context).Soap.GetRemoteWeb("http://127.0.0.1:1/sites/none"))
        End Using
    End Sub

    ' With the federated sign-in: the site's cookies open the context, and its REST reads use them.
    <Fact>
    Public Sub CookiesFromTheSignInOpenTheContext()
        Dim cookies = SPClaimsContext.GetCookiesAsync(_server.BaseUrl & "/sites/team", False).Result
        Assert.NotNull(cookies)
        Using context = SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team", cookies).Result
            Dim web = context.GetDocumentAsyncWithRetry("/sites/team/_api/web").Result
            Assert.Equal("Team", web.CreateNavigator().SelectSingleNode("//m:properties/d:Title", SPClaimsContext.DefaultNamespaces).Value)
        End Using
    End Sub

    ' With the forms sign-in: the login gives the site's authentication cookie, which opens the context.
    <Fact>
    Public Sub FormsSignInGivesTheCookie()
        Dim cookie = SPClaimsContext.GetCookie(_server.BaseUrl & "/sites/team", RequestManagement.SPAuthenticationMode.Forms, New NetworkCredential("ann", "secret"))
        Assert.NotNull(cookie)
        Dim cookies As New CookieContainer()
        cookies.Add(cookie)
        Using context = SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team", cookies).Result
            Assert.Equal("Team", context.Web.Title)
        End Using
    End Sub

    ' Online: the sign-in with a user name gives the site's cookie, and the context works as that user.
    <Fact>
    Public Sub OnlineSignInActsAsTheGivenUser()
        Dim helper As New RequestManagement.MsOnlineClaimsHelper(_server.BaseUrl & "/sites/team", "ann@contoso.com", "secret")
        Using context = SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team", helper.CookieContainer).Result
            Dim user = context.GetDocumentAsyncWithRetry("/sites/team/_api/web/currentuser").Result
            Assert.EndsWith("ann@contoso.com", user.CreateNavigator().SelectSingleNode("//m:properties/d:LoginName", SPClaimsContext.DefaultNamespaces).Value)
        End Using
    End Sub

End Class
