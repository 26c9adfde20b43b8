Imports System.Runtime.InteropServices

Namespace Pelvera.DocKIT.Utilities.FileSystem
Partial Friend Class CFileProperties

    ''' <summary>
    ''' Reads the document summary information property set (company, manager, counts) of a
    ''' compound file into a new CFileProperties, as GetStorageSummaryProperties does for the
    ''' summary information set. A file without that set gives default values.
    ''' </summary>
    Private Function GetSummaryAndAdvancedProperties(ByVal filename As String) As IFSAdvancedProperties
        Dim FProp As New CFileProperties
        Dim IStg As IPropertySetStorage = Nothing
        Dim hr As Integer = FileParsers.MSStorageIO.StgOpenStorageEx(filename, &H10, &H4, 0, 0, 0, IID_IPropertySetStorage, IStg)
        If hr <> 0 Then
            Throw New Exception(String.Format(KDocProperties.PropertiesReadError, CType(hr, StorageHResults).ToString(), hr))
        End If
        Dim Storage As IPropertyStorage = Nothing
        Try
            hr = IStg.Open(FMTID_DocSummaryInformation, FSFileOpenAttr.Type.ShareExclusive, Storage)
            If hr <> 0 Then Return FProp
            Dim itr As IEnumStatPropertyStorage = Nothing
            hr = Storage.Enum(itr)
            If hr <> 0 Then
                Throw New Exception(String.Format(KDocProperties.PropertiesEnumReadError, hr, Convert.ToString(hr, 16), CType(hr, StorageHResults).ToString()))
            End If
            Dim cFetched As Integer = 0
            Do
                Dim id As New StatPropStg
                hr = itr.Next(1, id, cFetched)
                If cFetched > 0 Then
                    Dim propSpecification As New PropSpec
                    propSpecification.propertyID = id.propid
                    propSpecification.ulKind = PropKind
                    Dim propVar As New [Variant]
                    hr = Storage.ReadMultiple(1, propSpecification, propVar)
                    Dim text As String = Nothing
                    If id.vt = VarTypes.VT_LPSTR Then text = propVar.GetAnsiString()
                    If id.vt = VarTypes.VT_LPWSTR Then text = propVar.GetUniString()
                    Select Case CType(id.propid, FSAdvancedPropertyID)
                        Case FSAdvancedPropertyID.PID_CATEGORY : FProp.Category = text
                        Case FSAdvancedPropertyID.PID_PRESFORMAT : FProp.PresentationFormat = text
                        Case FSAdvancedPropertyID.PID_MANAGER : FProp.Manager = text
                        Case FSAdvancedPropertyID.PID_COMPANY : FProp.Comapany = text
                        Case FSAdvancedPropertyID.PID_BYTECOUNT : FProp.ByteCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_LINECOUNT : FProp.LineCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_PARCOUNT : FProp.ParagraphCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_SLIDECOUNT : FProp.SlideCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_NOTECOUNT : FProp.NoteCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_HIDDENCOUNT : FProp.HiddenCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_MMCLIPCOUNT : FProp.MultiMediaClipCount = propVar.GetInteger()
                        Case FSAdvancedPropertyID.PID_LINKSDIRTY : FProp.LinksDirty = propVar.GetBoolean()
                        Case FSAdvancedPropertyID.PID_CHARCOUNT2 : FProp.CharacterCountWithSpaces = propVar.GetInteger()
                    End Select
                End If
            Loop While cFetched <> 0
            Marshal.ReleaseComObject(itr)
        Finally
            If Storage IsNot Nothing Then Marshal.ReleaseComObject(Storage)
            Marshal.ReleaseComObject(IStg)
        End Try
        Return FProp
    End Function

    ''' <summary>
    ''' A Visio drawing is a compound file: its special properties are its summary and document
    ''' summary properties by name.
    ''' </summary>
    Private Function GetVisioSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim summary As CFileProperties = DirectCast(GetStorageSummaryProperties(filename), CFileProperties)
        Dim advanced As CFileProperties = DirectCast(GetSummaryAndAdvancedProperties(filename), CFileProperties)
        Dim d As IDictionary(Of String, Object) = summary.SummaryEnum()
        For Each pair As KeyValuePair(Of String, Object) In advanced.AdvancedEnum()
            If Not d.ContainsKey(pair.Key) Then d.Add(pair.Key, pair.Value)
        Next
        Return d
    End Function

End Class
End Namespace
