' Provides client calls to a remote SOAP web service whose operations cover list and item
' permissions, upload and file-type settings, stored documents, list columns, alerts, workflow
' associations and site collection features. Each operation has a blocking method that passes the
' operation name and an object array of arguments to the base class Invoke, then casts entries of
' the returned array. Two Async overloads start the same call through InvokeAsync, using a
' per-operation callback field that is filled on first use and points at a private completion
' handler. That handler turns the InvokeCompletedEventArgs into an event raised on this instance.
' Out values come back in the results array after the return value, so index order matters, and
' the members named in the SoapHeader attributes are sent as SOAP headers with whatever they hold
' at call time.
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
        
        '''<remarks/>
        Public Overloads Sub GetAssociatedPermissionForListAsync(ByVal listUrl As String, ByVal index As Integer, ByVal hasCompleted As Boolean)
            ' Passes Nothing as the user state, so the completion args report Nothing in UserState
            ' and this call cannot be told apart from other stateless calls by its state object.
            Me.GetAssociatedPermissionForListAsync(listUrl, index, hasCompleted, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAssociatedPermissionForListAsync(ByVal listUrl As String, ByVal index As Integer, ByVal hasCompleted As Boolean, ByVal userState As Object)
            ' The callback delegate is created only once per proxy instance and then reused by
            ' every later call of this operation, so repeated calls do not allocate a new delegate
            ' each time.
            If (Me.GetAssociatedPermissionForListOperationCompleted Is Nothing) Then
                Me.GetAssociatedPermissionForListOperationCompleted = AddressOf Me.OnGetAssociatedPermissionForListOperationCompleted
            End If
            ' Arguments are placed in the order the wrapped request element lists them: list URL,
            ' index, then the flag. A non-null userState must differ from every other call still
            ' outstanding on this instance, otherwise InvokeAsync throws an ArgumentException.
            Me.InvokeAsync("GetAssociatedPermissionForList", New Object() {listUrl, index, hasCompleted}, Me.GetAssociatedPermissionForListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the asynchronous call ends, posted through the synchronization context
        ''' captured when InvokeAsync started, so in a UI application subscribers are called on the
        ''' UI thread.
        ''' </summary>
        Private Sub OnGetAssociatedPermissionForListOperationCompleted(ByVal arg As Object)
            ' The implicit backing field of the event is Nothing while no handler is subscribed;
            ' testing it first skips the cast and the creation of event args that no one would
            ' receive.
            If (Not (Me.GetAssociatedPermissionForListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on together with Error and Cancelled. When
                ' Error is set or the call was cancelled, Results carries no usable reply, so
                ' handlers check those two first.
                RaiseEvent GetAssociatedPermissionForListCompleted(Me, New GetAssociatedPermissionForListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/BreakRoleInheritanceOfList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub BreakRoleInheritanceOfList(ByVal listUrl As String, ByVal memberId As Integer, ByVal userGroupExistance As String, ByVal roles() As String)
            ' The reply array from Invoke is discarded because the operation returns nothing, but
            ' a SOAP fault or transport failure is still thrown from this call as an exception.
            Me.Invoke("BreakRoleInheritanceOfList", New Object() {listUrl, memberId, userGroupExistance, roles})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BreakRoleInheritanceOfListAsync(ByVal listUrl As String, ByVal memberId As Integer, ByVal userGroupExistance As String, ByVal roles() As String)
            ' Same shortcut as the other two-argument overloads: the user state is Nothing, so
            ' only one such call should be outstanding at a time if the caller needs to match
            ' completions to requests.
            Me.BreakRoleInheritanceOfListAsync(listUrl, memberId, userGroupExistance, roles, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BreakRoleInheritanceOfListAsync(ByVal listUrl As String, ByVal memberId As Integer, ByVal userGroupExistance As String, ByVal roles() As String, ByVal userState As Object)
            ' This callback field belongs to this operation alone, which is what routes its
            ' completions to OnBreakRoleInheritanceOfListOperationCompleted and not to another
            ' operation's handler.
            If (Me.BreakRoleInheritanceOfListOperationCompleted Is Nothing) Then
                Me.BreakRoleInheritanceOfListOperationCompleted = AddressOf Me.OnBreakRoleInheritanceOfListOperationCompleted
            End If
            ' roles is serialized as an array element: Nothing omits the element while an empty
            ' array sends an empty one, and the server may treat the two cases differently.
            Me.InvokeAsync("BreakRoleInheritanceOfList", New Object() {listUrl, memberId, userGroupExistance, roles}, Me.BreakRoleInheritanceOfListOperationCompleted, userState)
        End Sub
        
        Private Sub OnBreakRoleInheritanceOfListOperationCompleted(ByVal arg As Object)
            ' Guards against raising the event with no subscribers, the same way as the other
            ' completion handlers in this class.
            If (Not (Me.BreakRoleInheritanceOfListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A Sub operation has no reply value, so plain AsyncCompletedEventArgs is enough
                ' and only Error, Cancelled and UserState reach the handler.
                RaiseEvent BreakRoleInheritanceOfListCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/BreakRoleInheritanceOfListItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub BreakRoleInheritanceOfListItem(ByVal itemUrl As String, ByVal memberId As Integer, ByVal userGroupExistance As String, ByVal roles() As String)
            ' The request carries the same four values as the list variant, but the SOAP action
            ' taken from the attribute above names the item operation, so the server dispatches it
            ' separately.
            Me.Invoke("BreakRoleInheritanceOfListItem", New Object() {itemUrl, memberId, userGroupExistance, roles})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BreakRoleInheritanceOfListItemAsync(ByVal itemUrl As String, ByVal memberId As Integer, ByVal userGroupExistance As String, ByVal roles() As String)
            Me.BreakRoleInheritanceOfListItemAsync(itemUrl, memberId, userGroupExistance, roles, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BreakRoleInheritanceOfListItemAsync(ByVal itemUrl As String, ByVal memberId As Integer, ByVal userGroupExistance As String, ByVal roles() As String, ByVal userState As Object)
            If (Me.BreakRoleInheritanceOfListItemOperationCompleted Is Nothing) Then
                Me.BreakRoleInheritanceOfListItemOperationCompleted = AddressOf Me.OnBreakRoleInheritanceOfListItemOperationCompleted
            End If
            ' Completion is routed through BreakRoleInheritanceOfListItemOperationCompleted. The
            ' four arguments are sent in the same order as in the blocking call.
            Me.InvokeAsync("BreakRoleInheritanceOfListItem", New Object() {itemUrl, memberId, userGroupExistance, roles}, Me.BreakRoleInheritanceOfListItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnBreakRoleInheritanceOfListItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.BreakRoleInheritanceOfListItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Like the list variant, only status information is forwarded because there is no
                ' result to expose.
                RaiseEvent BreakRoleInheritanceOfListItemCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPServiceHeaderValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/BlockedFileTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BlockedFileTypes() As String()
            ' New Object(-1) {} is a zero-length array (upper bound -1), so the wrapped request
            ' element has no children. The header on this operation is InOut, so the header member
            ' is also updated from the response header.
            Dim results() As Object = Me.Invoke("BlockedFileTypes", New Object(-1) {})
            ' Index 0 holds the deserialized return value. CType throws InvalidCastException if
            ' the entry has another type, and yields Nothing when the reply has no array element.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub BlockedFileTypesAsync()
            Me.BlockedFileTypesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BlockedFileTypesAsync(ByVal userState As Object)
            If (Me.BlockedFileTypesOperationCompleted Is Nothing) Then
                Me.BlockedFileTypesOperationCompleted = AddressOf Me.OnBlockedFileTypesOperationCompleted
            End If
            ' Uses the same empty argument array as the blocking call. Only userState
            ' distinguishes overlapping calls when the completion event fires.
            Me.InvokeAsync("BlockedFileTypes", New Object(-1) {}, Me.BlockedFileTypesOperationCompleted, userState)
        End Sub
        
        Private Sub OnBlockedFileTypesOperationCompleted(ByVal arg As Object)
            If (Not (Me.BlockedFileTypesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' BlockedFileTypesCompletedEventArgs receives the same results array whose index 0
                ' the blocking method casts to a String array.
                RaiseEvent BlockedFileTypesCompleted(Me, New BlockedFileTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPServiceHeaderValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/MaximumUploadSize", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MaximumUploadSize() As Integer
            ' This header is InOut as well, so after the call the header member reflects what the
            ' service sent back.
            Dim results() As Object = Me.Invoke("MaximumUploadSize", New Object(-1) {})
            ' CType unboxes the Integer reply. A Nothing entry converts to 0 under VB rules, so a
            ' result of 0 cannot by itself tell a real zero apart from a missing value.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MaximumUploadSizeAsync()
            Me.MaximumUploadSizeAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MaximumUploadSizeAsync(ByVal userState As Object)
            If (Me.MaximumUploadSizeOperationCompleted Is Nothing) Then
                Me.MaximumUploadSizeOperationCompleted = AddressOf Me.OnMaximumUploadSizeOperationCompleted
            End If
            Me.InvokeAsync("MaximumUploadSize", New Object(-1) {}, Me.MaximumUploadSizeOperationCompleted, userState)
        End Sub
        
        Private Sub OnMaximumUploadSizeOperationCompleted(ByVal arg As Object)
            If (Not (Me.MaximumUploadSizeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MaximumUploadSizeCompleted(Me, New MaximumUploadSizeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/SetMaximumUploadSize", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetMaximumUploadSize(ByVal value As Integer) As Boolean
            ' value is the only child of the wrapped request. Unlike the two settings reads above,
            ' the header here has the default In direction and is not refreshed from the reply.
            Dim results() As Object = Me.Invoke("SetMaximumUploadSize", New Object() {value})
            ' A Nothing entry at index 0 would convert to False, so False covers both a refused
            ' change and an empty reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SetMaximumUploadSizeAsync(ByVal value As Integer)
            Me.SetMaximumUploadSizeAsync(value, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetMaximumUploadSizeAsync(ByVal value As Integer, ByVal userState As Object)
            If (Me.SetMaximumUploadSizeOperationCompleted Is Nothing) Then
                Me.SetMaximumUploadSizeOperationCompleted = AddressOf Me.OnSetMaximumUploadSizeOperationCompleted
            End If
            ' In the async form the Boolean outcome reaches the caller only through
            ' SetMaximumUploadSizeCompletedEventArgs, not as a return value.
            Me.InvokeAsync("SetMaximumUploadSize", New Object() {value}, Me.SetMaximumUploadSizeOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetMaximumUploadSizeOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetMaximumUploadSizeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args are created from Results even when Error is set, so reading the
                ' outcome from them must wait until Error has been checked.
                RaiseEvent SetMaximumUploadSizeCompleted(Me, New SetMaximumUploadSizeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetFeaturesList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFeaturesList() As String()
            ' The header is sent one way only (default In direction), so the header member is not
            ' modified by this call.
            Dim results() As Object = Me.Invoke("GetFeaturesList", New Object(-1) {})
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFeaturesListAsync()
            Me.GetFeaturesListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFeaturesListAsync(ByVal userState As Object)
            If (Me.GetFeaturesListOperationCompleted Is Nothing) Then
                Me.GetFeaturesListOperationCompleted = AddressOf Me.OnGetFeaturesListOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking variant; the feature list
            ' arrives in the completion args.
            Me.InvokeAsync("GetFeaturesList", New Object(-1) {}, Me.GetFeaturesListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFeaturesListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFeaturesListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFeaturesListCompleted(Me, New GetFeaturesListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/SaveWSPDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveWSPDocument(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal docbinaryarray() As Byte, ByVal docname As String) As Boolean
            ' No SoapHeader attribute is applied, so no header member travels with this request.
            ' The bytes are sent as base64 text, which grows them by a third: a 3,000-byte
            ' document becomes 4,000 characters.
            Dim results() As Object = Me.Invoke("SaveWSPDocument", New Object() {docbinaryarray, docname})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveWSPDocumentAsync(ByVal docbinaryarray() As Byte, ByVal docname As String)
            Me.SaveWSPDocumentAsync(docbinaryarray, docname, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWSPDocumentAsync(ByVal docbinaryarray() As Byte, ByVal docname As String, ByVal userState As Object)
            If (Me.SaveWSPDocumentOperationCompleted Is Nothing) Then
                Me.SaveWSPDocumentOperationCompleted = AddressOf Me.OnSaveWSPDocumentOperationCompleted
            End If
            ' Same base64 encoding as the blocking call. The Boolean reply is delivered through
            ' SaveWSPDocumentCompletedEventArgs.
            Me.InvokeAsync("SaveWSPDocument", New Object() {docbinaryarray, docname}, Me.SaveWSPDocumentOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveWSPDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveWSPDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveWSPDocumentCompleted(Me, New SaveWSPDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWSPDocument", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWSPDocument(ByVal DocumentName As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The return is marked base64Binary, so the reply text is decoded back into bytes
            ' before the cast. For example, a 4,000-character element yields 3,000 bytes.
            Dim results() As Object = Me.Invoke("GetWSPDocument", New Object() {DocumentName})
            ' The cast gives Nothing when the reply carries no element, so callers test for
            ' Nothing before reading the length.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWSPDocumentAsync(ByVal DocumentName As String)
            Me.GetWSPDocumentAsync(DocumentName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWSPDocumentAsync(ByVal DocumentName As String, ByVal userState As Object)
            If (Me.GetWSPDocumentOperationCompleted Is Nothing) Then
                Me.GetWSPDocumentOperationCompleted = AddressOf Me.OnGetWSPDocumentOperationCompleted
            End If
            ' DocumentName is the only request argument. As with SaveWSPDocument, no header is
            ' attached.
            Me.InvokeAsync("GetWSPDocument", New Object() {DocumentName}, Me.GetWSPDocumentOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWSPDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWSPDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWSPDocumentCompleted(Me, New GetWSPDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateListColumn", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateListColumn(ByVal fieldDetails() As ColumnDetails, ByVal listName As String) As String()
            ' Sends the updater header instead of the fetcher header. Each ColumnDetails item is
            ' written by XmlSerializer from that type's public fields and properties.
            Dim results() As Object = Me.Invoke("CreateListColumn", New Object() {fieldDetails, listName})
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateListColumnAsync(ByVal fieldDetails() As ColumnDetails, ByVal listName As String)
            Me.CreateListColumnAsync(fieldDetails, listName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateListColumnAsync(ByVal fieldDetails() As ColumnDetails, ByVal listName As String, ByVal userState As Object)
            If (Me.CreateListColumnOperationCompleted Is Nothing) Then
                Me.CreateListColumnOperationCompleted = AddressOf Me.OnCreateListColumnOperationCompleted
            End If
            ' The listName argument follows fieldDetails, matching the order the wrapped request
            ' expects.
            Me.InvokeAsync("CreateListColumn", New Object() {fieldDetails, listName}, Me.CreateListColumnOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateListColumnOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateListColumnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateListColumnCompleted(Me, New CreateListColumnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAlerts", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAlerts(ByRef errorMessage As String) As AlertDetail()
            ' Nothing is sent in the request body. errorMessage is an out value only, so whatever
            ' the caller passes in is never transmitted.
            Dim results() As Object = Me.Invoke("GetAlerts", New Object(-1) {})
            ' Out values follow the return value: index 1 is errorMessage. Reading it from index 0
            ' would try to cast an AlertDetail array to String and fail.
            errorMessage = CType(results(1),String)
            Return CType(results(0),AlertDetail())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAlertsAsync()
            Me.GetAlertsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAlertsAsync(ByVal userState As Object)
            If (Me.GetAlertsOperationCompleted Is Nothing) Then
                Me.GetAlertsOperationCompleted = AddressOf Me.OnGetAlertsOperationCompleted
            End If
            ' The async form has no errorMessage parameter; that value sits at index 1 of the
            ' results held by the completion args.
            Me.InvokeAsync("GetAlerts", New Object(-1) {}, Me.GetAlertsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAlertsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAlertsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAlertsCompleted(Me, New GetAlertsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateAlerts", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateAlerts(ByVal details() As AlertDetail, ByRef logMessage As String, ByRef status() As String) As String()
            ' Only details is sent. logMessage and status are filled from the reply, and their
            ' incoming values are ignored.
            Dim results() As Object = Me.Invoke("CreateAlerts", New Object() {details})
            ' Result slots follow the reply's element order: 0 is the returned String array, 1 is
            ' logMessage, 2 is status.
            logMessage = CType(results(1),String)
            ' status is overwritten even when the reply lacks that element, in which case it
            ' becomes Nothing instead of keeping the caller's previous array.
            status = CType(results(2),String())
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateAlertsAsync(ByVal details() As AlertDetail)
            Me.CreateAlertsAsync(details, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateAlertsAsync(ByVal details() As AlertDetail, ByVal userState As Object)
            If (Me.CreateAlertsOperationCompleted Is Nothing) Then
                Me.CreateAlertsOperationCompleted = AddressOf Me.OnCreateAlertsOperationCompleted
            End If
            ' The completion args receive all three result slots, so async callers get the log
            ' message and status from the same Results array.
            Me.InvokeAsync("CreateAlerts", New Object() {details}, Me.CreateAlertsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateAlertsOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateAlertsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateAlertsCompleted(Me, New CreateAlertsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AssociateWorkflows", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AssociateWorkflows(ByVal details() As WorkflowDetails, ByRef logMessage As String) As String()
            ' Sends the updater header. Only the WorkflowDetails array goes out, and logMessage is
            ' filled from the reply.
            Dim results() As Object = Me.Invoke("AssociateWorkflows", New Object() {details})
            ' Index 1 carries logMessage, and index 0 carries the returned String array read on
            ' the next line.
            logMessage = CType(results(1),String)
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub AssociateWorkflowsAsync(ByVal details() As WorkflowDetails)
            Me.AssociateWorkflowsAsync(details, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateWorkflowsAsync(ByVal details() As WorkflowDetails, ByVal userState As Object)
            If (Me.AssociateWorkflowsOperationCompleted Is Nothing) Then
                Me.AssociateWorkflowsOperationCompleted = AddressOf Me.OnAssociateWorkflowsOperationCompleted
            End If
            ' Completion passes the two-slot results array to
            ' AssociateWorkflowsCompletedEventArgs.
            Me.InvokeAsync("AssociateWorkflows", New Object() {details}, Me.AssociateWorkflowsOperationCompleted, userState)
        End Sub
        
        Private Sub OnAssociateWorkflowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociateWorkflowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AssociateWorkflowsCompleted(Me, New AssociateWorkflowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CanAssociateWorkflow", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CanAssociateWorkflow(ByVal templateId As System.Guid, ByRef logMessage As String, ByRef workflowTemplateName As String) As Boolean
            ' The System.Guid argument is written by XmlSerializer in its standard hyphenated text
            ' form.
            Dim results() As Object = Me.Invoke("CanAssociateWorkflow", New Object() {templateId})
            ' Two out strings follow the Boolean return: index 1 is logMessage and index 2 is
            ' workflowTemplateName, so the ByRef parameters must be read in that order.
            logMessage = CType(results(1),String)
            workflowTemplateName = CType(results(2),String)
            ' A missing return element converts to False, the same result as a negative answer.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CanAssociateWorkflowAsync(ByVal templateId As System.Guid)
            Me.CanAssociateWorkflowAsync(templateId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CanAssociateWorkflowAsync(ByVal templateId As System.Guid, ByVal userState As Object)
            If (Me.CanAssociateWorkflowOperationCompleted Is Nothing) Then
                Me.CanAssociateWorkflowOperationCompleted = AddressOf Me.OnCanAssociateWorkflowOperationCompleted
            End If
            ' templateId is boxed into the argument array; the Boolean answer and both strings
            ' arrive together in the completion args.
            Me.InvokeAsync("CanAssociateWorkflow", New Object() {templateId}, Me.CanAssociateWorkflowOperationCompleted, userState)
        End Sub
        
        Private Sub OnCanAssociateWorkflowOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanAssociateWorkflowCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CanAssociateWorkflowCompleted(Me, New CanAssociateWorkflowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ActivateSiteCollectionFeature", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateSiteCollectionFeature(ByVal guid As String) As String
            ' guid is a plain String here, not System.Guid, so it goes out exactly as given, with
            ' no format check on the client side.
            Dim results() As Object = Me.Invoke("ActivateSiteCollectionFeature", New Object() {guid})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateSiteCollectionFeatureAsync(ByVal guid As String)
            Me.ActivateSiteCollectionFeatureAsync(guid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateSiteCollectionFeatureAsync(ByVal guid As String, ByVal userState As Object)
            If (Me.ActivateSiteCollectionFeatureOperationCompleted Is Nothing) Then
                Me.ActivateSiteCollectionFeatureOperationCompleted = AddressOf Me.OnActivateSiteCollectionFeatureOperationCompleted
            End If
            ' The String returned by the service is exposed through
            ' ActivateSiteCollectionFeatureCompletedEventArgs once the call finishes.
            Me.InvokeAsync("ActivateSiteCollectionFeature", New Object() {guid}, Me.ActivateSiteCollectionFeatureOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateSiteCollectionFeatureOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateSiteCollectionFeatureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateSiteCollectionFeatureCompleted(Me, New ActivateSiteCollectionFeatureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteCollection() As SiteCollectionDetails
            ' The reply element is deserialized into a SiteCollectionDetails instance by
            ' XmlSerializer. The cast yields Nothing if the element is absent.
            Dim results() As Object = Me.Invoke("GetSiteCollection", New Object(-1) {})
            Return CType(results(0),SiteCollectionDetails)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSiteCollectionAsync()
            ' Passes Nothing as the user state to the two-argument overload, the same way the
            ' other parameterless Async calls do.
            Me.GetSiteCollectionAsync(Nothing)
        End Sub
        
    End Class
    
End Namespace
