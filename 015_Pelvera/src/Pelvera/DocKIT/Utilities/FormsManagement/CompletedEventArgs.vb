Option Strict Off
Option Explicit On

Namespace Pelvera.DocKIT.Utilities.FormsManagement

    ' Completion handlers and argument types of the asynchronous web service calls in this
    ' namespace, in the form the service proxies raise them.

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetFormCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetFormCollectionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetFormCompletedEventHandler(ByVal sender As Object, ByVal e As GetFormCompletedEventArgs)

End Namespace
