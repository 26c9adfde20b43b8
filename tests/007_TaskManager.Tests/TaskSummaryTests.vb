Public Class TaskSummaryTests
    Inherits DialogTest

    ' The summary of a saved import task is written as an HTML page naming its site.
    <Fact>
    Public Sub SummaryOfAnImportTaskIsHtml()
        Dim task As New Pelvera.Dockit.Importing.Model.TaskSettings("Shares A", "Dockit.AllList")
        task.Site.URL = "http://127.0.0.1:8080/sites/docs"
        task.Site.SaveCredentials = True
        task.Site.DomainUserName = "CONTOSO\ann"
        task.Save(False)

        ' Mono's WebBrowser has no engine and keeps no document, so the page is read from the
        ' viewer's builder after the stages Load runs before it hands the page to the browser.
        Dim viewer As New Global.TaskManager.TaskSummaryViewer("Shares A", "Dockit.AllList", Nothing, Pelvera.DMS.TaskManager.TasksFolderPath)
        For Each stage In {"OnPrepareLoad", "OnBeginLoad", "OnLoad"}
            GetType(Global.TaskManager.TaskSummaryViewer).GetMethod(stage, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(viewer, Nothing)
        Next
        Dim page = GetType(Global.TaskManager.TaskSummaryViewer).GetField("_documentTextBuilder", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(viewer).ToString()
        Assert.StartsWith("<!DOCTYPE html>", page)
        Assert.Contains("http://127.0.0.1:8080/sites/docs", page)
        Assert.Contains("</table>", page)
        Assert.Equal("<tr><td class=""name"">Credentials</td><td>Saved for CONTOSO\ann</td></tr>", viewer.TaskAccountName)
    End Sub
End Class
