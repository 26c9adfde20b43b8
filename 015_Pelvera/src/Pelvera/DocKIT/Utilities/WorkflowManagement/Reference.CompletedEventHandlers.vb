' Declares the delegate types that subscribers use for completion events of asynchronous workflow
' calls in this namespace. Every delegate here names an argument type of its own rather than the
' base AsyncCompletedEventArgs. Option Strict Off allows late binding and implicit narrowing,
' while Option Explicit On still requires declarations.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.WorkflowManagement

    ''' <summary>
    ''' All seven delegates have the form Sub(sender As Object, e As ...), so apart from their names
    ''' they differ only in the type of the second parameter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AlterToDoCompletedEventHandler(ByVal sender As Object, ByVal e As AlterToDoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub ClaimReleaseTaskCompletedEventHandler(ByVal sender As Object, ByVal e As ClaimReleaseTaskCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetTemplatesForItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetTemplatesForItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetToDosForItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetToDosForItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetWorkflowDataForItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetWorkflowDataForItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetWorkflowTaskDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetWorkflowTaskDataCompletedEventArgs)

    ''' <summary>
    ''' A method attached to this event must accept StartWorkflowCompletedEventArgs or, through
    ''' Visual Basic's relaxed delegate conversion, a base type of it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub StartWorkflowCompletedEventHandler(ByVal sender As Object, ByVal e As StartWorkflowCompletedEventArgs)

End Namespace
