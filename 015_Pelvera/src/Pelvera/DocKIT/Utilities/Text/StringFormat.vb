Imports System.Reflection
Namespace Pelvera.DocKIT.Utilities.Text

    ''' <summary>
    ''' The module holds quoting helpers and string constants for list queries, field names and
    ''' separators. All of it is shared and reachable without the module name.
    ''' </summary>
    Public Module StringFormat
        ''' <summary>A four-part version number: major.minor.phase.increment.</summary>
        Public Const GeneralVersion As String = "{0}.{1}.{2}.{3}"

        ''' <summary>
        ''' Doubles embedded single quotes and wraps the value in them, so it's becomes 'it''s'.
        ''' Nothing gives an empty quoted string.
        ''' </summary>
        Public Function Quotes(ByVal value As Object) As String
            Return String.Format("'{0}'", If(value Is Nothing, "", value.ToString().Replace("'", "''")))
        End Function

        ''' <summary>
        ''' Doubles embedded double quotes and wraps the value in them, so a"b becomes "a""b".
        ''' Nothing gives "".
        ''' </summary>
        Public Function DoubleQuotes(ByVal value As Object) As String
            Return String.Format("""{0}""", If(value Is Nothing, "", value.ToString().Replace("""", """""")))
        End Function

        ''' <summary>
        ''' Uses the VB Like operator, where ? is one character, * is any run of characters, # is
        ''' one digit and [..] is a character list. Case handling follows the file's Option Compare
        ''' setting.
        ''' </summary>
        Public Function IsLike(ByVal [String] As String, ByVal Pattern As String) As Boolean
            Return [String] Like Pattern
        End Function

        ''' <summary>
        ''' Returns the text after the first '#'. Without one, IndexOf gives -1 and the whole string
        ''' comes back.
        ''' </summary>
        Public Function IgnoreTag(ByVal value As String) As String
            ' value is dereferenced without a check, so Nothing throws here. For "12#abc", IndexOf
            ' gives 2 and the result is "abc".
            Return value.Substring(value.IndexOf("#"c) + 1)
        End Function


        ' Names and CAML pieces the synchronous object model reads.
        Public Const ApprovedMarker As String = "0;#"
        Public Const AuthorAttribute As String = "ows_Author"
        Public Const CamlAndClose As String = "</And>"
        Public Const CamlAndOpen As String = "<And>"
        Public Const CamlEqClose As String = "</Value></Eq>"
        ''' <summary>
        ''' CamlEqOpen, a field name, CamlEqValue, a value and CamlEqClose together form one text
        ''' equality test. For example, Title and x give &lt;Eq&gt;&lt;FieldRef Name='Title'
        ''' /&gt;&lt;Value Type='Text'&gt;x&lt;/Value&gt;&lt;/Eq&gt;.
        ''' </summary>
        Public Const CamlEqOpen As String = "<Eq><FieldRef Name='"
        Public Const CamlEqValue As String = "' /><Value Type='Text'>"
        Public Const CamlWhereAndClose As String = "</And></Where>"
        ''' <summary>
        ''' CamlWhereAndOpen and CamlWhereAndClose wrap two such Eq tests in one Where clause with
        ''' And.
        ''' </summary>
        Public Const CamlWhereAndOpen As String = "<Where><And>"
        Public Const CamlWhereClose As String = "</Where>"
        Public Const CamlWhereOpen As String = "<Where>"
        Public Const ContentTypeIdKey As String = "ContentTypeId"
        Public Const DataElement As String = "rs:data"
        Public Const DocumentSetDateKey As String = "_dlc_DocSetDate"
        ''' <summary>
        ''' DocumentSetDatePrefix is "TR|" and the suffix is empty, so only the prefix changes the
        ''' document set date value.
        ''' </summary>
        Public Const DocumentSetDatePrefix As String = "TR|"
        Public Const DocumentSetDateSuffix As String = ""
        Public Const DocumentSetKey As String = "HTML_x0020_File_x0020_Type"
        Public Const DocumentSetValue As String = "SharePoint.DocumentSet"
        Public Const EditorAttribute As String = "ows_Editor"
        ''' <summary>
        ''' endQField closes the Eq and Where opened by queryField or queryXML, which test
        ''' FileLeafRef and Title against a text value.
        ''' </summary>
        Public Const endQField As String = "</Value></Eq></Where>"
        Public Const FieldRefClose As String = " />"
        Public Const FieldRefOpen As String = "<FieldRef Name="
        Public Const FileRefKey As String = "FileRef"
        ''' <summary>
        ''' The filter pairs map a single quote to &amp;apos; and an ampersand to &amp;amp;, the XML
        ''' entities for those characters.
        ''' </summary>
        Public Const FilterMarker As String = "'"
        Public Const FilterMarkerEncoded As String = "&apos;"
        Public Const FilterSpecialChar As String = "&"
        Public Const FilterSpecialCharEncoded As String = "&amp;"
        Public Const FolderErrorSeparator As String = " ("
        Public Const FolderErrorSuffix As String = ")"
        Public Const FolderLeafKey As String = "FileLeafRef"
        Public Const FolderNameKey As String = "Name"
        Public Const FolderQueryClose As String = "</Folder>"
        Public Const FolderQueryOpen As String = "<Folder>"
        Public Const FolderTitleKey As String = "Title"
        Public Const FolderTypeSuffix As String = ";#1"
        Public Const ItemCountAttribute As String = "ItemCount"
        Public Const ItemIdKey As String = "ID"
        Public Const ListsServicePath As String = "/_vti_bin/Lists.asmx"
        ''' <summary>
        ''' LookupSeparator, MultiValueSeparator and UserNameDelimiter all hold ";#".
        ''' FolderTypeSuffix, ApprovedMarker and RejectedMarker reuse it after a digit.
        ''' </summary>
        Public Const LookupSeparator As String = ";#"
        Public Const MultiValueSeparator As String = ";#"
        Public Const NameAttribute As String = "ows_Name"
        Public Const ObjectTypeAttribute As String = "ows_FSObjType"
        Public Const protocolPrefix As String = "vti_"
        Public Const queryField As String = "<Where><Eq><FieldRef Name='FileLeafRef' /><Value Type='Text'>"
        Public Const QueryOptionsElement As String = "QueryOptions"
        Public Const queryXML As String = "<Where><Eq><FieldRef Name='Title' /><Value Type='Text'>"
        Public Const RejectedMarker As String = "1;#"
        Public Const relativeUrl As String = ""
        ''' <summary>
        ''' RowLimit is held as the text "0" rather than a number, so it can go straight into query
        ''' XML.
        ''' </summary>
        Public Const RowLimit As String = "0"
        Public Const StatusReplacement As String = ""
        Public Const TaggedNameAttribute As String = "ows_FileLeafRef"
        Public Const TaggedUrlAttribute As String = "ows_FileRef"
        Public Const TitleAttribute As String = "ows_Title"
        Public Const UrlAttribute As String = "ows_URL"
        ''' <summary>
        ''' Unlike the constants around it, the separator is a function. It returns "/" on every
        ''' call.
        ''' </summary>
        Public Function UrlSeparator() As String
            Return "/"
        End Function
        Public Const UserNameDelimiter As String = ";#"
        Public Const ViewFieldsElement As String = "ViewFields"
        ''' <summary>
        ''' The view fields ask for ID, FileRef and FSObjType, in that order.
        ''' </summary>
        Public Const ViewFieldsXml As String = "<FieldRef Name='ID' /><FieldRef Name='FileRef' /><FieldRef Name='FSObjType' />"
        ''' <summary>
        ''' The declaration names UTF-8 and XML 1.0. Its embedded double quotes are written doubled,
        ''' as VB string literals require.
        ''' </summary>
        Public Const XmlDeclaration As String = "<?xml version=""1.0"" encoding=""utf-8""?>"

    End Module


End Namespace
