' Client-side SOAP calls over HTTP, built on SoapHttpClientProtocol, that create site collections,
' webs and lists, read and activate site features, create and attach site columns and content
' types, pause and resume workflows, and read a web template and host name. Most operations have a
' blocking method that calls Invoke and unpacks the returned object array, plus Async overloads
' that call InvokeAsync and later raise a matching Completed event. The shorter Async overload
' forwards with a Nothing user state. The longer one creates its completion callback on first use
' and keeps it in a field for reuse. Each completion handler builds event args only when a handler
' is subscribed, passing Results, Error, Cancelled and UserState through unchanged. Every blocking
' method here is marked document/literal wrapped in one namespace, and it sends as a SOAP header
' whatever the member named in its SoapHeader attribute holds at call time.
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
        ''' Starts GetSiteCollection without blocking and sends no parameters. The result arrives
        ''' later through the GetSiteCollectionCompleted event, raised from
        ''' OnGetSiteCollectionOperationCompleted. userState is echoed back in the event args, so a
        ''' caller can tell concurrent calls apart. Two calls still pending must not share the same
        ''' non-Nothing state.
        ''' </summary>
        Public Overloads Sub GetSiteCollectionAsync(ByVal userState As Object)
            ' The SendOrPostCallback is built once and cached in its field, so repeated calls
            ' reuse one delegate instead of allocating a new one each time. Every Async overload
            ' below follows the same lazy pattern.
            If (Me.GetSiteCollectionOperationCompleted Is Nothing) Then
                Me.GetSiteCollectionOperationCompleted = AddressOf Me.OnGetSiteCollectionOperationCompleted
            End If
            ' InvokeAsync takes a method name, the argument array, the callback and the state. It
            ' uses the method name to find the SOAP attributes. New Object(-1) {} has upper bound
            ' -1, so it is a zero-length array and the request body carries no parameters.
            Me.InvokeAsync(f.hx.fls(), New Object(-1) {}, Me.GetSiteCollectionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' InvokeAsync calls this when the exchange finishes and passes an InvokeCompletedEventArgs
        ''' typed as Object. That is why the parameter is cast before its members are read.
        ''' </summary>
        Private Sub OnGetSiteCollectionOperationCompleted(ByVal arg As Object)
            ' GetSiteCollectionCompletedEvent is the event's backing delegate. Testing it first
            ' skips the cast and the event-args allocation when nobody is listening. In that case
            ' the response is simply dropped.
            If (Not (Me.GetSiteCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is handed on, so handlers see the same layout the
                ' blocking methods unpack: index 0 holds the return value and later indexes hold
                ' ByRef outputs. Any exception from the call travels in Error instead of being
                ' thrown here.
                RaiseEvent GetSiteCollectionCompleted(Me, New GetSiteCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Blocking call that creates a site collection and returns the one string the service
        ''' sends back. Because of the Wrapped parameter style, the nine arguments are written as
        ''' child elements of a single wrapper element in the request namespace, in the order of the
        ''' array passed to Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateSiteCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CreateSiteCollection(ByVal WebAppURL As String, ByVal SiteCollectionURL As String, ByVal title As String, ByVal description As String, ByVal LCID As UInteger, ByVal webTemplate As String, ByVal ownerLoginName As String, ByVal ownerName As String, ByVal ownerEmail As String) As String
            ' The serializer matches this array to the parameters by position, so its order has to
            ' follow the method signature exactly. LCID is a UInteger, so it is written as an
            ' unsigned integer and cannot be negative.
            Dim results() As Object = Me.Invoke(f.hx.flr(), New Object() {WebAppURL, SiteCollectionURL, title, description, LCID, webTemplate, ownerLoginName, ownerName, ownerEmail})
            ' With no ByRef parameters, the response array holds only the return value, at index
            ' 0. If that element is absent, CType turns Nothing into a Nothing string rather than
            ' failing.
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Convenience overload that forwards all nine arguments with a Nothing user state. Its
        ''' completion therefore cannot be matched to this particular call by state.
        ''' </summary>
        Public Overloads Sub CreateSiteCollectionAsync(ByVal WebAppURL As String, ByVal SiteCollectionURL As String, ByVal title As String, ByVal description As String, ByVal LCID As UInteger, ByVal webTemplate As String, ByVal ownerLoginName As String, ByVal ownerName As String, ByVal ownerEmail As String)
            Me.CreateSiteCollectionAsync(WebAppURL, SiteCollectionURL, title, description, LCID, webTemplate, ownerLoginName, ownerName, ownerEmail, Nothing)
        End Sub

        ''' <summary>
        ''' The argument order here must match the blocking CreateSiteCollection, because both calls
        ''' are serialized from the same method metadata.
        ''' </summary>
        Public Overloads Sub CreateSiteCollectionAsync(ByVal WebAppURL As String, ByVal SiteCollectionURL As String, ByVal title As String, ByVal description As String, ByVal LCID As UInteger, ByVal webTemplate As String, ByVal ownerLoginName As String, ByVal ownerName As String, ByVal ownerEmail As String, ByVal userState As Object)
            ' The field stays Nothing until the first asynchronous CreateSiteCollection call,
            ' which assigns it here; later calls skip the assignment.
            If (Me.CreateSiteCollectionOperationCompleted Is Nothing) Then
                Me.CreateSiteCollectionOperationCompleted = AddressOf Me.OnCreateSiteCollectionOperationCompleted
            End If
            ' Returns at once while the SOAP exchange runs in the background.
            ' OnCreateSiteCollectionOperationCompleted is then posted through the synchronization
            ' context captured when the call began, so on a UI thread the event handlers run on
            ' that thread.
            Me.InvokeAsync(f.hx.flr(), New Object() {WebAppURL, SiteCollectionURL, title, description, LCID, webTemplate, ownerLoginName, ownerName, ownerEmail}, Me.CreateSiteCollectionOperationCompleted, userState)
        End Sub

        Private Sub OnCreateSiteCollectionOperationCompleted(ByVal arg As Object)
            ' Same guard as the other handlers: without a subscriber, the reply to a
            ' CreateSiteCollectionAsync call goes unobserved.
            If (Not (Me.CreateSiteCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateSiteCollectionCompleted(Me, New CreateSiteCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Blocking call that sends a single feature id as text and returns the service's string
        ''' reply. The guid parameter is passed through as a String with no parsing or format check,
        ''' so malformed ids are left for the service to reject.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ActivateSiteFeature", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ActivateSiteFeature(ByVal guid As String) As String
            ' One-element argument array: the guid string is the only request parameter.
            Dim results() As Object = Me.Invoke(f.hx.flq(), New Object() {guid})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing user state; the reply arrives through
        ''' ActivateSiteFeatureCompleted.
        ''' </summary>
        Public Overloads Sub ActivateSiteFeatureAsync(ByVal guid As String)
            Me.ActivateSiteFeatureAsync(guid, Nothing)
        End Sub

        Public Overloads Sub ActivateSiteFeatureAsync(ByVal guid As String, ByVal userState As Object)
            If (Me.ActivateSiteFeatureOperationCompleted Is Nothing) Then
                Me.ActivateSiteFeatureOperationCompleted = AddressOf Me.OnActivateSiteFeatureOperationCompleted
            End If
            ' The same guid is sent under the same method name as the blocking call, so both paths
            ' produce an identical request body.
            Me.InvokeAsync(f.hx.flq(), New Object() {guid}, Me.ActivateSiteFeatureOperationCompleted, userState)
        End Sub

        Private Sub OnActivateSiteFeatureOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateSiteFeatureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateSiteFeatureCompleted(Me, New ActivateSiteFeatureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' GetSiteFeatureIds and GetSiteFeatures name SPMetadataFetcherHeaderValue in their
        ''' SoapHeader attribute. The other operations here name SPMetadataUpdaterHeaderValue. So
        ''' these two send the header held in the fetcher member, and setting only the updater
        ''' member does not change what they send.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteFeatureIds", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetSiteFeatureIds(ByVal featureCollection() As String, ByRef errorMessage As String) As String()
            ' The response carries two outputs: the id array at index 0 and the error text at
            ' index 1. errorMessage is ByRef only to carry the second one out, and its incoming
            ' value is never sent.
            Dim results() As Object = Me.Invoke(f.hx.flp(), New Object() {featureCollection})
            ' errorMessage is assigned before the array is returned, so a caller sees the message
            ' even when the array comes back Nothing or empty.
            errorMessage = CType(results(1), String)
            Return CType(results(0), String())
        End Function

        ''' <summary>
        ''' The asynchronous form has no errorMessage parameter. The message stays at index 1 of the
        ''' Results array that the completed event args receive.
        ''' </summary>
        Public Overloads Sub GetSiteFeatureIdsAsync(ByVal featureCollection() As String)
            Me.GetSiteFeatureIdsAsync(featureCollection, Nothing)
        End Sub

        Public Overloads Sub GetSiteFeatureIdsAsync(ByVal featureCollection() As String, ByVal userState As Object)
            If (Me.GetSiteFeatureIdsOperationCompleted Is Nothing) Then
                Me.GetSiteFeatureIdsOperationCompleted = AddressOf Me.OnGetSiteFeatureIdsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.flp(), New Object() {featureCollection}, Me.GetSiteFeatureIdsOperationCompleted, userState)
        End Sub

        Private Sub OnGetSiteFeatureIdsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteFeatureIdsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteFeatureIdsCompleted(Me, New GetSiteFeatureIdsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends no input and gets back a string array plus error text, using the same two-slot
        ''' result layout as GetSiteFeatureIds.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteFeatures", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetSiteFeatures(ByRef errorMessage As String) As String()
            ' Zero-length argument array, as in GetSiteCollectionAsync, because the operation
            ' takes no parameters.
            Dim results() As Object = Me.Invoke(f.hx.flo(), New Object(-1) {})
            errorMessage = CType(results(1), String)
            Return CType(results(0), String())
        End Function

        ''' <summary>
        ''' Forwards with a Nothing user state to the overload that sets up the callback.
        ''' </summary>
        Public Overloads Sub GetSiteFeaturesAsync()
            Me.GetSiteFeaturesAsync(Nothing)
        End Sub

        Public Overloads Sub GetSiteFeaturesAsync(ByVal userState As Object)
            If (Me.GetSiteFeaturesOperationCompleted Is Nothing) Then
                Me.GetSiteFeaturesOperationCompleted = AddressOf Me.OnGetSiteFeaturesOperationCompleted
            End If
            Me.InvokeAsync(f.hx.flo(), New Object(-1) {}, Me.GetSiteFeaturesOperationCompleted, userState)
        End Sub

        Private Sub OnGetSiteFeaturesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteFeaturesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteFeaturesCompleted(Me, New GetSiteFeaturesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends one list name and returns a string array, with error text as a second output in
        ''' the same layout as GetSiteFeatureIds.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/PauseWorkflows", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function PauseWorkflows(ByVal listName As String, ByRef errorMessage As String) As String()
            Dim results() As Object = Me.Invoke(f.hx.fln(), New Object() {listName})
            ' results(1) is the error text and results(0) the array. Swapping the indexes would
            ' make the String() cast fail at run time.
            errorMessage = CType(results(1), String)
            Return CType(results(0), String())
        End Function

        Public Overloads Sub PauseWorkflowsAsync(ByVal listName As String)
            Me.PauseWorkflowsAsync(listName, Nothing)
        End Sub

        ''' <summary>
        ''' The listName given here is the only request parameter; the user state stays on this side
        ''' and is never sent.
        ''' </summary>
        Public Overloads Sub PauseWorkflowsAsync(ByVal listName As String, ByVal userState As Object)
            If (Me.PauseWorkflowsOperationCompleted Is Nothing) Then
                Me.PauseWorkflowsOperationCompleted = AddressOf Me.OnPauseWorkflowsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fln(), New Object() {listName}, Me.PauseWorkflowsOperationCompleted, userState)
        End Sub

        Private Sub OnPauseWorkflowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.PauseWorkflowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PauseWorkflowsCompleted(Me, New PauseWorkflowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends the array first and the list name second; the Invoke array below keeps that order.
        ''' It returns a single string and has no separate error output, unlike PauseWorkflows.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ResumeWorkflows", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ResumeWorkflows(ByVal pausedWorkflows() As String, ByVal listName As String) As String
            ' Two-element argument array: the whole String() array is serialized as one parameter,
            ' followed by the list name.
            Dim results() As Object = Me.Invoke(f.hx.flm(), New Object() {pausedWorkflows, listName})
            Return CType(results(0), String)
        End Function

        Public Overloads Sub ResumeWorkflowsAsync(ByVal pausedWorkflows() As String, ByVal listName As String)
            Me.ResumeWorkflowsAsync(pausedWorkflows, listName, Nothing)
        End Sub

        ''' <summary>
        ''' Both arguments keep the blocking method's order so that InvokeAsync serializes them the
        ''' same way.
        ''' </summary>
        Public Overloads Sub ResumeWorkflowsAsync(ByVal pausedWorkflows() As String, ByVal listName As String, ByVal userState As Object)
            If (Me.ResumeWorkflowsOperationCompleted Is Nothing) Then
                Me.ResumeWorkflowsOperationCompleted = AddressOf Me.OnResumeWorkflowsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.flm(), New Object() {pausedWorkflows, listName}, Me.ResumeWorkflowsOperationCompleted, userState)
        End Sub

        Private Sub OnResumeWorkflowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ResumeWorkflowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ResumeWorkflowsCompleted(Me, New ResumeWorkflowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends an array of column strings, a web id and a list name. The returned string array is
        ''' the only output, with no error parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AssociateSiteColumns", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function AssociateSiteColumns(ByVal siteColumns() As String, ByVal webID As String, ByVal listName As String) As String()
            ' Three-element argument array in signature order: siteColumns, webID, listName.
            Dim results() As Object = Me.Invoke(f.hx.fll(), New Object() {siteColumns, webID, listName})
            Return CType(results(0), String())
        End Function

        Public Overloads Sub AssociateSiteColumnsAsync(ByVal siteColumns() As String, ByVal webID As String, ByVal listName As String)
            Me.AssociateSiteColumnsAsync(siteColumns, webID, listName, Nothing)
        End Sub

        ''' <summary>
        ''' The completion event exposes the returned string array through Results index 0, the same
        ''' slot the blocking method reads.
        ''' </summary>
        Public Overloads Sub AssociateSiteColumnsAsync(ByVal siteColumns() As String, ByVal webID As String, ByVal listName As String, ByVal userState As Object)
            If (Me.AssociateSiteColumnsOperationCompleted Is Nothing) Then
                Me.AssociateSiteColumnsOperationCompleted = AddressOf Me.OnAssociateSiteColumnsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fll(), New Object() {siteColumns, webID, listName}, Me.AssociateSiteColumnsOperationCompleted, userState)
        End Sub

        Private Sub OnAssociateSiteColumnsOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociateSiteColumnsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AssociateSiteColumnsCompleted(Me, New AssociateSiteColumnsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends an array of ColumnDetails objects. XmlSerializer writes their public fields and
        ''' properties as XML, so changing the shape of ColumnDetails changes the request body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateSiteColumn", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CreateSiteColumn(ByVal fieldDetails() As ColumnDetails) As String()
            ' The whole ColumnDetails array goes in as one parameter, and the reply is a string
            ' array read from index 0.
            Dim results() As Object = Me.Invoke(f.hx.flk(), New Object() {fieldDetails})
            Return CType(results(0), String())
        End Function

        Public Overloads Sub CreateSiteColumnAsync(ByVal fieldDetails() As ColumnDetails)
            Me.CreateSiteColumnAsync(fieldDetails, Nothing)
        End Sub

        ''' <summary>
        ''' The same ColumnDetails array is serialized here as in the blocking call; the reply
        ''' arrives through CreateSiteColumnCompleted.
        ''' </summary>
        Public Overloads Sub CreateSiteColumnAsync(ByVal fieldDetails() As ColumnDetails, ByVal userState As Object)
            If (Me.CreateSiteColumnOperationCompleted Is Nothing) Then
                Me.CreateSiteColumnOperationCompleted = AddressOf Me.OnCreateSiteColumnOperationCompleted
            End If
            Me.InvokeAsync(f.hx.flk(), New Object() {fieldDetails}, Me.CreateSiteColumnOperationCompleted, userState)
        End Sub

        Private Sub OnCreateSiteColumnOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateSiteColumnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateSiteColumnCompleted(Me, New CreateSiteColumnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends an array of content type names and a list name, in that order, and returns a
        ''' string array with no separate error output.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/AssociateContentTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function AssociateContentTypes(ByVal contentTypeNames() As String, ByVal listName As String) As String()
            Dim results() As Object = Me.Invoke(f.hx.flj(), New Object() {contentTypeNames, listName})
            Return CType(results(0), String())
        End Function

        Public Overloads Sub AssociateContentTypesAsync(ByVal contentTypeNames() As String, ByVal listName As String)
            Me.AssociateContentTypesAsync(contentTypeNames, listName, Nothing)
        End Sub

        ''' <summary>
        ''' Passes the array and the list name in the blocking method's order; the result is at
        ''' Results index 0 of the completion args.
        ''' </summary>
        Public Overloads Sub AssociateContentTypesAsync(ByVal contentTypeNames() As String, ByVal listName As String, ByVal userState As Object)
            If (Me.AssociateContentTypesOperationCompleted Is Nothing) Then
                Me.AssociateContentTypesOperationCompleted = AddressOf Me.OnAssociateContentTypesOperationCompleted
            End If
            Me.InvokeAsync(f.hx.flj(), New Object() {contentTypeNames, listName}, Me.AssociateContentTypesOperationCompleted, userState)
        End Sub

        Private Sub OnAssociateContentTypesOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociateContentTypesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AssociateContentTypesCompleted(Me, New AssociateContentTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Here errorMessage is a String array rather than one string, so several messages can come
        ''' back together. results(1) is cast to String() accordingly. The return value is a
        ''' ContentTypeDetails array deserialized from the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContentTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetContentTypes(ByRef errorMessage() As String) As ContentTypeDetails()
            Dim results() As Object = Me.Invoke(f.hx.Е(), New Object(-1) {})
            ' A response without the error element leaves errorMessage as Nothing, not as an empty
            ' array, so callers should test for Nothing before reading its Length.
            errorMessage = CType(results(1), String())
            Return CType(results(0), ContentTypeDetails())
        End Function

        Public Overloads Sub GetContentTypesAsync()
            Me.GetContentTypesAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Sends no parameters, and both outputs reach the handler only through the Results array:
        ''' details at index 0 and messages at index 1.
        ''' </summary>
        Public Overloads Sub GetContentTypesAsync(ByVal userState As Object)
            If (Me.GetContentTypesOperationCompleted Is Nothing) Then
                Me.GetContentTypesOperationCompleted = AddressOf Me.OnGetContentTypesOperationCompleted
            End If
            Me.InvokeAsync(f.hx.Е(), New Object(-1) {}, Me.GetContentTypesOperationCompleted, userState)
        End Sub

        Private Sub OnGetContentTypesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContentTypesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContentTypesCompleted(Me, New GetContentTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes the same ContentTypeDetails type that GetContentTypes returns, so an array read by
        ''' one can be sent to the other without conversion. The reply is a string array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateContentTypes", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CreateContentTypes(ByVal details() As ContentTypeDetails) As String()
            Dim results() As Object = Me.Invoke(f.hx.czs(), New Object() {details})
            Return CType(results(0), String())
        End Function

        Public Overloads Sub CreateContentTypesAsync(ByVal details() As ContentTypeDetails)
            Me.CreateContentTypesAsync(details, Nothing)
        End Sub

        ''' <summary>
        ''' The ContentTypeDetails array is serialized as the single parameter, as in the blocking
        ''' CreateContentTypes.
        ''' </summary>
        Public Overloads Sub CreateContentTypesAsync(ByVal details() As ContentTypeDetails, ByVal userState As Object)
            If (Me.CreateContentTypesOperationCompleted Is Nothing) Then
                Me.CreateContentTypesOperationCompleted = AddressOf Me.OnCreateContentTypesOperationCompleted
            End If
            Me.InvokeAsync(f.hx.czs(), New Object() {details}, Me.CreateContentTypesOperationCompleted, userState)
        End Sub

        Private Sub OnCreateContentTypesOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateContentTypesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateContentTypesCompleted(Me, New CreateContentTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends a target web id and a SiteCreationDetails object, and returns a string plus error
        ''' text in the two-slot layout. Changing the public members of SiteCreationDetails changes
        ''' the request XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CreateWeb(ByVal targetWebId As String, ByVal details As SiteCreationDetails, ByRef errorMessage As String) As String
            ' Two-element argument array: the id string, then the details object serialized as one
            ' nested element.
            Dim results() As Object = Me.Invoke(f.hx.evz(), New Object() {targetWebId, details})
            errorMessage = CType(results(1), String)
            Return CType(results(0), String)
        End Function

        Public Overloads Sub CreateWebAsync(ByVal targetWebId As String, ByVal details As SiteCreationDetails)
            Me.CreateWebAsync(targetWebId, details, Nothing)
        End Sub

        ''' <summary>
        ''' Same two arguments in the same order. The error text comes back only through Results
        ''' index 1 in the completion args.
        ''' </summary>
        Public Overloads Sub CreateWebAsync(ByVal targetWebId As String, ByVal details As SiteCreationDetails, ByVal userState As Object)
            If (Me.CreateWebOperationCompleted Is Nothing) Then
                Me.CreateWebOperationCompleted = AddressOf Me.OnCreateWebOperationCompleted
            End If
            Me.InvokeAsync(f.hx.evz(), New Object() {targetWebId, details}, Me.CreateWebOperationCompleted, userState)
        End Sub

        Private Sub OnCreateWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateWebCompleted(Me, New CreateWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no input and returns a single string plus error text, read from indexes 0 and 1 of
        ''' the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWebTemplate", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetWebTemplate(ByRef errorMessage As String) As String
            Dim results() As Object = Me.Invoke(f.hx.ell(), New Object(-1) {})
            errorMessage = CType(results(1), String)
            Return CType(results(0), String)
        End Function

        Public Overloads Sub GetWebTemplateAsync()
            Me.GetWebTemplateAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Zero-length argument array; the reply is delivered by GetWebTemplateCompleted.
        ''' </summary>
        Public Overloads Sub GetWebTemplateAsync(ByVal userState As Object)
            If (Me.GetWebTemplateOperationCompleted Is Nothing) Then
                Me.GetWebTemplateOperationCompleted = AddressOf Me.OnGetWebTemplateOperationCompleted
            End If
            Me.InvokeAsync(f.hx.ell(), New Object(-1) {}, Me.GetWebTemplateOperationCompleted, userState)
        End Sub

        Private Sub OnGetWebTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebTemplateCompleted(Me, New GetWebTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no input and returns one string plus error text, using the same layout as
        ''' GetWebTemplate.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetHostName", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetHostName(ByRef errorMessage As String) As String
            Dim results() As Object = Me.Invoke(f.hx.fli(), New Object(-1) {})
            errorMessage = CType(results(1), String)
            Return CType(results(0), String)
        End Function

        Public Overloads Sub GetHostNameAsync()
            Me.GetHostNameAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Builds the callback on first use, then starts the call with no parameters.
        ''' </summary>
        Public Overloads Sub GetHostNameAsync(ByVal userState As Object)
            If (Me.GetHostNameOperationCompleted Is Nothing) Then
                Me.GetHostNameOperationCompleted = AddressOf Me.OnGetHostNameOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fli(), New Object(-1) {}, Me.GetHostNameOperationCompleted, userState)
        End Sub

        Private Sub OnGetHostNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHostNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHostNameCompleted(Me, New GetHostNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends a list name and a ListCreationDetails object, and returns a string plus error
        ''' text. The public members of ListCreationDetails determine the nested request XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataUpdaterHeaderValue"), System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CreateList(ByVal listname As String, ByVal listDetails As ListCreationDetails, ByRef errorMessage As String) As String
            ' listname comes first and listDetails second. The error text is copied out before the
            ' return value, as in the other two-output methods.
            Dim results() As Object = Me.Invoke(f.hx.flh(), New Object() {listname, listDetails})
            errorMessage = CType(results(1), String)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Forwards both arguments with a Nothing user state to the overload that takes a state.
        ''' </summary>
        Public Overloads Sub CreateListAsync(ByVal listname As String, ByVal listDetails As ListCreationDetails)
            Me.CreateListAsync(listname, listDetails, Nothing)
        End Sub

    End Class

End Namespace
