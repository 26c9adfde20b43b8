' Reads document metadata from a zip-based package file and exposes it through the IFS document
' and property interfaces. Open stores the path and hands the document to a nested
' XmlPropertyReader. The reader opens the file as a zip archive, copies up to three entries into
' memory and parses each one with an XML reader. The parsers write straight into the public fields
' of three property holders that the document creates once and owns. The interface properties only
' return those fields, and their setters discard any value. Each failure along the way is rethrown
' as a new Exception carrying the original message, so reading stops at the first part that fails.
Imports System.IO
Imports System.Xml
Imports Pelvera.DocKIT.Utilities.FileSystem

Namespace FileParsers

    ''' <summary>
    ''' The holders are handed out through interface properties. Reading fills them in place, so a
    ''' reference obtained before Open still sees the parsed values afterwards.
    ''' </summary>
    Friend Class OpenXmlDocument
        Implements IFSDocument

        ''' <summary>
        ''' The three holders are created with the document and never replaced, so each Open fills
        ''' the same instances. Only the custom dictionary is cleared before refilling. Summary and
        ''' advanced fields keep values from an earlier read unless the new file supplies them
        ''' again.
        ''' </summary>
        Private _summaryProperties As OpenXmlSummaryProperties = New OpenXmlSummaryProperties()
        Private _advancedProperties As OpenXmlAdvancedProperties = New OpenXmlAdvancedProperties()
        Private _customProperties As OpenXmlCustomProperties = New OpenXmlCustomProperties()
        ''' <summary>
        ''' Set only while Open runs and released again by Close. The parsed values live in the
        ''' holders, not in the reader.
        ''' </summary>
        Private _propertyReader As XmlPropertyReader = Nothing
        ''' <summary>
        ''' Becomes True once the reader finds either of the first two package entries. It stays
        ''' False for a file that is not a zip archive.
        ''' </summary>
        Private _isOleFile As Boolean = False
        ''' <summary>
        ''' Must be assigned before the reader is attached, because OpenXmlPropertyReader copies it
        ''' at that moment.
        ''' </summary>
        Private _fileName As String = String.Empty

        ''' <summary>
        ''' Only drops the reader. The holders keep their values, so the properties stay readable
        ''' after Close.
        ''' </summary>
        Public Sub Close(ByVal SaveBeforeClose As Boolean) Implements IFSDocument.Close
            _propertyReader = Nothing
        End Sub

        ''' <summary>
        ''' The Boolean field is converted to String on return, giving "True" or "False". Assigned
        ''' values are ignored.
        ''' </summary>
        Public Property IsOleFile As String Implements IFSDocument.IsOleFile
            Get
                Return _isOleFile
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Runs the order the reader needs: store the path, attach this document as the store, then
        ''' read. A path that is not a zip archive passes without error and leaves every property at
        ''' its default.
        ''' </summary>
        Public Sub Open(ByVal sFileName As String, ByVal _ReadOnly As Boolean) Implements IFSDocument.Open
            _fileName = sFileName
            Try
                _propertyReader = New XmlPropertyReader()
                _propertyReader.OpenXmlPropertyReader(Me)
                _propertyReader.ReadProperties()
            Catch ex As Exception
                ' Callers receive a plain Exception holding the original message, whatever
                ' exception type was thrown underneath.
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The setter is empty, so the holder returned here cannot be swapped from outside; the
        ''' same holds for the custom and summary properties below.
        ''' </summary>
        Public Property AdvancedProperties As IFSAdvancedProperties Implements IFSDocument.AdvancedProperties
            Get
                Return _advancedProperties
            End Get
            Set(ByVal value As IFSAdvancedProperties)
            End Set
        End Property

        Public Property CustomProperties As IFSCustomProperties Implements IFSDocument.CustomProperties
            Get
                Return _customProperties
            End Get
            Set(ByVal value As IFSCustomProperties)
            End Set
        End Property

        Public Property SummaryProperties As IFSSummaryProperties Implements IFSDocument.SummaryProperties
            Get
                Return _summaryProperties
            End Get
            Set(ByVal value As IFSSummaryProperties)
            End Set
        End Property

        ''' <summary>
        ''' Reads the package parts of the file into the owning OpenXmlDocument instance. OpenXmlPropertyReader
        ''' must run before ReadProperties, otherwise there is no store and no file name.
        ''' </summary>
        Public Class XmlPropertyReader
            ''' <summary>
            ''' The document being filled. The reader writes that document's private fields
            ''' directly, which is allowed because this class is nested inside it.
            ''' </summary>
            Private _PropertyStore As OpenXmlDocument = Nothing
            Private _filename As String = String.Empty

            ''' <summary>
            ''' Must be called before ReadProperties. It binds the target document and snapshots its
            ''' file name, so a later change to the document's name is not seen by this reader.
            ''' </summary>
            Public Sub OpenXmlPropertyReader(ByVal propertyStore As OpenXmlDocument)
                _PropertyStore = propertyStore
                _filename = _PropertyStore._fileName
            End Sub

            ''' <summary>
            ''' Opens the file only when it is a zip archive, then handles three entries in a fixed
            ''' order. The first two feed the summary and advanced fields, and the third feeds the
            ''' custom dictionary. A missing entry is skipped silently. An exception in any step
            ''' aborts the remaining entries, while the Finally block still disposes the archive and
            ''' the file stream.
            ''' </summary>
            Public Sub ReadProperties()
                Dim zipArchive As FileSystem.ZipFile = Nothing
                Try
                    If FileSystem.ZipFile.IsZipFile(_filename) Then
                        ' FileShare.ReadWrite lets the file open even while another handle has it
                        ' open for writing; this method itself only reads.
                        Dim fileStream As New FileStream(_filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Try
                            zipArchive = FileSystem.ZipFile.ReadZipFile(fileStream)
                            ' When ReadZipFile yields Nothing, no entry is read and no error is
                            ' raised.
                            If zipArchive IsNot Nothing Then
                                Dim appEntry As FileSystem.ZipEntry = Nothing
                                ' The three entry names come from f.hx calls. Each is checked with
                                ' EntryFileNames.Contains before the archive is indexed by it.
                                Dim appxmlname As String = f.hx.ept()
                                Dim coreXmlName As String = f.hx.epu()
                                Dim customxmlname As String = f.hx.epv()
                                Try
                                    If zipArchive.EntryFileNames.Contains(appxmlname) Then
                                        appEntry = zipArchive(appxmlname)
                                        If appEntry IsNot Nothing Then
                                            ' Each entry is copied into its own MemoryStream, so
                                            ' parsing never reads from the archive stream itself.
                                            Dim PropertyStream As New MemoryStream
                                            appEntry.Extract(PropertyStream)
                                            ' Extracting writes to the stream and leaves its
                                            ' position at the end. Rewinding to 0 is required, or
                                            ' the XML reader would find no content.
                                            PropertyStream.Position = 0
                                            ' Set before parsing, so the flag is True even when
                                            ' ReadAppProperties then throws.
                                            _PropertyStore._isOleFile = True
                                            ReadAppProperties(PropertyStream)
                                            appEntry = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(ex.Message)
                                End Try
                                Try
                                    If zipArchive.EntryFileNames.Contains(coreXmlName) Then
                                        appEntry = zipArchive(coreXmlName)
                                        If appEntry IsNot Nothing Then
                                            Dim coreStream As New MemoryStream
                                            appEntry.Extract(coreStream)
                                            coreStream.Position = 0
                                            ' Either this entry or the previous one is enough to
                                            ' set the flag; the custom entry below never sets it.
                                            _PropertyStore._isOleFile = True
                                            ReadCoreProperties(coreStream)
                                            appEntry = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(ex.Message)
                                End Try
                                Try
                                    ' Reached only after the first two entries were handled
                                    ' without an exception, since any earlier failure leaves this
                                    ' block.
                                    If zipArchive.EntryFileNames.Contains(customxmlname) Then
                                        appEntry = zipArchive(customxmlname)
                                        If appEntry IsNot Nothing Then
                                            Dim customPropStream As New MemoryStream()
                                            appEntry.Extract(customPropStream)
                                            customPropStream.Position = 0
                                            ReadCustomProperties(customPropStream)
                                            appEntry = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(ex.Message)
                                End Try
                            End If
                        Catch ex As Exception
                            Throw New Exception(ex.Message)
                        Finally
                            ' The archive is disposed before the stream it was read from. Because
                            ' fileStream is created outside the inner Try, it is disposed even
                            ' when ReadZipFile throws.
                            If zipArchive IsNot Nothing Then zipArchive.Dispose()
                            fileStream.Dispose()
                        End Try
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Walks every node in the stream and dispatches on its name. Numeric elements go
            ''' through TryParse, so "12" stores 12, while "n/a" or an empty text stores 0 instead
            ''' of failing. When an element occurs more than once, the last occurrence wins. The
            ''' method is public, but it needs OpenXmlPropertyReader to have bound the store first.
            ''' </summary>
            Public Sub ReadAppProperties(ByVal appStream As Stream)
                Try
                    Dim xmlAppReader As New XmlTextReader(appStream)
                    ' Clearing the resolver stops the reader from fetching external DTDs or
                    ' entities referenced in the entry.
                    xmlAppReader.XmlResolver = Nothing
                    Dim advanced As OpenXmlAdvancedProperties = _PropertyStore._advancedProperties
                    Dim summary As OpenXmlSummaryProperties = _PropertyStore._summaryProperties

                    While xmlAppReader.Read()
                        ' Name is the qualified name, prefix included. The namespace URI plays no
                        ' part in the matching.
                        Dim strAppElementName As String = xmlAppReader.Name
                        ' The Case values are method calls, evaluated top to bottom for each node
                        ' until one matches. The first match wins.
                        Select Case strAppElementName

                            Case f.hx.epf()
                                ' ReadString on a start element returns its text content and
                                ' leaves the reader on the end tag, which the next Read moves
                                ' past.
                                summary._applicationName = xmlAppReader.ReadString()

                            Case f.hx.ddl()
                                summary._template = xmlAppReader.ReadString()

                            Case f.hx.epg()
                                Dim strNum As String = xmlAppReader.ReadString()
                                ' summary._totalEditTime is an Object field passed ByRef to an
                                ' Integer parameter. VB therefore passes a temporary and copies
                                ' the result back as a boxed Integer; a failed parse stores 0.
                                Integer.TryParse(strNum, summary._totalEditTime)

                            Case f.hx.eph()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, summary._pagecount)

                            Case f.hx.epi()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, summary._wordCount)

                            Case f.hx.epj()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, summary._characterCount)

                            Case f.hx.epk()
                                Dim strNum As String = xmlAppReader.ReadString()
                                ' _documentSecurity is a String, so the Integer result is copied
                                ' back as its text. For example, "8" stays "8", but "x" becomes
                                ' "0".
                                Integer.TryParse(strNum, summary._documentSecurity)

                            Case f.hx.epl()
                                Dim strNum As String = xmlAppReader.ReadString()
                                ' The line and paragraph counts go to the advanced holder, not to
                                ' the summary one.
                                Integer.TryParse(strNum, advanced._lineCount)

                            Case f.hx.epm()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, advanced._paragraphCount)

                            Case f.hx.dcy()
                                ' dcy and dcz are also the keys AdvancedEnum uses when it reports
                                ' these same two fields.
                                advanced._manager = xmlAppReader.ReadString()

                            Case f.hx.dcz()
                                advanced._company = xmlAppReader.ReadString()

                            Case f.hx.epn()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, advanced._characterCountWithSpaces)

                            Case f.hx.epo()
                                advanced._version = xmlAppReader.ReadString()

                            Case f.hx.epp()
                                Dim strNumDoc As String = xmlAppReader.ReadString()
                                ' Boolean.TryParse accepts "True" or "False" in any letter case,
                                ' with surrounding whitespace trimmed. "1" or "0" fail and store
                                ' False.
                                Boolean.TryParse(strNumDoc, advanced._sharedDocument)

                            Case f.hx.dco()
                                Dim strNumPresentFormat As String = xmlAppReader.ReadString()
                                ' Stored as raw text. f.hx.dco is also AdvancedEnum's key for this
                                ' field.
                                advanced._presentationFormat = strNumPresentFormat

                            Case f.hx.epq()
                                Dim strNum As String = xmlAppReader.ReadString()
                                ' The slide, note, hidden-slide and clip counts follow the same
                                ' TryParse rule. For example, "3" gives 3, but "3.0" gives 0,
                                ' because the default integer style rejects a decimal point.
                                Integer.TryParse(strNum, advanced._slideCount)

                            Case f.hx.ζ()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, advanced._noteCount)

                            Case f.hx.epr()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, advanced._hiddenSlideCount)

                            Case f.hx.eps()
                                Dim strNum As String = xmlAppReader.ReadString()
                                Integer.TryParse(strNum, advanced._multimediaClipCount)

                        End Select
                    End While
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try

            End Sub

            ''' <summary>
            ''' Performs the same node walk as ReadAppProperties, filling text fields and three
            ''' dates. Date text goes through CDate, which follows the current culture's parsing
            ''' rules, and then through ToLocalTime. ToLocalTime treats a value of Unspecified kind
            ''' as UTC and leaves one already marked Local unchanged. Text that cannot be parsed as
            ''' a date throws, ending the walk; fields read before that point keep their new values.
            ''' </summary>
            Public Sub ReadCoreProperties(ByVal coreStream As Stream)
                Try
                    Dim xmlCoreReader As New XmlTextReader(coreStream)
                    ' The external-resource lookup is disabled here for the same reason as in the
                    ' app reader.
                    xmlCoreReader.XmlResolver = Nothing
                    Dim advanced As OpenXmlAdvancedProperties = _PropertyStore._advancedProperties
                    Dim summary As OpenXmlSummaryProperties = _PropertyStore._summaryProperties
                    Dim doc As DateTime = DateTime.UtcNow

                    While xmlCoreReader.Read()
                        Dim strCoreElementName As String = xmlCoreReader.Name
                        Select Case strCoreElementName

                            Case f.hx.dst()
                                summary._title = xmlCoreReader.ReadString()

                            Case f.hx.dsu()
                                summary._subject = xmlCoreReader.ReadString()

                            Case f.hx.eox()
                                summary._author = xmlCoreReader.ReadString()

                            Case f.hx.eoy()
                                summary._keywords = xmlCoreReader.ReadString()

                            Case f.hx.dss()
                                summary._comments = xmlCoreReader.ReadString()

                            Case f.hx.eoz()
                                summary._lastSavedBy = xmlCoreReader.ReadString()

                            Case f.hx.epa()
                                summary._revisionNumber = xmlCoreReader.ReadString()

                            Case f.hx.epb()
                                ' doc is overwritten here before any use, so its starting value
                                ' never reaches a field.
                                doc = CDate(xmlCoreReader.ReadString())
                                summary._dateCreated = doc.ToLocalTime()

                            Case f.hx.epc()
                                doc = CDate(xmlCoreReader.ReadString())
                                summary._dateLastSaved = doc.ToLocalTime()

                            Case f.hx.epd()
                                doc = CDate(xmlCoreReader.ReadString())
                                summary._dateLastPrinted = doc.ToLocalTime()

                            Case f.hx.epe()
                                ' Category is written to the advanced holder only.
                                advanced._category = xmlCoreReader.ReadString()
                        End Select
                    End While
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Loads the whole entry into an XmlDocument and binds the prefix from f.hx.eou to the
            ''' URI held in a root attribute named by f.hx.eov. It then selects nodes with the
            ''' f.hx.eow XPath under that binding. Each selected node adds one entry: its name
            ''' attribute, lowercased, as the key and its InnerText as the value. A Nothing stream
            ''' is skipped and leaves the existing entries untouched.
            ''' </summary>
            Private Sub ReadCustomProperties(ByRef customPropStream As Stream)
                Try
                    If customPropStream IsNot Nothing Then
                        Dim xmlCustomReader As New XmlTextReader(customPropStream)
                        xmlCustomReader.XmlResolver = Nothing
                        Dim custom As OpenXmlCustomProperties = _PropertyStore._customProperties
                        Dim xmlDoc As XmlDocument = Nothing
                        Dim nsmgr As XmlNamespaceManager = Nothing
                        xmlDoc = New XmlDocument()
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.Load(xmlCustomReader)
                        nsmgr = New XmlNamespaceManager(xmlCustomReader.NameTable)
                        ' If the root lacks that attribute, Attributes returns Nothing and reading
                        ' Value throws. In that case nothing is loaded and the old entries
                        ' survive, because Clear only runs afterwards.
                        nsmgr.AddNamespace(f.hx.eou(), xmlDoc.DocumentElement.Attributes(f.hx.eov()).Value)
                        Dim nodes As XmlNodeList = xmlDoc.SelectNodes(f.hx.eow(), nsmgr)
                        ' Cleared only after the query has succeeded. From here on, a failure
                        ' leaves a partly filled dictionary.
                        custom._customColl.Clear()
                        For Each node As XmlNode In nodes
                            Try
                                Dim name As String = node.Attributes(f.hx.csf()).Value
                                ' InnerText joins the text of all descendants, so a value wrapped
                                ' in a child element comes back as that child's text. Each value
                                ' is stored as a String despite the Object value type.
                                Dim ValueS As String = node.InnerText
                                ' Keys are lowercased, so names that differ only in case collide.
                                ' For example, "Client" and then "client" both map to "client";
                                ' the second Add throws and stops the loop, keeping the entries
                                ' added so far. A node without the name attribute fails the same
                                ' way.
                                custom._customColl.Add(name.ToLower(), ValueS)
                            Catch ex As Exception
                                Throw New Exception(ex.Message)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' A holder whose public fields are written by XmlPropertyReader. Each interface property
    ''' returns one field and ignores assignment. Fields the reader never reaches keep their type
    ''' defaults: Nothing, 0 or False.
    ''' </summary>
    Friend Class OpenXmlSummaryProperties
        Implements IFSSummaryProperties
        Public _applicationName As String
        Public _author As String
        Public _category As String
        Public _characterCount As Integer
        Public _comments As String
        ''' <summary>
        ''' The date fields hold Date's default value until a matching element is read.
        ''' </summary>
        Public _dateCreated As Date
        Public _dateLastPrinted As Date
        Public _dateLastSaved As Date
        Public _pagecount As Integer
        ''' <summary>
        ''' After a read, this holds the digits copied back from Integer.TryParse; Security turns
        ''' them back into an Integer.
        ''' </summary>
        Public _documentSecurity As String
        Public _keywords As String
        Public _lastSavedBy As String
        Public _paragraphCount As Integer
        Public _revisionNumber As String
        Public _sharedDocument As Boolean
        Public _subject As String
        Public _template As String
        Public _thumbnail As String = Nothing
        Public _title As String
        ''' <summary>
        ''' Declared as Object, so it can carry the boxed Integer from TryParse. It is Nothing when
        ''' no matching element was read.
        ''' </summary>
        Public _totalEditTime As Object
        Public _version As String
        Public _wordCount As Integer

        Public Property ApplicationName As String Implements IFSSummaryProperties.ApplicationName
            Get
                Return _applicationName
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Author As String Implements IFSSummaryProperties.Author
            Get
                Return _author
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property CharacterCount As Integer Implements IFSSummaryProperties.CharacterCount
            Get
                Return _characterCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Comments As String Implements IFSSummaryProperties.Comments
            Get
                Return _comments
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property CreationTime As Date Implements IFSSummaryProperties.CreationTime
            Get
                Return _dateCreated
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        ''' <summary>
        ''' Returns Date's default value whatever was parsed. The parsed edit time is exposed only
        ''' through TotalEditingTime.
        ''' </summary>
        Public Property EditTime As Date Implements IFSSummaryProperties.EditTime
            Get
                Dim emptyTime As Date
                Return emptyTime
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property Keywords As String Implements IFSSummaryProperties.Keywords
            Get
                Return _keywords
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property LastAuthor As String Implements IFSSummaryProperties.LastAuthor
            Get
                Return _lastSavedBy
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property LastPrintedTime As Date Implements IFSSummaryProperties.LastPrintedTime
            Get
                Return _dateLastPrinted
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property LastSaveTime As Date Implements IFSSummaryProperties.LastSaveTime
            Get
                Return _dateLastSaved
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property PageCount As Integer Implements IFSSummaryProperties.PageCount
            Get
                Return _pagecount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property RevisionNumber As String Implements IFSSummaryProperties.RevisionNumber
            Get
                Return _revisionNumber
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' CInt parses the stored text, so "4" gives 4.
        ''' </summary>
        Public Property Security As Integer Implements IFSSummaryProperties.Security
            Get
                Return CInt(_documentSecurity)
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Subject As String Implements IFSSummaryProperties.Subject
            Get
                Return _subject
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Template As String Implements IFSSummaryProperties.Template
            Get
                Return _template
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Thumbnail As Object Implements IFSSummaryProperties.Thumbnail
            Get
                Return _thumbnail
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        Public Property Title As String Implements IFSSummaryProperties.Title
            Get
                Return _title
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property TotalEditingTime As Object Implements IFSSummaryProperties.TotalEditingTime
            Get
                ' The boxed Integer is returned as is, so callers must unbox or convert it
                ' themselves.
                Return _totalEditTime
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        Public Property WordCount As Integer Implements IFSSummaryProperties.WordCount
            Get
                Return _wordCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Builds a new dictionary on every call, so callers get a snapshot of the fields at that
        ''' moment and may change it freely. Two entries hold the value returned by f.hx.dcx()
        ''' rather than a field. Dictionary.Add throws on a repeated key, so the f.hx keys used here
        ''' must all be distinct.
        ''' </summary>
        Public Function SummaryEnum() As IDictionary(Of String, Object) Implements IFSSummaryProperties.SummaryEnum
            Try
                Dim coll As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                coll.Add(f.hx.ddb(), _applicationName)
                coll.Add(f.hx.ddc(), _characterCount)
                coll.Add(f.hx.ddd(), _dateCreated)
                coll.Add(f.hx.dde(), f.hx.dcx())
                coll.Add(f.hx.ddf(), _lastSavedBy)
                coll.Add(f.hx.ddg(), _dateLastPrinted)
                coll.Add(f.hx.ddh(), _dateLastSaved)
                coll.Add(f.hx.ddi(), _pagecount)
                coll.Add(f.hx.ddj(), _revisionNumber)
                coll.Add(f.hx.ddk(), _documentSecurity)
                coll.Add(f.hx.dcy(), f.hx.dcx())
                coll.Add(f.hx.ddl(), _template)
                coll.Add(f.hx.ddm(), _thumbnail)
                coll.Add(f.hx.ddn(), _totalEditTime)
                coll.Add(f.hx.ddo(), _wordCount)
                Return coll
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Follows the same pattern as the summary holder: public fields written by the reader, getters
    ''' that return them and setters that ignore assignment.
    ''' </summary>
    Friend Class OpenXmlAdvancedProperties
        Implements IFSAdvancedProperties
        Public _applicationName As String
        Public _author As String
        Public _byteCount As Integer = 0
        Public _category As String
        Public _characterCount As Integer
        Public _characterCountWithSpaces As Integer
        Public _comments As String
        Public _company As String
        Public _dateCreated As Date
        Public _dateLastPrinted As Date
        Public _dateLastSaved As Date
        Public _digitalSignature As String = Nothing
        Public _documentSecurity As String
        Public _hiddenSlideCount As Integer
        Public _keywords As String
        Public _lastSavedBy As String
        Public _lineCount As Integer
        Public _manager As String = Nothing
        Public _multimediaClipCount As Integer
        Public _noteCount As Integer
        Public _pageCount As Integer
        Public _paragraphCount As Integer
        Public _presentationFormat As String
        Public _revisionNumber As String
        Public _sharedDocument As Boolean
        Public _slideCount As Integer
        Public _subject As String
        Public _template As String
        Public _thumbnail As String = Nothing
        Public _title As String
        Public _totalEditTime As Object
        Public _version As String
        Public _wordCount As Integer

        Public Property ByteCount As Integer Implements IFSAdvancedProperties.ByteCount
            Get
                Return _byteCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Category As String Implements IFSAdvancedProperties.Category
            Get
                Return _category
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property CharacterCountWithSpaces As Integer Implements IFSAdvancedProperties.CharacterCountWithSpaces
            Get
                Return _characterCountWithSpaces
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Returns _company, which is filled from the element matched by f.hx.dcz.
        ''' </summary>
        Public Property Comapany As String Implements IFSAdvancedProperties.Comapany
            Get
                Return _company
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Returns _hiddenSlideCount, which is filled by the f.hx.epr case.
        ''' </summary>
        Public Property HiddenCount As Integer Implements IFSAdvancedProperties.HiddenCount
            Get
                Return _hiddenSlideCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property LineCount As Integer Implements IFSAdvancedProperties.LineCount
            Get
                Return _lineCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Always False, because it returns an uninitialized local whose default is False.
        ''' </summary>
        Public Property LinksDirty As Boolean Implements IFSAdvancedProperties.LinksDirty
            Get
                Dim dirty As Boolean
                Return dirty
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public Property Manager As String Implements IFSAdvancedProperties.Manager
            Get
                Return _manager
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property MultiMediaClipCount As Integer Implements IFSAdvancedProperties.MultiMediaClipCount
            Get
                Return _multimediaClipCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property NoteCount As Integer Implements IFSAdvancedProperties.NoteCount
            Get
                Return _noteCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property ParagraphCount As Integer Implements IFSAdvancedProperties.ParagraphCount
            Get
                Return _paragraphCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property PresentationFormat As String Implements IFSAdvancedProperties.PresentationFormat
            Get
                Return _presentationFormat
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property SlideCount As Integer Implements IFSAdvancedProperties.SlideCount
            Get
                Return _slideCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Like SummaryEnum, this builds a fresh dictionary on each call. The keys dco, dcy and dcz
        ''' are the same f.hx calls that ReadAppProperties matches as element names, so each of
        ''' those values sits under the name it was read from.
        ''' </summary>
        Public Function AdvancedEnum() As IDictionary(Of String, Object) Implements IFSAdvancedProperties.AdvancedEnum
            Try
                Dim coll As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                coll.Add(f.hx.dcn(), _category)
                coll.Add(f.hx.dco(), _presentationFormat)
                coll.Add(f.hx.dcp(), _byteCount)
                coll.Add(f.hx.dcq(), _lineCount)
                coll.Add(f.hx.dcr(), _paragraphCount)
                coll.Add(f.hx.dcs(), _slideCount)
                coll.Add(f.hx.dct(), _noteCount)
                coll.Add(f.hx.dcu(), _hiddenSlideCount)
                coll.Add(f.hx.dcv(), _multimediaClipCount)
                ' This is the only entry whose value comes from a call rather than from a field.
                coll.Add(f.hx.dcw(), f.hx.dcx())
                coll.Add(f.hx.dcy(), _manager)
                coll.Add(f.hx.dcz(), _company)
                coll.Add(f.hx.dda(), _characterCountWithSpaces)
                Return coll
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Wraps the dictionary filled by ReadCustomProperties. Its keys are lowercase property names
    ''' and its values are strings.
    ''' </summary>
    Friend Class OpenXmlCustomProperties
        Implements IFSCustomProperties
        ''' <summary>
        ''' Shared by reference with the reader, which clears and refills it in place on each read.
        ''' </summary>
        Public _customColl As New Dictionary(Of String, Object)

        Public Sub Add(ByVal PropName As String, ByVal Value As String) Implements IFSCustomProperties.Add
        End Sub

        Public ReadOnly Property Count As Integer Implements IFSCustomProperties.Count
            Get
                ' Counts the entries of the last read, or 0 before any custom entry has been
                ' loaded.
                Return _customColl.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the live dictionary, not a copy, so changes made through it show up in Count and
        ''' in later reads.
        ''' </summary>
        Public ReadOnly Property GetItem() As IDictionary(Of String, Object) Implements IFSCustomProperties.GetItem
            Get
                Return _customColl
            End Get
        End Property
    End Class

End Namespace
