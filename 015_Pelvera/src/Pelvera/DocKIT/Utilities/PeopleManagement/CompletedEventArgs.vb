Option Strict Off
Option Explicit On

Namespace Pelvera.DocKIT.Utilities.PeopleManagement

    ' Completion handlers and argument types of the asynchronous web service calls in this
    ' namespace, in the form the service proxies raise them.

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub IsClaimsModeCompletedEventHandler(ByVal sender As Object, ByVal e As IsClaimsModeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub ResolvePrincipalsCompletedEventHandler(ByVal sender As Object, ByVal e As ResolvePrincipalsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub SearchPrincipalsCompletedEventHandler(ByVal sender As Object, ByVal e As SearchPrincipalsCompletedEventArgs)

End Namespace
