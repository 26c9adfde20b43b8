Namespace Pelvera.DocKIT.Utilities.FileSystem
    ''' <summary>
    ''' Property ids of the summary information property set.
    ''' </summary>
    Friend Enum FSSummaryPropertyID As Integer
        PID_CODEPAGE = 1
        PID_TITLE = 2
        PID_SUBJECT = 3
        PID_AUTHOR = 4
        PID_KEYWORDS = 5
        PID_COMMENTS = 6
        PID_TEMPLATE = 7
        PID_LASTAUTHOR = 8
        PID_REVNUMBER = 9
        PID_EDITTIME = 10
        PID_LASTPRINTED = 11
        PID_CREATE_DTM = 12
        PID_LASTSAVE_DTM = 13
        PID_PAGECOUNT = 14
        PID_WORDCOUNT = 15
        PID_CHARCOUNT = 16
        PID_THUMBNAIL = 17
        PID_APPNAME = 18
        PID_SECURITY = 19
    End Enum

    ''' <summary>
    ''' Variant types of property values that are read as text.
    ''' </summary>
    Friend NotInheritable Class VarTypes
        Friend Const VT_LPSTR As Short = 30
        Friend Const VT_LPWSTR As Short = 31
    End Class

    ''' <summary>
    ''' Log titles and messages of FSFile and the picture reader.
    ''' </summary>
    Friend NotInheritable Class Resource
        Friend Const LogTitle_FileSystem As String = "FileSystem"
        Friend Const LogSubTitle_Open As String = "Open"
        Friend Const LogSubTitle_CloseFile As String = "Close"
        Friend Const Reason_Open_File As String = "The file could not be opened as a property set storage"
        Friend Const Reason_Open_cant_open As String = "{0} ({1})"
        Friend Const Reason_Open_Close As String = "Closing the file failed: "
        Friend Const Exep_NO_File_to_exec As String = "No file is open."
        Friend Const IO_Utilities_Rasterization_LogTitle_Constructor As String = "PictureDescriptor"
        Friend Const IO_Utilities_Rasterization_LogSubTitle_Constructor As String = "New"
        Friend Const IO_Utilities_Rasterization_LogSubTitle_Dispose As String = "Dispose"
        Friend Const IO_Utilities_Rasterization_Reason_Dispose As String = "Releasing the picture failed"
        Friend Const IO_Utilities_Rasterization_Pixel As String = " pixels"
        Friend Const IO_Utilities_Rasterization_X_seperate As String = " x "
    End Class
End Namespace
