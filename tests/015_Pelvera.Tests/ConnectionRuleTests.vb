Imports System.Globalization
Imports System.IO
Imports System.Net
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports SharePointStandIn

' The rules the connect step rests on: the server's version header picks the version family, and
' any page address inside a site opens that site's web; and the date rule the older model reads
' item values by.
Public Class ConnectionRuleTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "standin-" & Guid.NewGuid().ToString("N"))
    Private _server As StandInServer

    Public Sub New()
        SyncLock GetType(LogService)
            If LogService.ActiveLogWriter Is Nothing Then LogService.CreateLogWriter(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "015-tests-" & Guid.NewGuid().ToString("N"))).FullName, "015_Pelvera.Tests", New Dictionary(Of String, String))
        End SyncLock
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _server IsNot Nothing Then _server.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Function Connect(version As String, path As String) As SPClaimsContext
        _server = StandInServer.StartOnFreePort(_folder)
        _server.Seed("{""Version"":""" & version & """,""Sites"":[{""RootWeb"":{""Title"":""Team"",""ServerRelativeUrl"":""/sites/team"",""Lists"":[{""Title"":""Docs"",""BaseTemplate"":101,""RootFolderUrl"":""/sites/team/Docs""}]}}]}")
        Return SPClaimsContext.CreateContextAsync(_server.BaseUrl & path, New NetworkCredential("admin", "secret", "standin")).Result
    End Function

    ' Each older major version takes its own branch (16 is checked where the context first connects); a major number the rule does not name counts as 2003.
    <Theory>
    <InlineData("15.0.0.4569", SPVersionFamily.SharePoint2013)>
    <InlineData("14.0.0.7015", SPVersionFamily.SharePoint2010)>
    <InlineData("12.0.0.6421", SPVersionFamily.SharePoint2007)>
    <InlineData("11.0.0.8000", SPVersionFamily.SharePoint2003)>
    Public Sub ServerVersionPicksTheVersionFamily(version As String, family As SPVersionFamily)
        Using context = Connect(version, "/sites/team")
            Assert.Equal(family, context.VersionFamily)
        End Using
    End Sub

    ' A site page is cut at /SitePages and a list view is walked up to the web that owns it: both
    ' open the site's own web, and later requests go to it.
    <Theory>
    <InlineData("/sites/team/SitePages/Home.aspx")>
    <InlineData("/sites/team/Docs/Forms/AllItems.aspx")>
    Public Sub AnyAddressInsideTheSiteOpensItsWeb(path As String)
        Using context = Connect("16.0.0.4327", path)
            Assert.Equal("Team", context.Web.Title)
            Assert.Equal(_server.BaseUrl & "/sites/team", context.BaseAddress.AbsoluteUri.TrimEnd("/"c))
        End Using
    End Sub

    ' Values in the fixed layout are read by position whatever the culture; any other layout is
    ' read in the given culture.
    <Theory>
    <InlineData("2024-03-05T07:08:09Z", "en-US")>
    <InlineData("05/03/2024 07:08:09", "en-GB")>
    Public Sub ItemDatesAreReadByPositionOrElseByCulture(value As String, culture As String)
        Assert.Equal(New DateTime(2024, 3, 5, 7, 8, 9), RpcRequestManager.GetDateObject(value, New CultureInfo(culture)))
    End Sub

    ' A 2013 or 2016 connection looks up the web's server-relative address from the REST answer,
    ' which comes back as XML unless JSON is asked for.
    <Fact>
    Public Sub ServerRelativeUrlIsReadFromTheWebAnswer()
        Using context = Connect("15.0.0.4569", "/sites/team")
            Assert.Equal("/sites/team", SPClaimsContext.GetServerRelativeUrlAsync(_server.BaseUrl & "/sites/team/Docs", New CookieContainer()).Result)
        End Using
    End Sub

End Class
