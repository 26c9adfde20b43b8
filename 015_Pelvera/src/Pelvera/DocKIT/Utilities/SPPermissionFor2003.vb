' Wraps one role definition as a member-collect request. The constructor records the site URL, the
' parent web's version family and the role definition. Name, Type, Family and Url describe the
' request to its runner, and OnCollect takes the returned member result and adds it to the wrapped
' role definition.
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities
Public Class SPPermissionFor2003
    Implements IMemberCollectRequest

    Dim siteUrl As String
    Dim fmSPVersionFamily As SPVersionFamily
    Dim roleDefinition As SPRoleDefinition = Nothing

    Friend Sub New(ByVal url As String, ByVal parentweb As SPWeb, ByVal roleDef As SPRoleDefinition)
        siteUrl = url
        ' The family is read once here, so Family keeps returning this value even if the parent
        ' web's version later changes.
        fmSPVersionFamily = parentweb.Version.Family
        roleDefinition = roleDef
    End Sub

    Public Function OnCollect(result As RequestResult) As Threading.Tasks.Task Implements IRequest.OnCollect
        Try
            ' DirectCast throws if the result is not a MemberCollectRequestResult; that error is
            ' caught below and logged, and nothing is rethrown.
            Dim rdResult = DirectCast(result, MemberCollectRequestResult)
            roleDefinition.AddMembers(rdResult)
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        ' All work above is synchronous, so Nothing is returned instead of a Task object.
        Return Nothing
    End Function

    Public ReadOnly Property Name As String Implements IMemberCollectRequest.Name
        Get
            Return roleDefinition.Name
        End Get
    End Property

    Public ReadOnly Property Type As SoapRequestManager.DefinitionType Implements IMemberCollectRequest.Type
        Get
            ' Fixed for every instance, whatever role definition is wrapped.
            Return SoapRequestManager.DefinitionType.RoleDefinition
        End Get
    End Property

    Public ReadOnly Property Family As SPVersionFamily Implements IMemberCollectRequest.Family
        Get
            Return fmSPVersionFamily
        End Get
    End Property

    Public ReadOnly Property Url As String Implements IRequest.Url
        Get
            Return siteUrl
        End Get
    End Property

End Class

End Namespace
