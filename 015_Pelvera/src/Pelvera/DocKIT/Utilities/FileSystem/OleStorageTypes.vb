Imports System.Runtime.InteropServices

Namespace Pelvera.DocKIT.Utilities.FileSystem
    ''' <summary>
    ''' Enumerates the properties of one property set (COM IEnumSTATPROPSTG). Next returns its
    ''' HRESULT and the number of entries it filled.
    ''' </summary>
    <ComImport(), Guid("00000139-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Friend Interface IEnumStatPropertyStorage
        <PreserveSig()>
        Function [Next](<[In]()> celt As Integer, <Out()> ByRef rgelt As StatPropStg, <Out()> ByRef pceltFetched As Integer) As Integer
        Sub Skip(<[In]()> celt As Integer)
        Sub Reset()
        Function Clone() As <MarshalAs(UnmanagedType.Interface)> IEnumStatPropertyStorage
    End Interface
End Namespace

Namespace Pelvera.DocKIT.Utilities.FileSystem.NtfsPropsOleStorage
    ''' <summary>
    ''' One property set of a file (COM STATPROPSETSTG), with its times as 64-bit file times.
    ''' </summary>
    <ComVisibleAttribute(False)>
    Public Structure StatPropSetStg
        Public fmtid As Guid
        Public clsid As Guid
        Public grfFlags As Integer
        Public mtime As Long
        Public ctime As Long
        Public atime As Long
        Public dwOSVersion As Integer
    End Structure
End Namespace

Namespace Pelvera.DocKIT.Utilities.FileSystem.OleStorage
    ''' <summary>
    ''' Name, type and size of an element of a compound file (COM STATSTG).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure StatStg
        ''' <summary>Whether Stat also returns the element's name.</summary>
        Public Enum Flags
            [Default] = 0
            NoName = 1
        End Enum

        <MarshalAs(UnmanagedType.LPWStr)> Public Name As String
        Public Type As Integer
        Public Size As Long
        Public ModifiedTime As Long
        Public CreatedTime As Long
        Public AccessedTime As Long
        Public Mode As Integer
        Public LocksSupported As Integer
        Public ClassId As Guid
        Public StateBits As Integer
        Public Reserved As Integer
    End Structure
End Namespace
