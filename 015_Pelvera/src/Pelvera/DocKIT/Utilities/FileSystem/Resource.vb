' Outside any namespace: FSFile and the picture reader in namespace a both read it.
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
