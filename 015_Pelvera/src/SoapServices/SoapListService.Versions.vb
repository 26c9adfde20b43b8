' Reads item version history through two services: the Versions service hands each matching
' version element to an awaited callback, and the Lists service's GetVersionCollection builds a
' numbered history of one field's values. Both use ServiceTaskHelper tasks, with proxies built
' from the list's or parent web's context rather than the shared claims context. Content type ids
' are turned into their definition's f.hx.Ψ() attribute, and taxonomy-style values are rewritten
' into term paths through the parent web.
Imports System.Threading
Imports System.Xml
Imports Pelvera.Dockit
Imports Pelvera.DocKIT.Utilities

Namespace SoapServices
    Partial Class SoapListService

        'Get the Version History information of a list item by calling GetVersions method of Web service Versions.
        Friend Async Function TraverseItemVersions(ByVal listInfo As ISPListInfo, ByVal itemUrl As String, ByVal onVersionReceived As Func(Of SPListItemVersionInfo, Task), ByVal cancellationToken As CancellationToken) As Task(Of Boolean)
            Dim isSucceeded As Boolean = False
            Using versionServiceHandler As New VersionManagement.Versions(listInfo.ParentWeb.Context)
                Try
                    versionServiceHandler.Url = String.Format(f.hx.ekk(), listInfo.ParentWeb.Url)
                    ' A Nothing response makes the next line throw; the Catch turns that into a
                    ' False result.
                    Dim versionsNode As XmlNode = Await ServiceTaskHelper.GetVersionsTask(versionServiceHandler, itemUrl)
                    Dim versionNodes As XmlNodeList = versionsNode.ChildNodes
                    For Each versionElement As XmlElement In versionNodes
                        If cancellationToken.IsCancellationRequested Then
                            Exit For
                        End If
                        ' Only child elements whose name equals f.hx.о() are passed on; other
                        ' elements are skipped without a callback.
                        If versionElement.Name.Equals(f.hx.о()) Then
                            Await onVersionReceived(New SPListItemVersionInfo(listInfo, versionElement))
                        End If
                    Next
                    ' Set even when the loop ended through cancellation, so True does not mean
                    ' that every version was delivered.
                    isSucceeded = True
                Catch ex As Exception
                    ' Failures, including those from the callback, signal the parent web's
                    ' context, are logged with the list URL and item URL, and produce False.
                    listInfo.ParentWeb.Context.HitThrottle()
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError([Guid].Empty, f.hx.ejx(), f.hx.ebe(), listInfo.Url, itemUrl, ex.Message)
                End Try
            End Using
            Return isSucceeded
        End Function

        'Get the version history of the specified field of a list item.
        Friend Async Function GetVersionPropertyHistory(ByVal listInfo As ISPListInfo, ByVal listItemId As String, ByVal fieldNames As Tuple(Of String, String), ByVal fieldType As String) As Task(Of List(Of SPVersionProperty))
            Using listServiceHandler As New ListManagement.Lists(listInfo.Context)
                listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                ' CInt throws for a non-numeric item id; Item1, the field's internal name, is used
                ' both as the request argument and as the attribute read from each version below.
                Dim versionsNode As XmlNode = Await ServiceTaskHelper.GetVersionCollectionTask(listServiceHandler, listInfo.Id.ToString(), CInt(listItemId), fieldNames.Item1)
                Dim versionProperties As New List(Of SPVersionProperty)
                Dim sequenceId As Integer = 0
                If versionsNode IsNot Nothing Then
                    For Each versionElement As XmlElement In versionsNode.ChildNodes
                        ' A version element without that attribute throws NullReferenceException;
                        ' this method has no Catch, so the returned task faults.
                        Dim fieldValue As String = versionElement.Attributes(fieldNames.Item1).Value
                        If fieldNames.Item1 = f.hx.eki() Then
                            Using contentTypeService As New ListManagement.Lists(listInfo.Context)
                                contentTypeService.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                                Dim contentTypeNode As XmlNode = Await ServiceTaskHelper.GetContentTypeDefinitionTask(contentTypeService, listInfo.Id.ToString(), fieldValue)
                                fieldValue = contentTypeNode.Attributes(f.hx.Ψ()).Value
                            End Using
                        End If
                        If fieldType = f.hx.cxq() Or fieldType = f.hx.cxr() Then
                            Dim termValues As String = String.Empty
                            ' If no list field matches Item1 case-insensitively, termValues stays
                            ' empty and the version's value becomes String.Empty.
                            Dim fieldInfo As ISPFieldInfo = listInfo.Fields.FirstOrDefault(Function(field) String.Equals(field.InternalName, fieldNames.Item1, StringComparison.InvariantCultureIgnoreCase))
                            If fieldInfo IsNot Nothing Then
                                Dim termEntries As String() = fieldValue.Split(";"c)
                                For index As Integer = 0 To termEntries.Length - 1
                                    Dim termEntry As String = termEntries(index)
                                    If termEntry.Contains(f.hx.cwc()) Then
                                        ' For an entry "Label|Id" the id is the text after the
                                        ' first '|' and the label the text before it; without a
                                        ' '|' the id is an empty string.
                                        Dim termId As String = CStr(If(termEntry.Split("|"c).Length > 1, termEntry.Split("|"c)(1), ""))
                                        Dim termPath As String = Await listInfo.ParentWeb.GetTermHierarchy(fieldInfo, termId, termEntry.Split("|"c).FirstOrDefault())
                                        If termPath.Contains(f.hx.cwc()) Then
                                            ' Only the part after the first f.hx.cwc() in the
                                            ' returned path is kept.
                                            termPath = termPath.Substring(termPath.IndexOf(f.hx.cwc()) + 1)
                                        End If
                                        termValues = String.Format(f.hx.ebi(), termValues, termPath)
                                    Else
                                        termValues = String.Format(f.hx.ebi(), termValues, termEntry)
                                    End If
                                Next
                                termValues = termValues.Trim(";"c)
                                If termValues.Contains(f.hx.dso()) Then
                                    termValues = termValues.Replace(f.hx.dso(), f.hx.cwc())
                                End If
                            End If
                            fieldValue = termValues
                        End If
                        ' Sequence ids start at 1 and follow response order, one per version
                        ' element.
                        sequenceId += 1
                        Dim versionProperty As New SPVersionProperty
                        versionProperty.SequenceId = sequenceId
                        versionProperty.FieldName = fieldNames.Item2
                        versionProperty.ModifiedDate = versionElement.Attributes(f.hx.ф()).Value
                        versionProperty.FieldValue = fieldValue
                        versionProperties.Add(versionProperty)
                    Next
                End If
                Return versionProperties
            End Using
        End Function

    End Class
End Namespace
