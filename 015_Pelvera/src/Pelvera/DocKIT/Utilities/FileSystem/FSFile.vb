' Holds one file path and reads metadata for it on demand. Open probes the file through
' StgOpenStorageEx, asking for IPropertySetStorage, and releases that interface at once before
' recording the path. Each property getter then passes the path afresh to the metadata extractor
' or to the custom-property reader. Close closes the extractor and clears the extractor, the
' reader and the path, after which every getter throws.
Imports System.IO
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.FileSystem

Namespace Pelvera.DocKIT.Utilities.FileSystem
<System.Runtime.InteropServices.ComVisibleAttribute(False)>
Public Class FSFile

#Region " Fields "

    Private pProperties As IDictionary(Of String, Object)

    Private oMetaDataExtractor As CFileProperties = New CFileProperties
    Private sFilePath As String = String.Empty
    Private oCustomPropertiesReader As FileParsers.UserDefinedProperties = New FileParsers.UserDefinedProperties

#End Region

#Region " Properties "

    Public ReadOnly Property SummaryProperties() As Pelvera.DocKIT.Utilities.FileSystem.IFSSummaryProperties
        Get
            ' This check is true only after Close, because the field starts as String.Empty rather
            ' than Nothing.
            If Not sFilePath Is Nothing Then
                Return oMetaDataExtractor.GetSummaryProperties(sFilePath)
            Else
                Throw New Exception(Resource.Exep_NO_File_to_exec)
            End If
        End Get
    End Property

    Public ReadOnly Property AdvancedSummaryProperties() As Pelvera.DocKIT.Utilities.FileSystem.IFSAdvancedProperties
        Get
            If Not sFilePath Is Nothing Then
                Return oMetaDataExtractor.GetAdvancedSummaryProperties(sFilePath)
            Else
                Throw New Exception(Resource.Exep_NO_File_to_exec)
            End If
        End Get
    End Property

    Public ReadOnly Property CustomProperties() As Pelvera.DocKIT.Utilities.FileSystem.IFSCustomProperties
        Get

            If Not sFilePath Is Nothing Then
                ' Each access reopens the same reader instance on the path and returns it, so
                ' earlier references see the latest open.
                oCustomPropertiesReader.OpenPropertyReader(sFilePath)
                Return oCustomPropertiesReader

            Else
                Throw New Exception(Resource.Exep_NO_File_to_exec)
            End If
        End Get
    End Property

    Public ReadOnly Property SpecialProperties() As IDictionary(Of String, Object)
        Get
            If Not sFilePath Is Nothing Then
                ' The result is stored in the field but fetched again on every access.
                pProperties = oMetaDataExtractor.GetSpecialPropertiesInfo(sFilePath)
                Return pProperties
            Else
                Throw New Exception(Resource.Exep_NO_File_to_exec)
            End If
        End Get

    End Property

#End Region

#Region " Public Functions "

    Public Function Open(ByVal filename As String, ByVal [readonly] As Boolean) As Boolean
        Dim bIsFileOpened As Boolean = True
        Try
            Dim iProperty As IPropertySetStorage = Nothing
            Dim iid As Guid = FileParsers.MSStorageIO.IID_IPropertySetStorage()
            Dim file As String = filename
            ' Direct and Read are zero, so the mode is just ShareExclusive (&H10): direct,
            ' read-only, exclusive access.
            Dim mode As Integer = FSFileOpenAttr.Type.Direct Or FSFileOpenAttr.Type.Read Or FSFileOpenAttr.Type.ShareExclusive

            Dim attrib As Integer = FSFileOpenAttr.Format.ANY
            Dim reserved1 As Integer = 0
            Dim reserved2 As Integer = 0
            Dim reserved4 As Integer = 0
            ' On success iProperty receives the requested interface, and a nonzero result is an
            ' error HRESULT.
            Dim iResult As Integer = FileParsers.MSStorageIO.StgOpenStorageEx(file, mode, attrib, reserved1, reserved2, reserved4, iid, iProperty)

            If iResult <> 0 Then
                bIsFileOpened = False
                ' The HRESULT is cast to StorageHResults so the log shows its name next to the raw
                ' number.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.LogTitle_FileSystem, Resource.LogSubTitle_Open, Resource.Reason_Open_File, filename, String.Format(Resource.Reason_Open_cant_open, CType(iResult, StorageHResults).ToString, iResult))
            Else
                ' The interface is needed only to prove the file opens, so it is released right
                ' away.
                Marshal.ReleaseComObject(iProperty)
            End If
            ' The path is recorded even when the storage call failed, so getters still work on it
            ' while Open returns False.
            sFilePath = filename
        Catch ex As Exception
            bIsFileOpened = False
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.LogTitle_FileSystem, Resource.LogSubTitle_Open, filename, ex.Message)
        End Try
        Return bIsFileOpened

    End Function

    Public Sub Close()
        Try
            ' If Close runs a second time, the extractor is Nothing, and the resulting exception
            ' is caught and logged.
            oMetaDataExtractor.close()
            oMetaDataExtractor = Nothing
            oCustomPropertiesReader = Nothing
            sFilePath = Nothing
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.LogTitle_FileSystem, Resource.LogSubTitle_CloseFile, Resource.Reason_Open_Close + ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
