Namespace Pelvera.DocKIT.Utilities.ListManagement
    ''' <summary>The Lists service address and the query options of the lookup reads.</summary>
    Public NotInheritable Class ListsSoapWrapper
        Public Const SPListWebService As String = "/_vti_bin/Lists.asmx"
        Public Const LISTOPTIONSNODE As String = "QueryOptions"
        Public Const LISTOPTIONSNODE_XML As String = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns><DateInUtc>TRUE</DateInUtc>"
        ''' <summary>The row limit of a lookup read.</summary>
        Public Const MAXROWS As String = "5000"
    End Class
End Namespace
