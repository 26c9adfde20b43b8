' Wraps a set of remote SOAP operations as client calls on a proxy class derived from
' SoapHttpClientProtocol. The operations cover audience lookup, check-in, Bdc and Lob record
' lookups, workflow listings, view creation and update, and role assignment queries. Each
' synchronous function packs its arguments into an object array in declared order, calls Invoke,
' and casts the slots of the returned array back to the result and any ByRef outputs. The matching
' Async overloads start the same request through InvokeAsync, using a callback delegate cached in
' a per-operation field; that callback raises the Completed event only when a handler is attached.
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
        ''' The SoapHeader attribute makes the proxy serialize the member named
        ''' SPMetadataFetcherHeaderValue into the request header. The action string and both
        ''' namespaces must match the service's contract exactly, or the server rejects the message
        ''' or the reply cannot be deserialized.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetGlobalAudiences", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGlobalAudiences() As SPGlobalAudience()
            ' New Object(-1) {} is a zero-length array (upper bound -1) because the operation
            ' takes no arguments. Invoke blocks until the reply is parsed, throws if the reply is
            ' a SOAP fault, and returns an array whose slot 0 is the return value.
            Dim results() As Object = Me.Invoke("GetGlobalAudiences", New Object(-1) {})
            ' If the reply carries no audiences element, slot 0 is Nothing and so is the result,
            ' so callers should test for Nothing before reading a length.
            Return CType(results(0),SPGlobalAudience())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completed handler gets Nothing in UserState and
        ''' cannot tell apart several calls made through this overload.
        ''' </summary>
        Public Overloads Sub GetGlobalAudiencesAsync()
            Me.GetGlobalAudiencesAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetGlobalAudiencesAsync(ByVal userState As Object)
            ' The callback delegate is created on first use and cached in the field, so later
            ' calls reuse one delegate instead of allocating a new one each time.
            If (Me.GetGlobalAudiencesOperationCompleted Is Nothing) Then
                Me.GetGlobalAudiencesOperationCompleted = AddressOf Me.OnGetGlobalAudiencesOperationCompleted
            End If
            ' InvokeAsync returns at once. When the reply arrives or the call fails, the stored
            ' callback is posted through the synchronization context captured at this call, with
            ' userState passed along unchanged.
            Me.InvokeAsync("GetGlobalAudiences", New Object(-1) {}, Me.GetGlobalAudiencesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs as the completion callback for GetGlobalAudiencesAsync; the base class hands it an
        ''' InvokeCompletedEventArgs, which is why the cast below is needed.
        ''' </summary>
        Private Sub OnGetGlobalAudiencesOperationCompleted(ByVal arg As Object)
            ' GetGlobalAudiencesCompletedEvent is the hidden backing field VB creates for the
            ' event, so this test skips building event args when nobody has subscribed.
            If (Not (Me.GetGlobalAudiencesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are forwarded as they are. On failure nothing is
                ' thrown here; Error holds the exception, so handlers must check Error and
                ' Cancelled before using the result.
                RaiseEvent GetGlobalAudiencesCompleted(Me, New GetGlobalAudiencesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation carries no SoapHeader attribute, so the SPMetadataFetcherHeaderValue
        ''' header is not sent with this request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/OverwriteCheckIn", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function OverwriteCheckIn(ByVal itemUrl As String, ByVal comments As String) As Boolean
            ' Arguments travel in declared order, itemUrl then comments; reordering the array
            ' would bind each value to the wrong request element.
            Dim results() As Object = Me.Invoke("OverwriteCheckIn", New Object() {itemUrl, comments})
            ' CType unboxes the Boolean from slot 0. The call blocks the calling thread until the
            ' reply is parsed or the proxy's Timeout expires.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub OverwriteCheckInAsync(ByVal itemUrl As String, ByVal comments As String)
            Me.OverwriteCheckInAsync(itemUrl, comments, Nothing)
        End Sub
        
        Public Overloads Sub OverwriteCheckInAsync(ByVal itemUrl As String, ByVal comments As String, ByVal userState As Object)
            If (Me.OverwriteCheckInOperationCompleted Is Nothing) Then
                Me.OverwriteCheckInOperationCompleted = AddressOf Me.OnOverwriteCheckInOperationCompleted
            End If
            ' This argument array must mirror the one in OverwriteCheckIn, since both send the
            ' same request shape.
            Me.InvokeAsync("OverwriteCheckIn", New Object() {itemUrl, comments}, Me.OverwriteCheckInOperationCompleted, userState)
        End Sub
        
        Private Sub OnOverwriteCheckInOperationCompleted(ByVal arg As Object)
            If (Not (Me.OverwriteCheckInCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent OverwriteCheckInCompleted(Me, New OverwriteCheckInCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetPropertyID", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPropertyID(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal filterName As String, ByVal queryValue As String) As LobSystemDetails
            ' Sends five values in the order url, listGuid, fieldName, filterName, queryValue. The
            ' Guid is boxed into the array and serialized as its string form in the request.
            Dim results() As Object = Me.Invoke("GetPropertyID", New Object() {url, listGuid, fieldName, filterName, queryValue})
            ' Slot 0 is a single LobSystemDetails, not an array. GetBdcSecondaryFields sends the
            ' same five arguments but reads back an array.
            Return CType(results(0),LobSystemDetails)
        End Function
        
        Public Overloads Sub GetPropertyIDAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal filterName As String, ByVal queryValue As String)
            Me.GetPropertyIDAsync(url, listGuid, fieldName, filterName, queryValue, Nothing)
        End Sub
        
        ''' <summary>
        ''' The fuller overload takes userState last; the five request values still go in the same
        ''' order as in the synchronous call.
        ''' </summary>
        Public Overloads Sub GetPropertyIDAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal filterName As String, ByVal queryValue As String, ByVal userState As Object)
            If (Me.GetPropertyIDOperationCompleted Is Nothing) Then
                Me.GetPropertyIDOperationCompleted = AddressOf Me.OnGetPropertyIDOperationCompleted
            End If
            Me.InvokeAsync("GetPropertyID", New Object() {url, listGuid, fieldName, filterName, queryValue}, Me.GetPropertyIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPropertyIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPropertyIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args wrap the whole Results array, so slot 0 holds the
                ' LobSystemDetails just as in the synchronous call.
                RaiseEvent GetPropertyIDCompleted(Me, New GetPropertyIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetEncodedPropertyID", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEncodedPropertyID(ByVal propertyID As String) As String
            ' propertyID is the only request element, and slot 0 of the reply is cast to String. A
            ' reply without a value gives Nothing.
            Dim results() As Object = Me.Invoke("GetEncodedPropertyID", New Object() {propertyID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetEncodedPropertyIDAsync(ByVal propertyID As String)
            Me.GetEncodedPropertyIDAsync(propertyID, Nothing)
        End Sub
        
        Public Overloads Sub GetEncodedPropertyIDAsync(ByVal propertyID As String, ByVal userState As Object)
            If (Me.GetEncodedPropertyIDOperationCompleted Is Nothing) Then
                Me.GetEncodedPropertyIDOperationCompleted = AddressOf Me.OnGetEncodedPropertyIDOperationCompleted
            End If
            Me.InvokeAsync("GetEncodedPropertyID", New Object() {propertyID}, Me.GetEncodedPropertyIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetEncodedPropertyIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEncodedPropertyIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEncodedPropertyIDCompleted(Me, New GetEncodedPropertyIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetBdcFilters", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBdcFilters(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String) As String()
            ' The three-value request of url, listGuid and fieldName is the leading part of the
            ' argument list used by GetPropertyID and GetBdcSecondaryFields. The reply's slot 0 is
            ' a String array.
            Dim results() As Object = Me.Invoke("GetBdcFilters", New Object() {url, listGuid, fieldName})
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub GetBdcFiltersAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String)
            Me.GetBdcFiltersAsync(url, listGuid, fieldName, Nothing)
        End Sub
        
        ''' <summary>
        ''' As with every Async method here, an error is not thrown at this point; it is delivered
        ''' later through the completed event args.
        ''' </summary>
        Public Overloads Sub GetBdcFiltersAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal userState As Object)
            If (Me.GetBdcFiltersOperationCompleted Is Nothing) Then
                Me.GetBdcFiltersOperationCompleted = AddressOf Me.OnGetBdcFiltersOperationCompleted
            End If
            Me.InvokeAsync("GetBdcFilters", New Object() {url, listGuid, fieldName}, Me.GetBdcFiltersOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBdcFiltersOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBdcFiltersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBdcFiltersCompleted(Me, New GetBdcFiltersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetBdcSecondaryFields", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBdcSecondaryFields(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal filterName As String, ByVal queryValue As String) As LobSystemDetails()
            ' Uses the same argument array as GetPropertyID; only the expected reply type in slot
            ' 0 differs.
            Dim results() As Object = Me.Invoke("GetBdcSecondaryFields", New Object() {url, listGuid, fieldName, filterName, queryValue})
            Return CType(results(0),LobSystemDetails())
        End Function
        
        Public Overloads Sub GetBdcSecondaryFieldsAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal filterName As String, ByVal queryValue As String)
            Me.GetBdcSecondaryFieldsAsync(url, listGuid, fieldName, filterName, queryValue, Nothing)
        End Sub
        
        Public Overloads Sub GetBdcSecondaryFieldsAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal filterName As String, ByVal queryValue As String, ByVal userState As Object)
            If (Me.GetBdcSecondaryFieldsOperationCompleted Is Nothing) Then
                Me.GetBdcSecondaryFieldsOperationCompleted = AddressOf Me.OnGetBdcSecondaryFieldsOperationCompleted
            End If
            Me.InvokeAsync("GetBdcSecondaryFields", New Object() {url, listGuid, fieldName, filterName, queryValue}, Me.GetBdcSecondaryFieldsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBdcSecondaryFieldsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBdcSecondaryFieldsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBdcSecondaryFieldsCompleted(Me, New GetBdcSecondaryFieldsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetLobRecordByID", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLobRecordByID(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal encodedIdentifier As String) As LobSystemDetails
            ' encodedIdentifier is sent unchanged as the fourth element; the proxy performs no
            ' encoding of its own.
            Dim results() As Object = Me.Invoke("GetLobRecordByID", New Object() {url, listGuid, fieldName, encodedIdentifier})
            Return CType(results(0),LobSystemDetails)
        End Function
        
        Public Overloads Sub GetLobRecordByIDAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal encodedIdentifier As String)
            Me.GetLobRecordByIDAsync(url, listGuid, fieldName, encodedIdentifier, Nothing)
        End Sub
        
        ''' <summary>
        ''' The four request values keep the same order as in GetLobRecordByID, with userState kept
        ''' out of the request and used only to tag the completion.
        ''' </summary>
        Public Overloads Sub GetLobRecordByIDAsync(ByVal url As String, ByVal listGuid As System.Guid, ByVal fieldName As String, ByVal encodedIdentifier As String, ByVal userState As Object)
            If (Me.GetLobRecordByIDOperationCompleted Is Nothing) Then
                Me.GetLobRecordByIDOperationCompleted = AddressOf Me.OnGetLobRecordByIDOperationCompleted
            End If
            Me.InvokeAsync("GetLobRecordByID", New Object() {url, listGuid, fieldName, encodedIdentifier}, Me.GetLobRecordByIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLobRecordByIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLobRecordByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLobRecordByIDCompleted(Me, New GetLobRecordByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContentTypeWorkflows", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContentTypeWorkflows(ByRef errors As String) As WorkflowDetails()
            ' The request array is empty, so the initial value of errors is never sent; errors is
            ' a pure output filled from the reply.
            Dim results() As Object = Me.Invoke("GetContentTypeWorkflows", New Object(-1) {})
            ' Out values follow the return value: slot 0 is the WorkflowDetails array and slot 1
            ' the errors string. Because errors is assigned first, the caller sees it even when
            ' slot 0 is Nothing.
            errors = CType(results(1),String)
            Return CType(results(0),WorkflowDetails())
        End Function
        
        Public Overloads Sub GetContentTypeWorkflowsAsync()
            Me.GetContentTypeWorkflowsAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetContentTypeWorkflowsAsync(ByVal userState As Object)
            If (Me.GetContentTypeWorkflowsOperationCompleted Is Nothing) Then
                Me.GetContentTypeWorkflowsOperationCompleted = AddressOf Me.OnGetContentTypeWorkflowsOperationCompleted
            End If
            ' The asynchronous form cannot fill a ByRef errors argument. The errors string reaches
            ' the handler only as slot 1 of the Results array in the completed event args.
            Me.InvokeAsync("GetContentTypeWorkflows", New Object(-1) {}, Me.GetContentTypeWorkflowsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContentTypeWorkflowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContentTypeWorkflowsCompletedEvent) Is Nothing) Then
                ' Nothing here copies the errors string out of invokeArgs.Results; handlers read
                ' it from the event args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContentTypeWorkflowsCompleted(Me, New GetContentTypeWorkflowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListWorkflows", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListWorkflows(ByVal lists() As String, ByRef errorMessage As String) As WorkflowDetails()
            ' Only lists goes into the request, as a single element holding the whole String
            ' array, and errorMessage is not sent. For lists {"A","B"} the request array has
            ' length 1, and its only element is the two-item array.
            Dim results() As Object = Me.Invoke("GetListWorkflows", New Object() {lists})
            ' The layout matches GetContentTypeWorkflows, with slot 1 holding errorMessage and
            ' slot 0 the workflows.
            errorMessage = CType(results(1),String)
            Return CType(results(0),WorkflowDetails())
        End Function
        
        Public Overloads Sub GetListWorkflowsAsync(ByVal lists() As String)
            Me.GetListWorkflowsAsync(lists, Nothing)
        End Sub
        
        Public Overloads Sub GetListWorkflowsAsync(ByVal lists() As String, ByVal userState As Object)
            If (Me.GetListWorkflowsOperationCompleted Is Nothing) Then
                Me.GetListWorkflowsOperationCompleted = AddressOf Me.OnGetListWorkflowsOperationCompleted
            End If
            ' New Object() {lists} keeps the array as one argument. Passing lists itself as the
            ' parameter array would, through array covariance, spread its strings into separate
            ' arguments.
            Me.InvokeAsync("GetListWorkflows", New Object() {lists}, Me.GetListWorkflowsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListWorkflowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListWorkflowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListWorkflowsCompleted(Me, New GetListWorkflowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AddView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddView(ByVal listUrl As String, ByVal viewDetails As ViewDetails) As String
            ' Sends listUrl then viewDetails. XmlSerializer serializes the ViewDetails object
            ' according to its own attributes, and the String in slot 0 is returned as given.
            Dim results() As Object = Me.Invoke("AddView", New Object() {listUrl, viewDetails})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddViewAsync(ByVal listUrl As String, ByVal viewDetails As ViewDetails)
            Me.AddViewAsync(listUrl, viewDetails, Nothing)
        End Sub
        
        Public Overloads Sub AddViewAsync(ByVal listUrl As String, ByVal viewDetails As ViewDetails, ByVal userState As Object)
            If (Me.AddViewOperationCompleted Is Nothing) Then
                Me.AddViewOperationCompleted = AddressOf Me.OnAddViewOperationCompleted
            End If
            Me.InvokeAsync("AddView", New Object() {listUrl, viewDetails}, Me.AddViewOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddViewCompletedEvent) Is Nothing) Then
                ' The String produced by AddView reaches the handler in slot 0 of
                ' invokeArgs.Results.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddViewCompleted(Me, New AddViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UpdateView", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateView(ByVal listUrl As String, ByVal viewDetails As ViewDetails)
            ' The reply has no return value, so the array Invoke returns is discarded. A SOAP
            ' fault still surfaces as an exception from Invoke.
            Me.Invoke("UpdateView", New Object() {listUrl, viewDetails})
        End Sub
        
        Public Overloads Sub UpdateViewAsync(ByVal listUrl As String, ByVal viewDetails As ViewDetails)
            Me.UpdateViewAsync(listUrl, viewDetails, Nothing)
        End Sub
        
        Public Overloads Sub UpdateViewAsync(ByVal listUrl As String, ByVal viewDetails As ViewDetails, ByVal userState As Object)
            If (Me.UpdateViewOperationCompleted Is Nothing) Then
                Me.UpdateViewOperationCompleted = AddressOf Me.OnUpdateViewOperationCompleted
            End If
            Me.InvokeAsync("UpdateView", New Object() {listUrl, viewDetails}, Me.UpdateViewOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no result to carry, the plain AsyncCompletedEventArgs is used. It holds
                ' only Error, Cancelled and UserState, so there is no Results array to read.
                RaiseEvent UpdateViewCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAssociatedPermissionForWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssociatedPermissionForWeb() As String
            ' The operation takes no arguments, so a zero-length array is sent; slot 0 of the
            ' reply holds the string result.
            Dim results() As Object = Me.Invoke("GetAssociatedPermissionForWeb", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAssociatedPermissionForWebAsync()
            Me.GetAssociatedPermissionForWebAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetAssociatedPermissionForWebAsync(ByVal userState As Object)
            If (Me.GetAssociatedPermissionForWebOperationCompleted Is Nothing) Then
                Me.GetAssociatedPermissionForWebOperationCompleted = AddressOf Me.OnGetAssociatedPermissionForWebOperationCompleted
            End If
            Me.InvokeAsync("GetAssociatedPermissionForWeb", New Object(-1) {}, Me.GetAssociatedPermissionForWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssociatedPermissionForWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssociatedPermissionForWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAssociatedPermissionForWebCompleted(Me, New GetAssociatedPermissionForWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAssociatedPermissionForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssociatedPermissionForItem(ByVal itemUrl As String, ByRef hasUniqueRoleAssignment As Boolean, ByRef index As Integer, ByRef hasCompleted As Boolean) As RoleAssignment()
            ' All four values are sent, including the three ByRef ones, so their current values go
            ' into the request and are then replaced from the reply.
            Dim results() As Object = Me.Invoke("GetAssociatedPermissionForItem", New Object() {itemUrl, hasUniqueRoleAssignment, index, hasCompleted})
            ' Slots 1 to 3 follow the ByRef parameters in declared order. For example, a reply of
            ' {roles, True, 5, False} sets hasUniqueRoleAssignment to True, index to 5 and
            ' hasCompleted to False before roles is returned.
            hasUniqueRoleAssignment = CType(results(1),Boolean)
            ' Because the caller's variables are overwritten, calling again with the same
            ' variables sends the index and hasCompleted from the previous reply.
            index = CType(results(2),Integer)
            hasCompleted = CType(results(3),Boolean)
            Return CType(results(0),RoleAssignment())
        End Function
        
        ''' <summary>
        ''' The Async forms take the three values ByVal, so the caller's variables are never
        ''' updated. The new values arrive only in the Results array of the completed event args,
        ''' after slot 0.
        ''' </summary>
        Public Overloads Sub GetAssociatedPermissionForItemAsync(ByVal itemUrl As String, ByVal hasUniqueRoleAssignment As Boolean, ByVal index As Integer, ByVal hasCompleted As Boolean)
            Me.GetAssociatedPermissionForItemAsync(itemUrl, hasUniqueRoleAssignment, index, hasCompleted, Nothing)
        End Sub
        
        Public Overloads Sub GetAssociatedPermissionForItemAsync(ByVal itemUrl As String, ByVal hasUniqueRoleAssignment As Boolean, ByVal index As Integer, ByVal hasCompleted As Boolean, ByVal userState As Object)
            If (Me.GetAssociatedPermissionForItemOperationCompleted Is Nothing) Then
                Me.GetAssociatedPermissionForItemOperationCompleted = AddressOf Me.OnGetAssociatedPermissionForItemOperationCompleted
            End If
            ' The request array holds the same four values in the same order as the synchronous
            ' call.
            Me.InvokeAsync("GetAssociatedPermissionForItem", New Object() {itemUrl, hasUniqueRoleAssignment, index, hasCompleted}, Me.GetAssociatedPermissionForItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssociatedPermissionForItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssociatedPermissionForItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' For this operation invokeArgs.Results carries four slots: the role assignments,
                ' then the three updated values.
                RaiseEvent GetAssociatedPermissionForItemCompleted(Me, New GetAssociatedPermissionForItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DoesItemHasUniqueRoleAssignment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DoesItemHasUniqueRoleAssignment(ByVal itemUrl As String) As Boolean
            Dim results() As Object = Me.Invoke("DoesItemHasUniqueRoleAssignment", New Object() {itemUrl})
            ' Under CType a Nothing slot converts to False, so a reply without a value reads as
            ' False rather than throwing.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DoesItemHasUniqueRoleAssignmentAsync(ByVal itemUrl As String)
            Me.DoesItemHasUniqueRoleAssignmentAsync(itemUrl, Nothing)
        End Sub
        
        Public Overloads Sub DoesItemHasUniqueRoleAssignmentAsync(ByVal itemUrl As String, ByVal userState As Object)
            If (Me.DoesItemHasUniqueRoleAssignmentOperationCompleted Is Nothing) Then
                Me.DoesItemHasUniqueRoleAssignmentOperationCompleted = AddressOf Me.OnDoesItemHasUniqueRoleAssignmentOperationCompleted
            End If
            Me.InvokeAsync("DoesItemHasUniqueRoleAssignment", New Object() {itemUrl}, Me.DoesItemHasUniqueRoleAssignmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnDoesItemHasUniqueRoleAssignmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.DoesItemHasUniqueRoleAssignmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DoesItemHasUniqueRoleAssignmentCompleted(Me, New DoesItemHasUniqueRoleAssignmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAssociatedPermissionForList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssociatedPermissionForList(ByVal listUrl As String, ByRef index As Integer, ByRef hasCompleted As Boolean) As RoleAssignment()
            ' Sends listUrl, index and hasCompleted in that order. The reply layout is one slot
            ' shorter than GetAssociatedPermissionForItem because there is no unique-assignment
            ' flag.
            Dim results() As Object = Me.Invoke("GetAssociatedPermissionForList", New Object() {listUrl, index, hasCompleted})
            ' Slot 1 updates index and slot 2 updates hasCompleted. For example, a reply of
            ' {roles, 10, True} leaves index at 10 and hasCompleted True in the caller's
            ' variables.
            index = CType(results(1),Integer)
            hasCompleted = CType(results(2),Boolean)
            ' The array is returned after the ByRef outputs are written, so the caller's variables
            ' are set even when the returned array is Nothing.
            Return CType(results(0),RoleAssignment())
        End Function
        
    End Class
    
End Namespace
