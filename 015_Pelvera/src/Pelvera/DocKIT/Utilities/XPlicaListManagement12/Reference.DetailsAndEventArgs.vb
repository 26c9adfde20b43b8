' Defines the records exchanged with a SOAP list-management service and the typed result wrappers
' for its asynchronous calls. The first group are plain field-backed classes that XmlSerializer
' maps to elements and attributes in the service's XML namespace; two of them derive from
' SoapHeader and travel in the envelope header rather than the body. The rest derive from
' AsyncCompletedEventArgs. Each is built from the raw reply array, an error, a cancelled flag and
' a user state, and its read-only properties first rethrow any failure and then cast one slot of
' that array to a typed value. Reading a result after a failed or cancelled call therefore throws
' instead of returning data.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SecondaryBdcDetails
        
        ''' <summary>
        ''' The property has no attribute override, so this serializes as a child element named
        ''' SecondaryBdcFieldName; a Nothing value leaves the element out.
        ''' </summary>
        Private secondaryBdcFieldNameField As String
        
        ''' <summary>
        ''' Together with the name field this forms one name/value entry, and a LobSystemDetails
        ''' holds a list of these entries in its SecondaryBdcValues array.
        ''' </summary>
        Private secondaryBdcFieldValueField As String
        
        '''<remarks/>
        Public Property SecondaryBdcFieldName() As String
            Get
                Return Me.secondaryBdcFieldNameField
            End Get
            Set
                ' Not validated or trimmed: whatever the deserializer or caller supplies,
                ' including Nothing or an empty string, is stored as is.
                Me.secondaryBdcFieldNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecondaryBdcFieldValue() As String
            Get
                Return Me.secondaryBdcFieldValueField
            End Get
            Set
                Me.secondaryBdcFieldValueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class LobSystemDetails
        
        ''' <summary>
        ''' Each string field of LobSystemDetails becomes its own child element, because none of
        ''' them carries an attribute override.
        ''' </summary>
        Private propertyFieldNameField As String
        
        ''' <summary>
        ''' The class never derives the key from the encoded key or the reverse; each is set on its
        ''' own, so they can disagree.
        ''' </summary>
        Private propertyFieldKeyField As String
        
        Private encodedPropertyFieldKeyField As String
        
        ''' <summary>
        ''' Nested name/value pairs. The property's XmlArrayItem override writes them as a
        ''' SecondaryBdcValues wrapper element holding one BdcValue child per entry.
        ''' </summary>
        Private secondaryBdcValuesField() As SecondaryBdcDetails
        
        '''<remarks/>
        Public Property PropertyFieldName() As String
            Get
                Return Me.propertyFieldNameField
            End Get
            Set
                Me.propertyFieldNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PropertyFieldKey() As String
            Get
                Return Me.propertyFieldKeyField
            End Get
            Set
                Me.propertyFieldKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EncodedPropertyFieldKey() As String
            Get
                Return Me.encodedPropertyFieldKeyField
            End Get
            Set
                Me.encodedPropertyFieldKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("BdcValue")>  _
        Public Property SecondaryBdcValues() As SecondaryBdcDetails()
            Get
                ' The array is returned by reference, so changing its entries changes this object
                ' without going through the setter.
                Return Me.secondaryBdcValuesField
            End Get
            Set
                ' Assigning a new array replaces the whole list. A null array makes the serializer
                ' omit the wrapper element, while an empty array writes an empty wrapper.
                Me.secondaryBdcValuesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SPGlobalAudience
        
        ''' <summary>
        ''' Both audience values are plain strings. The ID is not parsed into a Guid or a number
        ''' here, so any text the service sends is kept verbatim.
        ''' </summary>
        Private audienceNameField As String
        
        Private audienceIDField As String
        
        '''<remarks/>
        Public Property AudienceName() As String
            Get
                Return Me.audienceNameField
            End Get
            Set
                Me.audienceNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AudienceID() As String
            Get
                Return Me.audienceIDField
            End Get
            Set
                Me.audienceIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SPMetadataUpdateDetails
        
        ''' <summary>
        ''' Enum-typed members serialize as child elements holding the enum member's name. An
        ''' unassigned field holds the enum's zero value, and that is what goes out if the caller
        ''' never sets it.
        ''' </summary>
        Private updateTypeField As SPMetadataUpdateType
        
        Private systemDateUpdateTypeField As SPSystemDateUpdateType
        
        Private systemUserUpdateTypeField As SPSystemUserUpdateType
        
        ''' <summary>
        ''' Like the three update-type enums above, this one is an element rather than an attribute,
        ''' because only the members from Created onward carry the XmlAttribute override.
        ''' </summary>
        Private approvalStatusTypeField As SPContentApprovalStatusType
        
        ''' <summary>
        ''' The XmlAttribute override on the property writes this date as an attribute of the
        ''' SPMetadataUpdateDetails element in XML dateTime form. If it is never set it holds
        ''' Date.MinValue, and that value is still written.
        ''' </summary>
        Private createdField As Date
        
        Private modifiedField As Date
        
        ''' <summary>
        ''' String attributes that are Nothing are left off the element entirely. The Date and
        ''' Boolean attributes are value types, so they have no such gap and are always written.
        ''' </summary>
        Private createdByField As String
        
        Private modifiedByField As String
        
        Private discussionLastUpdatedField As Date
        
        ''' <summary>
        ''' Free text carried as an attribute. The serializer escapes quotes and ampersands when it
        ''' writes the attribute, so callers need not pre-encode it.
        ''' </summary>
        Private commentField As String
        
        ''' <summary>
        ''' Boolean attributes are written as true or false. The class has no matching Specified
        ''' members or defaults, so every flag is emitted, and any flag left unassigned reaches the
        ''' service as false.
        ''' </summary>
        Private isFolderField As Boolean
        
        ''' <summary>
        ''' Each Kind field pairs with one of the three Date fields by name only; nothing in this
        ''' class converts a date according to its Kind.
        ''' </summary>
        Private createdKindField As SPSystemDateTimeKind
        
        Private modifiedKindField As SPSystemDateTimeKind
        
        Private discussionLastUpdatedKindField As SPSystemDateTimeKind
        
        Private suppressVersionField As Boolean
        
        Private allowUnsafeUpdatesField As Boolean
        
        ''' <summary>
        ''' As with the other flags, this is sent as false when unassigned rather than being left
        ''' out of the element.
        ''' </summary>
        Private isFilePublishNeededField As Boolean
        
        '''<remarks/>
        Public Property UpdateType() As SPMetadataUpdateType
            Get
                Return Me.updateTypeField
            End Get
            Set
                Me.updateTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SystemDateUpdateType() As SPSystemDateUpdateType
            Get
                Return Me.systemDateUpdateTypeField
            End Get
            Set
                Me.systemDateUpdateTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SystemUserUpdateType() As SPSystemUserUpdateType
            Get
                Return Me.systemUserUpdateTypeField
            End Get
            Set
                Me.systemUserUpdateTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ApprovalStatusType() As SPContentApprovalStatusType
            Get
                Return Me.approvalStatusTypeField
            End Get
            Set
                Me.approvalStatusTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Created() As Date
            Get
                Return Me.createdField
            End Get
            Set
                ' Stored exactly as given, without converting the time zone or adjusting the
                ' DateTime kind; CreatedKind is set independently.
                Me.createdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Modified() As Date
            Get
                Return Me.modifiedField
            End Get
            Set
                Me.modifiedField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property CreatedBy() As String
            Get
                Return Me.createdByField
            End Get
            Set
                Me.createdByField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ModifiedBy() As String
            Get
                Return Me.modifiedByField
            End Get
            Set
                Me.modifiedByField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DiscussionLastUpdated() As Date
            Get
                Return Me.discussionLastUpdatedField
            End Get
            Set
                ' The discussion timestamp follows the same attribute rules as Created and
                ' Modified, with its own Kind companion in DiscussionLastUpdatedKind.
                Me.discussionLastUpdatedField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsFolder() As Boolean
            Get
                Return Me.isFolderField
            End Get
            Set
                Me.isFolderField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property CreatedKind() As SPSystemDateTimeKind
            Get
                Return Me.createdKindField
            End Get
            Set
                Me.createdKindField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ModifiedKind() As SPSystemDateTimeKind
            Get
                Return Me.modifiedKindField
            End Get
            Set
                Me.modifiedKindField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DiscussionLastUpdatedKind() As SPSystemDateTimeKind
            Get
                Return Me.discussionLastUpdatedKindField
            End Get
            Set
                Me.discussionLastUpdatedKindField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property SuppressVersion() As Boolean
            Get
                Return Me.suppressVersionField
            End Get
            Set
                Me.suppressVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AllowUnsafeUpdates() As Boolean
            Get
                Return Me.allowUnsafeUpdatesField
            End Get
            Set
                Me.allowUnsafeUpdatesField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IsFilePublishNeeded() As Boolean
            Get
                Return Me.isFilePublishNeededField
            End Get
            Set
                Me.isFilePublishNeededField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", IsNullable:=false)>  _
    Public Class SPServiceHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Inheriting SoapHeader lets a proxy method place an instance in the SOAP header section.
        ''' The base class contributes envelope-level settings such as MustUnderstand, while these
        ''' fields serialize as child elements of the header element.
        ''' </summary>
        Private serviceTicketField As String
        
        Private serviceParityField As String
        
        Private serviceVersionField As String
        
        ''' <summary>
        ''' Collects any attributes on the incoming header element that match no other member, and
        ''' writes them back when the header is serialized, so unknown attributes survive a round
        ''' trip.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property ServiceTicket() As String
            Get
                Return Me.serviceTicketField
            End Get
            Set
                ' Set before the call that sends this header. The class only stores the value; it
                ' does not check it or fill it in.
                Me.serviceTicketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ServiceParity() As String
            Get
                Return Me.serviceParityField
            End Get
            Set
                Me.serviceParityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ServiceVersion() As String
            Get
                Return Me.serviceVersionField
            End Get
            Set
                Me.serviceVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", IsNullable:=false)>  _
    Public Class SPMetadataUpdaterHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Shares the ServiceTicket member name with SPServiceHeader, but the two are unrelated
        ''' types, so neither converts to the other.
        ''' </summary>
        Private serviceTicketField As String
        
        Private requestTokenField As String
        
        Private requestParityField As String
        
        ''' <summary>
        ''' Plays the same catch-all role as in SPServiceHeader: unmatched attributes on this header
        ''' element land here on read and are written back on send.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property ServiceTicket() As String
            Get
                Return Me.serviceTicketField
            End Get
            Set
                Me.serviceTicketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RequestToken() As String
            Get
                Return Me.requestTokenField
            End Get
            Set
                Me.requestTokenField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RequestParity() As String
            Get
                Return Me.requestParityField
            End Get
            Set
                Me.requestParityField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HasUniqueRoleAssignmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply values in the order the service operation produced them; slot 0 backs Result.
        ''' They are typed as Object so one storage shape serves every completion class.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create these. h goes to the base as the error,
        ''' o as the cancelled flag and ai as the caller's user state. The array e is kept itself,
        ''' without a copy or a length check.
        ''' </summary>
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Runs before the array is touched. It throws a TargetInvocationException wrapping
                ' the stored error if one was passed, or an InvalidOperationException if the call
                ' was cancelled. If e were Nothing or empty on a failed call, indexing first would
                ' hide the real error behind a null or index exception.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to Boolean uses the Visual Basic runtime conversion. A boxed
                ' Boolean unboxes directly, Nothing becomes False, and a string such as "True" is
                ' parsed; an unconvertible value throws InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerifyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            ' Same constructor contract as the other completion classes. Because the result array
            ' is not validated here, a too-short array fails only when a property reads past its
            ' end.
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' The check is not cached. Every read of Result on a failed call throws again, not
                ' just the first one.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must hold something convertible to Boolean; for example, a boxed True
                ' yields True and Nothing yields False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddOrUpdateListItemCompletedEventArgs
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
                ' Object-to-String CType uses the runtime string conversion: Nothing stays
                ' Nothing, a String passes through, and a primitive value such as a boxed 5
                ' becomes "5".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetADsPathCompletedEventArgs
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
                ' A successful call whose slot 0 is Nothing returns Nothing rather than throwing,
                ' so an empty answer is told apart from a failure only by the Error property.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetGlobalAudiencesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As SPGlobalAudience()
            Get
                Me.RaiseExceptionIfNecessary
                ' An array cast is a reference conversion. The stored object must already be an
                ' SPGlobalAudience array or Nothing; an Object array that merely holds audiences
                ' does not convert and throws InvalidCastException.
                Return CType(Me.results(0),SPGlobalAudience())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class OverwriteCheckInCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This operation's reply array carries a single Boolean in slot 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPropertyIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LobSystemDetails
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same LobSystemDetails instance that sits in the array, so two reads
                ' of Result give back one object and an edit made through one is seen by the
                ' other.
                Return CType(Me.results(0),LobSystemDetails)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetEncodedPropertyIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read; any further entries in the array are ignored.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetBdcFiltersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Both Nothing and an empty String array can come out of this cast, and a For Each
                ' over Nothing throws, so callers iterating the result need a null check first.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetBdcSecondaryFieldsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LobSystemDetails()
            Get
                Me.RaiseExceptionIfNecessary
                ' Each LobSystemDetails in the returned array may carry its own SecondaryBdcValues
                ' array, so a full walk of this result is two levels deep.
                Return CType(Me.results(0),LobSystemDetails())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLobRecordByIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LobSystemDetails
            Get
                Me.RaiseExceptionIfNecessary
                ' Same single-object shape as GetPropertyIDCompletedEventArgs; the cast fails with
                ' InvalidCastException if slot 0 holds any other type.
                Return CType(Me.results(0),LobSystemDetails)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetContentTypeWorkflowsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The reply array has two slots here: 0 for the workflow list and 1 for the errors text.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WorkflowDetails()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WorkflowDetails())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property errors() As String
            Get
                ' errors runs the same failure check as Result, so on a failed call it throws even
                ' when only the errors text is wanted.
                Me.RaiseExceptionIfNecessary
                ' Reads slot 1, so the array needs at least two entries; a one-entry array throws
                ' IndexOutOfRangeException here even though Result works.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetListWorkflowsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same two-slot layout as the content-type variant, but slot 1 is exposed under the name
        ''' errorMessage.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WorkflowDetails()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WorkflowDetails())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property errorMessage() As String
            Get
                ' Guarded like Result, so the message text can only be read after a call that
                ' completed without error or cancellation.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddViewCompletedEventArgs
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
                ' The string comes back unconverted apart from the Object-to-String rule; an empty
                ' string and Nothing remain distinct.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAssociatedPermissionForWebCompletedEventArgs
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
                ' The permission is returned as text, with no parsing into flags or a role object
                ' in this class.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAssociatedPermissionForItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Four slots: 0 holds the role assignments, 1 the unique-assignment flag, 2 the index and
        ''' 3 the completion flag. Each property reads exactly one slot, and reading hasCompleted
        ''' needs the array to be at least four long.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RoleAssignment()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RoleAssignment())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property hasUniqueRoleAssignment() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Boolean read from slot 1; if that slot is Nothing the runtime conversion gives
                ' False, which looks the same as a real False.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property index() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Integer conversion of Nothing gives 0, so a missing index reads the same as a
                ' real index of 0.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property hasCompleted() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads slot 3. Together with index, this lets a caller tell whether to issue
                ' another request, though nothing in this class drives such a loop.
                Return CType(Me.results(3),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DoesItemHasUniqueRoleAssignmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' One Boolean in slot 0, with the same Nothing-to-False behaviour as the other
                ' Boolean results.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAssociatedPermissionForListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots. Unlike the item variant there is no unique-assignment flag, so index sits
        ''' at slot 1 and hasCompleted at slot 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RoleAssignment()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RoleAssignment())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property index() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Swapping these slot numbers would not raise an error, because Integer and
                ' Boolean convert into each other; for example, a boxed True read as Integer gives
                ' -1.
                Return CType(Me.results(1),Integer)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property hasCompleted() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 2 here, not slot 3 as in the item variant, because this reply has one fewer
                ' value ahead of it.
                Return CType(Me.results(2),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BlockedFileTypesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the stored array itself, so edits to its entries change what later reads
                ' of Result return.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MaximumUploadSizeCompletedEventArgs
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
                ' The Integer conversion accepts other numeric types and rounds them; a boxed
                ' Double 2.5 becomes 2 under banker's rounding, and a value beyond the Integer
                ' range throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SetMaximumUploadSizeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The Boolean reports the service's answer for the set operation; this class adds
                ' no check of its own against MaximumUploadSize.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFeaturesListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' A plain String array in slot 0, cast by reference with no copying or filtering.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveWSPDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses the same Boolean slot-0 pattern as the other yes/no replies in this file.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWSPDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The byte array is handed back as is, not copied, so writing into it alters the
                ' data that every later read of Result returns.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateListColumnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Same String array cast as the other list results; Nothing passes through
                ' unchanged.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAlertsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two slots: the alert list in 0 and an error message in 1, mirroring the workflow
        ''' replies.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As AlertDetail()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AlertDetail())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property errorMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The message is only readable when the call neither failed nor was cancelled,
                ' because the guard runs first.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateAlertsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: 0 and 2 are both String arrays and 1 is a single log string.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal h As System.Exception, ByVal o As Boolean, ByVal ai As Object)
            MyBase.New(h, o, ai)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property logMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 is a single string even though its neighbours are arrays; casting it to
                ' String() instead would throw InvalidCastException.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property status() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing here ties the length of status to the length of Result, so a caller that
                ' pairs entries by position must check both counts.
                Return CType(Me.results(2),String())
            End Get
        End Property
    End Class
    
End Namespace
