Imports System.IO
Imports System.Net
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports SharePointStandIn

' Runs 015's older synchronous model (request managers) against the SharePoint stand-in server.
Public Class SynchronousModelTests
    Implements IDisposable

    Private Const Farm As String = "{""Sites"":[{""RootWeb"":{""Title"":""Team"",""ServerRelativeUrl"":""/sites/team"",""Lists"":[{""Title"":""Docs"",""BaseTemplate"":101,""Items"":[{""Values"":{""FileLeafRef"":""a.txt"",""Title"":""A""},""ContentFile"":""a.txt"",""Size"":11}]}]}}]}"

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "standin-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _server As StandInServer

    Public Sub New()
        SyncLock GetType(LogService)
            If LogService.ActiveLogWriter Is Nothing Then LogService.CreateLogWriter(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "015-tests-" & Guid.NewGuid().ToString("N"))).FullName, "015_Pelvera.Tests", New Dictionary(Of String, String))
        End SyncLock
        Directory.CreateDirectory(Path.Combine(_folder, "files"))
        File.WriteAllText(Path.Combine(_folder, "files", "a.txt"), "hello world")
        _server = StandInServer.StartOnFreePort(_folder)
        _server.Seed(Farm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    ' The RPC request manager downloads a library's document (FrontPage RPC "get document").
    <Fact>
    Public Sub RpcDownloadsADocument()
        Using context = SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team", New NetworkCredential("admin", "secret", "standin")).Result
            Dim manager As New HttpRequestManager(context)
            Using response = manager.Rpc.GetServerResponse(_server.BaseUrl & "/sites/team", "Docs/a.txt", "")
                Dim body As String = New StreamReader(response.GetResponseStream()).ReadToEnd()
                Assert.EndsWith("hello world", body)
            End Using
        End Using
    End Sub

    ' On a 2007 server the web's last change comes from the site data service.
    <Fact>
    Public Sub WebOnA2007ServerReadsItsLastChange()
        _server.Seed("{""Version"":""12.0.0.6421"",""Sites"":[{""RootWeb"":{""Title"":""Team"",""ServerRelativeUrl"":""/sites/team"",""LastItemModifiedDate"":""2024-03-05T07:08:09Z""}}]}")
        Using context = SPClaimsContext.CreateContextAsync(_server.BaseUrl & "/sites/team", New NetworkCredential("admin", "secret", "standin")).Result
            Dim web As SPWeb = New HttpRequestManager(context).Soap.GetRemoteWeb(_server.BaseUrl & "/sites/team")
            Assert.Equal(New DateTime(2024, 3, 5, 7, 8, 9), web.LastModified.ToUniversalTime())
        End Using
    End Sub

End Class
