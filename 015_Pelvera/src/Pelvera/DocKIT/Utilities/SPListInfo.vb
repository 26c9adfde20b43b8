' Builds an in-memory description of one SharePoint list from an XML element and carries the
' operations run against that list. The factory builds the private SPListInfo, whose constructor
' copies the element's attributes and regional settings into fields, and registers it with the
' context's selector. MountAsync must then run to fill what the element lacks: last change, unique
' permissions, rating and keyword flags, content-type and folder settings, and voting type. Item,
' version, view, field, permission and web part work goes to SOAP service wrappers, CSOM client
' contexts or plain HTTP posts, all built from the shared SPClaimsContext and usually the parent
' web's URL. Fields and content types are cached on first load, and several setting fields are
' rewritten after construction.
Imports System.Linq.Expressions
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Server.ReputationModel
Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Utilities
Imports f

Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Only this factory can build the list object, because the implementing class is private and
    ''' nested inside it; callers receive the object as ISPListInfo.
    ''' </summary>
    Friend Class SPListInfoFactory

        ''' <summary>
        ''' The list is registered with context.Selector only when both context and parentWeb are
        ''' given; with either missing it is returned unregistered. Parsing runs first in the
        ''' constructor, so an element that fails to parse throws before anything is registered.
        ''' </summary>
        Friend Shared Function Create(ByVal context As SPClaimsContext, ByVal parentWeb As SPWebInfo, ByVal xmlList As XmlElement) As ISPListInfo
            Dim list As New SPListInfo(context, parentWeb, xmlList)
            If context IsNot Nothing AndAlso parentWeb IsNot Nothing Then context.Selector.Register(list)
            Return list
        End Function

        ''' <summary>
        ''' Holds values parsed once from the list XML as read-only fields, plus a smaller set of
        ''' mutable fields that MountAsync and the setting readers fill in later. A new service
        ''' wrapper or client context is made for each remote call rather than kept on the object.
        ''' </summary>
        Private NotInheritable Class SPListInfo
            Implements ISPListInfo

            ''' <summary>
            ''' Kept so that MountAsync can scan this same element's field definitions after
            ''' construction.
            ''' </summary>
            Private _xmlList As XmlElement
            ''' <summary>
            ''' The fields from here to _IsEnterPriseKeywordsEnabled start at their defaults and
            ''' change only through their properties, mainly from MountAsync and the readers it
            ''' calls.
            ''' </summary>
            Private _LastModified As Date
            Private _Modified As String
            Private _HasUniquePermission As Boolean
            Private _AllowContentTypes As Boolean
            Private _IsRatingEnabled As Boolean
            ''' <summary>
            ''' Shared between VotingExperienceType and the Rating getter, which round-trips it
            ''' through its name.
            ''' </summary>
            Private _RatingType As VotingExperience
            Private _IsEnterPriseKeywordsEnabled As Boolean
            ''' <summary>
            ''' Guid.Empty when the element has no hx.Ω attribute; the CSOM and SOAP calls that pass
            ''' Id then address that empty id.
            ''' </summary>
            Private ReadOnly _id As Guid
            Private ReadOnly _title As String
            Private ReadOnly _url As String
            Private ReadOnly _itemCount As Integer
            Private ReadOnly _baseTemplate As Integer
            Private ReadOnly _hidden As Boolean
            Private ReadOnly _baseType As Integer
            ''' <summary>
            ''' The empty-string initializers only matter for _description: the constructor always
            ''' overwrites _imageUrl and _docTemplateUrl, and _description only when its attribute
            ''' is present.
            ''' </summary>
            Private ReadOnly _imageUrl As String = String.Empty
            Private ReadOnly _docTemplateUrl As String = String.Empty
            Private ReadOnly _description As String = String.Empty
            Private ReadOnly _enableVersioning As Boolean
            Private ReadOnly _enableMinorVersion As Boolean
            ''' <summary>
            ''' Not read-only because GetListAdvancedSettingsAsync rewrites it after construction
            ''' from the server's settings.
            ''' </summary>
            Private _enableFolderCreation As Boolean
            Private ReadOnly _enableModeration As Boolean
            Private ReadOnly _enableAttachments As Boolean
            ''' <summary>
            ''' Stays Nothing, as _webFullUrl does, when its attribute is absent.
            ''' </summary>
            Private ReadOnly _name As String
            Private ReadOnly _localeId As Integer
            Private ReadOnly _timeZoneId As Integer
            Private ReadOnly _language As Integer
            Private ReadOnly _calendarType As Integer
            Private ReadOnly _timeFormat As Boolean
            Private ReadOnly _webFullUrl As String
            Private ReadOnly _forceCheckout As Boolean
            ''' <summary>
            ''' Stored as the raw number and exposed as a Boolean through DraftVersionVisibility.
            ''' </summary>
            Private ReadOnly _draftVersionVisibility As Integer
            Private ReadOnly _contentTypesEnabled As Boolean
            Private ReadOnly _majorVersionLimit As Integer
            Private ReadOnly _majorWithMinorVersionsLimit As Integer
            Private ReadOnly _excludeFromOfflineClient As Boolean
            ''' <summary>
            ''' Nothing until GetFieldsAsync or the itemId/folderUrl overload of
            ''' GetItemPropertiesAsync loads the schema; the Fields property returns whatever is
            ''' here, so it gives Nothing before either has run.
            ''' </summary>
            Private _fields As List(Of ISPFieldInfo)
            Private ReadOnly _context As SPClaimsContext
            Private ReadOnly _parentWeb As SPWebInfo

            ''' <summary>
            ''' Attributes read without a HasAttribute test are treated as always present; optional
            ''' ones are tested first and otherwise leave their fields at False, 0, Nothing or
            ''' String.Empty.
            ''' </summary>
            Friend Sub New(ByVal context As SPClaimsContext, ByVal parentWeb As SPWebInfo, ByVal xmlList As XmlElement)
                Me._context = context
                Me._parentWeb = parentWeb
                If (CType(xmlList, XmlElement).HasAttribute(hx.Ω)) Then
                    Me._id = New Guid(CType(xmlList, XmlElement).Attributes.Item(hx.Ω).Value)
                Else
                    Me._id = Guid.Empty
                End If
                Me._title = CType(xmlList, XmlElement).Attributes.Item(hx.я).Value
                Me._url = CType(xmlList, XmlElement).Attributes.Item(hx.ѕ).Value
                ' CType from text uses VB's Integer conversion, which throws InvalidCastException
                ' on text that is not a number.
                Me._itemCount = CType(CType(xmlList, XmlElement).Attributes.Item(hx.ebm).Value, Integer)
                Me._baseTemplate = CType(CType(xmlList, XmlElement).Attributes.Item(hx.ь).Value, Integer)
                Me._docTemplateUrl = CType(xmlList, XmlElement).Attributes.Item(hx.eis).Value
                ' VB's CType to Boolean also accepts numeric text, so a hidden value of "1" gives
                ' True and "0" gives False.
                Me._hidden = CType(CType(xmlList, XmlElement).Attributes.Item(hx.ά).Value, Boolean)
                Me._baseType = CType(CType(xmlList, XmlElement).Attributes.Item(hx.Я).Value, Integer)
                Me._imageUrl = CType(xmlList, XmlElement).Attributes.Item(hx.eit).Value
                If (CType(xmlList, XmlElement).HasAttribute(hx.ђ)) Then
                    Me._webFullUrl = CType(xmlList, XmlElement).Attributes.Item(hx.ђ).Value
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.Ψ)) Then
                    Me._name = CType(xmlList, XmlElement).Attributes.Item(hx.Ψ).Value
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.Ϋ)) Then
                    Me._description = CType(xmlList, XmlElement).Attributes.Item(hx.Ϋ).Value
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eiu)) Then
                    ' Convert.ToBoolean accepts only True or False text, in any casing and with
                    ' surrounding spaces, and throws FormatException otherwise; a value of "1"
                    ' fails here where the CType used for the hidden flag gives True.
                    Me._enableVersioning = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.eiu).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eiv)) Then
                    Me._draftVersionVisibility = Convert.ToInt32(CType(xmlList, XmlElement).Attributes.Item(hx.eiv).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eiw)) Then
                    Me._forceCheckout = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.eiw).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eix)) Then
                    Me._contentTypesEnabled = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.eix).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eiy)) Then
                    Me._majorVersionLimit = Convert.ToInt32(CType(xmlList, XmlElement).Attributes.Item(hx.eiy).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eiz)) Then
                    Me._majorWithMinorVersionsLimit = Convert.ToInt32(CType(xmlList, XmlElement).Attributes.Item(hx.eiz).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.fqm)) Then
                    Me._excludeFromOfflineClient = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.fqm).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.eja)) Then
                    Me._enableMinorVersion = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.eja).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.ejb)) Then
                    ' An explicit attribute decides. Without one, a SharePoint2007 source defaults
                    ' to True for base type 1, and every other case stays False. The
                    ' non-short-circuit And evaluates both sides, so context is read here whenever
                    ' the attribute is missing. GetListAdvancedSettingsAsync may replace this
                    ' value during MountAsync.
                    Me._enableFolderCreation = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.ejb).Value)
                ElseIf ((context.VersionFamily = SPVersionFamily.SharePoint2007) And Me._baseType = 1) Then
                    Me._enableFolderCreation = True
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.ejc)) Then
                    Me._enableModeration = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.ejc).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.ejd)) Then
                    Me._enableAttachments = Convert.ToBoolean(CType(xmlList, XmlElement).Attributes.Item(hx.ejd).Value)
                End If
                If (CType(xmlList, XmlElement).HasAttribute(hx.ф)) Then
                    ' Goes through the Modified setter and is kept as raw text; LastModified is
                    ' not derived from it and stays unset until MountAsync.
                    Me.Modified = CType(xmlList, XmlElement).Attributes.Item(hx.ф).Value
                End If
                ' 1033 is kept as the locale when the element has no hx.eje child.
                Me._localeId = 1033
                ' Item(name) returns the first child element with that name, or Nothing when there
                ' is none.
                Dim xmlElement As XmlElement = CType(xmlList, XmlElement).Item(hx.eje)
                If (xmlElement IsNot Nothing) Then
                    ' When the regional element exists, each of the five values is taken from the
                    ' first descendant with its tag, and a missing tag leaves no node at index 0,
                    ' so the constructor fails. The calendar type goes through Convert.ToInt16, so
                    ' a value outside -32768 to 32767 throws OverflowException although the field
                    ' is an Integer.
                    Me._localeId = Convert.ToInt32(xmlElement.GetElementsByTagName(hx.ejf)(0).InnerXml)
                    Me._timeZoneId = Convert.ToInt32(xmlElement.GetElementsByTagName(hx.ejg)(0).InnerXml)
                    Me._language = Convert.ToInt32(xmlElement.GetElementsByTagName(hx.ejh)(0).InnerXml)
                    Me._calendarType = Convert.ToInt16(xmlElement.GetElementsByTagName(hx.eji)(0).InnerText)
                    Me._timeFormat = Convert.ToBoolean(xmlElement.GetElementsByTagName(hx.ejj)(0).InnerText)
                End If
                Me._xmlList = xmlList
            End Sub

            ''' <summary>
            ''' Each call builds a new SoapListService on the shared context. The task is returned
            ''' unawaited, so errors surface where the caller awaits it.
            ''' </summary>
            Public Function GetItemByIdAsync(ByVal itemId As String) As Task(Of SPListItemInfo) Implements ISPListInfo.GetItemByIdAsync
                Dim sPLisManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Return sPLisManagerAsync.GetListItem(Me, itemId)
            End Function

            ''' <summary>
            ''' The item is looked up through GetListItemByUniqueValue, with the URL passed as the
            ''' unique value.
            ''' </summary>
            Public Function GetItemByUrlAsync(ByVal itemUrl As String) As Task(Of SPListItemInfo) Implements ISPListInfo.GetItemByUrlAsync
                Dim sPLisManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Return sPLisManagerAsync.GetListItemByUniqueValue(Me, itemUrl)
            End Function

            ''' <summary>
            ''' Workflows come through the XPlicaServiceHandler agent rather than SoapListService.
            ''' </summary>
            Public Function GetListWorkflowsUsingAgentAsync() As Task(Of WorkflowDetailEncloser) Implements ISPListInfo.GetListWorkflowsUsingAgentAsync
                Dim sPWebManagerAsync As SoapServices.XPlicaServiceHandler = New SoapServices.XPlicaServiceHandler(Me.Context)
                Return sPWebManagerAsync.GetListWorkflows(Me)
            End Function


            ''' <summary>
            ''' Only the values of the given fields are requested; the itemId/folderUrl overload
            ''' further down takes its field set from the list schema instead.
            ''' </summary>
            Public Function GetItemPropertiesAsync(ByVal itemId As String, ByVal fields As IEnumerable(Of ISPFieldInfo)) As Task(Of Dictionary(Of String, String)) Implements ISPListInfo.GetItemPropertiesAsync
                Dim sPLisManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Return sPLisManagerAsync.GetListItemFieldValues(Me, fields, itemId)
            End Function

            ''' <summary>
            ''' The web part service is pointed at the parent web's management URL, while url is
            ''' passed as the page to read. Sources newer than SharePoint2007 use
            ''' GetWebPartProperties2 with Version3 behaviour, and 2007 uses the older call. Any
            ''' failure is logged and Nothing is returned, so callers must test for Nothing.
            ''' </summary>
            Public Function GetListViewWebParts(ByVal url As String) As XmlNode Implements ISPListInfo.GetListViewWebParts
                Dim webPartPagesWebService As WebPartsManagement.WebPartPagesWebService = New WebPartsManagement.WebPartPagesWebService(Me.Context)
                webPartPagesWebService.Url = RequestManagement.HttpRequestManager.GetManagementUrl(Me.ParentWeb.Url, RequestManagement.HttpRequestManager.ManagementType.WebPart)
                Dim webPartProperties As XmlNode
                Try
                    If (_context.VersionFamily > SPVersionFamily.SharePoint2007) Then
                        webPartProperties = webPartPagesWebService.GetWebPartProperties2(url, WebPartsManagement.Storage.Shared, WebPartsManagement.SPWebServiceBehavior.Version3)
                    Else
                        webPartProperties = webPartPagesWebService.GetWebPartProperties(url, WebPartsManagement.Storage.Shared)
                    End If
                Catch exception As Exception
                    webPartProperties = Nothing
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.Γ, hx.eir, New String() {exception.Message})
                End Try
                Return webPartProperties
            End Function
            Public Function GetVersionPropertiesAsync(ByVal itemId As String, ByVal fieldName As Tuple(Of String, String), ByVal fieldType As String) As Task(Of List(Of SPVersionProperty)) Implements ISPListInfo.GetVersionPropertiesAsync
                Dim sPLisManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Return sPLisManagerAsync.GetVersionPropertyHistory(Me, itemId, fieldName, fieldType)
            End Function
            ''' <summary>
            ''' Runs synchronously and always returns True, also when it fails. It reads the
            ''' children of the first element matched by hx.Щ anywhere under listNode. A child whose
            ''' hx.Ω attribute equals hx.eav turns IsRatingEnabled on, and one whose hx.Ψ equals
            ''' hx.eat or whose hx.Ω equals hx.eau turns IsEnterpriseKeyWordEnabled on. Flags are
            ''' only set to True here, never cleared.
            ''' </summary>
            Public Function GetPropertiesFromFieldsAsync(ByVal listNode As XmlElement) As Boolean

                Try
                    Dim ietsByTagName As XmlNodeList = listNode.GetElementsByTagName(hx.Щ)
                    If (ietsByTagName IsNot Nothing AndAlso ietsByTagName.Count > 0) Then
                        Dim xmlNodes As List(Of XmlNode) = New List(Of XmlNode)(ietsByTagName(0).ChildNodes.Cast(Of XmlNode)())

                        ' Both queries run inside FirstOrDefault before either flag is touched. A
                        ' child lacking an attribute the queries read throws, the handler logs it,
                        ' and neither flag is changed by this call.
                        Dim xmlNode As XmlNode = (From node As XmlNode In xmlNodes Where node.Attributes.Item(hx.Ω).InnerText = hx.eav).FirstOrDefault()
                        Dim xmlNode1 As XmlNode = (From node As XmlNode In xmlNodes Where node.Attributes.Item(hx.Ψ).InnerText = hx.eat OrElse node.Attributes.Item(hx.Ω).InnerText = hx.eau).FirstOrDefault()
                        If (xmlNode IsNot Nothing) Then
                            Me.IsRatingEnabled = True
                        End If
                        If (xmlNode1 IsNot Nothing) Then
                            Me.IsEnterpriseKeyWordEnabled = True
                        End If
                    End If
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.ebb, hx.eiq, New String() {exception.Message})
                End Try
                Return True
            End Function

            ''' <summary>
            ''' Reads a page's markup through GetWebPartPage with Version3 behaviour and cuts it
            ''' apart with regular expressions. Web part keys come first, then zone bodies between
            ''' paired start and end matches, then each web part's block inside a zone, from which
            ''' ZoneID, Title, ZoneIndex and WebPartID are taken. A failure on one block is logged
            ''' and skipped. A failure on the page as a whole is logged, and the zones gathered so
            ''' far are returned, empty if none.
            ''' </summary>
            Public Function GetV3WebPartZoneInformation(ByVal sourceWebUrl As String, ByVal sourceUrl As String) As List(Of WebPartZoneDetails) Implements ISPListInfo.GetV3WebPartZoneInformation
                Dim regexOption As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant Or RegexOptions.Compiled
                Dim regexZones As Regex = New Regex(hx.eic, regexOption)
                Dim regexEndZones As Regex = New Regex(hx.eid, regexOption)
                Dim regexZoneID As Regex = New Regex(hx.eie, regexOption)
                Dim regexZoneIndex As Regex = New Regex(hx.eif, regexOption)
                Dim regexWebPart As Regex = New Regex(hx.eig, regexOption)
                Dim webpartZones As List(Of WebPartZoneDetails) = New List(Of WebPartZoneDetails)()

                Dim webPartPagesWebService As WebPartsManagement.WebPartPagesWebService = New WebPartsManagement.WebPartPagesWebService(Me.Context)
                webPartPagesWebService.Url = RequestManagement.HttpRequestManager.GetManagementUrl(sourceWebUrl, RequestManagement.HttpRequestManager.ManagementType.WebPart)
                Try
                    ' If this fetch fails, control goes to the outer handler and the empty list is
                    ' returned.
                    Dim webPartPage As String = webPartPagesWebService.GetWebPartPage(sourceUrl, WebPartsManagement.SPWebServiceBehavior.Version3)
                    Dim matchWebparts As MatchCollection = regexWebPart.Matches(webPartPage)
                    Dim listOfWebparts As List(Of String) = New List(Of String)()
                    For Each matchWebpart As Match In matchWebparts
                        ' The key is the text between the first and second double quote of the
                        ' match. Splitting id="wp1" x on the quote gives id=, wp1 and " x", and
                        ' index 1 is wp1. A match with no quote throws IndexOutOfRangeException,
                        ' which the outer handler catches, ending the whole scan.
                        listOfWebparts.Add(matchWebpart.Groups.Item(0).Value.Split(""""c)(1))
                    Next

                    ' List.Remove drops only the first occurrence of each of these two keys. A key
                    ' matched several times stays listed more than once, and its blocks are then
                    ' searched and added once per listing.
                    listOfWebparts.Remove(hx.eih)
                    listOfWebparts.Remove(hx.eii)
                    Dim matchCollections As MatchCollection = regexZones.Matches(webPartPage)
                    Dim matchEndZones As MatchCollection = regexEndZones.Matches(webPartPage)
                    ' Start and end matches are paired by position, the i-th start with the i-th
                    ' end. When the counts differ, no zone is read and the list comes back empty.
                    If (matchCollections.Count = matchEndZones.Count) Then
                        For num As Integer = 0 To matchEndZones.Count - 1
                            ' The slice runs from the start match up to, but not including, the
                            ' end match; a start at index 100 and an end at 340 give 240
                            ' characters.
                            Dim length As Integer = matchEndZones(num).Index - matchCollections(num).Index
                            Dim str As String = webPartPage.Substring(matchCollections(num).Index, length)
                            For Each webparKey As String In listOfWebparts
                                ' The key is joined into the pattern as regex text, so any
                                ' character in it that regex treats specially keeps its regex
                                ' meaning.
                                Dim webpartOpenRegex As Regex = New Regex(hx.cuh & webparKey & hx.dso, regexOption)
                                Dim webpartCloseRegex As Regex = New Regex(hx.eij & webparKey & hx.dso, regexOption)
                                Dim webpartOpenTags As MatchCollection = webpartOpenRegex.Matches(str)
                                Dim webpartCloseTags As MatchCollection = webpartCloseRegex.Matches(str)
                                ' Open and close tags are paired by position, as the zones are. A
                                ' block with fewer close tags than open ones reaches an
                                ' out-of-range index, which the inner handler logs before moving
                                ' to the next open tag.
                                If (webpartOpenTags.Count > 0) Then
                                    For num1 As Integer = 0 To webpartOpenTags.Count - 1
                                        Try
                                            Dim str1 As String = str.Substring(webpartOpenTags(num1).Index, webpartCloseTags(num1).Index - webpartOpenTags(num1).Index)
                                            Dim regexZoneIDSearch As Regex = New Regex(hx.eik, regexOption)
                                            Dim regexTitleSearch As Regex = New Regex(hx.eil, regexOption)
                                            Dim regexZoneIndexSearch As Regex = New Regex(hx.eim, regexOption)
                                            Dim regexWebPartIDSearch As Regex = New Regex(hx.ein, regexOption)

                                            Dim webPartZoneDetail As WebPartZoneDetails = New WebPartZoneDetails()
                                            Dim match As Match = regexZoneIDSearch.Match(str1)
                                            If (match.Success) Then
                                                ' As with the keys, each value is the text between
                                                ' the first pair of double quotes in the match.
                                                webPartZoneDetail.ZoneID = match.Groups.Item(0).Value.Split(""""c)(1)
                                            End If
                                            match = regexTitleSearch.Match(str1)
                                            If (match.Success) Then
                                                webPartZoneDetail.Title = match.Groups.Item(0).Value.Split(""""c)(1)
                                            End If
                                            match = regexZoneIndexSearch.Match(str1)
                                            If (match.Success) Then
                                                ' Integer.Parse throws on non-numeric text; the
                                                ' inner handler then logs it and drops this block.
                                                webPartZoneDetail.ZoneIndex = Integer.Parse(match.Groups.Item(0).Value.Split(""""c)(1))
                                            End If
                                            match = regexWebPartIDSearch.Match(str1)
                                            If (match.Success) Then
                                                ' The identifier comes from the piece after the
                                                ' second double quote: its first two characters are
                                                ' dropped and hx.cvm is replaced by hx.dtb before
                                                ' the Guid is built. A piece shorter than two
                                                ' characters, or text that is still not Guid-shaped,
                                                ' throws, and the block is dropped.
                                                Dim stringID As String = match.Groups.Item(0).Value.Split(""""c)(2)
                                                stringID = stringID.Substring(2)
                                                stringID = stringID.Replace(hx.cvm, hx.dtb)

                                                webPartZoneDetail.WebPartID = New Guid(stringID)
                                            End If
                                            ' A block with no ZoneID match is left out even if its
                                            ' other values were found.
                                            If (webPartZoneDetail IsNot Nothing AndAlso webPartZoneDetail.ZoneID IsNot Nothing) Then
                                                webpartZones.Add(webPartZoneDetail)
                                            End If
                                        Catch exception As Exception
                                            ' The block's failure is logged with sourceUrl, and
                                            ' the loop continues with the next open tag.
                                            Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.eia, hx.eio, New String() {exception.Message, sourceUrl})
                                        End Try
                                    Next
                                End If
                            Next

                        Next

                    End If
                Catch exception1 As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.eia, hx.eip, New String() {exception1.Message, sourceUrl})
                End Try
                Return webpartZones
            End Function

            ''' <summary>
            ''' Unlike the other web part calls, this one targets sourceWebUrl rather than the
            ''' parent web. sourceListId must be Guid text or New Guid throws FormatException.
            ''' Nothing here catches that or service errors, so both reach the caller. Sources newer
            ''' than SharePoint2007 use GetWebPart2 with Version3 behaviour.
            ''' </summary>
            Public Function GetWebPartForSourceList(ByVal sourceWebUrl As String, ByVal sourceListUrl As String, ByVal sourceListId As String) As String Implements ISPListInfo.GetWebPartForSourceList
                Dim webPart As String = String.Empty
                Dim webPartPagesWebService As WebPartsManagement.WebPartPagesWebService = New WebPartsManagement.WebPartPagesWebService(Me.Context)
                webPartPagesWebService.Url = RequestManagement.HttpRequestManager.GetManagementUrl(sourceWebUrl, RequestManagement.HttpRequestManager.ManagementType.WebPart)

                If (Me.Context.VersionFamily > SPVersionFamily.SharePoint2007) Then
                    webPart = webPartPagesWebService.GetWebPart2(sourceListUrl, New Guid(sourceListId), WebPartsManagement.Storage.Shared, WebPartsManagement.SPWebServiceBehavior.Version3)
                Else
                    webPart = webPartPagesWebService.GetWebPart(sourceListUrl, New Guid(sourceListId), WebPartsManagement.Storage.Shared)
                End If
                Return webPart
            End Function

            ''' <summary>
            ''' Adds the web part to the named zone at the given index on a page of the parent web.
            ''' Errors are not caught here, and the returned Guid is whatever the service reports
            ''' for the new web part.
            ''' </summary>
            Public Function AddWebPartToZone(ByVal targetViewUrl As String, ByVal webPartXml As String, ByVal zoneId As String, ByVal zoneIndex As Integer) As Guid Implements ISPListInfo.AddWebPartToZone
                Dim webPartPagesWebService As WebPartsManagement.WebPartPagesWebService = New WebPartsManagement.WebPartPagesWebService(Me.Context)
                webPartPagesWebService.Url = RequestManagement.HttpRequestManager.GetManagementUrl(Me.ParentWeb.Url, RequestManagement.HttpRequestManager.ManagementType.WebPart)
                Dim webPartId As Guid = webPartPagesWebService.AddWebPartToZone(targetViewUrl, webPartXml, WebPartsManagement.Storage.Shared, zoneId, zoneIndex)
                Return webPartId
            End Function

            ''' <summary>
            ''' Works as AddWebPartToZone does, but sends no zone or index, leaving placement to the
            ''' service.
            ''' </summary>
            Public Function AddWebPart(ByVal targetViewUrl As String, ByVal webPartXml As String) As Guid Implements ISPListInfo.AddWebPart
                Dim webPartPagesWebService As WebPartsManagement.WebPartPagesWebService = New WebPartsManagement.WebPartPagesWebService(Me.Context)
                webPartPagesWebService.Url = RequestManagement.HttpRequestManager.GetManagementUrl(Me.ParentWeb.Url, RequestManagement.HttpRequestManager.ManagementType.WebPart)
                Dim webPartId As Guid = webPartPagesWebService.AddWebPart(targetViewUrl, webPartXml, WebPartsManagement.Storage.Shared)
                Return webPartId
            End Function

            ''' <summary>
            ''' Reads the list's forms and skips each entry whose hx.Ϊ attribute equals hx.ehz. For
            ''' the others it keeps the text after the last hx.К in the hx.Ґ attribute. Any failure
            ''' is logged with the list Url, and the forms gathered before it are returned.
            ''' </summary>
            Public Function GetFormPages() As List(Of String) Implements ISPListInfo.GetFormPages
                Dim formUrls As List(Of String) = New List(Of String)()
                Try
                    Dim folder As FormsManagement.Forms = New FormsManagement.Forms(Me.Context)
                    ' The Forms service address is derived from the parent web, and the collection
                    ' is requested by the list Title, not by its Id or Url.
                    folder.Url = RequestManagement.HttpRequestManager.GetManagementUrl(Me.ParentWeb.Url, RequestManagement.HttpRequestManager.ManagementType.Forms)
                    Dim xmlNode As XmlNode = folder.GetFormCollection(Me.Title)
                    For Each childNode As XmlNode In xmlNode.ChildNodes
                        If (childNode.Attributes.Item(hx.Ϊ).Value <> hx.ehz) Then
                            Dim value As String = childNode.Attributes.Item(hx.Ґ).Value
                            ' For a 16-character value with its last separator at index 7,
                            ' Substring(8) keeps the final 8 characters. With no separator,
                            ' LastIndexOf gives -1, -1 + 1 = 0, and the whole value is kept.
                            value = value.Substring(value.LastIndexOf(hx.К) + 1)
                            formUrls.Add(value)
                        End If
                    Next
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.eia, hx.eib, New String() {exception.Message, Me.Url})
                End Try
                Return formUrls
            End Function

            ''' <summary>
            ''' Reading this property makes a CSOM round trip and can change VotingExperienceType,
            ''' so it is more than a plain getter. Version families not above SharePoint2010 answer
            ''' False without contacting the server.
            ''' </summary>
            Public ReadOnly Property Rating As Boolean
                Get
                    Dim flag As Boolean
                    If (Me.ParentWeb.Context.VersionFamily > SPVersionFamily.SharePoint2010) Then
                        ' The stored option is read back into the voting experience by name; an
                        ' option that names none, such as the empty one of a list without
                        ' ratings, gives None.
                        Dim ratingOption As String = Me._RatingType.ToString()
                        ' The current type's name goes in by reference, and DoesRatingsEnabled
                        ' replaces it with the stored option or with empty text. If that call
                        ' fails before assigning, the name comes back unchanged and TryParse
                        ' restores the same type: Likes goes in, Likes comes out, and the result
                        ' is False.
                        flag = Me.DoesRatingsEnabled(Me.Id, ratingOption)
                        [Enum].TryParse(ratingOption, Me._RatingType)
                    Else
                        flag = False
                    End If
                    Return flag
                End Get
            End Property

            ''' <summary>
            ''' Turns ratings on for this list with the given option, using the list's own Id; see
            ''' EnableRating.
            ''' </summary>
            Public Sub SetRatings(ByVal ratingType As String)
                Me.EnableRating(Me.Id, ratingType)
            End Sub

            ''' <summary>
            ''' Makes two round trips: the site's lists are loaded first, then the list by id
            ''' together with its root folder and that folder's property bag. The list counts as
            ''' rated when the bag holds the hx.ehw key, which EnableRating writes. Any failure is
            ''' logged and False is returned, leaving ratingOption as the caller passed it.
            ''' </summary>
            Public Function DoesRatingsEnabled(ByVal id As Guid, ByRef ratingOption As String) As Boolean
                Dim flag As Boolean
                Try
                    ' A new client context is opened on the parent web for each call and disposed
                    ' when the Using block ends.
                    Using clientContext As ClientContext = _context.CreateClientContextAsync(Me.ParentWeb.Url)

                        Dim lists As ListCollection = clientContext.Web.Lists
                        ' An empty include array loads the object's default properties.
                        clientContext.Load(Of ListCollection)(lists, New Expression(Of Func(Of ListCollection, Object))() {})
                        clientContext.ExecuteQuery()
                        Dim list As Microsoft.SharePoint.Client.List = lists.GetById(id)
                        clientContext.Load(Of Microsoft.SharePoint.Client.List)(list, New Expression(Of Func(Of Microsoft.SharePoint.Client.List, Object))() {})
                        clientContext.Load(Of Folder)(list.RootFolder, New Expression(Of Func(Of Folder, Object))() {})
                        clientContext.Load(Of PropertyValues)(list.RootFolder.Properties, New Expression(Of Func(Of PropertyValues, Object))() {})
                        clientContext.ExecuteQuery()
                        If (list.RootFolder.Properties.FieldValues.ContainsKey(hx.ehw)) Then
                            ratingOption = list.RootFolder.Properties(hx.ehw).ToString()
                            Return True
                        Else
                            ratingOption = ""
                            Return False
                        End If
                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.Γ, hx.ehy, New String() {exception.Message})
                End Try
                flag = False
                Return flag
            End Function

            ''' <summary>
            ''' Alerts are read for the parent web; ItemId and cancelToken are not passed to the
            ''' service call, so the result does not depend on them.
            ''' </summary>
            Public Function GetAlerts(ByVal ItemId As String, ByVal cancelToken As System.Threading.CancellationToken) As XPlicaListManagement12.AlertDetail() Implements ISPListInfo.GetAlerts
                Dim SpListManagertAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Return SpListManagertAsync.GetAlerts(Me.ParentWeb)
            End Function

            ''' <summary>
            ''' Works in stages, each committed by an ExecuteQuery. It loads the site's available
            ''' fields and lists, then resolves and loads ten fields by the Guids in hx.eha to
            ''' hx.ehj, then loads the list with its views and root-folder properties. It then adds
            ''' the ten fields to the list, extends the default view and the hx.ehu view, and stores
            ''' ratingOption under hx.ehw. A failure at any stage is logged, not thrown, and stages
            ''' already executed stay on the server.
            ''' </summary>
            Public Sub EnableRating(ByVal id As Guid, ByVal ratingOption As String)

                Try
                    Using clientContext As ClientContext = _context.CreateClientContextAsync(Me.ParentWeb.Url)

                        Dim fields As FieldCollection = clientContext.Web.AvailableFields
                        clientContext.Load(Of FieldCollection)(fields, New Expression(Of Func(Of FieldCollection, Object))() {})
                        clientContext.ExecuteQuery()
                        Dim lists As ListCollection = clientContext.Web.Lists
                        clientContext.Load(Of ListCollection)(lists, New Expression(Of Func(Of ListCollection, Object))() {})
                        clientContext.ExecuteQuery()
                        ' Each text must parse as a Guid, or New Guid throws FormatException
                        ' before anything on the list has changed.
                        Dim field As Field = fields.GetById(New Guid(hx.eha))
                        Dim field1 As Field = fields.GetById(New Guid(hx.ehb))
                        Dim field2 As Field = fields.GetById(New Guid(hx.ehc))
                        Dim field3 As Field = fields.GetById(New Guid(hx.ehd))
                        Dim field4 As Field = fields.GetById(New Guid(hx.ehe))
                        Dim field5 As Field = fields.GetById(New Guid(hx.ehf))
                        Dim field6 As Field = fields.GetById(New Guid(hx.ehg))
                        Dim field7 As Field = fields.GetById(New Guid(hx.ehh))
                        Dim field8 As Field = fields.GetById(New Guid(hx.ehi))
                        Dim field9 As Field = fields.GetById(New Guid(hx.ehj))
                        clientContext.Load(Of Field)(field, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field1, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field2, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field3, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field4, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field5, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field6, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field7, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field8, New Expression(Of Func(Of Field, Object))() {})
                        clientContext.Load(Of Field)(field9, New Expression(Of Func(Of Field, Object))() {})
                        ' All ten field loads travel in this one request.
                        clientContext.ExecuteQuery()
                        Dim list As Microsoft.SharePoint.Client.List = lists.GetById(id)
                        clientContext.Load(Of Microsoft.SharePoint.Client.List)(list, New Expression(Of Func(Of Microsoft.SharePoint.Client.List, Object))() {})
                        clientContext.Load(Of ViewCollection)(list.Views, New Expression(Of Func(Of ViewCollection, Object))() {})
                        clientContext.Load(Of Folder)(list.RootFolder, New Expression(Of Func(Of Folder, Object))() {})
                        clientContext.Load(Of PropertyValues)(list.RootFolder.Properties, New Expression(Of Func(Of PropertyValues, Object))() {})
                        clientContext.ExecuteQuery()

                        ' The list fields are committed in their own round trip before either view
                        ' is changed.
                        list.Fields.Add(field)
                        list.Fields.Add(field1)
                        list.Fields.Add(field2)
                        list.Fields.Add(field3)
                        list.Fields.Add(field4)
                        list.Fields.Add(field5)
                        list.Fields.Add(field6)
                        list.Fields.Add(field7)
                        list.Fields.Add(field8)
                        list.Fields.Add(field9)
                        list.Update()

                        clientContext.ExecuteQuery()

                        Dim defaultView As View = list.DefaultView
                        clientContext.Load(Of View)(defaultView, New Expression(Of Func(Of View, Object))() {})
                        clientContext.Load(Of ViewFieldCollection)(defaultView.ViewFields, New Expression(Of Func(Of ViewFieldCollection, Object))() {})
                        clientContext.ExecuteQuery()
                        ' An option equal to hx.ehk, ignoring case, gives the default view eight
                        ' added fields, and any other option, including empty text, gives six. The
                        ' named view below uses the same test with seven and six fields.
                        If (String.Equals(ratingOption, hx.ehk, StringComparison.InvariantCultureIgnoreCase)) Then
                            defaultView.ViewFields.Add(hx.ehl)
                            defaultView.ViewFields.Add(hx.ehm)
                            defaultView.ViewFields.Add(hx.ehn)
                            defaultView.ViewFields.Add(hx.ehk)
                            defaultView.ViewFields.Add(hx.eho)
                            defaultView.ViewFields.Add(hx.ehp)
                            defaultView.ViewFields.Add(hx.ehq)
                            defaultView.ViewFields.Add(hx.ehr)
                        Else
                            defaultView.ViewFields.Add(hx.ehs)
                            defaultView.ViewFields.Add(hx.eht)
                            defaultView.ViewFields.Add(hx.eho)
                            defaultView.ViewFields.Add(hx.ehp)
                            defaultView.ViewFields.Add(hx.ehq)
                            defaultView.ViewFields.Add(hx.ehr)
                        End If
                        ' The default view is committed before the named view is read, so a
                        ' failure on the named view leaves the default view's change in place.
                        defaultView.Update()
                        clientContext.ExecuteQuery()

                        ' GetByTitle needs a view titled hx.ehu. Without one, the load fails, the
                        ' error is logged, and the list fields and default view change already
                        ' executed remain.
                        Dim view As View = list.Views.GetByTitle(hx.ehu)
                        clientContext.Load(Of View)(view, New Expression(Of Func(Of View, Object))() {})
                        clientContext.Load(Of ViewFieldCollection)(view.ViewFields, New Expression(Of Func(Of ViewFieldCollection, Object))() {})
                        clientContext.ExecuteQuery()
                        If (String.Equals(ratingOption, hx.ehk, StringComparison.InvariantCultureIgnoreCase)) Then
                            view.ViewFields.Add(hx.ehl)
                            view.ViewFields.Add(hx.ehn)
                            view.ViewFields.Add(hx.ehk)
                            view.ViewFields.Add(hx.eho)
                            view.ViewFields.Add(hx.ehp)
                            view.ViewFields.Add(hx.ehq)
                            view.ViewFields.Add(hx.ehr)
                        Else
                            view.ViewFields.Add(hx.eht)
                            view.ViewFields.Add(hx.ehs)
                            view.ViewFields.Add(hx.eho)
                            view.ViewFields.Add(hx.ehp)
                            view.ViewFields.Add(hx.ehq)
                            view.ViewFields.Add(hx.ehr)
                        End If
                        ' The JSLink is set only on this named view, not on the default view.
                        view.JSLink = hx.ehv
                        view.Update()
                        clientContext.ExecuteQuery()
                        ' The next line assigns the same key again through the indexer, and that
                        ' later assignment is what the folder Update stores. DoesRatingsEnabled
                        ' later reads this key back.
                        list.RootFolder.Properties.FieldValues(hx.ehw) = hx.ehk
                        list.RootFolder.Properties(hx.ehw) = ratingOption
                        list.RootFolder.Update()
                        clientContext.ExecuteQuery()

                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.Γ, hx.ehx, New String() {exception.Message})
                End Try
            End Sub

            ''' <summary>
            ''' Rates one item through the Reputation API on a client context for the parent web.
            ''' The list is loaded first to get its Id as text, which Reputation.SetRating takes
            ''' instead of the Guid. Errors are logged, not thrown.
            ''' </summary>
            Public Sub SetRating(ByVal id As Guid, ByVal itemId As Integer, ByVal rating As Integer)
                Try
                    Using clientContext As ClientContext = _context.CreateClientContextAsync(Me.ParentWeb.Url)

                        Dim list As Microsoft.SharePoint.Client.List = clientContext.Web.Lists.GetById(id)
                        clientContext.Load(Of Microsoft.SharePoint.Client.List)(list, New Expression(Of Func(Of Microsoft.SharePoint.Client.List, Object))() {})
                        clientContext.Load(Of Microsoft.SharePoint.Client.List)(list, New Expression(Of Func(Of Microsoft.SharePoint.Client.List, Object))() {})
                        clientContext.ExecuteQuery()
                        Dim str As String = list.Id.ToString()
                        ' Reputation.SetRating only queues the change; the following ExecuteQuery
                        ' sends it.
                        Reputation.SetRating(clientContext, str, itemId, rating)
                        clientContext.ExecuteQuery()
                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.Γ, hx.egz, New String() {exception.Message})
                End Try
            End Sub

            ''' <summary>
            ''' Likes or unlikes one item the same way SetRating rates one, through
            ''' Reputation.SetLike. The change is sent by the ExecuteQuery that follows the call.
            ''' </summary>
            Public Sub SetLike(ByVal id As Guid, ByVal itemId As Integer, ByVal likes As Boolean)
                Try
                    Using clientContext As ClientContext = _context.CreateClientContextAsync(Me.ParentWeb.Url)

                        Dim list As Microsoft.SharePoint.Client.List = clientContext.Web.Lists.GetById(id)
                        clientContext.Load(Of Microsoft.SharePoint.Client.List)(list, New Expression(Of Func(Of Microsoft.SharePoint.Client.List, Object))() {})
                        clientContext.Load(Of Microsoft.SharePoint.Client.List)(list, New Expression(Of Func(Of Microsoft.SharePoint.Client.List, Object))() {})
                        clientContext.ExecuteQuery()
                        Dim str As String = list.Id.ToString()

                        Reputation.SetLike(clientContext, str, itemId, likes)
                        clientContext.ExecuteQuery()
                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.Γ, hx.egy, New String() {exception.Message})
                End Try
            End Sub

            ''' <summary>
            ''' Parsed or defaulted in the constructor, and may be replaced when MountAsync reads
            ''' the advanced settings.
            ''' </summary>
            Public ReadOnly Property EnableFolderCreation As Boolean Implements ISPListInfo.EnableFolderCreation
                Get
                    Return Me._enableFolderCreation
                End Get
            End Property

            Public ReadOnly Property EnableMinorVersion As Boolean Implements ISPListInfo.EnableMinorVersion
                Get
                    Return Me._enableMinorVersion
                End Get
            End Property

            Public ReadOnly Property EnableVersioning As Boolean Implements ISPListInfo.EnableVersioning
                Get
                    Return Me._enableVersioning
                End Get
            End Property

            Public ReadOnly Property EnableModeration As Boolean Implements ISPListInfo.EnableModeration
                Get
                    Return Me._enableModeration
                End Get
            End Property

            Public ReadOnly Property EnableAttachments As Boolean Implements ISPListInfo.EnableAttachments
                Get
                    Return Me._enableAttachments
                End Get
            End Property

            Public ReadOnly Property Description As String Implements ISPListInfo.Description
                Get
                    Return Me._description
                End Get
            End Property

            Public ReadOnly Property Id As Guid Implements ISPListInfo.Id
                Get
                    Return Me._id
                End Get
            End Property

            Public ReadOnly Property Title As String Implements ISPListInfo.Title
                Get
                    Return Me._title
                End Get
            End Property

            Public ReadOnly Property Url As String Implements ISPListInfo.Url
                Get
                    Return Me._url
                End Get
            End Property

            Public ReadOnly Property Fields As List(Of ISPFieldInfo) Implements ISPListInfo.Fields
                Get
                    Return Me._fields
                End Get
            End Property

            Public ReadOnly Property Context As SPClaimsContext Implements ISPListInfo.Context
                Get
                    Return Me._context
                End Get
            End Property

            Public ReadOnly Property ItemCount As Integer Implements ISPListInfo.ItemCount
                Get
                    Return Me._itemCount
                End Get
            End Property

            Public ReadOnly Property BaseTemplate As Integer Implements ISPListInfo.BaseTemplate
                Get
                    Return Me._baseTemplate
                End Get
            End Property

            Public ReadOnly Property DocTemplateUrl As String Implements ISPListInfo.DocTemplateUrl
                Get
                    Return Me._docTemplateUrl
                End Get
            End Property

            Public ReadOnly Property Hidden As Boolean Implements ISPListInfo.Hidden
                Get
                    Return Me._hidden
                End Get
            End Property

            Public ReadOnly Property BaseType As Integer Implements ISPListInfo.BaseType
                Get
                    Return Me._baseType
                End Get
            End Property

            Public ReadOnly Property ImageUrl As String Implements ISPListInfo.ImageUrl
                Get
                    Return Me._imageUrl
                End Get
            End Property

            Public ReadOnly Property ParentWeb As SPWebInfo Implements ISPListInfo.ParentWeb
                Get
                    Return Me._parentWeb
                End Get
            End Property

            Public ReadOnly Property Name As String Implements ISPListInfo.Name
                Get
                    Return Me._name
                End Get
            End Property

            Public ReadOnly Property LocaleId As Integer Implements ISPListInfo.LocaleId
                Get
                    Return Me._localeId
                End Get
            End Property

            Public ReadOnly Property TimeZoneId As Integer Implements ISPListInfo.TimeZoneId
                Get
                    Return Me._timeZoneId
                End Get
            End Property

            Public ReadOnly Property Language As Integer Implements ISPListInfo.Language
                Get
                    Return Me._language
                End Get
            End Property

            Public ReadOnly Property CalendarType As Integer Implements ISPListInfo.CalendarType
                Get
                    Return Me._calendarType
                End Get
            End Property

            Public ReadOnly Property TimeFormat As Boolean Implements ISPListInfo.TimeFormat
                Get
                    Return Me._timeFormat
                End Get
            End Property

            ''' <summary>
            ''' Set by MountAsync from the list metadata; holds the default Date until then.
            ''' </summary>
            Public Property LastModified As Date Implements ISPListInfo.LastModified
                Get
                    Return Me._LastModified
                End Get
                Set(value As Date)
                    Me._LastModified = value
                End Set
            End Property

            Public Property Modified As String Implements ISPListInfo.Modified
                Get
                    Return Me._Modified
                End Get
                Set(value As String)
                    Me._Modified = value
                End Set
            End Property

            ''' <summary>
            ''' MountAsync sets this to the inverse of the metadata's InheritedSecurity.
            ''' </summary>
            Public Property HasUniquePermission As Boolean Implements ISPListInfo.HasUniquePermission
                Get
                    Return Me._HasUniquePermission
                End Get
                Set(value As Boolean)
                    Me._HasUniquePermission = value
                End Set
            End Property

            Public Property AllowContentTypes As Boolean Implements ISPListInfo.AllowContentTypes
                Get
                    Return Me._AllowContentTypes
                End Get
                Set(value As Boolean)
                    Me._AllowContentTypes = value
                End Set
            End Property

            ''' <summary>
            ''' Inside this class only GetPropertiesFromFieldsAsync sets this, and only to True.
            ''' </summary>
            Public Property IsRatingEnabled As Boolean Implements ISPListInfo.IsRatingEnabled
                Get
                    Return Me._IsRatingEnabled
                End Get
                Set(value As Boolean)
                    Me._IsRatingEnabled = value
                End Set
            End Property

            ''' <summary>
            ''' Shares its field with the Rating getter. GetRatingTypeAsync and
            ''' GetListAdvancedSettingsAsync also set it, falling back to None when they fail.
            ''' </summary>
            Public Property VotingExperienceType As VotingExperience Implements ISPListInfo.VotingExperienceType
                Get
                    Return Me._RatingType
                End Get
                Set(value As VotingExperience)
                    Me._RatingType = value
                End Set
            End Property

            Public Property IsEnterpriseKeyWordEnabled As Boolean Implements ISPListInfo.IsEnterpriseKeyWordEnabled
                Get
                    Return Me._IsEnterPriseKeywordsEnabled
                End Get
                Set(value As Boolean)
                    Me._IsEnterPriseKeywordsEnabled = value
                End Set
            End Property

            Public ReadOnly Property WebFullUrl As String Implements ISPListInfo.WebFullUrl
                Get
                    Return Me._webFullUrl
                End Get
            End Property

            Public ReadOnly Property ForceCheckout As Boolean Implements ISPListInfo.ForceCheckout
                Get
                    Return Me._forceCheckout
                End Get
            End Property

            ''' <summary>
            ''' A visibility of 0 reads as False, and any other value, such as 1 or 2, reads as
            ''' True.
            ''' </summary>
            Public ReadOnly Property DraftVersionVisibility As Boolean Implements ISPListInfo.DraftVersionVisibility
                Get
                    Return Me._draftVersionVisibility <> 0
                End Get
            End Property

            Public ReadOnly Property ContentTypesEnabled As Boolean Implements ISPListInfo.ContentTypesEnabled
                Get
                    Return Me._contentTypesEnabled
                End Get
            End Property

            Public ReadOnly Property MajorVersionLimit As Integer Implements ISPListInfo.MajorVersionLimit
                Get
                    Return Me._majorVersionLimit
                End Get
            End Property

            Public ReadOnly Property MajorWithMinorVersionsLimit As Integer Implements ISPListInfo.MajorWithMinorVersionsLimit
                Get
                    Return Me._majorWithMinorVersionsLimit
                End Get
            End Property

            Public ReadOnly Property ExcludeFromOfflineClient As Boolean Implements ISPListInfo.ExcludeFromOfflineClient
                Get
                    Return Me._excludeFromOfflineClient
                End Get
            End Property

            ''' <summary>
            ''' Pages through the items under folderRelativeUrl: each call hands back the position
            ''' returned by the one before, and the loop ends when that position is blank. The first
            ''' call gets the position of a new SPItemTraversalResult. The loop does not test
            ''' cancelToken itself, so stopping on cancellation is left to TraverseListItemsByQuery.
            ''' </summary>
            Public Async Function EnumerateItemsAsync(ByVal folderRelativeUrl As String, ByVal traversor As Func(Of SPListItemInfo, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.EnumerateItemsAsync
                Dim spList As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Dim itemCollectionPosition = New SPItemTraversalResult()
                Do
                    itemCollectionPosition = Await spList.TraverseListItemsByQuery(Me, folderRelativeUrl, itemCollectionPosition.ItemCollectionPosition, traversor, cancelToken)
                Loop While Not String.IsNullOrWhiteSpace(itemCollectionPosition.ItemCollectionPosition)
            End Function

            ''' <summary>
            ''' Pages the way EnumerateItemsAsync does but with no folder, and the loop also stops
            ''' between pages once cancellation is requested, leaving later pages unread.
            ''' </summary>
            Public Async Function TraverseItemsSequentiallyAsync(ByVal traversor As Func(Of SPListItemInfo, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.TraverseItemsSequentiallyAsync
                Dim spList As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Dim itemCollectionPosition = New SPItemTraversalResult()
                Do
                    itemCollectionPosition = Await spList.TraverseListItems(Me, itemCollectionPosition.ItemCollectionPosition, traversor, cancelToken)
                Loop While Not String.IsNullOrWhiteSpace(itemCollectionPosition.ItemCollectionPosition) AndAlso Not cancelToken.IsCancellationRequested
            End Function

            Public Async Function GetListItemRoleAssignmentsAsync(ByVal itemId As Integer, ByVal traversor As Func(Of Microsoft.SharePoint.Client.RoleAssignment, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetListItemRoleAssignmentsAsync
            End Function

            ''' <summary>
            ''' Reads item permissions only for SharePoint2007 sources; other versions return
            ''' without calling traversor. Assignments are passed on only when the item has unique
            ''' role assignments, one at a time, each awaited before the next, and cancelToken is
            ''' not consulted.
            ''' </summary>
            Public Async Function GetListItemRoleAssignmentsAsync(ByVal itemUrl As String, ByVal traversor As Func(Of XPlicaListManagement12.RoleAssignment, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetListItemRoleAssignmentsAsync
                If Me._context.VersionFamily = SPVersionFamily.SharePoint2007 Then
                    Dim sPWebManagerAsync As SoapServices.XPlicaServiceHandler = New SoapServices.XPlicaServiceHandler(Me._context)
                    Dim result As SoapServices.XPlicaServiceHandler.SPItemSecurity = Await sPWebManagerAsync.GetAssociatedPermissionForItem(Me, itemUrl)
                    If (result IsNot Nothing) Then
                        If (result.HasUniqueRoleAssignment) Then
                            Dim roleAssignments As XPlicaListManagement12.RoleAssignment() = result.RoleAssignments
                            For num As Integer = 0 To roleAssignments.Length - 1
                                Dim XPlicaListManagement12RoleAssignment As XPlicaListManagement12.RoleAssignment = roleAssignments(num)
                                Await traversor.Invoke(XPlicaListManagement12RoleAssignment)
                            Next
                        End If
                    End If
                End If
            End Function

            Public Async Function GetListRoleAssignmentsUsingCsomAsync(ByVal traversor As Func(Of Microsoft.SharePoint.Client.RoleAssignment, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetListRoleAssignmentsUsingCsomAsync
                ' Each assignment is passed on with its member and role definition bindings loaded;
                ' cancellation stops the walk between assignments.
                Using clientContext As ClientContext = _context.CreateClientContextAsync(Me.ParentWeb.Url)
                    ' Include brings each assignment's Member and RoleDefinitionBindings in the
                    ' same request, so traversor can read them without another round trip.
                    Dim assignments As RoleAssignmentCollection = clientContext.Web.Lists.GetById(Me.Id).RoleAssignments
                    clientContext.Load(assignments, Function(all) all.Include(Function(r) r.Member, Function(r) r.RoleDefinitionBindings))
                    ' ExecuteQuery blocks, so it runs on a thread-pool thread; the client context
                    ' lives only for the length of this walk.
                    Await Task.Run(Sub() clientContext.ExecuteQuery())
                    For Each assignment As Microsoft.SharePoint.Client.RoleAssignment In assignments
                        If cancelToken.IsCancellationRequested Then Exit For
                        Await traversor(assignment)
                    Next
                End Using
            End Function
            ''' <summary>
            ''' Only SharePoint2007 sources are read through the agent; other versions, and a
            ''' Nothing result, finish without calling traversor.
            ''' </summary>
            Public Async Function GetListRoleAssignmentsUsingAgentAsync(ByVal traversor As Func(Of XPlicaListManagement12.RoleAssignment, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetListRoleAssignmentsUsingAgentAsync
                If Me._context.VersionFamily = SPVersionFamily.SharePoint2007 Then
                    Dim spWebManager As SoapServices.XPlicaServiceHandler = New SoapServices.XPlicaServiceHandler(Me._context)
                    Dim result() As XPlicaListManagement12.RoleAssignment = Await spWebManager.GetAssociatedPermissionForList(Me)
                    If (result IsNot Nothing) Then
                        For Each XPlicaListManagement12RoleAssignment As XPlicaListManagement12.RoleAssignment In result
                            Await traversor.Invoke(XPlicaListManagement12RoleAssignment)
                        Next
                    End If
                End If
            End Function

            ''' <summary>
            ''' Fetches the first item's XML, takes its hx.ebg attribute and splits that into lines,
            ''' then matches each visible list field to a line. Empty XML or a missing attribute
            ''' gives an empty dictionary. The schema is loaded into _fields here if that has not
            ''' happened yet, without any traversor.
            ''' </summary>
            Public Async Function GetItemPropertiesAsync(ByVal itemId As String, ByVal folderUrl As String) As Task(Of Dictionary(Of String, String)) Implements ISPListInfo.GetItemPropertiesAsync
                Dim itemProperties As String = Await New SoapServices.SoapListService(Me.Context).GetFirstItemXml(Me, itemId, folderUrl)
                Dim fieldsWithName As Dictionary(Of String, String) = New Dictionary(Of String, String)
                If (String.IsNullOrEmpty(itemProperties)) Then
                    Return fieldsWithName
                End If
                ' XElement.Parse throws on malformed XML, and that exception reaches the caller.
                Dim fieldNames As XElement = XElement.Parse(itemProperties)
                If (fieldNames.Attribute(hx.ebg) Is Nothing) Then
                    Return fieldsWithName
                End If
                Dim allFields As String = fieldNames.Attribute(hx.ebg).Value
                ' The schema is loaded only when _fields is Nothing; a list already in place, even
                ' an empty one, is reused.
                If (Me._fields Is Nothing OrElse Me._fields.Count < 0) Then
                    Dim spListManager As SoapServices.SoapListService = New SoapServices.SoapListService(Me._context)
                    Dim xmlNode As XmlNode = Await spListManager.GetListSchema(Me.ParentWeb, Me.Id.ToString())
                    Dim fieldsNode As XmlElement = xmlNode(hx.Щ)
                    Me._fields = New List(Of ISPFieldInfo)()
                    For Each xmlChildNode As XmlElement In fieldsNode.ChildNodes
                        Dim sPFieldInfo = New SPFieldInfo(Me.Context, xmlChildNode)
                        Me._fields.Add(sPFieldInfo)
                    Next

                End If
                ' Split on Environment.NewLine, so text using a different line break stays one
                ' line; empty entries are dropped.
                Dim fieldNameValuePairs As String() = allFields.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                For Each fieldInfo As ISPFieldInfo In Me._fields
                    If (fieldInfo.Hidden) Then
                        Continue For
                    End If
                    ' The search token is hx.ebj for a field whose DisplayName equals hx.я, and
                    ' otherwise the decoded internal name followed by hx.dso. DecodeName turns
                    ' escapes back into characters, so My_x0020_Field searches for My Field. IIf
                    ' evaluates both branches, so DecodeName runs for every field. Contains is a
                    ' substring test, and the first line containing the token is used.
                    Dim fieldNameValue = From pair In fieldNameValuePairs Where pair.Contains(CType(IIf(fieldInfo.DisplayName = hx.я, hx.ebj, System.Xml.XmlConvert.DecodeName(fieldInfo.InternalName) & hx.dso), String))
                    If (fieldNameValue.Count > 0) Then
                        ' For the hx.cxq and hx.cxr kinds, the line is split on #. Each piece that
                        ' contains hx.cwc but not hx.ebh contributes its text before the first |,
                        ' joined through the hx.ebi format. Leading and trailing semicolons are
                        ' then trimmed, and hx.dso is replaced by hx.cwc.
                        If (fieldInfo.FieldTypeKind = hx.cxq OrElse fieldInfo.FieldTypeKind = hx.cxr) Then
                            Dim multipleValues As String = String.Empty
                            For Each value As String In fieldNameValue.FirstOrDefault().Split("#"c)
                                If ((Not value.Contains(hx.ebh)) AndAlso value.Contains(hx.cwc)) Then
                                    multipleValues = String.Format(hx.ebi, multipleValues, value.Split("|"c).FirstOrDefault())
                                End If
                            Next
                            multipleValues = multipleValues.Trim(";"c)
                            If multipleValues.Contains(hx.dso) Then multipleValues = multipleValues.Replace(hx.dso, hx.cwc)
                            ' Dictionary.Add throws ArgumentException when two visible fields
                            ' share a DisplayName, here and below, and nothing in this method
                            ' catches it.
                            fieldsWithName.Add(fieldInfo.DisplayName, multipleValues)
                        Else
                            ' Other kinds keep the text after the last |: the line a|b|c gives c,
                            ' and a line without | is kept whole.
                            fieldsWithName.Add(fieldInfo.DisplayName, fieldNameValue.FirstOrDefault().Split("|"c).LastOrDefault())
                        End If
                    End If
                Next
                Return fieldsWithName
            End Function

            ''' <summary>
            ''' The first call loads the schema and builds one SPFieldInfo for each child of its
            ''' hx.Щ element, passing each to traversor as it goes. Later calls replay the cached
            ''' fields without a request. cancelToken is not consulted on either path.
            ''' </summary>
            Public Async Function GetFieldsAsync(ByVal traversor As Func(Of ISPFieldInfo, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetFieldsAsync
                If (Me._fields Is Nothing OrElse Me._fields.Count < 0) Then
                    Dim spListManager As SoapServices.SoapListService = New SoapServices.SoapListService(Me._context)
                    Dim xmlNode As XmlNode = Await spListManager.GetListSchema(Me.ParentWeb, Me.Id.ToString())
                    Dim fieldsNode As XmlElement = xmlNode(hx.Щ)
                    Me._fields = New List(Of ISPFieldInfo)()
                    ' The loop variable is typed XmlElement, so a non-element child, such as a
                    ' comment, throws InvalidCastException.
                    For Each xmlChildNode As XmlElement In fieldsNode.ChildNodes
                        Dim sPFieldInfo = New SPFieldInfo(Me.Context, xmlChildNode)
                        Me._fields.Add(sPFieldInfo)
                        ' Each field is added to the cache before traversor is awaited for it.
                        Await traversor.Invoke(sPFieldInfo)
                    Next
                Else
                    For Each field As ISPFieldInfo In Me._fields
                        Await traversor.Invoke(field)
                    Next
                End If
            End Function

            ''' <summary>
            ''' Views are streamed to traversor by TraverseViews on a new SoapListService.
            ''' </summary>
            Public Async Function GetViewsAsync(ByVal traversor As Func(Of SPViewInfo, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetViewsAsync
                Dim spListManager As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Await spListManager.TraverseViews(Me, traversor, cancelToken)
            End Function

            Public Async Function GetViewAsync(ByVal viewId As String) As Task Implements ISPListInfo.GetViewAsync
                Dim sPListManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Dim result = Await sPListManagerAsync.GetView(Me, viewId)
            End Function

            ''' <summary>
            ''' Builds the collection without a request; SetLoader hands it the context and this
            ''' list.
            ''' </summary>
            Public Function GetViews() As SPViewCollection Implements ISPListInfo.GetViews
                Dim views As New SPViewCollection(Me.Url, Me.Id)
                views.SetLoader(Me.Context, Me)
                Return views
            End Function

            Public Function GetFolders() As SPFolderCollection Implements ISPListInfo.GetFolders
                Return New SPFolderCollection(Me.Context, Me)
            End Function

            ''' <summary>
            ''' Cache behind ContentTypes; stays Nothing until a read completes.
            ''' </summary>
            Private _contentTypes As List(Of ISPContentTypeInfo)

            ''' <summary>The column whose site column the list's replication is creating.</summary>
            Public Property OwnerField As ISPFieldInfo Implements ISPListInfo.OwnerField

            ''' <summary>The list's content types, read once when first asked for.</summary>
            Public ReadOnly Property ContentTypes As List(Of ISPContentTypeInfo) Implements ISPListInfo.ContentTypes
                Get
                    ' The first read blocks the calling thread until every content type has been
                    ' traversed. Task.Run starts the traversal on the thread pool so its awaits do
                    ' not need the blocked caller's synchronization context, and
                    ' GetAwaiter().GetResult() rethrows the original exception rather than an
                    ' AggregateException. The list is stored only after traversal finishes, so a
                    ' failed read leaves the cache Nothing and the next read tries again.
                    If _contentTypes Is Nothing Then
                        Dim read As New List(Of ISPContentTypeInfo)
                        Task.Run(Function() GetListContentTypesAsync(Function(contentType)
                                                                         read.Add(contentType)
                                                                         Return Task.CompletedTask
                                                                     End Function, System.Threading.CancellationToken.None)).GetAwaiter().GetResult()
                        _contentTypes = read
                    End If
                    Return _contentTypes
                End Get
            End Property

            Public Async Function GetListContentTypesAsync(ByVal traversor As Func(Of ISPContentTypeInfo, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetListContentTypesAsync
                Dim sPListManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Await sPListManagerAsync.TraverseContentTypes(Me, traversor, cancelToken)
            End Function

            ''' <summary>
            ''' When the first traversal reports False, a trace line is written and the traversal
            ''' runs once more; the method ends after the second attempt whatever it returns.
            ''' Exceptions are written as a log line and not rethrown, so the caller sees a
            ''' completed task whether or not versions were read.
            ''' </summary>
            Public Async Function GetVersionsAsync(ByVal itemRelativeUrl As String, ByVal traversor As Func(Of SPListItemVersionInfo, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetVersionsAsync
                Dim sPListItemManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Try

                    Dim result As Boolean = Await sPListItemManagerAsync.TraverseItemVersions(Me, itemRelativeUrl, traversor, cancelToken)
                    If result Then Return
                    Logging.LogService.Trace(Sub() Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty, hx.ebb, hx.ebe, New String() {itemRelativeUrl, hx.ebf}))
                    result = Await sPListItemManagerAsync.TraverseItemVersions(Me, itemRelativeUrl, traversor, cancelToken)
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty, hx.ebb, hx.ebe, New String() {itemRelativeUrl, exception.Message})
                End Try
            End Function

            ''' <summary>
            ''' Must run after construction for the later-filled values to be set. First the list
            ''' metadata supplies LastModified and HasUniquePermission. Then the stored XML supplies
            ''' the rating and keyword flags. The advanced settings come last and can change
            ''' EnableFolderCreation, AllowContentTypes and VotingExperienceType. A failure in
            ''' GetListMetadata reaches the caller before any value is set, while the other two
            ''' steps log their own errors.
            ''' </summary>
            Public Async Function MountAsync() As Task Implements ISPListInfo.MountAsync
                Dim spListMetadata = Await New SoapServices.SoapListService(Me._context).GetListMetadata(Me.ParentWeb, Me.Id.ToString())
                Me.LastModified = spListMetadata.LastModified
                ' IIf returns Object, which is converted back to Boolean here: an
                ' InheritedSecurity of True gives False, and False gives True.
                Me.HasUniquePermission = IIf(spListMetadata.InheritedSecurity, False, True)
                ' Called without Await because it is a plain synchronous function; its Boolean
                ' result is not used.
                GetPropertiesFromFieldsAsync(Me._xmlList)

                Await Me.GetListAdvancedSettingsAsync(Me.Id.ToString())
            End Function

            ''' <summary>
            ''' Posts an empty body to the URL formed from hx.eaw with the parent web URL and
            ''' listId, and reads the reply as an XML fragment, which allows several top-level
            ''' elements. Returns True at the first element named hx.cps, ignoring case, whose
            ''' hx.eax attribute equals hx.ctt. A failed status, no such element or any error gives
            ''' False, and errors are logged.
            ''' </summary>
            Public Async Function GetAllowContentTypePropertyAsync(listId As String) As Task(Of Boolean)
                Try
                    Dim url As String = String.Format(hx.eaw, Me.ParentWeb.Url, listId)
                    Dim requestContent = New StringContent(String.Empty)
                    Using response = Await _context.PostAsync(url, requestContent)
                        If response.IsSuccessStatusCode Then
                            Using _sreamReader = Await response.Content.ReadAsStreamAsync()

                                Dim xmlReaderSettings = New XmlReaderSettings()
                                Dim reader As XmlReader = Nothing
                                xmlReaderSettings.ConformanceLevel = ConformanceLevel.Fragment

                                reader = XmlReader.Create(_sreamReader, xmlReaderSettings)
                                reader.MoveToElement()
                                While reader.Read()
                                    If (reader.NodeType = XmlNodeType.Element) Then
                                        If (String.Equals(hx.cps, reader.Name, StringComparison.InvariantCultureIgnoreCase)) Then
                                            Dim ad As String = reader.GetAttribute(hx.eax)
                                            If (Not String.IsNullOrEmpty(ad) AndAlso String.Equals(hx.ctt, ad, StringComparison.InvariantCultureIgnoreCase)) Then
                                                Return True
                                            End If
                                        End If
                                    End If
                                End While
                            End Using
                        End If
                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.ebb, hx.ebd, New String() {exception.Message})
                End Try
                Return False
            End Function
            ''' <summary>
            ''' Sends the same request as GetAllowContentTypePropertyAsync; its effect is on
            ''' VotingExperienceType, and the value returned is always False. A ratings node found
            ''' by hx.eaz wins over a likes node found by hx.eba, and neither gives None. A failed
            ''' status leaves the type unchanged, while an exception sets None.
            ''' </summary>
            Public Async Function GetRatingTypeAsync(listId As String) As Task(Of Boolean)
                Try
                    Dim getUrl As String = String.Format(hx.eaw, Me.ParentWeb.Url, listId)
                    Dim requestContent = New StringContent(String.Empty)
                    Using response As HttpResponseMessage = Await _context.PostAsync(getUrl, requestContent)
                        If response.IsSuccessStatusCode Then
                            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                                Dim readerSettings As XmlReaderSettings = New XmlReaderSettings()
                                ' DTDs are ignored and no resolver is set, so the reader does not
                                ' resolve external resources named in the reply.
                                readerSettings.DtdProcessing = DtdProcessing.Ignore
                                readerSettings.XmlResolver = Nothing
                                Dim xdoc As XPath.XPathDocument = New XPath.XPathDocument(XmlReader.Create(stream, readerSettings))
                                Dim xnav As XPath.XPathNavigator = xdoc.CreateNavigator()
                                Dim ratingNodes As XPath.XPathNavigator = xnav.SelectSingleNode(hx.eaz)
                                Dim nodes1 As XPath.XPathNavigator = xnav.SelectSingleNode(hx.eba)
                                If (IsNothing(ratingNodes) = False) Then
                                    Me.VotingExperienceType = VotingExperience.Ratings
                                ElseIf (IsNothing(nodes1) = False) Then
                                    Me.VotingExperienceType = VotingExperience.Likes
                                ElseIf (IsNothing(ratingNodes) = True AndAlso IsNothing(nodes1) = True) Then
                                    Me.VotingExperienceType = VotingExperience.None
                                End If
                            End Using
                        End If
                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.ebb, hx.ebd, New String() {exception.Message})
                    Me.VotingExperienceType = VotingExperience.None
                End Try
                Return False
            End Function

            ''' <summary>
            ''' Reads the same settings reply as the two functions above and applies three results
            ''' from it. The hx.fqk node must be present: without it GetAttribute is called on
            ''' Nothing, the handler logs the error, and of the three only VotingExperienceType
            ''' changes, to None.
            ''' </summary>
            Public Async Function GetListAdvancedSettingsAsync(listId As String) As Task
                Try
                    Dim getUrl As String = String.Format(hx.eaw, Me.ParentWeb.Url, listId)
                    Dim requestContent = New StringContent(String.Empty)


                    Using response As HttpResponseMessage = Await _context.PostAsync(getUrl, requestContent)
                        If (response.IsSuccessStatusCode) Then
                            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                                Dim readerSettings As XmlReaderSettings = New XmlReaderSettings()
                                readerSettings.DtdProcessing = DtdProcessing.Ignore
                                readerSettings.XmlResolver = Nothing
                                Dim xpathDoc As XPath.XPathDocument = New XPath.XPathDocument(XmlReader.Create(stream, readerSettings))
                                Dim xnav As XPath.XPathNavigator = xpathDoc.CreateNavigator()
                                Dim node As XPath.XPathNavigator = xnav.SelectSingleNode(hx.fqk)
                                ' XPathNavigator.GetAttribute returns empty text for an absent
                                ' attribute, so Trim works, and AllowContentTypes then becomes
                                ' False.
                                Dim st As String = node.GetAttribute(hx.eax, String.Empty)
                                Me.AllowContentTypes = String.Equals(hx.ctt, st.Trim(), StringComparison.InvariantCultureIgnoreCase)
                                ' A blank or absent hx.eay attribute turns folder creation on.
                                ' Otherwise it is on only when the value equals hx.ctt, ignoring
                                ' case and surrounding spaces. Either way the constructor's value
                                ' is replaced.
                                Dim folderCreateinSubLocation As String = node.GetAttribute(hx.eay, String.Empty)
                                If (String.IsNullOrWhiteSpace(folderCreateinSubLocation)) Then
                                    Me._enableFolderCreation = True
                                Else
                                    Me._enableFolderCreation = String.Equals(hx.ctt, folderCreateinSubLocation.Trim(), StringComparison.InvariantCultureIgnoreCase)
                                End If

                                ' Uses the same precedence as GetRatingTypeAsync: ratings over
                                ' likes, and None when neither is found.
                                Dim ratingNodes As XPath.XPathNavigator = xnav.SelectSingleNode(hx.eaz)
                                Dim nodes1 As XPath.XPathNavigator = xnav.SelectSingleNode(hx.eba)
                                If (IsNothing(ratingNodes) = False) Then
                                    Me.VotingExperienceType = VotingExperience.Ratings
                                ElseIf (IsNothing(nodes1) = False) Then
                                    Me.VotingExperienceType = VotingExperience.Likes
                                ElseIf (IsNothing(ratingNodes) = True AndAlso IsNothing(nodes1) = True) Then
                                    Me.VotingExperienceType = VotingExperience.None
                                End If
                            End Using
                        End If
                    End Using
                Catch exception As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, hx.ebb, hx.ebc, New String() {exception.Message})
                    Me.VotingExperienceType = VotingExperience.None
                End Try

            End Function

            ''' <summary>
            ''' Runs the attachment traversal, and runs it once more if the first attempt reports
            ''' False. The second result is not checked, nothing is logged, and exceptions reach the
            ''' caller.
            ''' </summary>
            Public Async Function GetAttachmentAsync(ItemId As String, traversor As Func(Of String, Task), ByVal cancelToken As System.Threading.CancellationToken) As Task Implements ISPListInfo.GetAttachmentAsync
                Dim spListManagerAsync As SoapServices.SoapListService = New SoapServices.SoapListService(Me.Context)
                Dim result As Boolean = Await spListManagerAsync.TraverseItemAttachments(Me, ItemId, traversor, cancelToken)
                If result Then Return
                result = Await spListManagerAsync.TraverseItemAttachments(Me, ItemId, traversor, cancelToken)
            End Function
        End Class
    End Class
End Namespace
