Namespace Pelvera.DocKIT.Utilities

    ''' <summary>The users and groups of a site, as one table.</summary>
    Public Class SiteUserGroup

        ''' <summary>One row per user or group: its id (the key), login, display name and e-mail.</summary>
        Public Class UserGroupDataTable
            Inherits DataTable
            Public Sub New()
                MyBase.New("UserGroup")
                Columns.Add("ID", GetType(String))
                Columns.Add("LoginName", GetType(String))
                Columns.Add("DisplayName", GetType(String))
                Columns.Add("Email", GetType(String))
            End Sub
        End Class

    End Class

End Namespace
