' Collects the versions of one SPFile and turns per-field version history into display-ready
' property values for each collected version. The request machinery reads the file's location
' through the interface properties and feeds results to OnCollect, which adds SPFileVersion
' objects to the inner list. The Populate methods fetch per-field histories over SOAP and append
' them as MetadataVersions records to the shared _mdVersions list through ProcessRpcface, then
' rewrite the Properties hashtables of the file and its versions. PopulateFieldVersionParallel is
' the only method that creates _mdVersions, so it must run before any other ProcessRpcface caller
' can record anything and before PopulateVersionMetadata matches records to versions by date
' through GetFieldValueEx.
Imports System.Collections.Generic
Imports System.Xml
Imports System.IO
Imports System.ComponentModel
Imports Pelvera.DocKIT.Utilities.Text
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports System.Collections.Concurrent
Imports System.Linq
Imports System.Threading.Tasks
Imports System.Collections
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
  ''' <summary>
  ''' Represents a collection of <see cref="SPFileVersion"></see>s.
  ''' </summary>
  Public Class SPFileVersionCollection
    Inherits CollectionBase
    Implements RequestManagement.IVersionCollectRequest
    Implements IDisposable

    ''' <summary>
    ''' Set by Dispose(Boolean); nothing else in this class reads it.
    ''' </summary>
    Dim disposed As Boolean
    ''' <summary>
    ''' The file whose versions are collected; every URL, list, locale, time zone and user lookup
    ''' below is reached through it.
    ''' </summary>
    Dim _file As SPFile
    Dim _dataloaded As Boolean = True
    ''' <summary>
    ''' Flat list of per-field, per-history-entry records. It stays Nothing until
    ''' PopulateFieldVersionParallel creates it, and both ProcessRpcface overloads return without
    ''' recording anything while it is Nothing.
    ''' </summary>
    Dim _mdVersions As List(Of MetadataVersions)
    ''' <summary>
    ''' Internal names of fields whose history entry count differs from the collected version count
    ''' plus one. GetFieldValueEx resolves these fields separately instead of taking them from the
    ''' matched version group.
    ''' </summary>
    Dim _changedfields As New List(Of String)
    ''' <summary>
    ''' Serializes ProcessRpcface calls made from the parallel loop, because that method appends to
    ''' _mdVersions and _changedfields and reads Me.Count, none of which are guarded otherwise.
    ''' </summary>
    Dim lockforhash As New Object
    ''' <summary>
    ''' Friend constructor; the collection starts empty and is filled only through OnCollect.
    ''' </summary>
    Friend Sub New(ByVal file As SPFile)
      _file = file
    End Sub

    ''' <summary>
    ''' Gets the specified <see cref="SPFileVersion"></see> from the collection.
    ''' </summary>
    '''<param name="index">Index</param>
    Default Public ReadOnly Property Item(ByVal index As Integer) As SPFileVersion
      Get
        ' Casts the ArrayList entry back to SPFileVersion; an index outside 0 to Count - 1 raises
        ' the ArrayList's ArgumentOutOfRangeException.
        Return CType(Me.InnerList.Item(index), SPFileVersion)
      End Get
    End Property

    ''' <summary>
    ''' Accepts one collected version result in either of two shapes: an XML version node with its
    ''' properties, or a prebuilt file version object when no node is present.
    ''' </summary>
    Public Function OnCollect(ByVal result As Pelvera.DocKIT.Utilities.RequestManagement.RequestResult) As Task Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.OnCollect
      ' The cast runs before the Try, so a result of any other type raises InvalidCastException to
      ' the caller instead of being logged.
      Dim versionresult As VersionRequestResult = CType(result, VersionRequestResult)
      Try
        If versionresult.VersionNode IsNot Nothing Then
          If versionresult.VersionNode.HasAttribute(DockitResources.version_Version_Column) Then
            ' A node without the version attribute is ignored, as is a node whose version value
            ' begins with the version_Default prefix; only the remaining nodes become
            ' SPFileVersion entries.
            If Not versionresult.VersionNode.Attributes.Item(DockitResources.version_Version_Column).Value.StartsWith(DockitResources.version_Default) Then
              Me.InnerList.Add(New SPFileVersion(versionresult.VersionNode, versionresult.Properties, _file))
            End If
          End If
        Else
          Me.InnerList.Add(New SPFileVersion(versionresult.FileVersion, _file))
        End If
      Catch ex As Exception
        ' Any failure while building the version is logged and that version is simply not added;
        ' nothing is rethrown.
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.Summary_VersionCollection_For_All_Listitems, New String() {ex.Message})
      End Try
    End Function
    Public ReadOnly Property FileUrl As String Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.FileUrl
      Get
        ' The Uri constructor throws UriFormatException when AbsoluteUrl is not an absolute URI,
        ' so this property requires an absolute file URL.
        Dim serveruri As New Uri(_file.AbsoluteUrl)
        Return _file.AbsoluteUrl.Substring(serveruri.GetLeftPart(UriPartial.Authority).Length)
      End Get
    End Property

    Public ReadOnly Property FolderUrl As String Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.FolderUrl
      Get
        Return _file.ContainingList.AbsoluteUrl
      End Get
    End Property

    Public ReadOnly Property ItemID As Integer Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.ItemID
      Get
        Return _file.ID
      End Get
    End Property

    Public ReadOnly Property ListTemplate As Integer Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.ListTemplate
      Get
        Return _file.ContainingList.ServerTemplate
      End Get
    End Property

    Public ReadOnly Property RelativeUrl As String Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.RelativeUrl
      Get
        Return _file.Url
      End Get
    End Property

    Public ReadOnly Property ServerRelativeUrl As String Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.ServerRelativeUrl
      Get
        ' The parent web's Version.Family chooses the source: any value above zero reads
        ' OriginalServerRelativeUrl, zero or below reads ServerRelativeUrl.
        If (_file.ContainingList.ParentWeb.Version.Family > 0) Then
          Return _file.ContainingList.OriginalServerRelativeUrl
        Else
          Return _file.ContainingList.ServerRelativeUrl
        End If
      End Get
    End Property

    Public ReadOnly Property ListGuid As Guid Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.ListGuid
      Get
        Return _file.ContainingList.ID
      End Get
    End Property

    Public ReadOnly Property Url As String Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.Url
      Get
        Return _file.ParentWeb.Url
      End Get
    End Property

    ''' <summary>
    ''' Appends one MetadataVersions record per child element of xNode, with a position that counts
    ''' down from the child count, so with three children the first gets 3 and the last gets 1. For
    ''' fields other than XFile_Modified the attribute is read as a date in the list locale and
    ''' shifted by the list's TimeZone minutes; for XFile_Modified the file's creation time is used
    ''' instead.
    ''' </summary>
    Private Sub ProcessRpcface(ByVal fieldname As String, ByVal xNode As XmlElement)
      If xNode Is Nothing Then Return
      If _mdVersions Is Nothing Then Return
      Dim ModifiedDate As DateTime = Date.Now
      Dim fieldvalue As String = String.Empty
      ' Starts at the number of children and is decremented in Finally, so it serves as the
      ' position recorded with each child.
      Dim fieldcount As Integer = xNode.ChildNodes.Count
      ' Each child is cast to XmlElement by the loop itself, outside the Try, so xNode must
      ' contain only element children; a text or comment node would throw out of this method.
      For Each xnnode As XmlElement In xNode.ChildNodes
        Try
          ModifiedDate = RpcRequestManager.GetDateObject(xnnode.Attributes(DockitResources.version_MODIFIED).Value, New System.Globalization.CultureInfo(_file.ContainingList.Locale))
          ' IIf evaluates both branches, and Value is a String, so the DBNull test never picks the
          ' empty string; a missing attribute makes Attributes(fieldname) Nothing, which throws
          ' here and is handled by the Catch.
          fieldvalue = CStr(IIf(xnnode.Attributes(fieldname).Value IsNot DBNull.Value, xnnode.Attributes(fieldname).Value, ""))
          If Not String.Equals(fieldname, DockitResources.XFile_Modified, StringComparison.InvariantCultureIgnoreCase) Then
            Dim modified As DateTime = DateTime.MinValue
            ' When parsing fails, modified stays DateTime.MinValue, so an unparseable value is
            ' recorded as MinValue shifted by the offset rather than as an empty string.
            DateTime.TryParse(fieldvalue, New Globalization.CultureInfo(_file.ContainingList.Locale),
                                  Globalization.DateTimeStyles.None, modified)
            ' Adds the list's TimeZone value in minutes before formatting in the list locale; for
            ' example 10:00 with a TimeZone of 120 is recorded as 12:00.
            fieldvalue = modified.AddMinutes(_file.ContainingList.TimeZone).ToString(New Globalization.CultureInfo(_file.ContainingList.Locale).DateTimeFormat)
          Else
            fieldvalue = _file.TimeCreated.ToString(New Globalization.CultureInfo(_file.ContainingList.Locale).DateTimeFormat)
          End If

          ' Leaving through Continue For still runs Finally, so each child produces exactly one
          ' record whether its conversion succeeded or not.
          Continue For
        Catch ex As Exception
          LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.ProcessRpcface, New String() {ex.Message})
          ' A failed child is stamped with the current UTC time rather than its own modified time,
          ' and fieldvalue keeps what it held before: the empty string on the first child or the
          ' previous child's value afterwards.
          ModifiedDate = DateTime.UtcNow
        Finally
          ' Runs on success and on failure, which keeps the record count equal to the child count
          ' and the positions contiguous.
          _mdVersions.Add(New MetadataVersions(fieldname, fieldvalue, fieldcount, ModifiedDate))
          fieldcount -= 1
        End Try
      Next
    End Sub
    ''' <summary>
    ''' Field-aware variant used by the parallel loop: it picks the attribute according to the field
    ''' name, converts the raw value by field type, maps approval status text through the list's
    ''' moderation table and records alias entries for a few fields. It also flags fields whose
    ''' history length disagrees with the collected versions.
    ''' </summary>
    Private Sub ProcessRpcface(ByVal fieldname As String, ByVal xNode As XmlElement, ByVal field As SPField)
      If xNode Is Nothing Then Return
      If _mdVersions Is Nothing Then Return
      Dim ModifiedDate As DateTime = Date.Now
      Dim fieldvalue As String = Nothing
      Dim untouchedvalue As String
      Dim fieldCount As Integer = xNode.ChildNodes.Count
      ' Collected versions plus one. Example: with 4 versions in the collection verCount is 5, so
      ' a field whose history holds 3 entries is added to _changedfields.
      Dim verCount As Integer = Me.Count + 1
      ' The name is checked before adding, so each field appears in _changedfields at most once
      ' across all calls.
      If fieldCount <> verCount AndAlso Not _changedfields.Contains(RpcText.GetRpcInternalName(fieldname)) Then
        _changedfields.Add(RpcText.GetRpcInternalName(fieldname))
      End If
      For Each xnnode As XmlElement In xNode.ChildNodes
        Try
          ModifiedDate = RpcRequestManager.GetDateObject(xnnode.Attributes(DockitResources.version_MODIFIED).Value, New System.Globalization.CultureInfo(_file.ContainingList.Locale))
          ' Multi-line text reads the Snapshot attribute and enhanced rich text reads the
          ' EncodedFormula attribute; every other field reads the attribute named after the field.
          If String.Equals(fieldname, DockitResources.version_MultipleLineOfText, StringComparison.InvariantCultureIgnoreCase) Then
            fieldvalue = CStr(IIf(xnnode.Attributes(DockitResources.version_Snapshot).Value IsNot DBNull.Value, xnnode.Attributes(DockitResources.version_Snapshot).Value, ""))
          ElseIf String.Equals(fieldname, DockitResources.version_Enhanced_RichText, StringComparison.InvariantCultureIgnoreCase) Then
            fieldvalue = CStr(IIf(xnnode.Attributes(DockitResources.Enhanced_Rich_Text_EncodedFormula).Value IsNot DBNull.Value, xnnode.Attributes(DockitResources.Enhanced_Rich_Text_EncodedFormula).Value, ""))
          Else

            fieldvalue = CStr(IIf(xnnode.Attributes(fieldname).Value IsNot DBNull.Value, xnnode.Attributes(fieldname).Value, ""))
          End If

          ' Kept so that each type branch below starts from the raw attribute text rather than
          ' from a partly converted value.
          untouchedvalue = fieldvalue
          Select Case field.Type
            ' Boolean values are deliberately left as read; no conversion happens in this method.
            Case DockitResources.Boolean_Type
            Case DockitResources.DateTime_Type
              fieldvalue = SPFile.TrimTaggedID(untouchedvalue)

              ' Date-only fields are parsed in the list locale, moved back by TimeZone minus 60
              ' minutes and printed with the short date pattern. Example: a TimeZone of 180 gives
              ' AddMinutes(-120), so 01:30 becomes 23:30 of the day before and the printed date
              ' changes.
              If String.Equals(field.Format, DockitResources.DateOnly, StringComparison.InvariantCultureIgnoreCase) Then
                Dim culture As New System.Globalization.CultureInfo(_file.ContainingList.Locale, False)
                Dim dt As DateTime = RpcRequestManager.GetDateObject(fieldvalue, culture)
                dt = dt.AddMinutes(-(_file.ContainingList.TimeZone - 60))
                fieldvalue = dt.ToString(culture.DateTimeFormat.ShortDatePattern)
              Else
                ' Fields with a time part are parsed and printed in the full list locale format
                ' with no offset applied.
                Dim culture As New System.Globalization.CultureInfo(_file.ContainingList.Locale, False)
                Dim dt As DateTime = RpcRequestManager.GetDateObject(fieldvalue, culture)
                fieldvalue = dt.ToString(culture.DateTimeFormat)
              End If
            Case DockitResources.Rating_Type, DockitResources.AverageRating_Type
              fieldvalue = SPFile.TrimTaggedID(untouchedvalue)
            ' For this type the field's ResultType decides: date results are formatted like date
            ' fields above, including the date-only offset; any other result type keeps the
            ' trimmed value.
            Case DockitResources.Metadata_Navigation_Type
              fieldvalue = SPFile.TrimTaggedID(untouchedvalue)
              Select Case field.ResultType
                Case DockitResources.DateTime_Type
                  Dim culture As New System.Globalization.CultureInfo(_file.ContainingList.Locale, False)
                  Dim dt As DateTime = RpcRequestManager.GetDateObject(fieldvalue, culture)
                  If String.Equals(field.Format, DockitResources.DateOnly, StringComparison.InvariantCultureIgnoreCase) Then
                    dt = dt.AddMinutes(-(_file.ContainingList.TimeZone - 60))
                    fieldvalue = dt.ToString(culture.DateTimeFormat.ShortDatePattern)
                  Else
                    fieldvalue = dt.ToString(culture.DateTimeFormat)
                  End If
                Case Else
              End Select
            Case DockitResources.User_Type
              ' The SOAP manager first extracts the user value from the history text, then
              ' GetSingleUser resolves a tagged ID to a name, falling back to the trimmed text.
              fieldvalue = _file.ParentWeb.RequestManager.Soap.ParseUserValueFromListItemVersionResult(fieldvalue)
              fieldvalue = GetSingleUser(fieldvalue)
            Case DockitResources.UserMulti_Type
              ' Numeric IDs are resolved to login names by GetMultiUserEx; each resolved or
              ' fallback name is followed by Semicolon_Replacement.
              fieldvalue = GetMultiUserEx(fieldvalue)
            Case DockitResources.lookup_Type
              fieldvalue = SPFile.GetSingleValue(fieldvalue)
            Case DockitResources.Lookupmulti_Type
              fieldvalue = SPFile.GetMultiValue(fieldvalue)
            ' A single taxonomy value becomes a term path when a term GUID can be taken from it;
            ' otherwise the plain single value is recorded.
            Case DockitResources.Taxonomy_Type_Single

              Dim termlabel As String = String.Empty
              Dim singleval As String = String.Empty
              singleval = SPFile.GetSingleValue(fieldvalue)
              fieldvalue = singleval
              Dim taggedGuid As String = String.Empty
              Dim taxoGuid As Guid = System.Guid.Empty
              If Not String.IsNullOrEmpty(singleval) Then
                taxoGuid = SPFile.GetTaggedTermGuid(singleval)
              End If
              If Not taxoGuid = Guid.Empty Then
                taggedGuid = taxoGuid.ToString()
              End If
              If Not String.IsNullOrEmpty(taggedGuid) Then
                fieldvalue = field.GetTermPathByGuid(taggedGuid, singleval)
              Else
                ' Continue For still runs Finally, so the entry is recorded with the plain single
                ' value and skips nothing except the term path lookup.
                Continue For
              End If
            Case DockitResources.Taxonomy_Type_Multiple
              fieldvalue = SPFile.GetMultiTaxonomyValue(field, fieldvalue)
          End Select
        Catch ex As Exception
          ' The record is still added in Finally with whatever fieldvalue holds at this point,
          ' which may be partly converted, and with the current UTC time as its date.
          LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.ProcessRpcface_Parallel, New String() {ex.Message})
          ModifiedDate = DateTime.UtcNow
        Finally
          ' Records are keyed by the RPC internal name, which is the same name GetFieldValueEx and
          ' the property hashtables use.
          Dim fieldInternalName As String = RpcText.GetRpcInternalName(fieldname)
          ' Approval status text is translated to a key of the list's ModerationStatusTable when
          ' that table exists, or to fixed resource strings when it does not; text matching none
          ' of the five cases is kept unchanged.
          If fieldname = DockitResources.version_ApprovalStatus Then
            If _file.ContainingList.ModerationStatusTable IsNot Nothing Then
              Select Case fieldvalue
                Case DockitResources.Modified_With_No_Content_Approval_Status_Text
                  ' Takes the first key whose value is 0; if there is none, the first key whose
                  ' value is 2; if neither exists, the empty string. IIf evaluates all of its
                  ' arguments, so every lookup on this line runs whichever result is chosen. The
                  ' following cases repeat this pattern with 1, 2, 3 and 4, each falling back to
                  ' 2.
                  fieldvalue = CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(0), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 0).FirstOrDefault().Key,
                                        CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(2), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 2).FirstOrDefault().Key, String.Empty))))
                Case DockitResources.Approved_Approval_Status_Text
                  fieldvalue = CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(1), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 1).FirstOrDefault().Key,
                                        CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(2), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 2).FirstOrDefault().Key, String.Empty))))
                Case DockitResources.Pending_Approval_Status_Text
                  fieldvalue = CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(2), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 2).FirstOrDefault().Key,
                                         CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(2), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 2).FirstOrDefault().Key, String.Empty))))
                Case DockitResources.Rejected_Approval_Status_Text
                  fieldvalue = CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(3), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 3).FirstOrDefault().Key,
                                        CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(2), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 2).FirstOrDefault().Key, String.Empty))))
                Case DockitResources.Draft_Approval_Status_Text
                  fieldvalue = CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(4), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 4).FirstOrDefault().Key,
                                        CStr(IIf(_file.ContainingList.ModerationStatusTable.ContainsValue(2), _file.ContainingList.ModerationStatusTable.Where(Function(x) x.Value = 2).FirstOrDefault().Key, String.Empty))))
              End Select
            Else
              ' Without a moderation table each recognized status text is replaced by one fixed
              ' resource string.
              Select Case fieldvalue
                Case DockitResources.Modified_With_No_Content_Approval_Status_Text
                  fieldvalue = DockitResources.Pending_Approval_No_Content_Version_Fifth_Element
                Case DockitResources.Approved_Approval_Status_Text
                  fieldvalue = DockitResources.Published_Modified_Version_Third_Element

                Case DockitResources.Pending_Approval_Status_Text
                  fieldvalue = DockitResources.Awaiting_Modified_Version_Second_Element
                Case DockitResources.Rejected_Approval_Status_Text
                  fieldvalue = DockitResources.Rejected_Modified_Version_First_Element
                Case DockitResources.Draft_Approval_Status_Text
                  fieldvalue = DockitResources.Draft_Modified_Version_Fourth_Element
              End Select
            End If
          End If
          ' Main record for the field; the branches below add a second record under another key,
          ' so later lookups by that key find the same value.
          _mdVersions.Add(New MetadataVersions(fieldInternalName, fieldvalue, fieldCount, ModifiedDate))
          ' The hidden field is also recorded under version_Hidden_Key, the web part id field
          ' under the multi-line text key and enhanced rich text under its EncodedFormula key,
          ' each with the same value, position and date.
          If fieldname = DockitResources.version__Hidden Then
            _mdVersions.Add(New MetadataVersions(DockitResources.version_Hidden_Key, fieldvalue, fieldCount, ModifiedDate))
          ElseIf fieldname = DockitResources.version_Spb_Webpartid Then
            _mdVersions.Add(New MetadataVersions(DockitResources.version_MultipleLineOfText, fieldvalue, fieldCount, ModifiedDate))
          ElseIf fieldname = DockitResources.version_Enhanced_RichText Then
            _mdVersions.Add(New MetadataVersions(DockitResources.Enhanced_Rich_Text_EncodedFormula, fieldvalue, fieldCount, ModifiedDate))
          End If
          ' Moves the position down for the next child, mirroring the countdown in the simpler
          ' overload.
          fieldCount -= 1
        End Try
      Next

    End Sub
    ''' <summary>
    ''' Finds the rows whose ID column equals the quoted versionId through DataTable.Select and
    ''' returns the Value of the first such row. It returns the empty string when the table is
    ''' Nothing, when no row matches or when the first row's Value is DBNull.
    ''' </summary>
    Private Function GetFieldValueByFilter(ByVal versionId As Integer, ByVal fieldVersions As Schema.ItemHistory.FieldVersionDataTable) As String
      Dim versionValue As String = String.Empty
      If fieldVersions IsNot Nothing Then
        Dim versionIDstr As String = DockitResources.version_ID & StringFormat.Quotes(versionId)
        Dim row() As DataRow = fieldVersions.Select(versionIDstr)
        ' Both branches exit after the first row, so at most one row is ever read and later
        ' matches are ignored.
        For index As Integer = 0 To row.Length - 1 Step 1
          Dim dr As DataRow = row(index)
          If dr.Item(DockitResources.version_Value) Is DBNull.Value Then
            Exit For
          Else
            versionValue = CStr(dr.Item(DockitResources.version_Value))
            Exit For
          End If
        Next
      End If
      Return versionValue
    End Function

    ''' <summary>
    ''' Builds a field-name to value table for one version from the _mdVersions records whose
    ''' ModifiedDate exactly equals dateModified. When several versions share that date, the records
    ''' are grouped by SequenceID and the group containing a version_Guid record equal to versionID
    ''' is chosen; fields in _changedfields are then taken from the first group holding them.
    ''' </summary>
    Public Function GetFieldValueEx(ByVal dateModified As DateTime, ByVal versionID As String, ByVal index As Integer, ByVal doesRequireIndexCheck As Boolean) As Hashtable Implements Pelvera.DocKIT.Utilities.RequestManagement.IVersionCollectRequest.GetFieldValueEx
      Dim fieldValue As String = String.Empty
      Dim hash As New Hashtable
      Try
        ' DateTime equality compares ticks only, so a record stamped with Now or UtcNow after a
        ' failure matches no version date, and the Kind of either value is ignored.
        Dim txr = From a In _mdVersions Where (a.ModifiedDate = dateModified)
        Dim sr = From a In txr Select a
        If sr IsNot Nothing Then
          If doesRequireIndexCheck Then
            ' Each group holds the date's records that share one SequenceID.
            Dim s0 = From p In sr Group By p.SequenceID Into [group] = Group


            Dim filterresult1 As Object = Nothing
            ' With a single group it is used as is, without checking the version GUID; with none,
            ' filterresult1 stays Nothing and the returned table is empty.
            If s0.Count = 1 Then
              filterresult1 = s0(0)
            ElseIf s0.Count > 1 Then
              For Each gr In s0
                For Each f As MetadataVersions In gr.group
                  ' Compares the field name and the GUID text case-insensitively; the first group
                  ' holding a matching version_Guid record wins and the outer loop stops too.
                  If String.Equals(f.FieldName, DockitResources.version_Guid, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(f.FieldValue, versionID, StringComparison.InvariantCultureIgnoreCase) Then
                    filterresult1 = gr
                    Exit For
                  End If
                Next
                If filterresult1 IsNot Nothing Then Exit For
              Next
            End If
            ' filterresult1 is typed Object, so .group below is resolved by late binding at run
            ' time.
            If filterresult1 IsNot Nothing Then
              For Each result As MetadataVersions In filterresult1.group
                ' Changed fields are skipped here; for other names a later record in the group
                ' overwrites an earlier one with the same name.
                If Not hash.ContainsKey(result.FieldName) Then
                  If Not _changedfields.Contains(result.FieldName) Then hash.Add(result.FieldName, result.FieldValue)
                Else
                  If Not _changedfields.Contains(result.FieldName) Then hash.Item(result.FieldName) = result.FieldValue
                End If
              Next
              Try
                ' For each changed field, the value comes from the first group in grouping order
                ' that holds a record with that name, compared case-insensitively. A single
                ' exception ends the loop for every remaining changed field and is logged.
                For Each c As String In _changedfields
                  For Each gr In s0
                    Dim f0 = From f In gr.group Where String.Equals(f.FieldName, c, StringComparison.InvariantCultureIgnoreCase)
                    Dim re2 = From f In f0 Select f
                    If re2.FirstOrDefault IsNot Nothing Then
                      hash.Add(re2.FirstOrDefault.FieldName, re2.FirstOrDefault.FieldValue)
                      Exit For
                    End If
                  Next
                Next
              Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.GetFieldValueEx_For_Changedfields, New String() {ex.Message})
              End Try
            End If
          Else
            ' Without an index check every record of the date goes in, and a later record
            ' overwrites an earlier one with the same field name.
            For Each mds As MetadataVersions In sr
              If Not hash.ContainsKey(mds.FieldName) Then
                hash.Add(mds.FieldName, mds.FieldValue)
              Else
                hash.Item(mds.FieldName) = mds.FieldValue
              End If

            Next
          End If
        End If
      Catch ex As Exception
        ' Any failure, including _mdVersions still being Nothing, is logged and the table built so
        ' far is returned.
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.GetFieldValueEx, New String() {ex.Message})
      End Try
      Return hash
    End Function
    ''' <summary>
    ''' Returns the value of the history row nearest to modifiedTime: with isPrevious the rows
    ''' before it sorted descending, otherwise the rows after it sorted ascending. Like the ID
    ''' overload it reads only the first row and returns the empty string for no table, no rows or a
    ''' DBNull value.
    ''' </summary>
    Private Function GetFieldValueByFilter(ByVal modifiedTime As DateTime, ByVal fieldVersions As Schema.ItemHistory.FieldVersionDataTable, Optional ByVal isPrevious As Boolean = False) As String
      Dim versionValue As String = String.Empty
      If fieldVersions IsNot Nothing Then
        Dim filter As String = String.Empty
        Dim sort As String = String.Empty
        If isPrevious Then
          ' The filter text is the resource prefix, the time printed with the invariant culture
          ' and the resource suffix, so the DataTable expression receives the same date format
          ' whatever the thread culture is.
          filter = DockitResources.version_Modified_smaller_than & modifiedTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & DockitResources.version_Date_Filter_End
          sort = DockitResources.version_modified_desc
        Else
          filter = DockitResources.version_Modified_larger_than & modifiedTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & DockitResources.version_Date_Filter_End
          sort = DockitResources.version_modified_asc
        End If
        ' Select applies the filter and the sort together, so row(0) is the closest earlier or
        ' later entry.
        Dim row() As DataRow = fieldVersions.Select(filter, sort)
        For index As Integer = 0 To row.Length - 1 Step 1
          Dim dr As DataRow = row(index)
          If dr.Item(DockitResources.version_Value) Is DBNull.Value Then
            Exit For
          Else
            versionValue = CStr(dr.Item(DockitResources.version_Value))
            Exit For
          End If
        Next
      End If
      Return versionValue
    End Function
    ''' <summary>
    ''' Resets _mdVersions and, for each list field except Modified and Created, requests that
    ''' field's version history over SOAP in parallel, then records it through the field-aware
    ''' ProcessRpcface. Only the SOAP requests overlap; recording is serialized by lockforhash.
    ''' </summary>
    Friend Sub PopulateFieldVersionParallel()
      Dim web As SPWeb = Nothing
      Dim fileurl As String = String.Empty
      Dim list As SPList = Nothing
      Dim listGuid As Guid = Nothing
      Dim itemID As String = String.Empty
      web = _file.ParentWeb
      fileurl = web.Url
      list = _file.ContainingList
      listGuid = list.ID
      ' The item ID is read as text and converted with CInt per field, so a non-numeric ID fails
      ' inside each field's Try and is logged there.
      itemID = _file(DockitResources.ID).ToString()
      ' A new list discards records from any earlier run, so repeating this call does not
      ' duplicate records, but _changedfields is not reset.
      _mdVersions = New List(Of MetadataVersions)
      Try
        ' Fields is cast to Object because Parallel.ForEach needs a generic sequence; up to twice
        ' the processor count fields are handled at once.
        Parallel.ForEach(list.Fields.Cast(Of Object)(), New ParallelOptions With {.MaxDegreeOfParallelism = Environment.ProcessorCount * 2},
          Sub(fieldObject As Object)
            Dim sysfield As SPField = CType(fieldObject, SPField)
            Dim ci As Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
            Dim soap As SoapRequestManager = Nothing
            Dim soapversionsdoc As XmlElement = Nothing
            Dim fieldname As String = String.Empty
            soap = _file.ParentWeb.RequestManager.Soap
            ci = New System.Globalization.CultureInfo(list.Locale, False)
            soapversionsdoc = Nothing
            fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
            Try
              ' Modified and Created are never requested, so they produce no history records here.
              If sysfield.InternalName <> DockitResources.version_MODIFIED AndAlso sysfield.InternalName <> DockitResources.version_CREATED Then
                soapversionsdoc = soap.GetVersionCollection(fileurl, listGuid, CInt(itemID), sysfield.InternalName)
              End If
            Catch ex As Exception
              LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionParallel_Calling_ListTextVersions, New String() {ex.Message})
            End Try
            If soapversionsdoc IsNot Nothing Then
              Dim fielModifiedTime As DateTime = Date.Now
              Dim siteModifiedTime As DateTime = Date.Now
              Try
                ' ProcessRpcface appends to shared lists and reads Me.Count, so only one thread
                ' may run it at a time.
                SyncLock lockforhash
                  Me.ProcessRpcface(sysfield.InternalName, soapversionsdoc, sysfield)
                End SyncLock
              Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryVersionCollection, DockitResources.PopulateFieldVersionParallel, New String() {ex.Message, sysfield.InternalName, fieldname})
              End Try
            End If
          End Sub)
      Catch ex As Exception
        ' Parallel.ForEach gathers exceptions that escape the body into one AggregateException;
        ' this catch logs its message and ends the method.
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryVersionCollection, DockitResources.PopulateFieldVersionParallel, New String() {ex.Message})
      End Try
    End Sub
    ''' <summary>
    ''' Requests history only for fields of Metadata_Navigation_Type, records it through the simple
    ''' ProcessRpcface, then fills the file's and each version's property for that field from the
    ''' value in vertable nearest after the entry's history date.
    ''' </summary>
    Friend Sub PopulateFieldVersionNew()
      Dim soapversionsdoc As XmlElement = Nothing
      Dim fieldname As String = String.Empty
      Dim fileurl As String = String.Empty
      Dim soap As SoapRequestManager = Nothing
      Dim list As SPList = Nothing
      Dim listGuid As Guid = Nothing
      Dim itemID As String = String.Empty
      Dim ci As Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
      Try
        fileurl = _file.ParentWeb.Url
        soap = _file.ParentWeb.RequestManager.Soap
        list = _file.ContainingList
        listGuid = list.ID
        itemID = _file(DockitResources.ID).ToString()
        ' The list locale is built with user overrides off, so parsing and formatting follow the
        ' culture's stock patterns.
        ci = New System.Globalization.CultureInfo(list.Locale, False)
        For Each sysfield As SPField In list.Fields
          soapversionsdoc = Nothing
          fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
          Try
            Dim fieldType = sysfield.Type
            Select Case fieldType
              Case DockitResources.Metadata_Navigation_Type
                soapversionsdoc = soap.GetVersionCollection(fileurl, listGuid, CInt(itemID), sysfield.InternalName)
            End Select
          Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionNew_Calling_ListTextVersions, New String() {ex.Message})
          End Try
          If soapversionsdoc IsNot Nothing Then
            Dim vertable As Schema.ItemHistory.FieldVersionDataTable = Nothing
            Dim properties As Hashtable = Nothing
            Dim fielModifiedTime As DateTime = Date.Now
            Dim siteModifiedTime As DateTime = Date.Now
            Try
              vertable = New Schema.ItemHistory.FieldVersionDataTable
              Me.ProcessRpcface(sysfield.InternalName, soapversionsdoc)
              properties = _file.Properties

              If properties IsNot Nothing Then
                ' AssumeUniversal with AdjustToUniversal treats a date string without a zone as
                ' UTC and returns it with Kind Utc.
                If properties.ContainsKey(DockitResources.version_Date_Modified_In_History) AndAlso DateTime.TryParse(CStr(properties.Item(DockitResources.version_Date_Modified_In_History)), ci, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, fielModifiedTime) Then
                  Dim fieldvalue As String = Me.GetFieldValueByFilter(fielModifiedTime, vertable)
                  If fieldvalue <> String.Empty Then
                    Select Case sysfield.ResultType
                      Case DockitResources.DateTime_Type
                        ' Date results are trimmed of their tagged ID, parsed in the list locale
                        ' and printed in its full date and time format; other result types keep
                        ' the trimmed text.
                        Dim DTresult As DateTime = RpcRequestManager.GetDateObject(SPFile.TrimTaggedID(fieldvalue), ci)
                        properties(fieldname) = DTresult.ToString(ci.DateTimeFormat)
                      Case Else
                        properties(fieldname) = SPFile.TrimTaggedID(fieldvalue)
                    End Select

                  End If

                End If
              End If


              For Each version As SPFileVersion In Me.InnerList
                Try
                  properties = version.Properties
                  If properties IsNot Nothing AndAlso properties.ContainsKey(DockitResources.version_Date_Modified_In_History) Then
                    ' The stored history date must already be a Date or text that converts to one;
                    ' otherwise this version is logged and skipped.
                    fielModifiedTime = CType(properties.Item(DockitResources.version_Date_Modified_In_History), Date)
                    Dim fieldVersionValue As String = GetFieldValueByFilter(fielModifiedTime, vertable)

                    If fieldVersionValue <> String.Empty Then
                      Dim valueStr As String = fieldVersionValue
                      ' Takes the text before the first XMetadata_And separator; a value without
                      ' it makes IndexOf return -1, so Substring throws and only this version is
                      ' logged.
                      Dim _data As String = valueStr.Substring(0, valueStr.IndexOf(DockitResources.XMetadata_And))
                      If _data = DockitResources.XDocument_Type Then
                        valueStr = SPFile.TrimTaggedID(valueStr)
                        Dim DTresult As DateTime = RpcRequestManager.GetDateObject(valueStr, ci)
                        properties(fieldname) = DTresult.ToString(ci.DateTimeFormat)
                      Else
                        properties(fieldname) = SPFile.TrimTaggedID(valueStr)
                      End If

                    End If
                  End If
                Catch ex As Exception
                  LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionNew, New String() {DockitResources.history_version, ex.Message, fieldname})
                End Try
              Next
            Catch ex As Exception
              LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionNew, New String() {ex.Message, sysfield.InternalName, fieldname})
            Finally
              ' Finally disposes the table on both the success path and the failure path of each
              ' field.
              If vertable IsNot Nothing Then
                vertable.Dispose()
                vertable = Nothing
              End If
            End Try
          End If
        Next
      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionNew, New String() {ex.Message})
      End Try
    End Sub
    ''' <summary>
    ''' Same flow as PopulateFieldVersionNew, limited to DateTime fields other than Modified, but it
    ''' reads the nearest earlier history row (isPrevious True) and stores the trimmed text without
    ''' reformatting it.
    ''' </summary>
    Friend Sub PopulateFieldVersionByRollUp()
      Dim soapversionsdoc As XmlElement = Nothing
      Dim fieldname As String = String.Empty
      Dim fileurl As String = String.Empty
      Dim soap As SoapRequestManager = Nothing
      Dim list As SPList = Nothing
      Dim listGuid As Guid = Nothing
      Dim itemID As String = String.Empty
      Dim culture = System.Globalization.CultureInfo.InvariantCulture
      Try
        fileurl = _file.ParentWeb.Url
        soap = _file.ParentWeb.RequestManager.Soap
        list = _file.ContainingList
        listGuid = list.ID
        itemID = _file(DockitResources.ID).ToString()
        culture = New System.Globalization.CultureInfo(list.Locale, False)
        For Each sysfield As SPField In list.Fields
          ' Or evaluates both sides, which is harmless here because both are plain property reads.
          If sysfield.Type <> DockitResources.DateTime_Type Or
            sysfield.InternalName = DockitResources.version_MODIFIED Then Continue For
          soapversionsdoc = Nothing
          fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
          Try
            soapversionsdoc = soap.GetVersionCollection(fileurl, listGuid, CInt(itemID), sysfield.InternalName)


          Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionByRollUp, New String() {ex.Message})
          End Try


          If soapversionsdoc IsNot Nothing Then
            Dim vertable As Schema.ItemHistory.FieldVersionDataTable = Nothing
            Dim properties As Hashtable = Nothing
            Dim fielModifiedTime As DateTime = Date.Now
            Dim siteModifiedTime As DateTime = Date.Now


            Try
              vertable = New Schema.ItemHistory.FieldVersionDataTable
              Me.ProcessRpcface(sysfield.InternalName, soapversionsdoc)
              properties = _file.Properties

              If properties IsNot Nothing Then
                If properties.ContainsKey(DockitResources.version_Date_Modified_In_History) AndAlso DateTime.TryParse(CStr(properties.Item(DockitResources.version_Date_Modified_In_History)), culture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, fielModifiedTime) Then
                  Dim fieldvalue As String = Me.GetFieldValueByFilter(fielModifiedTime, vertable, True)

                  If fieldvalue <> String.Empty Then
                    Dim dtStr As String = SPFile.TrimTaggedID(fieldvalue)
                    properties(fieldname) = dtStr
                  End If

                End If
              End If

              For Each version As SPFileVersion In Me.InnerList
                Try
                  properties = version.Properties
                  ' Each version's history date is parsed as UTC the same way as the file's; a
                  ' version without the key or with unparseable text is left untouched.
                  If properties IsNot Nothing AndAlso properties.ContainsKey(DockitResources.version_Date_Modified_In_History) AndAlso DateTime.TryParse(CStr(properties.Item(DockitResources.version_Date_Modified_In_History)), culture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, fielModifiedTime) Then
                    Dim filedVersionValue As String = GetFieldValueByFilter(fielModifiedTime, vertable, True)
                    If filedVersionValue <> String.Empty Then
                      Dim dtval As String = SPFile.TrimTaggedID(filedVersionValue)
                      properties(fieldname) = dtval
                    End If
                  End If
                Catch ex As Exception
                  LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionByRollUp_For_Versions, New String() {DockitResources.history_version, ex.Message, fieldname})
                End Try
              Next
            Catch ex As Exception
              LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionByRollUp_For_Versions, New String() {ex.Message, sysfield.InternalName, fieldname})
            Finally
              If vertable IsNot Nothing Then
                vertable.Dispose()
                vertable = Nothing
              End If
            End Try

          End If
        Next

      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateFieldVersionByRollUp_For_Versions, New String() {ex.Message})
      End Try
    End Sub
    ''' <summary>
    ''' For each list field and each collected version, reformats the version's existing property
    ''' for that field through FormatFieldValue; versions lacking the property are skipped.
    ''' </summary>
    Friend Sub PopulateVersionFieldValues()
      Dim fileurl As String = String.Empty
      Dim list As SPList = Nothing
      Dim properties As Hashtable = Nothing
      Try
        fileurl = _file.ParentWeb.Url
        list = _file.ContainingList
        For Each sysfield As SPField In list.Fields
          Dim fieldname As String
          Try
            fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
            For Each version As SPFileVersion In Me.InnerList
              Try
                properties = version.Properties
                If properties IsNot Nothing Then
                  'Update property with new value
                  Dim value As String = CStr(properties(fieldname))
                  If value IsNot Nothing Then
                    FormatFieldValue(sysfield, properties, value)
                  End If
                End If
              Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionFieldValues, New String() {DockitResources.history_version, ex.Message, fieldname})
              End Try
            Next
          Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionFieldValues, New String() {DockitResources.field_Title_Label, ex.Message, sysfield.Title})
          End Try
        Next
      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionFieldValues, New String() {ex.Message})
      End Try
    End Sub
    ''' <summary>
    ''' Requests the approval status history for the item, records it through the simple
    ''' ProcessRpcface and sets the file's approval status property to its display text.
    ''' </summary>
    Friend Sub PopulateApproveStatuVersion()
      Dim web As SPWeb = Nothing
      Dim fieldname As String = DockitResources.version_ApprovalStatus
      Dim soapversionsdoc As XmlElement = Nothing
      Try
        web = _file.ParentWeb
        soapversionsdoc = web.RequestManager.Soap.GetVersionCollection(web.Url, _file.ContainingList.ID, CInt(_file(DockitResources.ID).ToString()), fieldname)
      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateApproveStatuVersion, New String() {ex.Message})
      End Try
      If soapversionsdoc IsNot Nothing Then
        Dim vertable As Schema.ItemHistory.FieldVersionDataTable = Nothing
        Dim version As SPFileVersion = Nothing
        Dim properties As Hashtable = Nothing
        Dim fieldModifiedTime As DateTime = Date.Now
        Dim siteModifiedTime As DateTime = Date.Now
        Try
          vertable = New Schema.ItemHistory.FieldVersionDataTable
          Me.ProcessRpcface(fieldname, soapversionsdoc)
          properties = _file.Properties
          If properties IsNot Nothing Then
            Try
              ' Passing the Integer child count selects the version-ID overload, so the row looked
              ' up is the one whose ID equals the number of history entries.
              Dim fieldvalue As String = Me.GetFieldValueByFilter(soapversionsdoc.ChildNodes.Count, vertable)
              If Not String.IsNullOrEmpty(fieldvalue) Then
                ' The stored value must be numeric, since CInt throws for other text; that error
                ' is caught and logged as a current-version failure.
                properties(fieldname) = _file.ContainingList.GetApprovalStatusText(CInt(fieldvalue))
              End If
            Catch ex As Exception
              LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateApproveStatuVersion, New String() {DockitResources.current_version, ex.Message, fieldname})
            End Try


          End If
          Dim versionCount As Integer = 1
          For Each version In Me.InnerList
            Try
              properties = version.Properties
              If properties IsNot Nothing Then
                Dim fieldvalue As String = ""
                If Not String.IsNullOrEmpty(fieldvalue) Then
                  properties(fieldname) = _file.ContainingList.GetApprovalStatusText(CInt(fieldvalue))
                End If
                versionCount += 1
              End If
            Catch ex As Exception
              LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateApproveStatuVersion, New String() {DockitResources.history_version, ex.Message, fieldname})
            End Try
          Next

        Catch ex As Exception
          LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateApproveStatuVersion, New String() {ex.Message, fieldname})
        Finally
          If vertable IsNot Nothing Then
            vertable.Dispose()
            vertable = Nothing
          End If
        End Try
      End If

    End Sub
    ''' <summary>
    ''' For Boolean fields, replaces the Yes and One tokens with the True token in the file's and
    ''' every version's property; for Attachment and MultiValueLookup fields, replaces each
    ''' XMetadata_And separator with Semicolon_Replacement.
    ''' </summary>
    Friend Sub PopulateVersionForBooleanField()
      Dim fieldname As String = String.Empty
      Dim fileurl As String = String.Empty
      Dim list As SPList = Nothing
      Dim IsBooleanField As Boolean = False
      Dim IsMultiChoiceField As Boolean = False
      Try

        fileurl = _file.ParentWeb.Url
        list = _file.ContainingList

        For Each sysfield As SPField In list.Fields
          IsBooleanField = False
          IsMultiChoiceField = False
          Try
            Select Case sysfield.Type
              Case DockitResources.Boolean_Type
                IsBooleanField = True
              Case DockitResources.Attachment_Type, DockitResources.MultiValueLookup_Type
                IsMultiChoiceField = True
            End Select
            fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
            If IsBooleanField Or IsMultiChoiceField Then
              Dim properties As Hashtable = Nothing
              Dim fvalue As String = Nothing
              Dim prevValue As String = Nothing
              properties = Me._file.Properties
              If properties IsNot Nothing Then

                'Update property with new value
                fvalue = CStr(properties(fieldname))
                If Not fvalue Is Nothing Then
                  If IsBooleanField Then
                    ' String.Replace works on substrings, so every occurrence inside the value is
                    ' changed, not only a value equal to the token.
                    fvalue = fvalue.Replace(DockitResources.Yes_Boolean_Value, DockitResources.True_Boolean_Value)
                    prevValue = fvalue.Replace(DockitResources.One_Boolean_Value, DockitResources.True_Boolean_Value)
                    properties(fieldname) = prevValue
                  ElseIf IsMultiChoiceField Then
                    ' Every separator occurrence is replaced, which turns a multi-part value into
                    ' a single delimited string.
                    prevValue = fvalue.Replace(DockitResources.XMetadata_And, DockitResources.Semicolon_Replacement)
                    properties(fieldname) = prevValue
                  End If
                End If
              End If

              For Each version As SPFileVersion In Me.InnerList
                Try
                  properties = version.Properties
                  If properties IsNot Nothing Then
                    Dim value As String = Nothing
                    Dim nextVersionValue As String = Nothing
                    'Update property with new value
                    value = CStr(properties(fieldname))
                    If Not value Is Nothing Then
                      If IsBooleanField Then
                        value = value.Replace(DockitResources.Yes_Boolean_Value, DockitResources.True_Boolean_Value)
                        nextVersionValue = value.Replace(DockitResources.One_Boolean_Value, DockitResources.True_Boolean_Value)
                        properties(fieldname) = nextVersionValue
                      ElseIf IsMultiChoiceField Then
                        nextVersionValue = value.Replace(DockitResources.XMetadata_And, DockitResources.Semicolon_Replacement)
                        properties(fieldname) = nextVersionValue
                      End If
                    End If
                  End If
                Catch ex As Exception
                  LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForBooleanField, New String() {DockitResources.history_version, ex.Message, fieldname})
                End Try
              Next
            End If
          Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForBooleanField, New String() {DockitResources.field_Title_Label, ex.Message, sysfield.Title})
          End Try
        Next

      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForBooleanField, New String() {ex.Message})

      End Try


    End Sub
    ''' <summary>
    ''' Groups the collected versions by Created time and builds each version's final Properties
    ''' from GetFieldValueEx for that time, merged with the version's own properties, display-name
    ''' aliases and the content type name. It must run after the history records exist in
    ''' _mdVersions.
    ''' </summary>
    Friend Sub PopulateVersionMetadata()
      Dim versionIndex As Integer
      Dim requireIndexCheck As Boolean
      Try
        versionIndex = 1
        requireIndexCheck = False
        Dim versionGroups = From v As SPFileVersion In Me.InnerList Group By v.Created Into [group] = Group
        For Each versionGroup In versionGroups
          ' The index counts down within a group; for three versions created at the same moment
          ' they receive 3, 2 and 1 in list order.
          versionIndex = versionGroup.group.Count()
          ' The GUID-based group matching in GetFieldValueEx is needed only when several versions
          ' share one creation time.
          requireIndexCheck = versionIndex > 1
          For Each version As SPFileVersion In versionGroup.group
            Dim created As DateTime = version.Created
            Dim versionID As String = version.ID.ToString()
            Dim fieldValues As Hashtable = GetFieldValueEx(created, versionID, versionIndex, requireIndexCheck)
            versionIndex -= 1
            If version.Properties IsNot Nothing Then
              For Each key As String In version.Properties.Keys
                ' Values from the history records take precedence; the version's own properties
                ' only fill keys that are still missing.
                If Not fieldValues.ContainsKey(key) Then
                  fieldValues.Add(key, version.Properties(key))
                End If
              Next
            End If
            ' The Hashtable indexer returns Nothing for a missing key, so each alias is added only
            ' when its source value exists and the alias key is not already present.
            If Not fieldValues.ContainsKey(DockitResources.Enhanced_Rich_Text_Display_Name) AndAlso fieldValues(DockitResources.Enhanced_Rich_Text_EncodedFormula) IsNot Nothing Then
              fieldValues.Add(DockitResources.Enhanced_Rich_Text_Display_Name, fieldValues(DockitResources.Enhanced_Rich_Text_EncodedFormula).ToString())
            End If
            If Not fieldValues.ContainsKey(DockitResources.version_MultipleLineOfText_Display_Name) AndAlso fieldValues(DockitResources.version_MultipleLineOfText) IsNot Nothing Then
              fieldValues.Add(DockitResources.version_MultipleLineOfText_Display_Name, fieldValues(DockitResources.version_MultipleLineOfText).ToString())
            End If
            If Not fieldValues.ContainsKey(DockitResources.version_Editor_Display_Name) AndAlso fieldValues(DockitResources.version_Editor) IsNot Nothing Then
              fieldValues.Add(DockitResources.version_Editor_Display_Name, fieldValues(DockitResources.version_Editor).ToString())
            End If
            If Not fieldValues.ContainsKey(DockitResources.version_Guid_Display_Name) AndAlso fieldValues(DockitResources.version_Guid) IsNot Nothing Then
              fieldValues.Add(DockitResources.version_Guid_Display_Name, fieldValues(DockitResources.version_Guid).ToString())
            End If
            If fieldValues.ContainsKey(DockitResources.ContentTypeId) Then
              ' The content type is looked up by the stored ID text; its name is added only when a
              ' content type is found and no name key is present yet.
              Dim contentType As SPContentType = _file.ContainingList.ContentTypes.GetContentTypeByID(fieldValues(DockitResources.ContentTypeId).ToString())
              If contentType IsNot Nothing AndAlso Not fieldValues.ContainsKey(DockitResources.ContentType_Name) Then
                fieldValues.Add(DockitResources.ContentType_Name, contentType.Name)
              End If
            End If
            ' Replaces the version's hashtable with the merged one instead of editing the old
            ' table.
            version.Properties = fieldValues
          Next
        Next
      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryVersionMetadata, DockitResources.PopulateVersionMetadata, New String() {ex.Message})
      End Try
    End Sub
    ''' <summary>
    ''' For lookup fields, rewrites the file's and every version's property: multi-value lookups
    ''' through SPFile.GetMultiValue, single lookups through the field's ParseLookupValue, whose
    ''' second argument receives the result.
    ''' </summary>
    Friend Sub PopulateVersionForLookupField()
      Dim fieldname As String = String.Empty
      Dim fileurl As String = String.Empty
      Dim list As SPList = Nothing
      Dim IsLookupField As Boolean = False
      Try
        fileurl = _file.ParentWeb.Url
        list = _file.ContainingList
        For Each sysfield As SPField In list.Fields
          IsLookupField = False
          Try
            Select Case sysfield.Type
              Case DockitResources.lookup_Type, DockitResources.Lookupmulti_Type
                IsLookupField = True
            End Select
            fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
            If IsLookupField Then
              Dim properties As Hashtable = Nothing
              Dim fvalue As String = Nothing
              Dim lookupValue As String = Nothing
              properties = Me._file.Properties
              If properties IsNot Nothing Then
                'Update property with new value
                fvalue = CStr(properties(fieldname))
                If fvalue IsNot Nothing Then
                  If sysfield.Type = DockitResources.Lookupmulti_Type Then
                    properties(fieldname) = SPFile.GetMultiValue(fvalue)
                  Else
                    sysfield.ParseLookupValue(fvalue, lookupValue)
                    properties(fieldname) = lookupValue
                  End If
                End If
              End If

              For Each version As SPFileVersion In Me.InnerList
                Try
                  properties = version.Properties
                  If properties IsNot Nothing Then
                    fvalue = Nothing
                    ' Both are reset before each version so a value parsed for an earlier version
                    ' cannot carry over.
                    lookupValue = Nothing
                    'Update property with new value
                    fvalue = CStr(properties(fieldname))
                    If fvalue IsNot Nothing Then
                      If sysfield.Type = DockitResources.Lookupmulti_Type Then
                        properties(fieldname) = SPFile.GetMultiValue(fvalue)
                      Else
                        sysfield.ParseLookupValue(fvalue, lookupValue)
                        properties(fieldname) = lookupValue
                      End If
                    End If
                  End If
                Catch ex As Exception
                  LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForUserField, New String() {DockitResources.history_version, ex.Message, fieldname})
                End Try
              Next
            End If
          Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForLookupField, New String() {DockitResources.field_Title_Label, ex.Message, sysfield.Title})
          End Try
        Next
      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForLookupField, New String() {ex.Message})
      End Try
    End Sub
    ''' <summary>
    ''' Rewrites one property by field: tagged IDs are trimmed except for multi lookup and multi
    ''' user values, a few internal names get fixed handling, and everything else is converted by
    ''' field type. The key is the RPC internal name except for the three special names.
    ''' </summary>
    Private Sub FormatFieldValue(ByVal field As SPField, ByVal properties As Hashtable, ByVal value As String)
      Dim fieldvalue As String = value
      If field.Type <> DockitResources.Lookupmulti_Type And field.Type <> DockitResources.UserMulti_Type Then
        fieldvalue = SPFile.TrimTaggedID(value)
      End If
      Dim fieldname As String = RpcText.GetRpcInternalName(field.InternalName)
      Select Case field.InternalName
        Case DockitResources.version_ApprovalStatus
          ' The trimmed value must be numeric because CInt throws otherwise; the caller logs the
          ' failure for that version.
          properties(DockitResources.version_ApprovalStatus) = _file.ContainingList.GetApprovalStatusText(CInt(fieldvalue))
        Case DockitResources.version__Hidden
          ' Stored under version_Hidden_Key, not under the field's own name.
          properties(DockitResources.version_Hidden_Key) = fieldvalue
        Case DockitResources.version_MODIFIED
          ' Modified keeps its trimmed text and is stored under the plain internal name rather
          ' than the RPC name.
          properties(field.InternalName) = fieldvalue
        Case Else
          Select Case field.Type
            Case DockitResources.DateTime_Type
              Dim culture As New System.Globalization.CultureInfo(_file.ContainingList.Locale, False)
              Dim dt As DateTime = RpcRequestManager.GetDateObject(fieldvalue, culture)
              ' Date-only values get no offset here, while full date values are shifted by the
              ' list's TimeZone minutes; for example 10:00 with a TimeZone of 120 becomes 12:00.
              If String.Equals(field.Format, DockitResources.DateOnly, StringComparison.InvariantCultureIgnoreCase) Then
                fieldvalue = dt.ToString(culture.DateTimeFormat.ShortDatePattern)
                properties(fieldname) = fieldvalue
              Else
                properties(fieldname) = dt.AddMinutes(_file.ContainingList.TimeZone).ToString(culture.DateTimeFormat)
              End If
            Case DockitResources.Boolean_Type
              fieldvalue = fieldvalue.Replace(DockitResources.Yes_Boolean_Value, DockitResources.True_Boolean_Value)
              fieldvalue = fieldvalue.Replace(DockitResources.One_Boolean_Value, DockitResources.True_Boolean_Value)
              properties(fieldname) = fieldvalue
            Case DockitResources.Metadata_Navigation_Type
              Select Case field.ResultType
                Case DockitResources.DateTime_Type
                  Dim culture As New System.Globalization.CultureInfo(_file.ContainingList.Locale, False)
                  Dim dt As DateTime = RpcRequestManager.GetDateObject(fieldvalue, culture)
                  properties(fieldname) = dt.ToString(culture.DateTimeFormat)
                Case Else
                  properties(fieldname) = fieldvalue
              End Select
            Case DockitResources.lookup_Type
              Dim lookupValue As String = Nothing
              field.ParseLookupValue(fieldvalue, lookupValue)
              properties(fieldname) = lookupValue
            Case DockitResources.Lookupmulti_Type
              properties(fieldname) = SPFile.GetMultiValue(fieldvalue)
            Case DockitResources.User_Type
              ' Uses the untrimmed value so the tagged ID is still present, then resolves that ID
              ' to a user name through the parent web.
              fieldvalue = SPFile.GetTaggedID(value)
              properties(fieldname) = _file.ParentWeb.QueryUserName(fieldvalue)
            Case DockitResources.UserMulti_Type
              properties(fieldname) = _file.GetMultiUser(fieldvalue)
            Case DockitResources.Taxonomy_Type_Single
              If Not String.IsNullOrEmpty(fieldvalue) Then
                Dim termGuid As Guid = SPFile.GetTaggedTermGuid(fieldvalue)
                Dim termLabel As String = String.Empty
                If termGuid = Guid.Empty Then
                  ' Without a term GUID, the label is the text before the last separator; with no
                  ' separator the whole value is used.
                  Dim separatorIndex As Integer = fieldvalue.LastIndexOf(DockitResources.Taxonomy_Label_Separator)
                  If separatorIndex > -1 Then
                    termLabel = fieldvalue.Substring(0, separatorIndex)
                    properties(fieldname) = termLabel
                  Else
                    termLabel = fieldvalue
                    properties(fieldname) = fieldvalue
                  End If
                Else
                  ' The term path is looked up by the GUID with an empty label.
                  properties(fieldname) = field.GetTermPathByGuid(termGuid.ToString(), termLabel)
                End If
              End If
            Case DockitResources.Taxonomy_Type_Multiple
              ' Uses the untrimmed value, since GetMultiTaxonomyValue receives the full
              ' multi-value text.
              If Not String.IsNullOrEmpty(value) Then
                fieldvalue = SPFile.GetMultiTaxonomyValue(field, value)
                properties(fieldname) = fieldvalue
              End If
            Case Else
              properties(fieldname) = fieldvalue
          End Select
      End Select
    End Sub

    ''' <summary>
    ''' For single and multi user fields, rewrites the file's and every version's property: multi
    ''' values through GetMultiUser, single values through the parent web's QueryUserName on the raw
    ''' text.
    ''' </summary>
    Friend Sub PopulateVersionForUserField()
      Dim web As SPWeb = Nothing
      Dim fieldname As String = String.Empty
      Dim list As SPList = Nothing
      Dim IsUserField As Boolean = False
      Try
        web = _file.ParentWeb
        list = _file.ContainingList
        For Each sysfield As SPField In list.Fields
          IsUserField = False
          Try
            fieldname = RpcText.GetRpcInternalName(sysfield.InternalName)
            Select Case sysfield.Type
              Case DockitResources.User_Type, DockitResources.UserMulti_Type
                IsUserField = True
            End Select
            If IsUserField Then
              Dim properties As Hashtable = Nothing
              Dim fvalue As String = Nothing
              properties = Me._file.Properties
              If properties IsNot Nothing Then

                'Update property with new value
                fvalue = CStr(properties(fieldname))
                If Not fvalue Is Nothing Then
                  If sysfield.Type = DockitResources.UserMulti_Type Then
                    ' The shared GetMultiUser keeps only the non-numeric parts and does not
                    ' resolve IDs.
                    properties(fieldname) = GetMultiUser(fvalue)
                  Else
                    properties(fieldname) = web.QueryUserName(fvalue)
                  End If
                End If
              End If

              For Each version As SPFileVersion In Me.InnerList
                Try
                  properties = version.Properties
                  If properties IsNot Nothing Then
                    Dim value As String = Nothing
                    'Update property with new value
                    value = CStr(properties(fieldname))
                    If Not value Is Nothing Then
                      If sysfield.Type = DockitResources.UserMulti_Type Then
                        properties(fieldname) = GetMultiUser(value)
                      Else
                        properties(fieldname) = web.QueryUserName(value)
                      End If
                    End If
                  End If
                Catch ex As Exception
                  LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForUserField, New String() {DockitResources.history_version, ex.Message, fieldname})
                End Try
              Next
            End If
          Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForUserField, New String() {DockitResources.user_field_Label, ex.Message, sysfield.Title})
          End Try

        Next

      Catch ex As Exception
        LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitResources.CategoryLogistics, DockitResources.PopulateVersionForUserField, New String() {ex.Message})
      End Try
    End Sub

    ''' <summary>
    ''' Splits on XMetadata_And, dropping empty parts, and keeps only the parts that do not parse as
    ''' integers, each followed by Semicolon_Replacement. Example: parts 7, userA, 9, userB give
    ''' "userA" + sep + "userB" + sep, with a trailing separator. An empty string returns the empty
    ''' string.
    ''' </summary>
    Public Shared Function GetMultiUser(ByVal value As String) As String
      Dim user() As String = value.Split(New String() {DockitResources.XMetadata_And}, StringSplitOptions.RemoveEmptyEntries)
      Dim result As Integer
      Dim fieldvalue As String = String.Empty
      For Each username As String In user
        If Not Integer.TryParse(username, result) Then
          fieldvalue &= username & DockitResources.Semicolon_Replacement
        End If
      Next
      Return fieldvalue
    End Function

    ''' <summary>
    ''' Resolves a tagged user value: when a non-blank ID can be taken from it, the parent web's
    ''' QueryUserName result is used if it is neither Nothing nor empty; otherwise the value with
    ''' its tag trimmed is returned.
    ''' </summary>
    Public Function GetSingleUser(ByVal taggedUser As String) As String
      Dim userID As String = String.Empty
      Dim userLoginName As String = String.Empty
      userID = SPFile.GetTaggedID(taggedUser)
      userLoginName = SPFile.TrimTaggedID(taggedUser)
      If Not userID.Trim = String.Empty Then
        Dim resolvedLoginName As String = Me._file.ContainingList.ParentWeb.QueryUserName(userID)
        If Not resolvedLoginName Is Nothing Then
          If Not resolvedLoginName = String.Empty Then
            userLoginName = resolvedLoginName
          End If
        End If
      End If
      Return userLoginName
    End Function

    ''' <summary>
    ''' Walks parts split on XMetadata_And; each integer part is resolved to a login name, and an
    ''' unresolved one falls back to the part right after it. Non-numeric parts are never added on
    ''' their own. Example: parts 7, userA, 9, userB where 7 resolves to nameA and 9 does not give
    ''' "nameA" + sep + "userB" + sep.
    ''' </summary>
    Public Function GetMultiUserEx(ByVal value As String) As String
      Dim user() As String = value.Split(New String() {DockitResources.XMetadata_And}, StringSplitOptions.RemoveEmptyEntries)
      Dim result As Integer
      Dim fieldvalue As String = String.Empty
      Dim index As Integer = 0
      For Each userID As String In user
        If Integer.TryParse(userID, result) Then
          ' The parsed number is turned back into text, so a part such as "007" is queried as "7".
          Dim resolvedLoginName As String = Me._file.ContainingList.ParentWeb.QueryUserName(CType(result, String))
          If resolvedLoginName IsNot Nothing AndAlso Not resolvedLoginName = String.Empty Then
            fieldvalue &= resolvedLoginName & DockitResources.Semicolon_Replacement
          Else
            ' When the last part is numeric and unresolved, there is no element after it and
            ' nothing is added.
            If index + 1 < user.Length Then
              resolvedLoginName = user(index + 1)
              fieldvalue &= resolvedLoginName & DockitResources.Semicolon_Replacement
            End If
          End If
        End If
        ' Counts every part, numeric or not, so index + 1 always points at the part following the
        ' current one.
        index += 1
      Next
      Return fieldvalue
    End Function
#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposed Then
      End If
      ' Only the flag is set, so repeated calls do nothing more than the first.
      Me.disposed = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
