Option Strict Off
Option Explicit On

Namespace Pelvera.DocKIT.Utilities.AuthenticationManagement

    ' Completion handlers and argument types of the asynchronous web service calls in this
    ' namespace, in the form the service proxies raise them.

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ModeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As AuthenticationMode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AuthenticationMode)
            End Get
        End Property

    End Class

End Namespace
