' Declares the COM interop types that let managed code read and write OLE structured storage,
' streams and property sets. A caller opens or creates a property set by format ID through
' IPropertySetStorage, reads or writes values through PropSpec entries on IPropertyStorage, then
' commits. IStorage and IStream reach elements and streams, and the enumerators walk sets and
' elements. PreserveSig members return the raw HRESULT, which is compared with StorageHResults;
' the other members throw COMException on failure. Each interface binds by vtable slot order, so
' its members must keep the native order.
#Region "Namespace Imports"

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

#End Region

Namespace Pelvera.DocKIT.Utilities.FileSystem

#Region "COM Interface Definitions"

''' <summary>
''' Members stay in native slot order after IUnknown; reordering them would call the wrong native
''' method.
''' </summary>
<ComImport(), Guid("0000013A-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IPropertySetStorage

    ''' <summary>
    ''' rfmtid names the set and grfMode gives the access mode; ppProgStg is usable only when the
    ''' result is S_OK.
    ''' </summary>
    <PreserveSig()>
    Function Create(<[In](), MarshalAs(UnmanagedType.Struct)> ByRef rfmtid As Guid, <[In](), MarshalAs(UnmanagedType.Struct)> ByRef pclsid As Guid, <[In]()> grfFlags As Integer, <[In]()> grfMode As FSFileOpenAttr.Type, <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppProgStg As IPropertyStorage) As Integer

    ''' <summary>
    ''' When the requested set does not exist, the result equals StorageHResults.FILENOTFOUND, which
    ''' has the same value as ErrorCode.PROPERTY_NOT_AVAILABLE.
    ''' </summary>
    <PreserveSig()>
    Function Open(<[In](), MarshalAs(UnmanagedType.Struct)> ByRef rfmtid As Guid, <[In]()> grfMode As FSFileOpenAttr.Type, <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppProgStg As IPropertyStorage) As Integer

    <PreserveSig()>
    Function Delete(<[In]()> ByRef rfmtid As Guid) As Integer

    <PreserveSig()>
    Function [Enum](<Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppenum As OleStorage.ComDefs.IEnumNtfsPropsOleStorage) As Integer

End Interface

<ComImport(), Guid("00000138-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IPropertyStorage

    ''' <summary>
    ''' Only one PropSpec and one Variant are passed by reference, so cpspec must be 1; a result of
    ''' S_FALSE means the requested property is absent.
    ''' </summary>
    <PreserveSig()>
    Function ReadMultiple(<[In]()> cpspec As Integer, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef rgpspec As PropSpec, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef rgpropvar As [Variant]) As Integer

    ''' <summary>
    ''' propidNameFirst matters only when a PropSpec names a property by string; in transacted mode,
    ''' writes stay pending until Commit or are dropped by Revert.
    ''' </summary>
    <PreserveSig()>
    Function WriteMultiple(<[In]()> cpspec As Integer, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef rgpspec As PropSpec, <[In](), Out()> ByRef rgpropvar As [Variant], <[In]()> propidNameFirst As Integer) As Integer

    <PreserveSig()>
    Function DeleteMultiple(<[In]()> cpspec As Integer, <[In]()> rgpspec As PropSpec) As Integer

    <PreserveSig()>
    Function ReadPropertyNames(<[In]()> cpropid As Integer, <[In]()> rgpropid As Integer, <Out(), MarshalAs(UnmanagedType.LPWStr)> rglpwstrName As String) As Integer

    <PreserveSig()>
    Function WritePropertyNames(<[In]()> cpropid As Integer, <[In]()> rgpropid As Integer, <[In](), MarshalAs(UnmanagedType.LPWStr)> rglpwstrName As String) As Integer

    <PreserveSig()>
    Function DeletePropertyNames(<[In]()> cpropid As Integer, <[In]()> rgpropid As Integer) As Integer

    ''' <summary>
    ''' StgC flags can be combined, e.g. Overwrite Or OnlyIfCurrent gives 3.
    ''' </summary>
    <PreserveSig()>
    Function Commit(<[In]()> grfCommitFlags As StgC) As Integer

    <PreserveSig()>
    Function Revert() As Integer

    <PreserveSig()>
    Function [Enum](<Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppenum As IEnumStatPropertyStorage) As Integer

    <PreserveSig()>
    Function SetTimes(<[In]()> pctime As ComTypes.FILETIME, <[In]()> patime As ComTypes.FILETIME, <[In]()> pmtime As ComTypes.FILETIME) As Integer

    <PreserveSig()>
    Function SetClass(<[In]()> clsid As Guid) As Integer

    ''' <summary>
    ''' Fills the set's format ID, class ID, flags and FILETIME stamps.
    ''' </summary>
    <PreserveSig()>
    Function [Stat](<Out()> pstatpsstg As StatPropSetStg) As Integer

End Interface

''' <summary>
''' NoName skips returning the element name; Default returns it.
''' </summary>
<Flags()>
Friend Enum StatFlag

    [Default] = 0
    NoName = 1
    NoOpen = 2

End Enum

#End Region

''' <summary>
''' Selects the storage format: STGFMT_DOCFILE for compound files, STGFMT_FILE for file-level
''' property sets, STGFMT_ANY to accept either.
''' </summary>
Friend Enum StgFmt As Integer

    STGFMT_STORAGE = 0
    STGFMT_FILE = 3
    STGFMT_ANY = 4
    STGFMT_DOCFILE = 5

End Enum

''' <summary>
''' Bit flags for Commit; each value is a single bit, so flags combine with Or.
''' </summary>
<Flags()>
Friend Enum StgC

    [Default] = 0
    Overwrite = 1
    OnlyIfCurrent = 2
    DangerouslyCommit = 4
    Consolidate = 8

End Enum

''' <summary>
''' Passed as grfFlags to MoveElementTo: Move removes the source element, Copy keeps it.
''' </summary>
Friend Enum FSFileSTGMove

    Move = 0
    Copy = 1
    ShallowCopy = 2

End Enum

#Region "Enums"

''' <summary>
''' Property IDs within a document summary property set; an ID identifies a property only together
''' with the format ID of the set it is read from.
''' </summary>
Friend Enum FSAdvancedPropertyID

    PID_CATEGORY = 2
    PID_PRESFORMAT = 3
    PID_BYTECOUNT = 4
    PID_LINECOUNT = 5
    PID_PARCOUNT = 6
    PID_SLIDECOUNT = 7
    PID_NOTECOUNT = 8
    PID_HIDDENCOUNT = 9
    PID_MMCLIPCOUNT = 10
    PID_SCALE = 11
    PID_HEADINGPAIR = 12
    PID_DOCPARTS = 13
    PID_MANAGER = 14
    PID_COMPANY = 15
    PID_LINKSDIRTY = 16
    PID_CHARCOUNT2 = 17

End Enum

Friend Enum ErrorCode As Integer

    PROPERTY_NOT_AVAILABLE = -2147287038

End Enum

''' <summary>
''' S_OK and S_FALSE are the only success codes listed; every failure code is negative, so a
''' PreserveSig result below zero means failure.
''' </summary>
Friend Enum StorageHResults As Integer

    S_OK = 0
    S_FALSE = 1
    INVALIDFUNCTION = -2147287039
    FILENOTFOUND = -2147287038
    PATHNOTFOUND = -2147287037
    TOOMANYOPENFILES = -2147287036
    ACCESSDENIED = -2147287035
    INVALIDHANDLE = -2147287034
    INSUFFICIENTMEMORY = -2147287032
    INVALIDPOINTER = -2147287031
    NOMOREFILES = -2147287022
    DISKISWRITEPROTECTED = -2147287021
    SEEKERROR = -2147287015
    WRITEFAULT = -2147287011
    READFAULT = -2147287010
    SHAREVIOLATION = -2147287008
    LOCKVIOLATION = -2147287007
    FILEALREADYEXISTS = -2147286960
    INVALIDPARAMETER = -2147286953
    MEDIUMFULL = -2147286928
    ABNORMALAPIEXIT = -2147286790
    INVALIDHEADER = -2147286789
    INVALIDNAME = -2147286788
    UNKNOWN = -2147286787
    UNIMPLEMENTEDFUNCTION = -2147286786
    INVALIDFLAG = -2147286785
    INUSE = -2147286784
    NOTCURRENT = -2147286783
    REVERTED = -2147286782
    CANTSAVE = -2147286781
    OLDFORMAT = -2147286780
    OLDDLL = -2147286779
    SHAREREQUIRED = -2147286778
    NOTFILEBASEDSTORAGE = -2147286777
    EXTANTMARSHALLINGS = -2147286776

End Enum

#End Region

#Region "COM Interface Definitions"


''' <summary>
''' CreateStream takes ComTypes.IStream by name, while an unqualified IStream in this namespace
''' binds to the interface declared below, because the enclosing namespace outranks Imports.
''' </summary>
<ComImport(), Guid("0000000b-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IStorage

    <PreserveSig()>
    Function CreateStream(<MarshalAs(UnmanagedType.LPWStr)> pwcsName As String, grfMode As FSFileOpenAttr.Type, reserved1 As Integer, reserved2 As Integer, <Out()> ppstm As ComTypes.IStream) As Integer

    ''' <summary>
    ''' Without PreserveSig, a failing HRESULT throws and the native out pointer becomes the return
    ''' value; reserved2 defaults to 0 as the native call requires.
    ''' </summary>
    Function OpenStream(<[In](), MarshalAs(UnmanagedType.LPWStr)> Name As String,
     <[In]()> reserved1 As Integer, <[In]()> grfMode As FSFileOpenAttr.Type,
     <[In]()> Optional reserved2 As Integer = 0) As <MarshalAs(UnmanagedType.Interface)> IStream

    <PreserveSig()>
    Function CreateStorage(<MarshalAs(UnmanagedType.LPWStr)> pwcsName As String, grfMode As FSFileOpenAttr.Type, reserved1 As Integer, reserved2 As Integer, <Out(), MarshalAs(UnmanagedType.Interface)> ppstg As IStorage) As Integer

    ''' <summary>
    ''' pstgPriority and snbExclude take 0 when no priority storage or exclusion list is given.
    ''' </summary>
    <PreserveSig()>
    Function OpenStorage(<MarshalAs(UnmanagedType.LPWStr)> pwcsName As String, pstgPriority As Integer, grfMode As FSFileOpenAttr.Type, snbExclude As Integer, reserved As Integer, <Out(), MarshalAs(UnmanagedType.Interface)> ppstg As IStorage) As Integer

    ''' <summary>
    ''' ciidExclude counts the interface IDs in rgiidExclude whose elements are left out of the
    ''' copy; 0 copies everything.
    ''' </summary>
    <PreserveSig()>
    Function CopyTo(ciidExclude As Integer, ByRef rgiidExclude As Guid, snbExclude As Integer, <[In](), MarshalAs(UnmanagedType.Interface)> ByRef pstgDest As IStorage) As Integer

    <PreserveSig()>
    Function MoveElementTo(<MarshalAs(UnmanagedType.LPWStr)> pwcsName As String, <[In](), MarshalAs(UnmanagedType.Interface)> ByRef pstgDest As IStorage, <MarshalAs(UnmanagedType.LPWStr)> pwcsNewName As String, grfFlags As FSFileSTGMove) As Integer

    <PreserveSig()>
    Function Commit(grfCommitFlags As StgC) As Integer

    <PreserveSig()>
    Function Revert() As Integer

    <PreserveSig()>
    Function EnumElements(reserved1 As Integer, reserved2 As Integer, reserved3 As Integer, <Out(), MarshalAs(UnmanagedType.Interface)> ppenum As IEnumStatStg) As Integer

    <PreserveSig()>
    Function DestroyElement(<MarshalAs(UnmanagedType.LPWStr)> pwcsName As String) As Integer

    <PreserveSig()>
    Function RenameElement(<MarshalAs(UnmanagedType.LPWStr)> pwcsOldName As String, <MarshalAs(UnmanagedType.LPWStr)> pwcsNewName As String) As Integer

    ''' <summary>
    ''' Each Long is a FILETIME value for creation, access and modification time.
    ''' </summary>
    <PreserveSig()>
    Function SetElementTimes(<MarshalAs(UnmanagedType.LPWStr)> pwcsName As String, <[In]()> ByRef pctime As Long, <[In]()> ByRef patime As Long, <[In]()> ByRef pmtime As Long) As Integer

    <PreserveSig()>
    Function SetClass(<[In]()> ByRef clsid As Guid) As Integer

    ''' <summary>
    ''' Only bits set in grfMask change; the others keep their value.
    ''' </summary>
    <PreserveSig()>
    Function SetStateBits(grfStateBits As Integer, grfMask As Integer) As Integer

    <PreserveSig()>
    Function [Stat](<Out()> pstatstg As ComTypes.STATSTG, grfStatFlag As StatFlag) As Integer

End Interface

''' <summary>
''' One STATSTG is passed by reference, so celt should be 1; Next returns S_FALSE once no element
''' remains.
''' </summary>
<ComImport(), Guid("0000000d-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IEnumStatStg

    <PreserveSig()>
    Function [Next](<[In]()> celt As Integer, <[In](), Out()> ByRef rgelt As ComTypes.STATSTG, <Out()> pceltFetched As Integer) As Integer

    <PreserveSig()>
    Function Skip(<[In]()> celt As Integer) As Integer

    <PreserveSig()>
    Function Reset() As Integer

End Interface

''' <summary>
''' No member uses PreserveSig, so each failing HRESULT is raised as a COMException.
''' </summary>
<ComImport(), Guid("0000000c-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IStream

    Function Read(<Out()> pcbRead As Byte(), <Out()> pv As IntPtr, <[In]()> cb As Integer) As Integer

    Function Write(<[In]()> pv As IntPtr, <[In]()> cb As Integer) As Integer

    ''' <summary>
    ''' The new position comes back as the return value; dwOrigin 0, 1 and 2 seek from the start,
    ''' the current position and the end.
    ''' </summary>
    Function Seek(<[In]()> dlibMove As Long, <[In]()> dwOrigin As Integer) As Long

    Sub SetSize(<[In]()> libNewSize As Long)

    Sub CopyTo(<[In](), MarshalAs(UnmanagedType.Interface)> pstm As IStream, <[In]()> cb As Long, <Out()> ByRef pcbRead As Long, <Out()> ByRef pcbWritten As Long)

    Sub Commit(<[In]()> grfCommitFlags As Integer)

    Sub Revert()

    Sub LockRegion(<[In]()> libOffset As Long, <[In]()> cb As Long, <[In]()> dwLockType As Integer)

    Sub UnlockRegion(<[In]()> libOffset As Long, <[In]()> cb As Long, <[In]()> dwLockType As Integer)

    Sub [Stat](<Out()> ByRef pstatstg As OleStorage.StatStg, <[In]()> grfStatFlag As OleStorage.StatStg.Flags)

End Interface

#End Region

#Region "Structures"

''' <summary>
''' Mirrors PROPSPEC: with ulKind = 1 the field at offset 4 is read as a property ID, e.g. ulKind 1
''' and propertyID 2 select property 2.
''' </summary>
<StructLayout(LayoutKind.Explicit)>
Friend Structure PropSpec

    <FieldOffset(0)>
    Public ulKind As Integer
    <FieldOffset(4)>
    Public propertyID As Integer

End Structure


''' <summary>
''' Field order and types follow the native set statistics record; the three Long fields hold
''' FILETIME values.
''' </summary>
Friend Structure StatPropSetStg

    Public fmtid As Guid
    Public clsid As Guid
    Public grfFlags As Integer
    Public mtime As Long
    Public ctime As Long
    Public atime As Long
    Public dwOSVersion As Integer

End Structure

''' <summary>
''' vt holds the variant type of the property value; lpwstrName is set only for properties that have
''' a string name.
''' </summary>
Friend Structure StatPropStg
    <MarshalAs(UnmanagedType.LPWStr)> Public lpwstrName As String
    Public propid As Integer
    Public vt As Int16

End Structure

#End Region

End Namespace

Namespace Pelvera.DocKIT.Utilities.FileSystem.OleStorage.ComDefs

''' <summary>
''' Enumerator over property sets, returned by IPropertySetStorage.Enum; Next returns S_FALSE when
''' no set remains, and Skip, Reset and Clone throw on failure.
''' </summary>
<ComImport(), Guid("0000013B-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IEnumNtfsPropsOleStorage

    <PreserveSig()>
    Function [Next](<[In]()> celt As Integer, <Out(), MarshalAs(UnmanagedType.Struct)> ByRef Stat As Global.Pelvera.DocKIT.Utilities.FileSystem.NtfsPropsOleStorage.StatPropSetStg, <Out()> Optional ByRef pceltFetched As Integer = 0) As Integer

    Sub Skip(<[In]()> celt As Integer)

    Sub Reset()

    Function Clone() As <MarshalAs(UnmanagedType.Interface)> Global.Pelvera.DocKIT.Utilities.FileSystem.NtfsPropsOleStorage.StatPropSetStg

End Interface

End Namespace
