Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Pelvera.DocKIT.Utilities.WorkflowManagement

    ''' <summary>
    ''' Proxy of the SharePoint workflow web service (Workflow.asmx): an item's workflow data,
    ''' starting a workflow on an item and updating a workflow task.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"),
     WebServiceBindingAttribute(Name:="WorkflowSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/workflow/")>
    Public Class Workflow
        Inherits SoapHttpClientProtocol

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/GetWorkflowDataForItem", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetWorkflowDataForItem(item As String) As System.Xml.XmlNode
            Return CType(Me.Invoke("GetWorkflowDataForItem", New Object() {item})(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/StartWorkflow", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function StartWorkflow(item As String, templateId As Guid, workflowParameters As System.Xml.XmlNode) As System.Xml.XmlNode
            Return CType(Me.Invoke("StartWorkflow", New Object() {item, templateId, workflowParameters})(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/workflow/AlterToDo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/workflow/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function AlterToDo(item As String, todoId As Integer, todoListId As Guid, taskData As System.Xml.XmlNode) As System.Xml.XmlNode
            Return CType(Me.Invoke("AlterToDo", New Object() {item, todoId, todoListId, taskData})(0), System.Xml.XmlNode)
        End Function

    End Class
End Namespace
