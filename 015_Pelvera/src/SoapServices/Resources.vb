Namespace SoapServices
    ''' <summary>
    ''' Service paths, reply attribute names, request fragments and log texts of the web, list
    ''' template and taxonomy readers. The five list template attributes are the ones the list
    ''' template reader passes on as type, display name, name, base type and feature id.
    ''' </summary>
    Friend NotInheritable Class Resources
        Friend Const WebsServiceUrl As String = "{0}/_vti_bin/Webs.asmx"
        Friend Const SiteDataServiceUrl As String = "{0}/_vti_bin/SiteData.asmx"
        Friend Const TaxonomyServiceUrl As String = "{0}/_vti_bin/TaxonomyClientService.asmx"
        Friend Const MetadataEditorManagement As String = "/_vti_bin/MetadataEditor.asmx"
        Friend Const RootFolderWebUrl As String = "."
        Friend Const LogSource As String = "SoapWebOperations"
        Friend Const TraceSource As String = "SoapWebOperations.Taxonomy"
        Friend Const FailedToGetSubwebs As String = "Reading the subwebs failed"
        Friend Const FailedToGetTheListDetails As String = "Reading the list templates failed"
        Friend Const FailedToGetTermSetInfo As String = "Reading the term set failed"
        Friend Const FeatureTraceFormat As String = "Feature {1} is active on the {2} {0}"
        Friend Const SiteLabel As String = "site"
        Friend Const WebLabel As String = "web"
        Friend Const TypeAttribute As String = "Type"
        Friend Const DisplayNameAttribute As String = "DisplayName"
        Friend Const NameAttribute As String = "Name"
        Friend Const BaseTypeAttribute As String = "BaseType"
        Friend Const FeatureIdAttribute As String = "FeatureId"
        Friend Const ContentTypeIdAttribute As String = "ID"
        Friend Const SharepointListItemCollection As String = "ContentTypes"
        Friend Const ClientTimeStamps As String = "<timeStamps><timeStamp>0</timeStamp></timeStamps>"
        Friend Const ClientVersions As String = "<versions><version>1</version></versions>"
        Friend Const SharedServiceIdsFormat As String = "<sspIds><sspId>{0}</sspId></sspIds>"
        Friend Const TermSetIdsFormat As String = "<termSetIds><termSetId>{0}</termSetId></termSetIds>"
        Friend Const TermIdsFormat As String = "<termIds><termId>{0}</termId></termIds>"
        Friend Const Terms As String = "TermStore"
        Friend Const TermSetIdAttribute As String = "a9"
        Friend Const TermSetNameAttribute As String = "a12"
        Friend Const IsOpenAttribute As String = "a16"
        Friend Const LabelPathAttribute As String = "a40"
        Friend Const TermXPathFormat As String = "//ns:TM[@a24='{0}']"
        Friend Const NamespacePrefix As String = "ns"
        Friend Const NamespaceUri As String = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/"
        Friend Const Delimiter As String = ";"
        Friend Const PathSeparator As String = ":"
        Friend Const AnnotationFormat As String = "{3}{0}{1}{2}"
    End Class
End Namespace
