Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.SiteManagement

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SitesSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Sites
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private GetSiteOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSiteTemplatesOperationCompleted As System.Threading.SendOrPostCallback

        Private GetUpdatedFormDigestOperationCompleted As System.Threading.SendOrPostCallback

        Private GetUpdatedFormDigestInformationOperationCompleted As System.Threading.SendOrPostCallback

        Private ExportWebOperationCompleted As System.Threading.SendOrPostCallback

        Private ImportWebOperationCompleted As System.Threading.SendOrPostCallback

        Private ExportSolutionOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateWebOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteWebOperationCompleted As System.Threading.SendOrPostCallback

        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_SiteManagement_Sites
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

        Public Event GetSiteCompleted As GetSiteCompletedEventHandler

        Public Event GetSiteTemplatesCompleted As GetSiteTemplatesCompletedEventHandler

        Public Event GetUpdatedFormDigestCompleted As GetUpdatedFormDigestCompletedEventHandler

        Public Event GetUpdatedFormDigestInformationCompleted As GetUpdatedFormDigestInformationCompletedEventHandler

        Public Event ExportWebCompleted As ExportWebCompletedEventHandler

        Public Event ImportWebCompleted As ImportWebCompletedEventHandler

        Public Event ExportSolutionCompleted As ExportSolutionCompletedEventHandler

        Public Event CreateWebCompleted As CreateWebCompletedEventHandler

        Public Event DeleteWebCompleted As DeleteWebCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSite(ByVal SiteUrl As String) As String
            Dim results() As Object = Me.Invoke("GetSite", New Object() {SiteUrl})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetSiteAsync(ByVal SiteUrl As String)
            Me.GetSiteAsync(SiteUrl, Nothing)
        End Sub

        Public Overloads Sub GetSiteAsync(ByVal SiteUrl As String, ByVal userState As Object)
            If (Me.GetSiteOperationCompleted Is Nothing) Then
                Me.GetSiteOperationCompleted = AddressOf Me.OnGetSiteOperationCompleted
            End If
            Me.InvokeAsync("GetSite", New Object() {SiteUrl}, Me.GetSiteOperationCompleted, userState)
        End Sub

        Private Sub OnGetSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteCompleted(Me, New GetSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteTemplates", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteTemplates(ByVal LCID As UInteger, <System.Xml.Serialization.XmlArrayAttribute("TemplateList"),  _
                    System.Xml.Serialization.XmlArrayItemAttribute("Template", IsNullable:=false)> ByRef TemplateList() As Template) As UInteger
            Dim results() As Object = Me.Invoke("GetSiteTemplates", New Object() {LCID})
            TemplateList = CType(results(1),Template())
            Return CType(results(0),UInteger)
        End Function

        Public Overloads Sub GetSiteTemplatesAsync(ByVal LCID As UInteger)
            Me.GetSiteTemplatesAsync(LCID, Nothing)
        End Sub

        Public Overloads Sub GetSiteTemplatesAsync(ByVal LCID As UInteger, ByVal userState As Object)
            If (Me.GetSiteTemplatesOperationCompleted Is Nothing) Then
                Me.GetSiteTemplatesOperationCompleted = AddressOf Me.OnGetSiteTemplatesOperationCompleted
            End If
            Me.InvokeAsync("GetSiteTemplates", New Object() {LCID}, Me.GetSiteTemplatesOperationCompleted, userState)
        End Sub

        Private Sub OnGetSiteTemplatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteTemplatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteTemplatesCompleted(Me, New GetSiteTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetUpdatedFormDigest", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdatedFormDigest() As String
            Dim results() As Object = Me.Invoke("GetUpdatedFormDigest", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetUpdatedFormDigestAsync()
            Me.GetUpdatedFormDigestAsync(Nothing)
        End Sub

        Public Overloads Sub GetUpdatedFormDigestAsync(ByVal userState As Object)
            If (Me.GetUpdatedFormDigestOperationCompleted Is Nothing) Then
                Me.GetUpdatedFormDigestOperationCompleted = AddressOf Me.OnGetUpdatedFormDigestOperationCompleted
            End If
            Me.InvokeAsync("GetUpdatedFormDigest", New Object(-1) {}, Me.GetUpdatedFormDigestOperationCompleted, userState)
        End Sub

        Private Sub OnGetUpdatedFormDigestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdatedFormDigestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdatedFormDigestCompleted(Me, New GetUpdatedFormDigestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetUpdatedFormDigestInformation", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdatedFormDigestInformation(ByVal url As String) As FormDigestInformation
            Dim results() As Object = Me.Invoke("GetUpdatedFormDigestInformation", New Object() {url})
            Return CType(results(0),FormDigestInformation)
        End Function

        Public Overloads Sub GetUpdatedFormDigestInformationAsync(ByVal url As String)
            Me.GetUpdatedFormDigestInformationAsync(url, Nothing)
        End Sub

        Public Overloads Sub GetUpdatedFormDigestInformationAsync(ByVal url As String, ByVal userState As Object)
            If (Me.GetUpdatedFormDigestInformationOperationCompleted Is Nothing) Then
                Me.GetUpdatedFormDigestInformationOperationCompleted = AddressOf Me.OnGetUpdatedFormDigestInformationOperationCompleted
            End If
            Me.InvokeAsync("GetUpdatedFormDigestInformation", New Object() {url}, Me.GetUpdatedFormDigestInformationOperationCompleted, userState)
        End Sub

        Private Sub OnGetUpdatedFormDigestInformationOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdatedFormDigestInformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdatedFormDigestInformationCompleted(Me, New GetUpdatedFormDigestInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ExportWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportWeb(ByVal jobName As String, ByVal webUrl As String, ByVal dataPath As String, ByVal includeSubwebs As Boolean, ByVal includeUserSecurity As Boolean, ByVal overWrite As Boolean, ByVal cabSize As Integer) As Integer
            Dim results() As Object = Me.Invoke("ExportWeb", New Object() {jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub ExportWebAsync(ByVal jobName As String, ByVal webUrl As String, ByVal dataPath As String, ByVal includeSubwebs As Boolean, ByVal includeUserSecurity As Boolean, ByVal overWrite As Boolean, ByVal cabSize As Integer)
            Me.ExportWebAsync(jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize, Nothing)
        End Sub

        Public Overloads Sub ExportWebAsync(ByVal jobName As String, ByVal webUrl As String, ByVal dataPath As String, ByVal includeSubwebs As Boolean, ByVal includeUserSecurity As Boolean, ByVal overWrite As Boolean, ByVal cabSize As Integer, ByVal userState As Object)
            If (Me.ExportWebOperationCompleted Is Nothing) Then
                Me.ExportWebOperationCompleted = AddressOf Me.OnExportWebOperationCompleted
            End If
            Me.InvokeAsync("ExportWeb", New Object() {jobName, webUrl, dataPath, includeSubwebs, includeUserSecurity, overWrite, cabSize}, Me.ExportWebOperationCompleted, userState)
        End Sub

        Private Sub OnExportWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExportWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExportWebCompleted(Me, New ExportWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ImportWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportWeb(ByVal jobName As String, ByVal webUrl As String, ByVal dataFiles() As String, ByVal logPath As String, ByVal includeUserSecurity As Boolean, ByVal overWrite As Boolean) As Integer
            Dim results() As Object = Me.Invoke("ImportWeb", New Object() {jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub ImportWebAsync(ByVal jobName As String, ByVal webUrl As String, ByVal dataFiles() As String, ByVal logPath As String, ByVal includeUserSecurity As Boolean, ByVal overWrite As Boolean)
            Me.ImportWebAsync(jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite, Nothing)
        End Sub

        Public Overloads Sub ImportWebAsync(ByVal jobName As String, ByVal webUrl As String, ByVal dataFiles() As String, ByVal logPath As String, ByVal includeUserSecurity As Boolean, ByVal overWrite As Boolean, ByVal userState As Object)
            If (Me.ImportWebOperationCompleted Is Nothing) Then
                Me.ImportWebOperationCompleted = AddressOf Me.OnImportWebOperationCompleted
            End If
            Me.InvokeAsync("ImportWeb", New Object() {jobName, webUrl, dataFiles, logPath, includeUserSecurity, overWrite}, Me.ImportWebOperationCompleted, userState)
        End Sub

        Private Sub OnImportWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportWebCompleted(Me, New ImportWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/ExportSolution", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportSolution(ByVal solutionFileName As String, ByVal title As String, ByVal description As String, ByVal fullReuseExportMode As Boolean, ByVal includeWebContent As Boolean) As String
            Dim results() As Object = Me.Invoke("ExportSolution", New Object() {solutionFileName, title, description, fullReuseExportMode, includeWebContent})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub ExportSolutionAsync(ByVal solutionFileName As String, ByVal title As String, ByVal description As String, ByVal fullReuseExportMode As Boolean, ByVal includeWebContent As Boolean)
            Me.ExportSolutionAsync(solutionFileName, title, description, fullReuseExportMode, includeWebContent, Nothing)
        End Sub

        Public Overloads Sub ExportSolutionAsync(ByVal solutionFileName As String, ByVal title As String, ByVal description As String, ByVal fullReuseExportMode As Boolean, ByVal includeWebContent As Boolean, ByVal userState As Object)
            If (Me.ExportSolutionOperationCompleted Is Nothing) Then
                Me.ExportSolutionOperationCompleted = AddressOf Me.OnExportSolutionOperationCompleted
            End If
            Me.InvokeAsync("ExportSolution", New Object() {solutionFileName, title, description, fullReuseExportMode, includeWebContent}, Me.ExportSolutionOperationCompleted, userState)
        End Sub

        Private Sub OnExportSolutionOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExportSolutionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExportSolutionCompleted(Me, New ExportSolutionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CreateWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateWeb(ByVal url As String, ByVal title As String, ByVal description As String, ByVal templateName As String, ByVal language As UInteger, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal languageSpecified As Boolean, ByVal locale As UInteger, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal localeSpecified As Boolean, ByVal collationLocale As UInteger, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal collationLocaleSpecified As Boolean, ByVal uniquePermissions As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal uniquePermissionsSpecified As Boolean, ByVal anonymous As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal anonymousSpecified As Boolean, ByVal presence As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal presenceSpecified As Boolean) As String
            Dim results() As Object = Me.Invoke("CreateWeb", New Object() {url, title, description, templateName, language, languageSpecified, locale, localeSpecified, collationLocale, collationLocaleSpecified, uniquePermissions, uniquePermissionsSpecified, anonymous, anonymousSpecified, presence, presenceSpecified})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub CreateWebAsync(ByVal url As String, ByVal title As String, ByVal description As String, ByVal templateName As String, ByVal language As UInteger, ByVal languageSpecified As Boolean, ByVal locale As UInteger, ByVal localeSpecified As Boolean, ByVal collationLocale As UInteger, ByVal collationLocaleSpecified As Boolean, ByVal uniquePermissions As Boolean, ByVal uniquePermissionsSpecified As Boolean, ByVal anonymous As Boolean, ByVal anonymousSpecified As Boolean, ByVal presence As Boolean, ByVal presenceSpecified As Boolean)
            Me.CreateWebAsync(url, title, description, templateName, language, languageSpecified, locale, localeSpecified, collationLocale, collationLocaleSpecified, uniquePermissions, uniquePermissionsSpecified, anonymous, anonymousSpecified, presence, presenceSpecified, Nothing)
        End Sub

        Public Overloads Sub CreateWebAsync(ByVal url As String, ByVal title As String, ByVal description As String, ByVal templateName As String, ByVal language As UInteger, ByVal languageSpecified As Boolean, ByVal locale As UInteger, ByVal localeSpecified As Boolean, ByVal collationLocale As UInteger, ByVal collationLocaleSpecified As Boolean, ByVal uniquePermissions As Boolean, ByVal uniquePermissionsSpecified As Boolean, ByVal anonymous As Boolean, ByVal anonymousSpecified As Boolean, ByVal presence As Boolean, ByVal presenceSpecified As Boolean, ByVal userState As Object)
            If (Me.CreateWebOperationCompleted Is Nothing) Then
                Me.CreateWebOperationCompleted = AddressOf Me.OnCreateWebOperationCompleted
            End If
            Me.InvokeAsync("CreateWeb", New Object() {url, title, description, templateName, language, languageSpecified, locale, localeSpecified, collationLocale, collationLocaleSpecified, uniquePermissions, uniquePermissionsSpecified, anonymous, anonymousSpecified, presence, presenceSpecified}, Me.CreateWebOperationCompleted, userState)
        End Sub

        Private Sub OnCreateWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateWebCompleted(Me, New CreateWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteWeb(ByVal url As String)
            Me.Invoke("DeleteWeb", New Object() {url})
        End Sub

        Public Overloads Sub DeleteWebAsync(ByVal url As String)
            Me.DeleteWebAsync(url, Nothing)
        End Sub

        Public Overloads Sub DeleteWebAsync(ByVal url As String, ByVal userState As Object)
            If (Me.DeleteWebOperationCompleted Is Nothing) Then
                Me.DeleteWebOperationCompleted = AddressOf Me.OnDeleteWebOperationCompleted
            End If
            Me.InvokeAsync("DeleteWeb", New Object() {url}, Me.DeleteWebOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteWebCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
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
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace
