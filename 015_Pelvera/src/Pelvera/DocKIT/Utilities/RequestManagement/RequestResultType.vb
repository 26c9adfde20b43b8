' Three result forms; RawXml has value 0, so an unset field reads RawXml.
Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    Public Enum RequestResultType
        RawXml
        DataRow
        ParsedXml
	End Enum
End Namespace
