' Fetches a list's content-type collection from the Lists web service, then fetches each entry's
' full definition and awaits the caller's callback with it before moving to the next entry. One
' XElement is handed to every SPContentTypeInfo and gets an entry's raw XML only after that
' entry's callback returns, so during the callback it holds the entries processed before it.
' Cancellation is checked before each entry and only ends the loop early.
Imports Pelvera.Dockit
Imports Pelvera.DocKIT.Utilities

Imports System.Threading
Imports System.Xml
Namespace SoapServices
    Partial Class SoapListService
        'Get content types in the specified lists by using the GetListContentTypes method of Webservice Lists.
        Friend Async Function TraverseContentTypes(ByVal listInfo As ISPListInfo, ByVal onListContentTypeReceived As Func(Of ISPContentTypeInfo, Task), ByVal cancellationToken As CancellationToken) As Task
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                Dim contentTypesCollectionNode As XmlNode = Await ServiceTaskHelper.GetListContentTypesTask(listServiceHandler, listInfo.Id.ToString())
                Dim eleSPContentTypeInfo = New XElement(XName.Get(f.hx.ejw(), ""))
                eleSPContentTypeInfo.Add("")
                Dim contentTypeNode As XmlElement
                ' Each entry's definition is requested by the value of its f.hx.Ω() attribute, and
                ' the loop variable's XmlElement type means each child node is cast to an element.
                For Each contentTypeNode In contentTypesCollectionNode.ChildNodes
                    If cancellationToken.IsCancellationRequested Then
                        Exit For
                    End If
                    ' A separate proxy is created for each definition request and disposed at the
                    ' end of that iteration, while the outer proxy stays open for the whole loop.
                    Using listServices As New ListManagement.Lists(Me.claimsContext)
                        listServices.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                        Dim contentTypeDefinitoionNode As XmlNode = Await ServiceTaskHelper.GetContentTypeDefinitionTask(listServices, listInfo.Id.ToString(), contentTypeNode.Attributes(f.hx.Ω()).Value)
                        Dim contentTypeDefinitionElement = CType(contentTypeDefinitoionNode, XmlElement)

                        Await onListContentTypeReceived(New SPContentTypeInfo(contentTypeDefinitionElement, eleSPContentTypeInfo))
                        ' Appended after the await, so an entry's own XML is added to the shared
                        ' element only once its callback has finished.
                        eleSPContentTypeInfo.Add(contentTypeNode.OuterXml)
                    End Using
                Next
            End Using
        End Function

    End Class
End Namespace
