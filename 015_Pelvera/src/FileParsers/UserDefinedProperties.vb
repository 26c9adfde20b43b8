' Reads a file's user-defined (custom) document properties into a dictionary keyed by lower-cased
' property name. OpenPropertyReader only records the path, and it must be called before Count or
' GetItem. Each of those re-reads the file on every access. Files with an Open XML extension are
' passed to OpenXmlDocument. Every other file is opened through COM structured storage: the
' user-defined property set is opened, its entries are enumerated, and each value is read by its
' id and converted according to its variant type. The COM objects are released in a Finally block
' however the read ends.
Imports Pelvera.DocKIT.Utilities.FileSystem
Imports Pelvera.DocKIT.Core.Logging
Namespace FileParsers
        Class UserDefinedProperties
                Implements Pelvera.DocKIT.Utilities.FileSystem.IFSCustomProperties

#Region "Varibles"
                ''' <summary>
                ''' Set only by OpenPropertyReader; Count and GetItem derive the file's extension
                ''' from it, so it must be set before either is used.
                ''' </summary>
                Private mFilePath As String
                ' PROPSPEC kinds: a property is named by its name or by its id.
                Private Enum PropKind
                        Name = 0
                        ID = 1
                End Enum

                ''' <summary>
                ''' Member names are extensions without the dot, matched by name through
                ''' Enum.IsDefined after the extension is lower-cased and stripped, so "Report.DOCX"
                ''' gives "docx" and matches.
                ''' </summary>
                Private Enum XmlDocumentType
                        docx
                        xlsx
                        pptx
                        xltx
                End Enum
                ''' <summary>
                ''' Property names that are skipped; Enum.IsDefined compares strings
                ''' case-sensitively, so "_PID_GUID" is skipped but "_pid_guid" is kept.
                ''' </summary>
                Private Enum UnwantedProperties
                        _PID_GUID
                        _PID_HLINKS
                        _PID_LINKBASE
                        _VPID_ALTERNATENAMES
                        _TemplateID
                End Enum
#End Region

#Region "GUIDs"
                ''' <summary>
                ''' A new Guid is parsed from the setting on every access; New Guid throws if the
                ''' setting is not in a valid GUID format.
                ''' </summary>
                Private Shared ReadOnly Property FMTID_UserDefinedProperties() As Guid
                        Get
                                Return New Guid(My.Settings.guid_FMTID_UserDefinedProperties)
                        End Get
                End Property
                ''' <summary>
                ''' Passed as the requested interface id, so StgOpenStorageEx returns the file's
                ''' property set storage in isthstore.
                ''' </summary>
                Private Shared ReadOnly Property IID_IPropertySetStorage() As Guid
                        Get
                                Return New Guid(My.Settings.guid_IID_IPropertySetStorage)
                        End Get
                End Property
#End Region

#Region "Methods"

                ''' <summary>
                ''' Returns the dictionary on normal completion, including an empty one when the
                ''' property set cannot be opened, and returns Nothing only when an exception
                ''' reaches the outer Catch.
                ''' </summary>
                Private Function ParseFile() As IDictionary(Of String, Object)
                        ' Declared outside the Try so that the Finally block can release whichever
                        ' COM objects were obtained.
                        Dim isthstore As IPropertySetStorage = Nothing
                        Dim ThePropertySetStorage As IPropertyStorage = Nothing
                        Dim eIpss As IEnumStatPropertyStorage = Nothing
                        Try
                                Dim hRes As Integer
                                Dim sps As StatPropStg
                                Dim celtFetched As Integer
                                Dim rgelt As [Variant]
                                Dim aCustom As New Dictionary(Of String, Object)
                                Dim xProp As PropSpec
                                hRes = MSStorageIO.StgOpenStorageEx(mFilePath, FSFileOpenAttr.Type.Direct Or _
                                                                                          FSFileOpenAttr.Type.Read Or _
                                                                                          FSFileOpenAttr.Type.ShareExclusive, StgFmt.STGFMT_ANY, 0, 0, 0, _
                                                                                          IID_IPropertySetStorage, isthstore)
                                ' A failed open is only logged; isthstore is then Nothing, the
                                ' next call throws, and the outer Catch makes the method return
                                ' Nothing.
                                If hRes <> StorageHResults.S_OK Then LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_FileProps, My.Settings.IPSStorage_Create_SRId, {String.Format(My.Settings.IPSStorage_Create_Message, CType(hRes, StorageHResults).ToString, hRes)})
                                ThePropertySetStorage = Nothing
                                hRes = isthstore.Open(FMTID_UserDefinedProperties, FSFileOpenAttr.Type.ShareExclusive, ThePropertySetStorage)
                                ' A file with no user-defined property set, or one that cannot be
                                ' opened, yields an empty dictionary without logging.
                                If hRes <> StorageHResults.S_OK Then
                                        Return aCustom
                                End If
                                eIpss = Nothing
                                hRes = ThePropertySetStorage.Enum(eIpss)
                                ' As with the open, an enumeration failure is only logged; the
                                ' Next call on a Nothing enumerator then throws into the outer
                                ' Catch.
                                If hRes <> StorageHResults.S_OK Then LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_FileProps, My.Settings.IPSStorage_Create_SRId, {String.Format(My.Settings.IPSStorage_Create_Message, CType(hRes, StorageHResults).ToString, hRes)})
                                celtFetched = 0
                                rgelt = Nothing
                                Do
                                        sps = Nothing
                                        ' Fetches one entry per call; celtFetched becomes 0 when
                                        ' the enumeration is exhausted, and that ends the loop.
                                        hRes = eIpss.Next(1, sps, celtFetched)
                                        If celtFetched > 0 Then
                                                ' Entries that carry only an id and no name are
                                                ' skipped, because the dictionary is keyed by name.
                                                If Not String.IsNullOrEmpty(sps.lpwstrName) Then
                                                        If Not [Enum].IsDefined(GetType(UnwantedProperties), sps.lpwstrName) Then
                                                                Try
                                                                        xProp = Nothing
                                                                        xProp.propertyID = sps.propid
                                                                        ' The value is requested by property id rather than
                                                                        ' by name, using the id from the enumerated entry.
                                                                        xProp.ulKind = PropKind.ID
                                                                        hRes = ThePropertySetStorage.ReadMultiple(1, xProp, rgelt)
                                                                        ' Only these variant types are stored; an entry of
                                                                        ' any other type (for example VT_LPWSTR or VT_UI4)
                                                                        ' is read but never added.
                                                                        Select Case sps.vt
                                                                                Case VarEnum.VT_I2, VarEnum.VT_I4, VarEnum.VT_I1
                                                                                        ' Dictionary.Add throws on a duplicate key, so two
                                                                                        ' names that differ only in case clash after
                                                                                        ' ToLower; the inner Catch logs this and enumeration
                                                                                        ' continues.
                                                                                        aCustom.Add(sps.lpwstrName.ToLower, rgelt.GetInteger)
                                                                                Case VarEnum.VT_BOOL
                                                                                        aCustom.Add(sps.lpwstrName.ToLower, rgelt.GetBoolean)
                                                                                Case VarEnum.VT_VARIANT, VarEnum.VT_LPSTR
                                                                                        aCustom.Add(sps.lpwstrName.ToLower, rgelt.GetAnsiString)
                                                                                Case VarEnum.VT_FILETIME
                                                                                        aCustom.Add(sps.lpwstrName.ToLower, rgelt.GetDate)
                                                                                Case VarEnum.VT_R8
                                                                                        aCustom.Add(sps.lpwstrName.ToLower, rgelt.GetDouble)
                                                                        End Select
                                                                Catch ex As Exception
                                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_FileProps, My.Settings.IPSStorage_Create_SRId, {My.Settings.IPSStorage_ReadData_Message & ex.Message})
                                                                End Try
                                                        End If
                                                End If
                                        End If
                                Loop While (celtFetched <> 0)
                                Return aCustom
                        Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_FileProps, My.Settings.IPSStorage_Create_SRId, {My.Settings.IPSStorage_ReadData_Message & ex.Message})
                        Finally
                                If eIpss IsNot Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(eIpss)
                                If ThePropertySetStorage IsNot Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(ThePropertySetStorage)
                                If isthstore IsNot Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(isthstore)
                        End Try
                        ' Reached only after the outer Catch, because both successful paths return
                        ' inside the Try.
                        Return Nothing
                End Function

#End Region

                ''' <summary>
                ''' The count comes from a full re-read: the Open XML branch calls
                ''' ReadXmlBasedDocument directly, and the other branch builds the whole dictionary
                ''' through GetItem.
                ''' </summary>
                Public ReadOnly Property Count() As Integer Implements Pelvera.DocKIT.Utilities.FileSystem.IFSCustomProperties.Count
                        Get
                                If [Enum].IsDefined(GetType(XmlDocumentType), LCase(IO.Path.GetExtension(mFilePath)).TrimStart("."c)) Then
                                        Return ReadXmlBasedDocument(mFilePath).Count
                                Else
                                        Return GetItem.Count
                                End If
                        End Get
                End Property

                ''' <summary>
                ''' Only stores the path; the file is not touched until Count or GetItem is read.
                ''' </summary>
                Public Sub OpenPropertyReader(ByVal filepath As String)
                        mFilePath = filepath
                End Sub

                ''' <summary>
                ''' A new dictionary is built on each access; on the structured-storage branch a
                ''' Nothing from ParseFile is replaced by an empty dictionary, so that branch never
                ''' returns Nothing.
                ''' </summary>
                Public ReadOnly Property GetItem() As System.Collections.Generic.IDictionary(Of String, Object) Implements Pelvera.DocKIT.Utilities.FileSystem.IFSCustomProperties.GetItem
                        Get
                                If [Enum].IsDefined(GetType(XmlDocumentType), LCase(IO.Path.GetExtension(mFilePath)).TrimStart("."c)) Then
                                        Return ReadXmlBasedDocument(mFilePath)
                                Else
                                        Return If(ParseFile(), New Dictionary(Of String, Object))
                                End If
                        End Get
                End Property

                ''' <summary>
                ''' An exception from Open is logged and not rethrown, and the result is still taken
                ''' from oaspose.CustomProperties.
                ''' </summary>
                Private Function ReadXmlBasedDocument(ByVal Filepath As String) As IDictionary(Of String, Object)
                        Dim oaspose As New OpenXmlDocument
                        Try
                                oaspose.Open(Filepath, True)
                        Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_FileProps, My.Settings.OpenXmlDoc_Constructor_SRId, {My.Settings.OpenXmlDoc_Constructor_Message & ex.Message})
                        End Try
                        Return oaspose.CustomProperties.GetItem
                End Function

                Public Sub Add(ByVal PropName As String, ByVal Value As String) Implements Pelvera.DocKIT.Utilities.FileSystem.IFSCustomProperties.Add
                End Sub

        End Class
End Namespace
