' Wraps remote SOAP operations for list items, attachments, role checks and account lookups, so
' callers can run each one blocking or in the background. Each synchronous method packs its
' arguments into an object array in the server's parameter order and hands it to the inherited
' Invoke, which sends a document/literal wrapped request and returns the response parts, the first
' of which is cast to the return type. Each asynchronous overload passes the same array to
' InvokeAsync with a completion delegate that is built once per operation and cached on the
' instance. When a call ends, that delegate wraps the framework's InvokeCompletedEventArgs in an
' event argument for that operation and raises the matching Completed event, but only if a handler
' is attached. The header attribute on each synchronous method names the instance member whose
' value is sent as a SOAP header with that call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12
    
    Partial Public Class SPMetadataUpdaterService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The event uses an explicit delegate type, so handlers must match
        ''' GetWebTemplateCompletedEventHandler. For every event, VB also creates a hidden backing
        ''' field named after the event plus "Event", and the completion callbacks in this class
        ''' test that field before raising.
        ''' </summary>
        Public Event [GetWebTemplateCompleted] As GetWebTemplateCompletedEventHandler
        
        Public Event [GetHostNameCompleted] As GetHostNameCompletedEventHandler
        
        Public Event [CreateListCompleted] As CreateListCompletedEventHandler
        
        Public Event [GetWelcomePageUrlCompleted] As GetWelcomePageUrlCompletedEventHandler
        
        Public Event [GetQuickLinksCompleted] As GetQuickLinksCompletedEventHandler
        
        Public Event [GetTopkLinksCompleted] As GetTopkLinksCompletedEventHandler
        
        ''' <summary>
        ''' InOut means the member named here is serialized into the request header, and the header
        ''' returned in the response is written back into that same member. A later call therefore
        ''' sends whatever the server last returned.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPServiceHeaderValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/HasUniqueRoleAssignments", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function HasUniqueRoleAssignments(ByVal listUrl As String) As Boolean
            ' Invoke finds this method by the name string and reads its attributes to build the
            ' message, so the string must equal the method's own name. The array must list the
            ' arguments in the declared parameter order. A SOAP fault comes back as an exception
            ' from Invoke, so the next line never runs in that case.
            Dim results() As Object = Me.Invoke("HasUniqueRoleAssignments", New Object() {listUrl})
            ' The wrapped response holds the return value as its first element. CType then unboxes
            ' it to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState keeps one signature for callers that never need to tell
        ''' overlapping calls apart. Callers with several calls in flight should use the other
        ''' overload and pass a distinct object for each.
        ''' </summary>
        Public Overloads Sub HasUniqueRoleAssignmentsAsync(ByVal listUrl As String)
            Me.HasUniqueRoleAssignmentsAsync(listUrl, Nothing)
        End Sub
        
        Public Overloads Sub HasUniqueRoleAssignmentsAsync(ByVal listUrl As String, ByVal userState As Object)
            ' The delegate is created on first use and then reused for every later call of this
            ' operation on the same proxy. No lock guards this step, so two threads starting at
            ' once could each build a delegate, and both would point at the same method.
            If (Me.HasUniqueRoleAssignmentsOperationCompleted Is Nothing) Then
                Me.HasUniqueRoleAssignmentsOperationCompleted = AddressOf Me.OnHasUniqueRoleAssignmentsOperationCompleted
            End If
            ' InvokeAsync returns at once. The completion callback is later posted through the
            ' synchronization context captured here, so a call started on a UI thread raises its
            ' event on that thread. userState comes back untouched in the event arguments.
            Me.InvokeAsync("HasUniqueRoleAssignments", New Object() {listUrl}, Me.HasUniqueRoleAssignmentsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The framework always passes an InvokeCompletedEventArgs here, typed as Object because
        ''' the callback is a SendOrPostCallback. The cast on the next lines relies on that.
        ''' </summary>
        Private Sub OnHasUniqueRoleAssignmentsOperationCompleted(ByVal arg As Object)
            ' HasUniqueRoleAssignmentsCompletedEvent is the event's hidden backing delegate. It is
            ' Nothing while no handler is attached, and then the outcome, including any error, is
            ' silently dropped.
            If (Not (Me.HasUniqueRoleAssignmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged. The typed event
                ' args can then expose the Boolean result, and a handler can see whether it is
                ' valid.
                RaiseEvent HasUniqueRoleAssignmentsCompleted(Me, New HasUniqueRoleAssignmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPServiceHeaderValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Verify", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function Verify() As Boolean
            ' New Object(-1) {} is an empty array, with upper bound -1 and zero elements, because
            ' Verify takes no parameters. The request body is just the empty wrapper element.
            Dim results() As Object = Me.Invoke("Verify", New Object(-1) {})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This overload forwards with a Nothing userState, the same as the other parameterless
        ''' overloads.
        ''' </summary>
        Public Overloads Sub VerifyAsync()
            Me.VerifyAsync(Nothing)
        End Sub
        
        Public Overloads Sub VerifyAsync(ByVal userState As Object)
            If (Me.VerifyOperationCompleted Is Nothing) Then
                Me.VerifyOperationCompleted = AddressOf Me.OnVerifyOperationCompleted
            End If
            ' Sends the same empty argument array as the synchronous Verify. It shares the
            ' instance's SPServiceHeaderValue in both directions.
            Me.InvokeAsync("Verify", New Object(-1) {}, Me.VerifyOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerifyOperationCompleted(ByVal arg As Object)
            ' With no VerifyCompleted handler attached, the completed call has no observable
            ' effect.
            If (Not (Me.VerifyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerifyCompleted(Me, New VerifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With no Direction given, the header defaults to In. SPMetadataUpdaterHeaderValue is sent
        ''' with the request but never overwritten from the response, unlike the InOut header above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateSystemMetadata", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub UpdateSystemMetadata(ByVal itemUrl As String, ByVal details As SPMetadataUpdateDetails)
            ' The operation returns nothing, so the array Invoke returns is discarded. Only an
            ' exception signals failure.
            Me.Invoke("UpdateSystemMetadata", New Object() {itemUrl, details})
        End Sub
        
        Public Overloads Sub UpdateSystemMetadataAsync(ByVal itemUrl As String, ByVal details As SPMetadataUpdateDetails)
            Me.UpdateSystemMetadataAsync(itemUrl, details, Nothing)
        End Sub
        
        Public Overloads Sub UpdateSystemMetadataAsync(ByVal itemUrl As String, ByVal details As SPMetadataUpdateDetails, ByVal userState As Object)
            If (Me.UpdateSystemMetadataOperationCompleted Is Nothing) Then
                Me.UpdateSystemMetadataOperationCompleted = AddressOf Me.OnUpdateSystemMetadataOperationCompleted
            End If
            ' itemUrl and details travel in the same order as in the synchronous call. details is
            ' serialized as a nested element of the wrapper.
            Me.InvokeAsync("UpdateSystemMetadata", New Object() {itemUrl, details}, Me.UpdateSystemMetadataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateSystemMetadataOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateSystemMetadataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result comes back, so the plain AsyncCompletedEventArgs is enough. A handler
                ' checks Error and Cancelled to learn the outcome.
                RaiseEvent UpdateSystemMetadataCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateListItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub UpdateListItem(ByVal itemUrl As String, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement)
            ' The Boolean is written as an xsd:boolean element. updateXml is embedded as literal
            ' XML inside its parameter element, so it must be a well-formed element the server
            ' will accept.
            Me.Invoke("UpdateListItem", New Object() {itemUrl, doesVersionSupressRequired, updateXml})
        End Sub
        
        Public Overloads Sub UpdateListItemAsync(ByVal itemUrl As String, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement)
            ' Convenience overload that delegates with a Nothing userState.
            Me.UpdateListItemAsync(itemUrl, doesVersionSupressRequired, updateXml, Nothing)
        End Sub
        
        Public Overloads Sub UpdateListItemAsync(ByVal itemUrl As String, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement, ByVal userState As Object)
            If (Me.UpdateListItemOperationCompleted Is Nothing) Then
                Me.UpdateListItemOperationCompleted = AddressOf Me.OnUpdateListItemOperationCompleted
            End If
            ' The XmlElement is held in the argument array until the request is serialized in the
            ' background. Changing it before the call completes may change what is sent.
            Me.InvokeAsync("UpdateListItem", New Object() {itemUrl, doesVersionSupressRequired, updateXml}, Me.UpdateListItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only success, failure or cancellation is reported, since UpdateListItem has no
                ' return value.
                RaiseEvent UpdateListItemCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddOrUpdateListItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function AddOrUpdateListItem(ByVal listUrl As String, ByVal folderUrl As String, ByVal itemUrl As String, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement, ByVal details As SPMetadataUpdateDetails) As String
            ' The six arguments must stay in exactly this order: listUrl, folderUrl, itemUrl, the
            ' version flag, updateXml, details. Reordering the parameters of the method changes
            ' the order of the wire elements as well.
            Dim results() As Object = Me.Invoke("AddOrUpdateListItem", New Object() {listUrl, folderUrl, itemUrl, doesVersionSupressRequired, updateXml, details})
            ' The first response part is cast to String. A missing or nil return element yields
            ' Nothing rather than an exception.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddOrUpdateListItemAsync(ByVal listUrl As String, ByVal folderUrl As String, ByVal itemUrl As String, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement, ByVal details As SPMetadataUpdateDetails)
            Me.AddOrUpdateListItemAsync(listUrl, folderUrl, itemUrl, doesVersionSupressRequired, updateXml, details, Nothing)
        End Sub
        
        Public Overloads Sub AddOrUpdateListItemAsync(ByVal listUrl As String, ByVal folderUrl As String, ByVal itemUrl As String, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement, ByVal details As SPMetadataUpdateDetails, ByVal userState As Object)
            If (Me.AddOrUpdateListItemOperationCompleted Is Nothing) Then
                Me.AddOrUpdateListItemOperationCompleted = AddressOf Me.OnAddOrUpdateListItemOperationCompleted
            End If
            ' Uses the same argument order as the synchronous call. The string result is delivered
            ' later through AddOrUpdateListItemCompletedEventArgs.
            Me.InvokeAsync("AddOrUpdateListItem", New Object() {listUrl, folderUrl, itemUrl, doesVersionSupressRequired, updateXml, details}, Me.AddOrUpdateListItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddOrUpdateListItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddOrUpdateListItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed along so the typed arguments can expose the String returned by
                ' the server.
                RaiseEvent AddOrUpdateListItemCompleted(Me, New AddOrUpdateListItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateListItemByID", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub UpdateListItemByID(ByVal url As String, ByVal ID As Integer, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement)
            ' ID is sent as an int element, so callers address the item by its numeric identifier
            ' instead of by item URL.
            Me.Invoke("UpdateListItemByID", New Object() {url, ID, doesVersionSupressRequired, updateXml})
        End Sub
        
        Public Overloads Sub UpdateListItemByIDAsync(ByVal url As String, ByVal ID As Integer, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement)
            ' Overload without userState, forwarding Nothing.
            Me.UpdateListItemByIDAsync(url, ID, doesVersionSupressRequired, updateXml, Nothing)
        End Sub
        
        Public Overloads Sub UpdateListItemByIDAsync(ByVal url As String, ByVal ID As Integer, ByVal doesVersionSupressRequired As Boolean, ByVal updateXml As System.Xml.XmlElement, ByVal userState As Object)
            If (Me.UpdateListItemByIDOperationCompleted Is Nothing) Then
                Me.UpdateListItemByIDOperationCompleted = AddressOf Me.OnUpdateListItemByIDOperationCompleted
            End If
            ' The numeric ID is boxed into the argument array and serialized on the background
            ' request just as in the synchronous path.
            Me.InvokeAsync("UpdateListItemByID", New Object() {url, ID, doesVersionSupressRequired, updateXml}, Me.UpdateListItemByIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListItemByIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListItemByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Reports only completion state, since UpdateListItemByID returns nothing.
                RaiseEvent UpdateListItemByIDCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub AddItem(ByVal listUrl As String, ByVal folderURL As String, ByVal id As Integer, ByVal title As String)
            ' The four values go out as listUrl, folderURL, id, title. The integer id is passed by
            ' the caller rather than returned by the server, and the call gives back no value.
            Me.Invoke("AddItem", New Object() {listUrl, folderURL, id, title})
        End Sub
        
        Public Overloads Sub AddItemAsync(ByVal listUrl As String, ByVal folderURL As String, ByVal id As Integer, ByVal title As String)
            Me.AddItemAsync(listUrl, folderURL, id, title, Nothing)
        End Sub
        
        Public Overloads Sub AddItemAsync(ByVal listUrl As String, ByVal folderURL As String, ByVal id As Integer, ByVal title As String, ByVal userState As Object)
            If (Me.AddItemOperationCompleted Is Nothing) Then
                Me.AddItemOperationCompleted = AddressOf Me.OnAddItemOperationCompleted
            End If
            ' The cached AddItemOperationCompleted delegate is shared by every AddItem call on
            ' this instance.
            Me.InvokeAsync("AddItem", New Object() {listUrl, folderURL, id, title}, Me.AddItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result is carried, so a handler reacts only to Error, Cancelled and
                ' UserState.
                RaiseEvent AddItemCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base64Binary data type makes the byte array go out as base64 text. That grows it by
        ''' about a third: a 3,000,000-byte file becomes 4,000,000 characters in the request body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub AddAttachment(ByVal itemUrl As String, ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal content() As Byte)
            ' The whole attachment is held in memory and serialized in one request, so memory use
            ' and request size grow with the file.
            Me.Invoke("AddAttachment", New Object() {itemUrl, fileName, content})
        End Sub
        
        ''' <summary>
        ''' This overload has no serialization attribute, but InvokeAsync builds the message from
        ''' the metadata of the synchronous AddAttachment. The content is therefore still
        ''' base64-encoded.
        ''' </summary>
        Public Overloads Sub AddAttachmentAsync(ByVal itemUrl As String, ByVal fileName As String, ByVal content() As Byte)
            Me.AddAttachmentAsync(itemUrl, fileName, content, Nothing)
        End Sub
        
        Public Overloads Sub AddAttachmentAsync(ByVal itemUrl As String, ByVal fileName As String, ByVal content() As Byte, ByVal userState As Object)
            If (Me.AddAttachmentOperationCompleted Is Nothing) Then
                Me.AddAttachmentOperationCompleted = AddressOf Me.OnAddAttachmentOperationCompleted
            End If
            ' The byte array is referenced, not copied, by the argument array. It should stay
            ' unchanged until the completion event fires.
            Me.InvokeAsync("AddAttachment", New Object() {itemUrl, fileName, content}, Me.AddAttachmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RemoveAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub RemoveAttachment(ByVal itemUrl As String, ByVal fileName As String)
            ' fileName identifies which attachment of the item at itemUrl to remove. Nothing is
            ' returned.
            Me.Invoke("RemoveAttachment", New Object() {itemUrl, fileName})
        End Sub
        
        Public Overloads Sub RemoveAttachmentAsync(ByVal itemUrl As String, ByVal fileName As String)
            ' Forwards with a Nothing userState.
            Me.RemoveAttachmentAsync(itemUrl, fileName, Nothing)
        End Sub
        
        Public Overloads Sub RemoveAttachmentAsync(ByVal itemUrl As String, ByVal fileName As String, ByVal userState As Object)
            If (Me.RemoveAttachmentOperationCompleted Is Nothing) Then
                Me.RemoveAttachmentOperationCompleted = AddressOf Me.OnRemoveAttachmentOperationCompleted
            End If
            ' Uses the same two-argument array as the synchronous RemoveAttachment.
            Me.InvokeAsync("RemoveAttachment", New Object() {itemUrl, fileName}, Me.RemoveAttachmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemoveAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the completion state is reported, since no value comes back.
                RaiseEvent RemoveAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateListItemSystemMetadata", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub UpdateListItemSystemMetadata(ByVal itemUrl As String, ByVal details As SPMetadataUpdateDetails)
            ' Takes the same argument shape and header as UpdateSystemMetadata, but calls the
            ' separate UpdateListItemSystemMetadata operation on the server.
            Me.Invoke("UpdateListItemSystemMetadata", New Object() {itemUrl, details})
        End Sub
        
        Public Overloads Sub UpdateListItemSystemMetadataAsync(ByVal itemUrl As String, ByVal details As SPMetadataUpdateDetails)
            Me.UpdateListItemSystemMetadataAsync(itemUrl, details, Nothing)
        End Sub
        
        Public Overloads Sub UpdateListItemSystemMetadataAsync(ByVal itemUrl As String, ByVal details As SPMetadataUpdateDetails, ByVal userState As Object)
            If (Me.UpdateListItemSystemMetadataOperationCompleted Is Nothing) Then
                Me.UpdateListItemSystemMetadataOperationCompleted = AddressOf Me.OnUpdateListItemSystemMetadataOperationCompleted
            End If
            ' Sent with the cached UpdateListItemSystemMetadataOperationCompleted callback, which
            ' is created on the first asynchronous call.
            Me.InvokeAsync("UpdateListItemSystemMetadata", New Object() {itemUrl, details}, Me.UpdateListItemSystemMetadataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateListItemSystemMetadataOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateListItemSystemMetadataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AsyncCompletedEventArgs carries no result, matching the Sub signature of the
                ' synchronous method.
                RaiseEvent UpdateListItemSystemMetadataCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation sends SPMetadataFetcherHeaderValue instead of the updater header, and in
        ''' the default In direction. Setting the updater header alone does not affect this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"), _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetADsPath", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetADsPath(ByVal accountName As String) As String
            ' The single accountName argument is wrapped in a one-element array.
            Dim results() As Object = Me.Invoke("GetADsPath", New Object() {accountName})
            ' A nil or empty return element becomes Nothing through CType. Callers should check
            ' for Nothing before using the returned string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetADsPathAsync(ByVal accountName As String)
            Me.GetADsPathAsync(accountName, Nothing)
        End Sub
        
        Public Overloads Sub GetADsPathAsync(ByVal accountName As String, ByVal userState As Object)
            If (Me.GetADsPathOperationCompleted Is Nothing) Then
                Me.GetADsPathOperationCompleted = AddressOf Me.OnGetADsPathOperationCompleted
            End If
            ' The string result arrives later in GetADsPathCompletedEventArgs, paired with the
            ' userState given here.
            Me.InvokeAsync("GetADsPath", New Object() {accountName}, Me.GetADsPathOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetADsPathOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetADsPathCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results so handlers can read the returned string from the typed event
                ' arguments.
                RaiseEvent GetADsPathCompleted(Me, New GetADsPathCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
