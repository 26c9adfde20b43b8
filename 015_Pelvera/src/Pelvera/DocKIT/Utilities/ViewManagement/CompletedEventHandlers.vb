' Delegate types for the completion events of the view SOAP client's asynchronous calls, one per
' operation. All but DeleteView name their own args type; DeleteView uses AsyncCompletedEventArgs,
' so it returns no value. A handler should check for an error or cancellation before using any
' result.
Namespace Pelvera.DocKIT.Utilities.ViewManagement
#Region "Namespaces"
#End Region

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddViewCompletedEventHandler(ByVal sender As Object, ByVal e As AddViewCompletedEventArgs)

    ''' <summary>
    ''' Only Error, Cancelled and UserState come back for a delete.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub DeleteViewCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetViewCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetViewCollectionCompletedEventArgs)

    ''' <summary>
    ''' One view and the whole view collection arrive through separate args types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetViewCompletedEventHandler(ByVal sender As Object, ByVal e As GetViewCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetViewHtmlCompletedEventHandler(ByVal sender As Object, ByVal e As GetViewHtmlCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateViewCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateViewCompletedEventArgs)

    ''' <summary>
    ''' UpdateViewHtml2 and UpdateViewHtml are distinct operations with distinct args; a handler for
    ''' one won't bind to the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateViewHtml2CompletedEventHandler(ByVal sender As Object, ByVal e As UpdateViewHtml2CompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateViewHtmlCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateViewHtmlCompletedEventArgs)
End Namespace
