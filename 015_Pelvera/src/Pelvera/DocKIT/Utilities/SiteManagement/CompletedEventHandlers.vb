' Delegate types for the completion events of the site management SOAP client's asynchronous
' calls. Each names its own args type, except DeleteWeb, which uses the framework's
' AsyncCompletedEventArgs directly. A handler runs when its call finishes and should check for an
' error or cancellation first.
Namespace Pelvera.DocKIT.Utilities.SiteManagement
#Region "Namespaces"
#End Region

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateWebCompletedEventHandler(ByVal sender As Object, ByVal e As CreateWebCompletedEventArgs)

    ''' <summary>
    ''' AsyncCompletedEventArgs means this call returns no value; the handler gets only Error,
    ''' Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub DeleteWebCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ExportSolutionCompletedEventHandler(ByVal sender As Object, ByVal e As ExportSolutionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ExportWebCompletedEventHandler(ByVal sender As Object, ByVal e As ExportWebCompletedEventArgs)

    ''' <summary>
    ''' Same name as the SiteDataManagement delegate but bound to this namespace's
    ''' GetSiteCompletedEventArgs; the two are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetSiteCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetSiteTemplatesCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteTemplatesCompletedEventArgs)

    ''' <summary>
    ''' The plain and Information form-digest calls each report through their own args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetUpdatedFormDigestCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdatedFormDigestCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetUpdatedFormDigestInformationCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdatedFormDigestInformationCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ImportWebCompletedEventHandler(ByVal sender As Object, ByVal e As ImportWebCompletedEventArgs)
End Namespace
