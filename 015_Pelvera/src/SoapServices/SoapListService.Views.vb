Imports System.Threading
Imports System.Xml
Imports Pelvera.Dockit
Imports Pelvera.DocKIT.Utilities

Namespace SoapServices
    Partial Class SoapListService
        'This method is used to get views in the specified list through the View web service GetViewCollection method.
        Friend Async Function TraverseViews(ByVal listInfo As ISPListInfo, ByVal onViewReceived As Func(Of SPViewInfo, Task), ByVal cancellationToken As CancellationToken) As Task
            ' No Try block, so service errors and callback errors reach the caller, unlike
            ' TraverseLists.
            Using viewServiceHandler As New ViewManagement.Views(Me.claimsContext)
                viewServiceHandler.Url = String.Format(f.hx.ekh(), listInfo.ParentWeb.Url)
                Dim viewCollectionNode As XmlNode = Await ServiceTaskHelper.GetViewCollectionTask(viewServiceHandler, listInfo.Id.ToString())
                ' Cancellation is checked only between views. A view already passed to the
                ' callback is not interrupted.
                For Each viewNode As XmlElement In viewCollectionNode.ChildNodes
                    If cancellationToken.IsCancellationRequested Then
                        Exit For
                    End If
                    Await onViewReceived(New SPViewInfo(listInfo, viewNode))
                Next
            End Using

        End Function

        'This method is used to get the SharePoint List View information from Host Web by calling web service GetView method.
        Friend Async Function GetView(ByVal listInfo As ISPListInfo, ByVal viewName As String) As Task(Of XmlNode)
            Using viewServiceHandler As New ViewManagement.Views(Me.claimsContext)
                viewServiceHandler.Url = String.Format(f.hx.ekh(), listInfo.ParentWeb.Url)
                Return Await ServiceTaskHelper.GetViewTask(viewServiceHandler, listInfo.Id.ToString(), viewName)
            End Using

        End Function

    End Class
End Namespace
