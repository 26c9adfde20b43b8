' Sends workflow operations for list items to the remote workflow web service. Both methods build
' a fresh Workflow proxy the same way: its URL is the workflow management endpoint of the web
' containing the item's list, its credentials come from that list's request manager, and the
' item's parent web request manager then applies its credential configuration. Proxy setup runs
' outside the Try, so errors there reach the caller, while errors from the service call itself are
' only logged.
Imports System.Xml
Imports Pelvera.DocKIT.Utilities.WorkflowManagement
Imports Pelvera.DocKIT.Core.Logging
Imports System.Web.Services.Protocols
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities
    Public Class SPWorkflowManager

        ''' <summary>
        ''' Starts the template on the item through the workflow web service. Nothing is returned in
        ''' any case, and failures reach only the log; service errors carry the SOAP fault detail
        ''' (or the fault message when it has no detail) and the item URL.
        ''' </summary>
        Public Shared Function StartWorkflow(ByVal item As SPListItem, ByVal templateId As Guid, ByVal workflowParameters As XmlNode)
            Dim workflowManager As Workflow = New Workflow()
            workflowManager.Url = HttpRequestManager.GetManagementUrl(item.ContainingList.ParentWeb.Url, HttpRequestManager.ManagementType.Workflow)
            workflowManager.Credentials = item.ContainingList.RequestManager.Credentials
            ' The credential configuration comes from item.ParentWeb, while the URL and
            ' credentials come from the containing list's parent web.
            item.ParentWeb.RequestManager.AssociateCredentialConfiguration(workflowManager, item.ContainingList.ParentWeb.Url)
            Try
                workflowManager.StartWorkflow(item.AbsoluteUrl, templateId, workflowParameters)
            Catch sex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, [Enum].EventSource.SPWorkflowManager, [Enum].EventMessage.WorkflowItemInitiationException, item.AbsoluteUrl, FaultText(sex))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, [Enum].EventSource.SPWorkflowManager, [Enum].EventMessage.WorkflowStartException, ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Updates a workflow task by sending the task item's URL, its ID and its list's ID along
        ''' with the new task data. Every failure is logged under one message with only the
        ''' exception text, and the function, declared without a return type, returns Nothing.
        ''' </summary>
        Public Shared Function AlterTask(ByVal taskItem As SPListItem, ByVal taskData As XmlNode)
            Dim workflowManager As Workflow = New Workflow()
            workflowManager.Url = HttpRequestManager.GetManagementUrl(taskItem.ContainingList.ParentWeb.Url, HttpRequestManager.ManagementType.Workflow)
            workflowManager.Credentials = taskItem.ContainingList.RequestManager.Credentials
            taskItem.ParentWeb.RequestManager.AssociateCredentialConfiguration(workflowManager, taskItem.ContainingList.ParentWeb.Url)
            Try
                workflowManager.AlterToDo(taskItem.AbsoluteUrl, taskItem.ID, taskItem.ContainingList.ID, taskData)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, [Enum].EventSource.SPWorkflowManager, [Enum].EventMessage.ExceptionOccur, ex.Message)
            End Try
        End Function


    End Class
End Namespace
