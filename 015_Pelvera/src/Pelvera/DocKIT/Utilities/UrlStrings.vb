Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Addresses, method lines and reply markers of the FrontPage RPC requests and the forms
    ''' sign-in service used by SPClaimsContext.
    ''' </summary>
    Friend NotInheritable Class UrlStrings
        Friend Const _rpcEndPointUrl As String = "/_vti_bin/shtml.dll/_vti_rpc"
        Friend Const _rpcDownloadEndPointUrl As String = "/_vti_bin/_vti_aut/author.dll"
        Friend Const _authenticationServiceUrl As String = "{0}/_vti_bin/Authentication.asmx"
        Friend Const _sourceUrl As String = "{0}/_api/web"
        Friend Const _sitePages As String = "/SitePages"
        Friend Const _content As String = "method={0}:{1}"
        Friend Const _defaultRpcVersion As String = "6.0.2.5420"
        Friend Const _contentParamsFileheader As String = ""
        Friend Const _contentParamsFileheaderLineBreak As String = vbLf
        Friend Const _defaultFileContentsEndLineBreakToSP As String = vbCrLf
        Friend Const _allSitesCategory As String = "url to web url"
        Friend Const _fileContent As String = "&url={0}&flags=0"
        Friend Const _authenticatedUrl As String = "webUrl"
        Friend Const _metaLastModifiedName As String = "fileUrl"
        Friend Const _updateCategory As String = "get document"
        Friend Const _fileNameS As String = "&document_name={0}"
        Friend Const _fileVersion As String = "&get_option={0}&timeout=0{1}"
        Friend Const _operationCopyFile As String = "none"
        Friend Const _including As String = "&doc_version="
        Friend Const _latestFileVersion As String = ""
        Friend Const _exceptionText As String = "msg"
        Friend Const _equalTo As String = "="
        Friend Const _doubleQuotes As String = """"
        Friend Const _HTML_CompleteTagString As String = "</html>"
        Friend Const _metadata As String = "meta_info="
        Friend Const _dataMarker As String = "<li>"
        Friend Const _spImportIdEscape As String = "</ul>"
        Friend Const _displayNamePeriod As String = "<li>"
        Friend Const _metaContentLocationHeader As String = "vti_timelastmodified"
    End Class
End Namespace
