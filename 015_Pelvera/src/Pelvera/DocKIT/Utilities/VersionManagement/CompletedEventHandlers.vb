Namespace Pelvera.DocKIT.Utilities.VersionManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' Every version callback, including both deletions and the restore, has its own args type
    ''' rather than plain AsyncCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub DeleteAllVersionsCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteAllVersionsCompletedEventArgs)

    ''' <summary>
    ''' GeneratedCode is only metadata naming the generating tool; it does not change how this
    ''' delegate is invoked.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub DeleteVersionCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteVersionCompletedEventArgs)

    ''' <summary>
    ''' The sender is typed as Object, so a handler that needs the raising client must cast it
    ''' itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetVersionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionsCompletedEventArgs)

    ''' <summary>
    ''' Like the other three delegates, this returns nothing, so a handler cannot pass a value back
    ''' to the raiser.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RestoreVersionCompletedEventHandler(ByVal sender As Object, ByVal e As RestoreVersionCompletedEventArgs)
End Namespace
