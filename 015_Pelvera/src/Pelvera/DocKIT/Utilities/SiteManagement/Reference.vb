' Defines the data exchanged with a site-management SOAP service: two XML-serializable record
' classes, Template and FormDigestInformation, and a set of AsyncCompletedEventArgs subclasses
' that carry the outcome of asynchronous calls. Each event-args class receives an Object array of
' results along with the error, cancellation flag and user state. Its typed read-only properties
' first call RaiseExceptionIfNecessary and then cast one fixed slot of that array. Template
' instances reach callers through GetSiteTemplatesCompletedEventArgs.TemplateList, and
' FormDigestInformation through GetUpdatedFormDigestInformationCompletedEventArgs.Result. The
' record classes hold no logic; each property reads or writes one private backing field.
Option Strict On
Option Explicit On


Namespace Pelvera.DocKIT.Utilities.SiteManagement
    
    ''' <summary>
    ''' Describes one site template as a flat set of XML attributes in the service's SOAP namespace.
    ''' Every property carries XmlAttributeAttribute with no explicit name, so the serializer maps
    ''' each one to an attribute named after the property on a single element. Renaming a property
    ''' therefore changes the attribute name expected on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Template
        
        ''' <summary>
        ''' There is no companion Specified flag, so when the attribute is absent from incoming XML
        ''' the field keeps its default. A missing ID reads back as 0, the same as an explicit ID of
        ''' 0.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' String fields stay Nothing when their attribute is absent. When writing, XmlSerializer
        ''' leaves out attributes whose string value is Nothing, so a round trip keeps them absent.
        ''' </summary>
        Private titleField As String
        
        Private nameField As String
        
        ''' <summary>
        ''' Boolean attributes follow XML Schema boolean text, so incoming values must be true,
        ''' false, 1 or 0. Any other text makes deserialization fail. An absent attribute leaves
        ''' False.
        ''' </summary>
        Private isUniqueField As Boolean
        
        Private isHiddenField As Boolean
        
        Private descriptionField As String
        
        Private imageUrlField As String
        
        Private isCustomField As Boolean
        
        Private isSubWebOnlyField As Boolean
        
        Private isRootWebOnlyField As Boolean
        
        Private displayCategoryField As String
        
        ''' <summary>
        ''' Kept as one string; nothing in this class splits it into separate categories, so callers
        ''' receive the raw attribute text.
        ''' </summary>
        Private filterCategoriesField As String
        
        Private hasProvisionClassField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ID() As Integer
            Get
                Return Me.idField
            End Get
            Set
                ' No validation: any Integer, including a negative one, is stored as given.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsUnique() As Boolean
            Get
                Return Me.isUniqueField
            End Get
            Set
                Me.isUniqueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsHidden() As Boolean
            Get
                Return Me.isHiddenField
            End Get
            Set
                Me.isHiddenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ImageUrl() As String
            Get
                Return Me.imageUrlField
            End Get
            Set
                Me.imageUrlField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsCustom() As Boolean
            Get
                Return Me.isCustomField
            End Get
            Set
                Me.isCustomField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsSubWebOnly() As Boolean
            Get
                Return Me.isSubWebOnlyField
            End Get
            Set
                Me.isSubWebOnlyField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsRootWebOnly() As Boolean
            Get
                Return Me.isRootWebOnlyField
            End Get
            Set
                Me.isRootWebOnlyField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DisplayCategory() As String
            Get
                Return Me.displayCategoryField
            End Get
            Set
                Me.displayCategoryField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property FilterCategories() As String
            Get
                Return Me.filterCategoriesField
            End Get
            Set
                Me.filterCategoriesField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property HasProvisionClass() As Boolean
            Get
                Return Me.hasProvisionClassField
            End Get
            Set
                Me.hasProvisionClassField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class FormDigestInformation
        
        ''' <summary>
        ''' Unlike Template, these properties have no XmlAttributeAttribute. XmlSerializer therefore
        ''' maps each one to a child element named after the property, inside the element for this
        ''' type.
        ''' </summary>
        Private digestValueField As String
        
        ''' <summary>
        ''' Stored exactly as received. Nothing here records when the digest was obtained, so this
        ''' count alone cannot tell whether the digest has expired.
        ''' </summary>
        Private timeoutSecondsField As Integer
        
        Private webFullUrlField As String
        
        ''' <summary>
        ''' Kept as text; no code here parses or compares these version strings.
        ''' </summary>
        Private libraryVersionField As String
        
        Private supportedSchemaVersionsField As String
        
        '''<remarks/>
        Public Property DigestValue() As String
            Get
                Return Me.digestValueField
            End Get
            Set
                Me.digestValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TimeoutSeconds() As Integer
            Get
                Return Me.timeoutSecondsField
            End Get
            Set
                Me.timeoutSecondsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property WebFullUrl() As String
            Get
                Return Me.webFullUrlField
            End Get
            Set
                Me.webFullUrlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryVersion() As String
            Get
                Return Me.libraryVersionField
            End Get
            Set
                Me.libraryVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SupportedSchemaVersions() As String
            Get
                Return Me.supportedSchemaVersionsField
            End Get
            Set
                Me.supportedSchemaVersionsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSiteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 holds the operation's return value. If the array is empty, Result throws
        ''' IndexOutOfRangeException. If the array is Nothing, it throws NullReferenceException.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Passes h, o and ai to the base constructor as the error, the cancelled flag and the user
        ''' state, in that order. Keeps a reference to e, so later changes to that same array show
        ''' through Result.
        ''' </summary>
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            ' Visual Basic requires the base constructor call to come first, before the results
            ' field is assigned.
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping the supplied error if there was one. The cast
                ' below therefore runs only for a call that succeeded.
                Me.RaiseExceptionIfNecessary
                ' Conversion from Object to String; a Nothing slot yields Nothing rather than an
                ' exception.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSiteTemplatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other completed-event classes, but this operation fills two
        ''' slots: the numeric result and the template array.
        ''' </summary>
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As UInteger
            Get
                ' Each property repeats the exception check because a caller may read TemplateList
                ' without ever reading Result.
                Me.RaiseExceptionIfNecessary
                ' Converting a boxed value to UInteger throws OverflowException if the slot holds
                ' a negative number. For example, a boxed Integer -1 fails, while a boxed 3 gives
                ' 3.
                Return CType(Me.results(0),UInteger)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property TemplateList() As Template()
            Get
                ' Reads slot 1, so the results array must have at least two entries; with only
                ' one, this property throws IndexOutOfRangeException.
                Me.RaiseExceptionIfNecessary
                ' The slot must hold an actual Template array or Nothing. An Object() whose items
                ' happen to be Template instances does not convert and throws
                ' InvalidCastException.
                Return CType(Me.results(1),Template())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdatedFormDigestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the slot text unchanged. A Nothing slot gives Nothing, which callers
                ' must handle before using the value.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdatedFormDigestInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As FormDigestInformation
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same FormDigestInformation instance stored in the slot. A caller
                ' that changes its properties changes the object this event args holds.
                Return CType(Me.results(0),FormDigestInformation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExportWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Under Visual Basic conversion rules, a Nothing slot converts to 0 rather than
                ' throwing, so a 0 here does not by itself show the service returned 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ImportWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Same slot-0 conversion as ExportWebCompletedEventArgs. A boxed Long outside the
                ' Integer range throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExportSolutionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns slot 0 as text, after the same cancellation and error check as the other
                ' classes.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns slot 0 as text. A slot holding a number would be converted to its string
                ' form rather than rejected.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
