' Delegate types for the completion events of the taxonomy SOAP client's asynchronous calls, one
' per operation, each with its own args type. A handler runs once the matching call finishes and
' should check the error and cancellation state before reading any result.
Namespace Pelvera.DocKIT.Utilities.TaxonomyManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' AddTerms is the only write operation here, yet it also has its own args type rather than
    ''' bare AsyncCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddTermsCompletedEventHandler(ByVal sender As Object, ByVal e As AddTermsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetChildTermsInTermCompletedEventHandler(ByVal sender As Object, ByVal e As GetChildTermsInTermCompletedEventArgs)

    ''' <summary>
    ''' Child terms of a term and of a term set come back through two separate args types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetChildTermsInTermSetCompletedEventHandler(ByVal sender As Object, ByVal e As GetChildTermsInTermSetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetKeywordTermsByGuidsCompletedEventHandler(ByVal sender As Object, ByVal e As GetKeywordTermsByGuidsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetTermSetsCompletedEventHandler(ByVal sender As Object, ByVal e As GetTermSetsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetTermsByLabelCompletedEventHandler(ByVal sender As Object, ByVal e As GetTermsByLabelCompletedEventArgs)
End Namespace
