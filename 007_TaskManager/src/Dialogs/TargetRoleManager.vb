' Sorts the results of a role or member collection into the three groups of a RoleGroup. The
' constructor stores the URL, version family, definition type, target groups and mode flag, and
' the interface properties hand these back. OnCollect handles each result. In member mode it casts
' the result to MemberEntry and sends domain groups, domain users and all other member types to
' the first, second and third groups. Otherwise it casts the result to RoleEntry and adds the role
' name to the first group.
Imports Pelvera.Dockit.Exporting
Imports Pelvera.SharePoint.Remoting

Namespace Dialogs
   Public Class TargetRoleManager
      Implements IRoleCollector

#Region "CodeXml9"
      ''' <summary>
      ''' Implemented this method to customize the collection process.
      ''' </summary>
      ''' <param name="result"></param>
      ''' <remarks></remarks>
#End Region
      ''' <summary>
      ''' Null results are ignored and not counted. Any exception is swallowed, such as an invalid
      ''' cast when a result's type does not match the mode, so that item is simply not added. The
      ''' Finally block still counts it in _index.
      ''' </summary>
      Private Sub OnCollect(ByVal result As CollectedItem) Implements ICollector.OnCollect
         If Not result Is Nothing Then
            Try
               If _collectUser Then
                  Dim member As MemberEntry = CType(result, MemberEntry)
                  If member.GetMemberType() = MemberEntry.MemberType.DomainGroup Then
                     Dim target As String = member.GetName()
                     If target.StartsWith(My.Resources.GroupNamePrefix) Then
                        ' Removes everything up to and including the first separator; if the name
                        ' has the prefix but no separator, IndexOf returns -1 and Substring(0)
                        ' keeps the whole name.
                        target = target.Substring(target.IndexOf(My.Resources.GroupNameSeparator) + 1)
                     End If
                     Me._listview.FirstGroup.Add(target)
                  ElseIf member.GetMemberType() = MemberEntry.MemberType.DomainUser Then
                     Me._listview.SecondGroup.Add(member.GetName())
                  Else
                     Me._listview.ThirdGroup.Add(member.GetName())
                  End If
               Else
                  Dim role As RoleEntry = CType(result, RoleEntry)
                  Me._listview.FirstGroup.Add(role.GetRoleName())
               End If
            Catch ex As Exception

            Finally
               _index += 1
            End Try
         End If
      End Sub

#Region "CodeXml11"
      ''' <summary>
      ''' Target class constructor.
      ''' </summary>
      ''' <param name="url"></param>
      ''' <param name="family"></param>
      ''' <param name="type"></param>
      ''' <param name="listView"></param>
      ''' <param name="collectUser"></param>
      ''' <remarks></remarks>
#End Region
      Public Sub New(ByVal url As String, ByVal family As SPVersionFamily, ByVal type As RoleDefinition.DefinitionType, ByVal listView As RoleGroup, ByVal collectUser As Boolean)
         Me._url = url
         Me._family = family
         Me._type = type
         Me._collectUser = collectUser
         Me._listview = listView
      End Sub

      Private _url As String
      Private _family As SPVersionFamily
      Private _type As RoleDefinition.DefinitionType
      ''' <summary>
      ''' True selects MemberEntry handling in OnCollect; False treats every result as a RoleEntry.
      ''' </summary>
      Private _collectUser As Boolean = False
      Private _index As Integer = 0
      Private _listview As RoleGroup

      Private ReadOnly Property Name() As String Implements IRoleCollector.Name
         Get
            Return String.Empty
         End Get
      End Property

      Private ReadOnly Property Type() As RoleDefinition.DefinitionType Implements IRoleCollector.Type
         Get
            Return _type
         End Get
      End Property

      Private ReadOnly Property Family() As Pelvera.SharePoint.Remoting.SPVersionFamily Implements IVersionAware.Family
         Get
            Return _family
         End Get
      End Property


      Private Sub OnEndCollect() Implements ICollectionSource.OnEndCollect

      End Sub

      Private Sub OnPrepareCollect(ByVal index As Integer) Implements ICollectionSource.OnPrepareCollect

      End Sub

      Private ReadOnly Property Url() As String Implements ICollectionSource.Url
         Get
            Return _url
         End Get
      End Property
   End Class
End Namespace
