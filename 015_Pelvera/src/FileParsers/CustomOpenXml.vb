' Reads a file as text, finds an XML block between a configured start tag and end tag, and copies
' four metadata values from it into string fields. The constructor does all the work: it decodes
' the file's bytes and passes a line reader to ExtractXmlMetaInfo, which calls GetXmlData so that
' each scanned line is kept. The date properties convert the stored strings each time they are
' read. A failure at any stage is logged, and any field not yet filled stays empty.
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging
Namespace FileParsers
	Class CustomOpenXml
#Region "Variables"
		Private mDocumentProperty As String = String.Empty
		Private mDateTimeOriginal As String = String.Empty
		Private mDateTimeModified As String = String.Empty
		Private mMetadataDate As String = String.Empty
		Private mCreationSoftware As String = String.Empty
#End Region

		Public Sub New(ByVal Filename As String)
			Try
				Using fp As New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
					Dim buffer(fp.Length) As Byte
					fp.Read(buffer, 0, fp.Length)
					' ASCII decoding turns each byte above 127 into '?', so only the ASCII parts
					' of the XML come through unchanged.
					ExtractXmlMetaInfo(New IO.StringReader(New String(Text.Encoding.ASCII.GetChars(buffer))))
				End Using
			Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_XmlDoc, My.Settings.XmlDoc_Constructor_SRId, {My.Settings.XmlDoc_Constructor_Message & ex.Message})
            End Try
		End Sub

		''' <summary>
		''' The line is stored in mDocumentProperty as a side effect, so the scan loop's condition
		''' can test a line and still leave it available after the loop ends.
		''' </summary>
		Private Function GetXmlData(ByVal data As String) As String
			Try
				mDocumentProperty = data
			Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_XmlDoc, My.Settings.XmlDoc_GetPropertiesXML_SRId, {My.Settings.XmlDoc_GetPropertiesXML_Message & ex.Message})
            End Try
			Return mDocumentProperty
		End Function

		Private Sub ExtractXmlMetaInfo(ByVal reader As IO.StringReader)
			Try
				' Lines are consumed until one contains the start tag, and that line is kept from
				' the tag onwards. If the tag never appears, ReadLine returns Nothing and Contains throws, so
				' the error is logged and all fields stay empty.
				Do Until GetXmlData(reader.ReadLine).Contains(My.Settings.XmlDoc_CompanyDocument_tag)
					' skip the rows before the "Document Property tag"
				Loop
				' The tag line, cut to start at the tag, is joined to the rest of the text and
				' split on the end tag, so element 0 holds everything before the first end tag;
				' for example "<T>a</T>b" split on "</T>" gives "<T>a".
				Dim data() As String = Split(mDocumentProperty.Substring(mDocumentProperty.IndexOf(My.Settings.XmlDoc_CompanyDocument_tag)) & vbLf & reader.ReadToEnd, My.Settings.XmlDoc_CompanyDocument_endTag)
				' Split drops the separator, so the end tag is appended again to make element 0 a
				' closed XML fragment.
				Dim xmldata As String = data(0) & My.Settings.XmlDoc_CompanyDocument_endTag
				Dim prop As New XmlDocument
				prop.LoadXml(xmldata)
				Dim xnlist As XmlNodeList = prop.GetElementsByTagName(My.Settings.XmlDoc_Company_MyDocument)
				Dim nodeId As String
				For i As Integer = 0 To xnlist.Count - 1
					For b As Integer = 0 To xnlist.Item(i).ChildNodes.Count - 1
						' Any namespace prefix and leading spaces are removed, so "ns:Name"
						' becomes "Name"; a name with no colon stays whole because IndexOf returns
						' -1 and the substring starts at 0.
						nodeId = xnlist.Item(i).ChildNodes.Item(b).Name.Substring(xnlist.Item(i).ChildNodes.Item(b).Name.IndexOf(":"c) + 1).TrimStart(" "c)
						' If a child name appears more than once, the last value read overwrites
						' the earlier ones.
						Select Case nodeId
							Case My.Settings.common_FileCreated
								mMetadataDate = xnlist.Item(i).ChildNodes.Item(b).InnerText
							Case My.Settings.common_ActualCreation
								mDateTimeOriginal = xnlist.Item(i).ChildNodes.Item(b).InnerText
							Case My.Settings.common_LastSaved
								mDateTimeModified = xnlist.Item(i).ChildNodes.Item(b).InnerText
							Case My.Settings.XmlDoc_CreationSoftware
								mCreationSoftware = xnlist.Item(i).ChildNodes.Item(b).InnerText
						End Select
					Next b
				Next i
			Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, My.Settings.LogWriter_XmlDoc, My.Settings.XmlDoc_ExtractMetaInfo_SRId, {My.Settings.XmlDoc_ExtractMetaInfo_Message & ex.Message})
            End Try
		End Sub
#Region "Properiets"
		Public ReadOnly Property CreationSoftware() As String
			Get
				Return mCreationSoftware
			End Get
		End Property
		''' <summary>
		''' CDate throws on an unparsable string, including the empty default, and the property then
		''' returns Nothing, which for Date is Date.MinValue.
		''' </summary>
		Public ReadOnly Property DateTimeOriginal() As Date
			Get
				Try
					Return CDate(mDateTimeOriginal)
				Catch ex As Exception
					Return Nothing
				End Try
			End Get
		End Property

		Public ReadOnly Property DateTimeModified() As Date
			Get
				Try
					Return CDate(mDateTimeModified)
				Catch ex As Exception
					Return Nothing
				End Try
			End Get
		End Property

		Public ReadOnly Property MetadataDate() As Date
			Get
				Try
					Return CDate(mMetadataDate)
				Catch ex As Exception
					Return Nothing
				End Try
			End Get
		End Property
#End Region
	End Class
End Namespace
