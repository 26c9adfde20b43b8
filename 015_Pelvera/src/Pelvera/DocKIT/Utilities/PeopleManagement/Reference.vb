Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.PeopleManagement

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PeopleSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class People
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private IsClaimsModeOperationCompleted As System.Threading.SendOrPostCallback

        Private ResolvePrincipalsOperationCompleted As System.Threading.SendOrPostCallback

        Private SearchPrincipalsOperationCompleted As System.Threading.SendOrPostCallback

        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_PeopleManagement_People
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event IsClaimsModeCompleted As IsClaimsModeCompletedEventHandler

        Public Event ResolvePrincipalsCompleted As ResolvePrincipalsCompletedEventHandler

        Public Event SearchPrincipalsCompleted As SearchPrincipalsCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/IsClaimsMode", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsClaimsMode() As Boolean
            Dim results() As Object = Me.Invoke(f.hx.ewo(), New Object(-1) {})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub IsClaimsModeAsync()
            Me.IsClaimsModeAsync(Nothing)
        End Sub

        Public Overloads Sub IsClaimsModeAsync(ByVal userState As Object)
            If (Me.IsClaimsModeOperationCompleted Is Nothing) Then
                Me.IsClaimsModeOperationCompleted = AddressOf Me.OnIsClaimsModeOperationCompleted
            End If
            Me.InvokeAsync(f.hx.ewo(), New Object(-1) {}, Me.IsClaimsModeOperationCompleted, userState)
        End Sub

        Private Sub OnIsClaimsModeOperationCompleted(ByVal arg As Object)
            If (Not (Me.IsClaimsModeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent IsClaimsModeCompleted(Me, New IsClaimsModeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ResolvePrincipals", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ResolvePrincipals(ByVal principalKeys() As String, ByVal principalType As SPPrincipalType, ByVal addToUserInfoList As Boolean) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> PrincipalInfo()
            Dim results() As Object = Me.Invoke(f.hx.ewn(), New Object() {principalKeys, principalType, addToUserInfoList})
            Return CType(results(0),PrincipalInfo())
        End Function

        Public Overloads Sub ResolvePrincipalsAsync(ByVal principalKeys() As String, ByVal principalType As SPPrincipalType, ByVal addToUserInfoList As Boolean)
            Me.ResolvePrincipalsAsync(principalKeys, principalType, addToUserInfoList, Nothing)
        End Sub

        Public Overloads Sub ResolvePrincipalsAsync(ByVal principalKeys() As String, ByVal principalType As SPPrincipalType, ByVal addToUserInfoList As Boolean, ByVal userState As Object)
            If (Me.ResolvePrincipalsOperationCompleted Is Nothing) Then
                Me.ResolvePrincipalsOperationCompleted = AddressOf Me.OnResolvePrincipalsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.ewn(), New Object() {principalKeys, principalType, addToUserInfoList}, Me.ResolvePrincipalsOperationCompleted, userState)
        End Sub

        Private Sub OnResolvePrincipalsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ResolvePrincipalsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ResolvePrincipalsCompleted(Me, New ResolvePrincipalsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/SearchPrincipals", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SearchPrincipals(ByVal searchText As String, ByVal maxResults As Integer, ByVal principalType As SPPrincipalType) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> PrincipalInfo()
            Dim results() As Object = Me.Invoke(f.hx.ewm(), New Object() {searchText, maxResults, principalType})
            Return CType(results(0),PrincipalInfo())
        End Function

        Public Overloads Sub SearchPrincipalsAsync(ByVal searchText As String, ByVal maxResults As Integer, ByVal principalType As SPPrincipalType)
            Me.SearchPrincipalsAsync(searchText, maxResults, principalType, Nothing)
        End Sub

        Public Overloads Sub SearchPrincipalsAsync(ByVal searchText As String, ByVal maxResults As Integer, ByVal principalType As SPPrincipalType, ByVal userState As Object)
            If (Me.SearchPrincipalsOperationCompleted Is Nothing) Then
                Me.SearchPrincipalsOperationCompleted = AddressOf Me.OnSearchPrincipalsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.ewm(), New Object() {searchText, maxResults, principalType}, Me.SearchPrincipalsOperationCompleted, userState)
        End Sub

        Private Sub OnSearchPrincipalsOperationCompleted(ByVal arg As Object)
            If (Not (Me.SearchPrincipalsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SearchPrincipalsCompleted(Me, New SearchPrincipalsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, f.hx.cox(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"),  _
     System.SerializableAttribute()>  _
    Public Class PrincipalInfo

        Private accountNameField As String

        Private userInfoIDField As Integer

        Private displayNameField As String

        Private emailField As String

        Private departmentField As String

        Private titleField As String

        Private isResolvedField As Boolean

        Private moreMatchesField() As PrincipalInfo

        Private principalTypeField As SPPrincipalType

        Public Property AccountName() As String
            Get
                Return Me.accountNameField
            End Get
            Set
                Me.accountNameField = value
            End Set
        End Property

        Public Property UserInfoID() As Integer
            Get
                Return Me.userInfoIDField
            End Get
            Set
                Me.userInfoIDField = value
            End Set
        End Property

        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set
                Me.displayNameField = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return Me.departmentField
            End Get
            Set
                Me.departmentField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property

        Public Property IsResolved() As Boolean
            Get
                Return Me.isResolvedField
            End Get
            Set
                Me.isResolvedField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property MoreMatches() As PrincipalInfo()
            Get
                Return Me.moreMatchesField
            End Get
            Set
                Me.moreMatchesField = value
            End Set
        End Property

        Public Property PrincipalType() As SPPrincipalType
            Get
                Return Me.principalTypeField
            End Get
            Set
                Me.principalTypeField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class IsClaimsModeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResolvePrincipalsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As PrincipalInfo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PrincipalInfo())
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SearchPrincipalsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As PrincipalInfo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PrincipalInfo())
            End Get
        End Property
    End Class
End Namespace
