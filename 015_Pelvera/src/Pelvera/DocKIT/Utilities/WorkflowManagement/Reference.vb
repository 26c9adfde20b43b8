' Six event-argument classes carry the outcome of asynchronous workflow web-service calls to their
' completed-event handlers. They cover to-dos and templates for an item, starting a workflow,
' altering a to-do, workflow data for an item, and claiming or releasing a task. Each constructor
' stores the raw result array and hands the error, cancellation flag and user state to
' AsyncCompletedEventArgs. Reading Result first lets the base class throw if the call failed or
' was cancelled, and only then casts the array's first element to an XmlNode. The classes share no
' state; each instance holds only its own array.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.WorkflowManagement
    
    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly can receive instances but cannot
    ''' build them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetToDosForItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values returned by the finished call; only index 0 is ever read, and the array
        ''' reference is kept as given.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            ' h goes to the base as the error, o as the cancelled flag and ai as the user state,
            ' which Error, Cancelled and UserState then expose.
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws before the cast when the call was cancelled or ended with an error, so
                ' handlers should check Error or Cancelled first or be ready to catch.
                Me.RaiseExceptionIfNecessary
                ' A Nothing or empty array fails here with an exception; a Nothing first element
                ' yields Nothing, and a non-XmlNode element raises InvalidCastException.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTemplatesForItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' The check runs on every read, so reading Result twice after a failed call throws
                ' twice.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StartWorkflowCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            ' MyBase.New must be the first statement of a Visual Basic constructor, so the results
            ' are stored only after it.
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast does not copy the node, so edits a handler makes to it are seen by
                ' every later read of Result.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AlterToDoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' For a cancelled call this throws InvalidOperationException; for a failed call it
                ' throws a TargetInvocationException wrapping Error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWorkflowDataForItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            ' Because e is stored directly, later changes the caller makes to that array show up
            ' in Result.
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ClaimReleaseTaskCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' Example: with results = {node}, Error = Nothing and Cancelled = False, Result
                ' returns node; with Cancelled = True it throws instead, even though node is
                ' present.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
