Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' No explicit values: CollectSubArea is 0 and CollectFolderCSOM is 27, so inserting a member
    ''' renumbers every later one.
    ''' </summary>
    Public Enum RequestType
        CollectSubArea
        CollectSubWeb
        CollectList
        ''' <summary>
        ''' Position fixes the value: CollectListByExportCondition is 3, so any stored or compared
        ''' number depends on this order.
        ''' </summary>
        CollectListByExportCondition
        ''' <summary>
        ''' The paired members hold different values: CollectList is 2 and CollectListWithXmlResult
        ''' is 4.
        ''' </summary>
        CollectListWithXmlResult
        CollectListAndCache
        CollectView
        CollectViewWithXmlResult
        CollectFolderContent
        CollectFilesOnly
        CollectListItemWithXmlResult
        CollectFileVersions
        CollectFolderVersions
        CollectField
        CollectFieldWithXmlResult
        ''' <summary>
        ''' GetListXmlResult (15) and GetViewXmlResult (16) are the only members that do not start
        ''' with Collect.
        ''' </summary>
        GetListXmlResult
        GetViewXmlResult
        CollectAttachments
        CollectRoleDefinitions
        CollectMember
        CollectPrincipal
        CollectScope
        CollectManagedProperty
        CollectSearchResult
        ''' <summary>
        ''' Collect2010FileVersions is 24 and CollectFileVersions is 11, so the two never compare
        ''' equal.
        ''' </summary>
        Collect2010FileVersions
		Collect2010ListVersions
		CollectFileCSOM
		CollectFolderCSOM
    End Enum
End Namespace
