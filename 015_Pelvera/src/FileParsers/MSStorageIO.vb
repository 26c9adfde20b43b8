' Declares ole32 entry points for opening and creating structured-storage (compound) files, plus
' the interface ID that asks StgOpenStorageEx for a property-set storage object. A caller passes
' the Guid from IID_IPropertySetStorage by reference as riid, and ole32 fills ppObjectOpen with a
' COM interface marshalled as IPropertySetStorage. Each function returns the HRESULT as an
' Integer, with zero meaning success.
Namespace FileParsers
Friend Class MSStorageIO

#Region " Declaration "

    ''' <summary>
    ''' pwcsName is marshalled as a wide string, and the interface requested through riid must match
    ''' the declared type of ppObjectOpen.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("ole32", EntryPoint:="StgOpenStorageEx", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function StgOpenStorageEx( _
                        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, _
                        ByVal grfMode As Pelvera.DocKIT.Utilities.FileSystem.FSFileOpenAttr.Type, _
                        ByVal stgfmt As Pelvera.DocKIT.Utilities.FileSystem.StgFmt, _
                        ByVal grfAttrs As Integer, _
                        ByVal pStgOptions As Integer, _
                        ByVal reserved2 As Integer, _
                        ByRef riid As System.Guid, _
                        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> ByRef ppObjectOpen As Pelvera.DocKIT.Utilities.FileSystem.IPropertySetStorage) As Integer
    End Function

    ''' <summary>
    ''' Declare Unicode makes Name a wide string, and on success Stg receives the new root IStorage.
    ''' </summary>
    Public Declare Unicode Function StgCreateDocfile Lib "ole32" _
                        (ByVal Name As String, _
                        ByVal mode As Integer, _
                        ByVal reserved As Integer, _
                        ByRef Stg As Pelvera.DocKIT.Utilities.FileSystem.IStorage) As Integer

    ''' <summary>
    ''' Opens an existing compound file, and the root storage comes back through Stg.
    ''' </summary>
    Public Declare Unicode Function StgOpenStorage Lib "ole32" _
                        (ByVal Name As String, _
                        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> ByVal Priority As Pelvera.DocKIT.Utilities.FileSystem.IStorage, _
                        ByVal mode As Integer, _
                        ByVal snbExclude As Integer, _
                        ByVal reserved As Integer, _
                        ByRef Stg As Pelvera.DocKIT.Utilities.FileSystem.IStorage) As Integer

    ''' <summary>
    ''' A new Guid is built on every call and is meant to be passed as riid to StgOpenStorageEx.
    ''' </summary>
    Public Shared Function IID_IPropertySetStorage() As System.Guid
        Return New System.Guid("0000013A-0000-0000-C000-000000000046")
    End Function

#End Region

End Class
End Namespace
