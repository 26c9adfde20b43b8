' Wraps Windows networking and security APIs from netapi32, Mpr, advapi32, shell32 and User32 to
' list domains, servers and shares, read a share's access list, open or drop connections, find a
' domain controller, fetch file icons and look up directory users. The enumeration methods share
' one pattern. Each calls a native enumerator that allocates its own buffer, steps through
' entriesread fixed-size records by adding Marshal.SizeOf to the pointer, then releases the buffer
' with NetApiBufferFree in a Finally block. GetSharePermissions and GetADUserInformation both pass
' SIDs through TranslateAccountSid to get readable account names. Most methods catch exceptions
' and report failure as empty lists, status codes or message strings; GetADUserInformation
' rethrows after logging.
Imports System.DirectoryServices.AccountManagement
Imports System.Drawing
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities.NetworkShare
Public Class Network
#Region "Structures and Enumerations"

    ''' <summary>
    ''' Flag and status values for the native calls below. The SV_TYPE_* values choose which
    ''' machines NetServerEnum reports, and CONNECT_UPDATE_PROFILE is the flag DisconnectSession
    ''' passes to WNetCancelConnection2.
    ''' </summary>
    Private Const RESOURCE_CONNECTED As Integer = &H1
    Private Const RESOURCE_GLOBALNET As Integer = &H2
    Private Const RESOURCE_REMEMBERED As Integer = &H3
    Private Const RESOURCETYPE_ANY As Integer = &H0
    Private Const RESOURCETYPE_DISK As Integer = &H1
    Private Const RESOURCETYPE_PRINT As Integer = &H2
    Private Const RESOURCEDISPLAYTYPE_GENERIC As Integer = &H0
    Private Const RESOURCEDISPLAYTYPE_DOMAIN As Integer = &H1
    Private Const RESOURCEDISPLAYTYPE_SERVER As Integer = &H2
    Private Const RESOURCEDISPLAYTYPE_SHARE As Integer = &H3
    Private Const RESOURCEDISPLAYTYPE_FILE As Integer = &H4
    Private Const RESOURCEDISPLAYTYPE_GROUP As Integer = &H5
    Private Const RESOURCEUSAGE_CONNECTABLE As Integer = &H1
    Private Const RESOURCEUSAGE_CONTAINER As Integer = &H2
    Private Const CONNECT_INTERACTIVE As Integer = &H8
    Private Const CONNECT_PROMPT As Integer = &H10
    Private Const CONNECT_REDIRECT As Integer = &H80
    Private Const CONNECT_UPDATE_PROFILE As Integer = &H1
    Private Const CONNECT_COMMANDLINE As Integer = &H800
    Private Const CONNECT_CMD_SAVECRED As Integer = &H1000
    Private Const CONNECT_LOCALDRIVE As Integer = &H100
    Private Const SV_TYPE_SERVER As Integer = &H2
    ''' <summary>
    ''' The literal &amp;H80000000 does not fit a positive Integer, so this constant holds the
    ''' negative Integer with only the top bit set; NetServerEnum receives the same 32-bit pattern.
    ''' </summary>
    Private Const SV_TYPE_DOMAIN_ENUM As Integer = &H80000000
    Private Const SV_TYPE_DOMAIN_CTRL As Integer = &H8
    Private Const SV_TYPE_DOMAIN_BAKCTRL As Integer = &H10
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const SUCCESS As Integer = &H0
    ''' <summary>
    ''' Declared as Short but combined with UInteger flags in GetIcon, where it widens to the same
    ''' bit value.
    ''' </summary>
    Public Const SHGFI_USEFILEATTRIBUTES As Short = &H10

    ''' <summary>
    ''' Used only on GetIcon's fallback path, together with SHGFI_USEFILEATTRIBUTES, so the shell
    ''' derives the icon from the file name alone.
    ''' </summary>
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Public Const SHGFI_ICON As UInteger = &H100
    Public Const SHGFI_LARGEICON As UInteger = 0 ' 'Large icon
    Public Const SHGFI_SMALLICON As UInteger = &H1 ' 'Small icon

    ''' <summary>
    ''' Mirrors the fixed head of an allowed-access ACE; SidStart marks where the SID begins inside
    ''' the native ACE. With sequential layout, Header takes 4 bytes and Mask 4 bytes, so the SID
    ''' begins 8 bytes into the ACE.
    ''' </summary>
    Private Structure ACCESS_ALLOWED_ACE
        Public Header As ACE_HEADER
        Public Mask As Integer
        Public SidStart As Integer
    End Structure

    ''' <summary>
    ''' Option bits for DsGetDcName. GetDCNameFromDomain combines DS_DIRECTORY_SERVICE_REQUIRED,
    ''' DS_IP_REQUIRED and DS_RETURN_DNS_NAME, which gives &amp;H40000210. The UI suffix on the last
    ''' member is needed because &amp;H80000000 exceeds the signed range.
    ''' </summary>
    <Flags()> _
    Public Enum DSGETDCNAME_FLAGS As UInt32
        DS_FORCE_REDISCOVERY = &H1
        DS_DIRECTORY_SERVICE_REQUIRED = &H10
        DS_DIRECTORY_SERVICE_PREFERRED = &H20
        DS_GC_SERVER_REQUIRED = &H40
        DS_PDC_REQUIRED = &H80
        DS_BACKGROUND_ONLY = &H100
        DS_IP_REQUIRED = &H200
        DS_KDC_REQUIRED = &H400
        DS_TIMESERV_REQUIRED = &H800
        DS_WRITABLE_REQUIRED = &H1000
        DS_GOOD_TIMESERV_PREFERRED = &H2000
        DS_AVOID_SELF = &H4000
        DS_ONLY_LDAP_NEEDED = &H8000
        DS_IS_FLAT_NAME = &H10000
        DS_IS_DNS_NAME = &H20000
        DS_RETURN_DNS_NAME = &H40000000
        DS_RETURN_FLAT_NAME = &H80000000UI
    End Enum


    ''' <summary>
    ''' Four-byte header at the start of each ACE. GetSharePermissions compares the decimal text of
    ''' AceType against FilesExtensions.AccessAllowed.
    ''' </summary>
    Private Structure ACE_HEADER
        Public AceType As Byte
        Public AceFlags As Byte
        Public AceSize As Short
    End Structure

    ''' <summary>
    ''' Selects what GetAclInformation writes; only AclSizeInformation is requested here, and it
    ''' fills ACL_SIZE_INFORMATION.
    ''' </summary>
    Public Enum ACL_INFORMATION_CLASS As Integer
        AclRevisionInformation = 1

        AclSizeInformation = 2
    End Enum

    ''' <summary>
    ''' Filled by GetAclInformation. GetSharePermissions reads only AceCount, to bound its loop over
    ''' GetAce.
    ''' </summary>
    Private Structure ACL_SIZE_INFORMATION

        ''' <summary>Number of ACEs in the ACL</summary>
        Public AceCount As UInteger

        ''' <summary>Number of bytes in use by the ACEs in the ACL.</summary>
        Public AclBytesInUse As UInteger

        ''' <summary>Number of bytes that are free, that is the size of the ACL, less AclBytesInUse.</summary>
        Public AclBytesFree As UInteger
    End Structure

    ''' <summary>
    ''' Mixes NERR_* network codes with Win32 error codes so that one enum can type both the
    ''' netapi32 and Mpr return values. GetSharePermissions maps four of them to message strings,
    ''' and CreateLoginSession turns any of them into text through Win32Exception.
    ''' </summary>
    Public Enum NET_API_STATUS As Integer
        NERR_Success = 0 'NERR_Success The operation was successful
        ERROR_ACCESS_DENIED = 5 'ERROR_ACCESS_DENIED Access is denied. 
        ERROR_INVALID_PARAMETER = 87 'ERROR_INVALID_PARAMETER The parameter is incorrect.
        ERROR_INVALID_NAME = 123 'ERROR_INVALID_NAME The syntax of this command is incorrect.
        ERROR_INVALID_LEVEL = 124 'ERROR_INVALID_LEVEL The system call level is not correct.
        NERR_UnknownDevDir = 2116
        NERR_RedirectedPath = 2117
        NERR_DuplicateShare = 2118
        NERR_BufTooSmall = 2123
        ERROR_ALREADY_ASSIGNED = 85
        ERROR_BAD_DEVICE = 1200
        ERROR_BAD_NET_NAME = 67
        ERROR_BAD_PROVIDER = 1204
        ERROR_CANCELLED = 1223
        ERROR_EXTENDED_ERROR = 1208
        ERROR_INVALID_ADDRESS = 487
        ERROR_INVALID_PASSWORD = 1216
        ERROR_MORE_DATA = 234
        ERROR_NO_MORE_ITEMS = 259
        ERROR_NO_NET_OR_BAD_PATH = 1203
        ERROR_NO_NETWORK = 1222
        ERROR_BAD_PROFILE = 1206
        ERROR_CANNOT_OPEN_PROFILE = 1205
        ERROR_DEVICE_IN_USE = 2404
        ERROR_NOT_CONNECTED = 2250
        ERROR_OPEN_FILES = 2401
    End Enum


    ''' <summary>
    ''' Level-100 record that GetDomains reads from NetServerEnum's buffer. Its marshaled size is an
    ''' int plus a pointer (with padding on 64-bit) and is used as the stride between records.
    ''' </summary>
    Private Structure SERVER_INFO_100
        Public serverPlatformId As Integer
        ' /* platform_id */
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public serverName As String
        ' /* name */
    End Structure

    ''' <summary>
    ''' Level-101 record that GetServers reads; only sv101_name is used. The field order must match
    ''' the native layout, or every record after the first is read at the wrong offset.
    ''' </summary>
    Private Structure SERVER_INFO_101
        Public sv101_platform_id As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public sv101_name As String
        Public sv101_version_major As Integer
        Public sv101_version_minor As Integer
        Public sv101_Type As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public sv101_commment As String
    End Structure

    ''' <summary>
    ''' Level-1 share record read by GetSharesInServer; FShareType drives its filtering.
    ''' </summary>
    Private Structure SHARE_INFO_1
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public netname As String
        Public FShareType As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public Remark As String
    End Structure

    ''' <summary>
    ''' Level-2 share record read by IsShareExists. That method compares shi2_path (the share's
    ''' local path) and shi2_netname against the caller's path.
    ''' </summary>
    Private Structure SHARE_INFO_2
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_netname As String
        Public shi2_type As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_remark As String
        Public shi2_permissions As Integer
        Public shi2_max_uses As Integer
        Public shi2_current_uses As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_path As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_passwd As String
    End Structure

    ''' <summary>
    ''' Level-502 share record from NetShareGetInfo. shi502_security_descriptor points into the same
    ''' API-allocated buffer, so it is valid only until GetSharePermissions frees that buffer.
    ''' </summary>
    Private Structure SHARE_INFO_502
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_netname As String
        Public shi502_type As UInteger
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_remark As String
        Public shi502_permissions As Integer
        Public shi502_max_uses As Integer
        Public shi502_current_uses As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_path As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_passwd As String
        Public shi502_reserved As Integer
        Public shi502_security_descriptor As IntPtr
    End Structure

    ''' <summary>
    ''' With CharSet.Unicode, the LPTStr fields marshal as wide strings, which matches the Unicode
    ''' record that DsGetDcName returns under CharSet.Auto.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure DOMAIN_CONTROLLER_INFO
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public DomainControllerName As String
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public DomainControllerAddress As String
        Public DomainControllerAddressType As UInt32
        Public DomainGuid As Guid
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public DomainName As String
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public DnsForestName As String
        Public Flags As UInt32
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public DcSiteName As String
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public ClientSiteName As String
    End Structure

    ''' <summary>
    ''' Caller's filter for GetSharesInServer. Values 0 and 7 return every share. Values 1, 2 and 5
    ''' return only entries whose type is 0. Value 3 and value 4 each match a single literal type.
    ''' Value 6 returns everything except the type that value 4 matches.
    ''' </summary>
    Public Enum ShareFolderType As Integer
        SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL = 7
        SHARES_VISIBLE_HIDDEN_ADMIN = 6
        SHARES_VISIBLE_HIDDEN = 5
        SHARES_SPECIAL = 4
        SHARES_HIDDEN = 2
        SHARES_ADMIN = 3
        SHARES_VISIBLE = 1
        SHARES_ALL = 0
    End Enum

    ''' <summary>
    ''' Mask values that GetSharePermissions compares for exact equality. For example, a mask of
    ''' &amp;H1301BF becomes PermissionModify, while any mask not listed here, including
    ''' combinations of these, becomes PermissionRead.
    ''' </summary>
    Private Enum ACCESS_MASK As UInteger
        GENERIC_ALL = &H1F01FF
        GENERIC_CHANGE = &H1301BF
        GENERIC_READ = &H1200A9
    End Enum

    ''' <summary>
    ''' A Class rather than a Structure, so passing it ByVal hands the native call a pointer to its
    ''' sequential layout. No CharSet is given, so its strings marshal as ANSI. Only Type and
    ''' RemoteName are set by CreateLoginSession.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Class NETRESOURCE
        Public Scope As Integer = 0
        Public Type As Integer = 0
        Public DisplayType As Integer = 0
        Public Usage As Integer = 0
        Public LocalName As String = ""
        Public RemoteName As String = ""
        Public Comment As String = ""
        Public Provider As String = ""
    End Class

    ''' <summary>
    ''' Output record for SHGetFileInfo. The fixed 260- and 80-character buffers must match the
    ''' native sizes. hIcon receives a native handle that GetIcon must release with DestroyIcon.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr '  : icon
        Public iIcon As IntPtr '  : icoIndex
        Public dwAttributes As UInt32 '  : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure
#End Region



#Region "API declarations, necessary for management shares"
#Region "Common API Definitions"

    ''' <summary>
    ''' The API allocates bufPtr itself; every caller must pass it to NetApiBufferFree. A return of
    ''' ERROR_MORE_DATA still delivers entriesread valid records.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode, EntryPoint:="NetShareEnum")> _
Private Shared Function NetShareEnum(<[In](), MarshalAs(UnmanagedType.LPWStr)> ByVal serverName As String, ByVal Level As Integer, ByRef bufPtr As IntPtr, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByRef resume_handle As Integer) As Integer
    End Function

    ''' <summary>
    ''' There are two overloads. This IntPtr form is used by GetDomains, GetServers,
    ''' GetSharesInServer and GetDCNameFromDomain; the Int32 form below is used by
    ''' GetSharePermissions and IsShareExists.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetApiBufferFree(ByVal bufferPtr As IntPtr) As Long
    End Function
    <DllImport("netapi32.dll", EntryPoint:="NetApiBufferFree", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetApiBufferFree(ByVal bufptr As Int32) As Int32
    End Function

    ''' <summary>
    ''' servername and domain are raw pointers, so passing Nothing or IntPtr.Zero queries the local
    ''' machine or its primary domain. A zero resume_handle asks for no continuation.
    ''' </summary>
    <DllImport("netapi32.dll", EntryPoint:="NetServerEnum", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetServerEnum(ByVal servername As IntPtr, ByVal level As Integer, ByRef BufPtr As IntPtr, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal servertype As Integer, ByVal domain As IntPtr, ByVal resume_handle As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Opens a connection to NetResource.RemoteName. Passing Nothing for password and user makes
    ''' Windows try the caller's current credentials.
    ''' </summary>
    <DllImport("Mpr.dll")> _
    Private Shared Function WNetUseConnection(ByVal hwndOwner As IntPtr, ByVal NetResource As NETRESOURCE, ByVal Password As String, ByVal UserID As String, ByVal Flags As Integer, ByVal AccessName As String, ByVal BufferSize As String, ByVal ResultFlags As String) As NET_API_STATUS

    End Function

    ''' <summary>
    ''' With fForce False, the call fails with ERROR_OPEN_FILES rather than closing a connection
    ''' that still has open files.
    ''' </summary>
    <DllImport("Mpr.dll")> _
    Private Shared Function WNetCancelConnection2(ByVal lpName As String, ByVal dwFlags As Integer, ByVal fForce As Boolean) As NET_API_STATUS
    End Function

    ''' <summary>
    ''' Allocates bufptr on success; GetSharePermissions frees it in its Finally block.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function NetShareGetInfo(<[In](), MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, <[In](), MarshalAs(UnmanagedType.LPWStr)> ByVal netname As String, ByVal level As UInteger, <Out()> ByRef bufptr As IntPtr) As NET_API_STATUS
    End Function

    <DllImport("advapi32.dll")> _
    Private Shared Function GetSecurityDescriptorDacl(ByVal SD As IntPtr, <Out()> ByRef DaclPresent As Boolean, <Out()> ByRef DaclPtr As IntPtr, <Out()> ByRef DaclDefaulted As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Returns a pointer into the ACL itself, not a copy, so the ACE is valid only while the share
    ''' buffer is alive.
    ''' </summary>
    <DllImport("advapi32.dll")> _
    Private Shared Function GetAce(ByVal aclPointer As IntPtr, ByVal aceIndex As Integer, <Out()> ByRef acePointer As IntPtr) As Integer
    End Function

    <DllImport("advapi32.dll")> _
    Private Shared Function GetLengthSid(ByVal Sid As IntPtr) As Integer
    End Function

    <DllImport("advapi32.dll")> _
    Private Shared Function GetAclInformation(ByVal pAcl As IntPtr, ByRef pAclInformation As ACL_SIZE_INFORMATION, ByVal nAclInformationLength As UInteger, ByVal dwAclInformationClass As ACL_INFORMATION_CLASS) As Integer
    End Function

    ''' <summary>
    ''' ptrSid receives a string that the system allocates and that Marshal.PtrToStringAuto then
    ''' reads.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function ConvertSidToStringSid(ByVal pSID As Byte(), ByRef ptrSid As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Name and ReferencedDomainName are plain String buffers that the call writes into. That is
    ''' why TranslateAccountSid first asks for the sizes, then passes strings already padded to
    ''' those lengths.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function LookupAccountSid(ByVal lpSystemName As String, ByVal Sid As Byte(), ByVal Name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Boolean
    End Function

    <DllImport("shell32.dll")> _
    Public Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As UInt32, ByRef psfi As SHFILEINFO, ByVal cbSizeFileInfo As UInt32, ByVal uFlags As UInt32) As IntPtr
    End Function

    <DllImport("User32.dll")> _
    Public Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Integer
    End Function


#End Region

#End Region

    ''' <summary>
    ''' Get all the domains in the network.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDomains() As List(Of String)
        ' Lists what NetServerEnum reports under SV_TYPE_DOMAIN_ENUM, one name per record.
        ' Failures or exceptions leave an empty or partial list instead of throwing.
        Dim entriesread As Integer
        Dim totalentries As Integer
        Dim temp As SERVER_INFO_100
        Dim iter As Integer
        Dim resume_handle As Integer = -1
        ' Despite its name, this 100 goes in the level argument, so the records are
        ' SERVER_INFO_100. resume_handle's -1 goes in the preferred-length slot, asking the API to
        ' size the buffer itself.
        Dim prefMaxLen As Integer = 100
        Dim retVal As Long
        Dim nodeIp As IntPtr
        Dim tmpPtr As IntPtr
        Dim lstServerContainers As New List(Of String)()
        Try
            nodeIp = New IntPtr()
            retVal = NetServerEnum(Nothing, prefMaxLen, nodeIp, resume_handle, entriesread, totalentries, SV_TYPE_DOMAIN_ENUM, Nothing, IntPtr.Zero)
            ' ERROR_MORE_DATA is accepted, but no resume call follows, so only the entries
            ' delivered in this one buffer are returned.
            If retVal = NET_API_STATUS.NERR_Success OrElse retVal = NET_API_STATUS.ERROR_MORE_DATA Then

                Try
                    tmpPtr = nodeIp
                    For iter = 0 To entriesread - 1
                        temp = CType(Marshal.PtrToStructure(tmpPtr, GetType(SERVER_INFO_100)), SERVER_INFO_100)
                        lstServerContainers.Add(temp.serverName)
                        ' Advances by one record. For example, on 64-bit SizeOf(SERVER_INFO_100)
                        ' is 16 (a 4-byte int, 4 bytes of padding, an 8-byte pointer), so the
                        ' third record is read at nodeIp+32.
                        tmpPtr = CType(CType(tmpPtr, Long) + Marshal.SizeOf(temp), IntPtr)
                    Next
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        Finally
            ' Freed in Finally so the native buffer is released even when the record loop throws.
            If IntPtr.Zero <> nodeIp Then
                NetApiBufferFree(nodeIp)
            End If
        End Try
        Return lstServerContainers
    End Function
    ''' <summary>
    ''' Get all the servers in the specified domain.
    ''' </summary>
    ''' <param name="DomainName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetServersInDomain(ByVal DomainName As String) As List(Of String)
        Dim ServerNames As New List(Of String)()
        Try
            ' The returned status code is discarded; the caller sees only the names gathered,
            ' possibly none.
            GetServers(DomainName, SV_TYPE_SERVER, ServerNames)
        Catch ex As Exception
        End Try
        Return ServerNames
    End Function
    ''' <summary>
    ''' Get all the servers in the network of the given type.
    ''' </summary>
    ''' <param name="DomainName"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetServers(ByVal DomainName As String, ByVal type As Integer, ByRef ServerNames As List(Of String)) As Integer
        ' Appends to the caller's ServerNames rather than replacing it, so that list must already
        ' exist. Returns the raw NetServerEnum status for callers that care.
        Dim iter As Integer
        Dim entriesread As Integer
        Dim totalentries As Integer
        Dim temp As SERVER_INFO_101
        Dim retVal As Integer
        Dim lptr As IntPtr

        ' -1 lets NetServerEnum allocate as much as it needs, so a single call normally returns
        ' every entry.
        Dim preferedLength As Integer = -1
        Dim level As Integer = 101
        Dim nodeIp As IntPtr
        lptr = New IntPtr

        Try
            nodeIp = New IntPtr()
            ' StringToHGlobalAuto produces an unmanaged copy of DomainName, since the domain
            ' parameter is declared as a raw pointer.
            retVal = NetServerEnum(Nothing, level, nodeIp, preferedLength, entriesread, totalentries, type, Marshal.StringToHGlobalAuto(DomainName), IntPtr.Zero)

            If retVal = NET_API_STATUS.NERR_Success OrElse retVal = NET_API_STATUS.ERROR_MORE_DATA Then
                Try
                    lptr = nodeIp
                    For iter = 0 To entriesread - 1
                        temp = CType(Marshal.PtrToStructure(lptr, GetType(SERVER_INFO_101)), SERVER_INFO_101)
                        ServerNames.Add(temp.sv101_name)
                        ' Records are contiguous, so each step adds the marshaled size of
                        ' SERVER_INFO_101 to reach the next one.
                        lptr = CType(CType(lptr, Long) + Marshal.SizeOf(temp), IntPtr)
                    Next
                Catch e1 As Exception
                End Try
            End If
        Catch ex As Exception
        Finally
            If IntPtr.Zero <> nodeIp Then
                NetApiBufferFree(nodeIp)
            End If
        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Get all the domain controllers in the specified domain.
    ''' </summary>
    ''' <param name="DomainName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDomainControllersInDomain(ByVal DomainName As String, ByRef ServersList As List(Of String)) As Integer
        ' Success is reported as -1, not 0. Any nonzero status from GetServers, including 234
        ' (ERROR_MORE_DATA) after entries were added, is returned as it is. An exception also
        ' leaves -1.
        Dim dcErrorCode As Integer = -1
        Try
            ' The combined mask &H8 Or &H10 = &H18 asks for both primary and backup domain
            ' controllers.
            Dim errorCode As Integer = GetServers(DomainName, SV_TYPE_DOMAIN_CTRL Or SV_TYPE_DOMAIN_BAKCTRL, ServersList)
            If errorCode <> SUCCESS Then
                dcErrorCode = errorCode
            End If
        Catch e1 As Exception
        End Try
        Return dcErrorCode
    End Function
    ''' <summary>
    ''' Get all shares of the given server
    ''' </summary>
    ''' <param name="ServerName">Target server name</param>
    ''' <param name="ShareFolderType">Share folder type</param>
    ''' <returns>Array list of available share folder</returns>
    ''' <remarks></remarks>
    Public Function GetSharesInServer(ByVal ServerName As String, ByVal ShareFolderType As ShareFolderType) As List(Of String)
        ' Enumerates level-1 share records in one call with preferred length -1, then filters each
        ' record by ShareFolderType as it walks the buffer.
        Dim entriesread As Integer
        Dim Level As Integer = 1
        Dim resumeHandle As Integer = 0
        Dim nodeIp As New IntPtr
        Dim totalentries As Integer
        Dim i As Integer = 0
        Dim retval As Integer
        Dim result As New List(Of String)
        Try
            retval = NetShareEnum(ServerName, Level, nodeIp, -1, entriesread, totalentries, resumeHandle)
            If retval = NET_API_STATUS.NERR_Success OrElse retval = NET_API_STATUS.ERROR_MORE_DATA Then
                Dim type1 As Type = GetType(SHARE_INFO_1)
                Dim offset As Integer = Marshal.SizeOf(type1)

                Dim lpitem As Int64 = nodeIp.ToInt64()
                result = New List(Of String)()
                While i < entriesread
                    Dim shi1 As SHARE_INFO_1 = DirectCast(Marshal.PtrToStructure(New IntPtr(lpitem), type1), SHARE_INFO_1)

                    ' Branch order matters: 0 and 7 take every name; 1, 2 and 5 share the type-0
                    ' test, so SHARES_HIDDEN returns the same set as SHARES_VISIBLE.
                    If ShareFolderType = ShareFolderType.SHARES_ALL Or ShareFolderType = ShareFolderType.SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL Then
                        result.Add(shi1.netname)
                    ElseIf ShareFolderType = ShareFolderType.SHARES_VISIBLE Or ShareFolderType = ShareFolderType.SHARES_HIDDEN Or ShareFolderType = ShareFolderType.SHARES_VISIBLE_HIDDEN Then
                        If shi1.FShareType = 0 Then
                            result.Add(shi1.netname)
                        End If
                    ElseIf ShareFolderType = ShareFolderType.SHARES_ADMIN And shi1.FShareType = -2147483648L Then
                        result.Add(shi1.netname)
                    ElseIf ShareFolderType = ShareFolderType.SHARES_SPECIAL And shi1.FShareType = -2147483645 Then
                        result.Add(shi1.netname)
                    ElseIf ShareFolderType = ShareFolderType.SHARES_VISIBLE_HIDDEN_ADMIN And Not shi1.FShareType = -2147483645 Then
                        result.Add(shi1.netname)
                    End If

                    i += 1
                    ' Int64 arithmetic keeps the pointer intact on 64-bit processes while stepping
                    ' by SizeOf(SHARE_INFO_1).
                    lpitem = lpitem + offset

                End While
            End If
        Catch ex As Exception
        Finally
            If IntPtr.Zero <> nodeIp Then
                NetApiBufferFree(nodeIp)
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Get server's name from given path(UNC)
    ''' </summary>
    ''' <param name="StrPath">Network file name or directory</param>
    ''' <returns> Server's name</returns>
    ''' <remarks></remarks>
    ''' 
    Public Function GetServerName(ByVal StrPath As String) As String
        ' Relies on Uri parsing UNC paths as file URIs. For example, \\srv01\docs\a.txt gives Host
        ' "srv01", a local path such as C:\x gives an empty host, and a relative path makes the
        ' constructor throw.
        Dim uri As New Uri(StrPath)

        Dim ServerName As String = uri.Host
        Return ServerName

    End Function

    ''' <summary>
    ''' Get all shared folder permissions
    ''' </summary>
    ''' <param name="serverName">Target directory server</param>
    ''' <param name="shareName">Target directory share folder name</param>
    ''' <param name="context">Context user credential</param>
    ''' <returns>Error value (blank if success or error message)</returns>
    ''' <remarks></remarks>
    ''' 
    Public Function GetSharePermissions(ByVal serverName As String, ByVal shareName As String, ByVal context As NetworkCredential, ByRef PermissionsList As Dictionary(Of String, String)) As String
        ' Level 502 is the level whose record carries the security descriptor, so only it lets
        ' this method read the share's DACL.
        Const level As Integer = 502
        Dim netStatus As NET_API_STATUS
        Dim buf As IntPtr = IntPtr.Zero
        ' Impersonation covers only the NetShareGetInfo call; the later SID-to-name lookups run
        ' under the process's own identity.
        If context Is Nothing Then
            netStatus = NetShareGetInfo(serverName, shareName, level, buf)
        Else
            Using imp As Impersonation = New Impersonation(context.UserName, context.Password, context.Domain)
                netStatus = NetShareGetInfo(serverName, shareName, level, buf)
            End Using
        End If
        Try
            If netStatus = NET_API_STATUS.NERR_Success Then
                Dim si2 As SHARE_INFO_502 = CType(Marshal.PtrToStructure(buf, GetType(SHARE_INFO_502)), SHARE_INFO_502)
                Dim DaclPresent As Boolean
                Dim DaclPtr As IntPtr = IntPtr.Zero
                Dim DaclDefaulted As Boolean
                Try
                    GetSecurityDescriptorDacl(si2.shi502_security_descriptor, DaclPresent, DaclPtr, DaclDefaulted)
                Catch ex As Exception
                    ' Error strings come back through the return value; an empty string means
                    ' success or an unmapped status.
                    Return ex.Message
                End Try

                If DaclPresent Then
                    Dim ACLSIZE As ACL_SIZE_INFORMATION = New ACL_SIZE_INFORMATION()
                    Try
                        GetAclInformation(DaclPtr, ACLSIZE, CType(Marshal.SizeOf(GetType(ACL_SIZE_INFORMATION)), UInteger), ACL_INFORMATION_CLASS.AclSizeInformation)

                    Catch ex1 As Exception
                        Return ex1.Message
                    End Try

                    Dim aceCount As Integer
                    ' AceCount is UInteger and 1 is Integer, so the subtraction widens to Long. An
                    ' empty ACL gives 0-1 = -1, and the loop runs zero times without overflowing.
                    For aceCount = 0 To CType(ACLSIZE.AceCount - 1, Integer)
                        Dim pAce As IntPtr
                        netStatus = GetAce(DaclPtr, aceCount, pAce)

                        Dim aa As ACCESS_ALLOWED_ACE = CType(Marshal.PtrToStructure(pAce, GetType(ACCESS_ALLOWED_ACE)), ACCESS_ALLOWED_ACE)
                        ' The SID is read in place: pAce plus the offset of SidStart, which is 8
                        ' bytes as laid out in ACCESS_ALLOWED_ACE.
                        Dim pSidStart As IntPtr = CType(CType(pAce, Long) + CType(Marshal.OffsetOf(GetType(ACCESS_ALLOWED_ACE), "SidStart"), Long), IntPtr)
                        ' The byte length comes from the SID itself. For example, a SID with five
                        ' subauthorities is 8 + 5*4 = 28 bytes, and that many bytes are copied
                        ' out.
                        Dim sidLength As Integer = Integer.Parse(GetLengthSid(pSidStart))
                        Dim data As Byte() = New Byte(sidLength - 1) {}
                        Marshal.Copy(pSidStart, data, 0, sidLength)
                        Dim ptrSid As IntPtr
                        If (ConvertSidToStringSid(data, ptrSid)) Then
                            Dim realID As String = Marshal.PtrToStringAuto(ptrSid)
                            ConvertSidToStringSid(data, ptrSid)
                            ' The string form is turned into a SecurityIdentifier because
                            ' TranslateAccountSid expects one; name lookup happens on serverName,
                            ' where the share lives.
                            Dim sc As New SecurityIdentifier(realID)
                            Dim _LoginName As String = ""
                            Dim _Title As String = ""
                            TranslateAccountSid(sc, serverName, _LoginName, _Title)
                            Dim _Permission As String = String.Empty
                            ' Exact match only. A mask carrying extra bits beyond GENERIC_CHANGE
                            ' or GENERIC_ALL is reported as PermissionRead.
                            Select Case Integer.Parse(aa.Mask.ToString())
                                Case CType(Network.ACCESS_MASK.GENERIC_CHANGE, Integer)
                                    _Permission = FilesExtensions.PermissionModify
                                Case CType(Network.ACCESS_MASK.GENERIC_ALL, Integer)
                                    _Permission = FilesExtensions.PermissionFullControl
                                Case Else
                                    _Permission = FilesExtensions.PermissionRead
                            End Select

                            ' AceType is a Byte, so ToString yields its decimal digits, and that
                            ' text is what must equal FilesExtensions.AccessAllowed. Other ACE
                            ' types are skipped.
                            If String.Equals(aa.Header.AceType.ToString(), FilesExtensions.AccessAllowed, StringComparison.InvariantCultureIgnoreCase) Then
                                ' Dictionary.Add throws on a repeated key. A second allowed ACE
                                ' for the same lowercased login ends the loop through the outer
                                ' Catch, and the method returns "" with the entries added so far.
                                PermissionsList.Add(_LoginName.ToLower().Trim(), _Permission)
                            End If
                        End If
                    Next
                End If
            Else
                ' Only these four statuses get a message; any other failure falls through to the
                ' final empty-string return.
                If netStatus = NET_API_STATUS.ERROR_ACCESS_DENIED Then
                    Return FilesExtensions.ErrorAccessDenied
                ElseIf netStatus = NET_API_STATUS.ERROR_INVALID_LEVEL Then
                    Return FilesExtensions.ErrorInvalidLevel
                ElseIf netStatus = NET_API_STATUS.ERROR_INVALID_PARAMETER Then
                    Return FilesExtensions.ErrorInvalidParameter
                ElseIf netStatus = NET_API_STATUS.ERROR_INVALID_NAME Then
                    Return FilesExtensions.ErrorInvalidName
                End If
            End If
        Catch ex As Exception
        Finally
            If IntPtr.Zero <> buf Then
                NetApiBufferFree(buf.ToInt32())
            End If
        End Try
        Return ""
    End Function

#Region "IsShareExists"
    ''' <summary>
    ''' Get type account owner type and owner type with the given Sid
    ''' </summary>
    ''' <param name="sid"></param>
    ''' <param name="ComputerName"></param>
    ''' <param name="UserName"></param>
    ''' <param name="Type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TranslateAccountSid(ByVal sid As SecurityIdentifier, ByVal ComputerName As String, ByRef UserName As String, ByRef Type As String) As String
        ' 101 bytes is more than the largest SID, so GetBinaryForm always fits; bytes beyond the
        ' SID's length remain zero.
        Dim SID_Byte(100) As Byte
        Dim domain As String = ""
        Dim lngLenUser As Long
        Dim sDomain As String = String.Empty
        Dim intLenUser As Integer = 0
        Dim intLenDomain As Integer = 0
        Try
            Dim lngResult As Long
            UserName = String.Empty
            sid.GetBinaryForm(SID_Byte, 0)
            ' First call: with empty buffers and zero lengths, the lookup fails but writes the
            ' required name and domain lengths into intLenUser and intLenDomain.
            Dim result As Boolean = LookupAccountSid(ComputerName, SID_Byte, UserName, intLenUser, sDomain, intLenDomain, lngLenUser)
            lngResult = CLng(result)
            ' Buffers are padded with one extra null beyond the reported size. After the second
            ' call, the lengths hold the character counts actually written, and those are used by
            ' the Substring calls.
            UserName = StrDup(intLenUser + 1, Chr(0))
            sDomain = StrDup(intLenDomain + 1, Chr(0))
            result = LookupAccountSid(ComputerName, SID_Byte, UserName, intLenUser, sDomain, intLenDomain, lngLenUser)
            lngResult = CLng(result)
            ' Builds domain, then CheckAtSignFound, then user name. When the domain part is empty,
            ' the result starts with CheckAtSignFound; every occurrence is then removed and the
            ' rest trimmed. If both parts are empty, UserName becomes GuestAccount.
            domain = sDomain.Substring(0, intLenDomain) & CheckAtSignFound & UserName.Substring(0, intLenUser)

            'to handle null user name issue
            If domain.StartsWith(CheckAtSignFound) Then
                domain = Trim(domain.Replace(CheckAtSignFound, ""))
            End If
            If String.IsNullOrEmpty(domain) Then
                UserName = PermissionsManagement.GuestAccount
            Else
                UserName = domain
            End If
            ' The return value is the bare domain part. On an exception, whatever sDomain held at
            ' that point is returned and the failure is logged against the SID's string form.
            sDomain = sDomain.Substring(0, intLenDomain)
        Catch ex As Exception
            domain = ""
            LogService.ActiveLogWriter.WriteError(Guid.Empty, AuditModuleProperties.NetworkManagementModule, AuditModuleProperties.NetworkGetSharePermissions, sid.Value, ex.Message)
        End Try
        Return sDomain
    End Function


    ''' <summary>
    ''' Create new user login session
    ''' </summary>
    ''' <param name="remoteUNC"></param>
    ''' <param name="username"></param>
    ''' <param name="password"></param>
    ''' <param name="errorMessage"></param>
    ''' <param name="promptUser"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateLoginSession(ByVal remoteUNC As String, ByVal username As String, ByVal password As String, ByRef errorMessage As String, Optional ByVal promptUser As Boolean = False) As Boolean
        Try

            ' Tries the current credentials first and uses username and password only if that
            ' fails. Returns True on either success; on failure, errorMessage holds the Win32 text
            ' for the last status.
            Dim retVal As NET_API_STATUS = NET_API_STATUS.NERR_Success
            Dim netRes As New NETRESOURCE()
            errorMessage = String.Empty

            netRes.Type = 0 'RESOURCETYPE_ANY
            netRes.RemoteName = remoteUNC

            retVal = WNetUseConnection(IntPtr.Zero, netRes, Nothing, Nothing, 0, Nothing, Nothing, Nothing)
            If retVal = NET_API_STATUS.NERR_Success Then
                Return True
            End If

            If promptUser Then
                ' &H18 is CONNECT_INTERACTIVE (8) Or CONNECT_PROMPT (16), allowing Windows to ask
                ' the user for credentials.
                retVal = WNetUseConnection(IntPtr.Zero, netRes, password, username, &H18, Nothing, Nothing, Nothing)
            Else
                retVal = WNetUseConnection(IntPtr.Zero, netRes, password, username, 0, Nothing, Nothing, Nothing)
            End If

            If retVal = NET_API_STATUS.NERR_Success Then
                Return True
            End If
            ' Win32Exception looks up the system message for the numeric status, so both NERR and
            ' Win32 codes get readable text.
            errorMessage = New System.ComponentModel.Win32Exception(retVal).Message
            Return False
        Catch ex As Exception
            errorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Disconnect current login session
    ''' </summary>
    ''' <param name="remoteUNC"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DisconnectSession(ByVal remoteUNC As String) As Boolean
        Try
            ' CONNECT_UPDATE_PROFILE also removes the connection from the user profile. Without
            ' forcing, open files make this fail, and the method returns False.
            If WNetCancelConnection2(remoteUNC, CONNECT_UPDATE_PROFILE, False) = NET_API_STATUS.NERR_Success Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Return True or False whether Share Path Exists or not
    ''' </summary>
    ''' <param name="ServerName">Server which contains the Share</param>
    ''' <param name="path">Path on disk</param>
    ''' <param name="context">Context user credential</param>
    ''' <returns>True if TargetPath crowds with Path on disk </returns>
    ''' <remarks></remarks>
    ''' 
    Public Function IsShareExists(ByVal ServerName As String, ByVal path As String, ByVal context As NetworkCredential, ByRef shareName As String) As Boolean
        ' Enumerates level-2 shares, optionally under impersonation, and reports whether any
        ' disk-type (type 0) share matches path. shareName is set only on a match, and a later
        ' match overwrites an earlier one.
        Dim entriesread As Integer
        Dim Level As Integer = 2
        Dim resumeHandle As Integer = 0
        Dim si2 As SHARE_INFO_2
        Dim nodeIp As New System.IntPtr

        Dim totalentries As Integer
        Dim i As Integer = 0
        Dim retval As Integer
        Dim lptr As Integer
        Dim Result As List(Of String)
        Dim PathExists As Boolean = False
        Try
            If context Is Nothing Then
                retval = NetShareEnum(ServerName, Level, nodeIp, -1, entriesread, totalentries, resumeHandle)
            Else
                Using imp As Impersonation = New Impersonation(context.UserName, context.Password, context.Domain)
                    retval = NetShareEnum(ServerName, Level, nodeIp, -1, entriesread, totalentries, resumeHandle)
                End Using
            End If


            If retval = NET_API_STATUS.NERR_Success OrElse retval = NET_API_STATUS.ERROR_MORE_DATA Then

                Dim type2 As Type = GetType(SHARE_INFO_2)
                Dim offset As Integer = Marshal.SizeOf(type2)

                lptr = nodeIp.ToInt32()
                Result = New List(Of String)()

                While i < entriesread
                    si2 = DirectCast(Marshal.PtrToStructure(New IntPtr(lptr), type2), SHARE_INFO_2)
                    ' Two modes: when path starts with CheckAtSignFound, it is treated as a UNC
                    ' path and prefix-matched against \\ServerName\netname; otherwise it must
                    ' equal the share's local path, ignoring case. For example, ServerName "srv"
                    ' and path "\\srv\docs\x" match a share named "docs".
                    If path.StartsWith(CheckAtSignFound) Then
                        If si2.shi2_type = 0 AndAlso path.StartsWith(String.Format("\\{0}\{1}", ServerName, si2.shi2_netname), StringComparison.InvariantCultureIgnoreCase) Then
                            shareName = si2.shi2_netname
                            PathExists = True
                        End If
                    Else
                        If si2.shi2_type = 0 AndAlso String.Equals(si2.shi2_path, path, StringComparison.InvariantCultureIgnoreCase) Then
                            shareName = si2.shi2_netname
                            PathExists = True
                        End If
                    End If

                    i += 1
                    ' Each SHARE_INFO_2 record is SizeOf(type2) bytes after the previous one.
                    lptr = lptr + offset

                End While
            Else
                PathExists = False
            End If
        Catch ex As Exception
            Dim error_ As Integer = Err.Number
            PathExists = False
        Finally
            If IntPtr.Zero <> nodeIp Then
                NetApiBufferFree(nodeIp.ToInt32())
            End If
        End Try
        Return PathExists
    End Function
    ''' <summary>
    ''' Get DC name from given domain name
    ''' </summary>
    ''' <param name="domainName">Domain name</param>
    ''' <param name="errorMessage">Error message while getting DCName</param>
    ''' <returns>DC name</returns>
    ''' <remarks></remarks>
    Public Function GetDCNameFromDomain(ByVal domainName As String, ByRef errorMessage As String) As String
        ' Asks DsGetDcName for a directory-service DC with an IP address and a DNS-style name,
        ' then strips the domain suffix so only the host part is returned. On failure, the result
        ' is empty and errorMessage holds the Win32 text; on success, errorMessage is left as the
        ' caller passed it.
        Dim netStatus As Integer
        Dim domainInfoPtr As IntPtr = IntPtr.Zero
        Dim parsedDCName As String = String.Empty
        Dim actualDomainName As String = String.Empty
        Dim dcNameFlags As DSGETDCNAME_FLAGS = DSGETDCNAME_FLAGS.DS_DIRECTORY_SERVICE_REQUIRED Or DSGETDCNAME_FLAGS.DS_IP_REQUIRED Or DSGETDCNAME_FLAGS.DS_RETURN_DNS_NAME
        Try

            ' A Guid argument of 0 passes a null pointer, so no domain GUID constrains the search.
            netStatus = DsGetDCName("", domainName, 0, "", dcNameFlags, domainInfoPtr)

            If (netStatus = 0) Then
                Dim domainInfo As DOMAIN_CONTROLLER_INFO = DirectCast(Marshal.PtrToStructure(domainInfoPtr, GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
                actualDomainName = domainInfo.DomainName
                ' For example, with DomainControllerName \\HOST.DOM and DomainName DOM, Replace
                ' leaves \\HOST. — leading backslashes are then trimmed when the text starts with
                ' AtSignFound, and the trailing dot is trimmed when it ends with DotSign, giving
                ' HOST.
                parsedDCName = domainInfo.DomainControllerName.Replace(actualDomainName, "") 'We need to parse the domain name from the returned DC name.
                If (parsedDCName.Trim().StartsWith(AtSignFound)) Then
                    parsedDCName = parsedDCName.Trim().TrimStart("\"c)
                End If
                If (parsedDCName.Trim().EndsWith(DotSign)) Then
                    parsedDCName = parsedDCName.Trim().TrimEnd("."c)
                End If
            Else
                errorMessage = New System.ComponentModel.Win32Exception(netStatus).Message
            End If
        Catch ex As Exception
        Finally
            ' Runs whether or not the lookup succeeded, releasing the record that DsGetDcName
            ' allocated.
            NetApiBufferFree(domainInfoPtr)
        End Try

        Return parsedDCName
    End Function

    <DllImport("Netapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function DsGetDcName(<MarshalAs(UnmanagedType.LPTStr)> ByVal ComputerName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal DomainName As String, <[In]()> ByVal DomainGuid As Integer, <MarshalAs(UnmanagedType.LPTStr)> ByVal SiteName As String, <MarshalAs(UnmanagedType.U4)> ByVal Flags As DSGETDCNAME_FLAGS, ByRef DomainControllerInfo As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Returns the shell's small icon for sFilename, or Nothing if both attempts fail.
    ''' </summary>
    Public Shared Function GetIcon(ByVal sFilename As String) As Icon
        Dim fi As New SHFILEINFO()
        Dim PlatformICON As Icon = Nothing
        Try
            SHGetFileInfo(sFilename, 0, fi, CType(Marshal.SizeOf(fi), UInt32), SHGFI_ICON Or SHGFI_SMALLICON)
            ' The managed Icon is cloned before DestroyIcon so that the returned object owns its
            ' own copy, not the native handle about to be released.
            PlatformICON = CType(System.Drawing.Icon.FromHandle(fi.hIcon).Clone(), Icon)
            DestroyIcon(fi.hIcon)
        Catch
            Try
                ' Fallback when the first attempt throws. SHGFI_USEFILEATTRIBUTES with
                ' FILE_ATTRIBUTE_NORMAL makes the shell pick an icon from the name and extension
                ' without touching the file, so paths that can't be reached still get an icon.
                SHGetFileInfo(sFilename, FILE_ATTRIBUTE_NORMAL, fi, CType(Marshal.SizeOf(fi), UInt32), SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_SMALLICON)
                PlatformICON = CType(System.Drawing.Icon.FromHandle(fi.hIcon).Clone(), Icon)
                DestroyIcon(fi.hIcon)
            Catch ex As Exception
            End Try
        End Try
        Return PlatformICON
    End Function


    ''' <summary>
    ''' Result holder filled by GetADUserInformation; the Friend constructor keeps creation inside
    ''' this assembly.
    ''' </summary>
    Public NotInheritable Class ADUserInfo
        ''' <summary>
        ''' Login name
        ''' </summary>
        ''' <remarks></remarks>
        Public Property LoginName As String
        ''' <summary>
        ''' Title 
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Title As String
        ''' <summary>
        ''' SID
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Sid As String
        ''' <summary>
        ''' Email
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Email As String

        Friend Sub New(ByVal userLogin As String, ByVal userTitle As String, ByVal userSid As String, ByVal userEmail As String)
            Me.LoginName = userLogin
            Me.Title = userTitle
            Me.Sid = userSid
            Me.Email = userEmail
        End Sub

    End Class

    ''' <summary>
    ''' Resolves sid to a login name through TranslateAccountSid, then looks up display name and
    ''' email in the current user's domain. Both default to NotAvailable when the search fails or
    ''' the values are blank.
    ''' </summary>
    Public Function GetADUserInformation(ByVal filePath As String, ByVal sid As SecurityIdentifier) As ADUserInfo
        Dim serverName As String = Environment.MachineName
        Dim loginName As String = String.Empty
        Dim domain As String = String.Empty
        Dim displayName As String = PermissionsManagement.NotAvailable
        Dim _email As String = PermissionsManagement.NotAvailable
        Try
            ' Names are resolved on the local machine unless filePath starts with AtSignFound; in
            ' that case the server comes from the path's host.
            If filePath.StartsWith(AtSignFound) Then
                serverName = GetServerName(filePath)
            End If
            Dim accountType As String = Me.TranslateAccountSid(sid, serverName, loginName, domain)
            Try
                Using domainContext As New PrincipalContext(ContextType.Domain, System.Environment.UserDomainName)
                    Dim adUser As New UserPrincipal(domainContext)
                    ' Only the last non-empty piece after splitting on backslashes is searched as
                    ' the account name. For example, "A\B" searches for "B", and a name without a
                    ' backslash is used whole.
                    adUser.SamAccountName = loginName.Split(New [Char]() {"\"c}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault()
                    Using searcher As PrincipalSearcher = New PrincipalSearcher()
                        searcher.QueryFilter = adUser
                        adUser = DirectCast(searcher.FindOne(), UserPrincipal)
                        If adUser IsNot Nothing Then
                            ' IIf evaluates both branches, which is harmless here because both are
                            ' plain strings.
                            displayName = CType(IIf(String.IsNullOrEmpty(adUser.DisplayName), PermissionsManagement.NotAvailable, adUser.DisplayName), String)
                            _email = CType(IIf(String.IsNullOrEmpty(adUser.EmailAddress), PermissionsManagement.NotAvailable, adUser.EmailAddress), String)
                        End If
                    End Using
                End Using
            Catch ex1 As Exception
                ' Directory failures are logged twice, the second time with the domain, account
                ' type and login name, and then swallowed, so the result still carries the login
                ' name.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AuditModuleProperties.NetworkManagementModule, AuditModuleProperties.NetworkGetADUserInformation, filePath, sid.Value, ex1.Message)
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AuditModuleProperties.NetworkManagementModule, AuditModuleProperties.NetworkGetADUserInformation, filePath, sid.Value, Environment.UserDomainName, accountType, loginName, ex1.Message)
            End Try
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, AuditModuleProperties.NetworkManagementModule, AuditModuleProperties.NetworkGetADUserInformation, filePath, sid.Value, Environment.UserDomainName, loginName, ex.Message)
            ' Failures outside the directory search are logged and rethrown, unlike the rest of
            ' this class.
            Throw
        End Try
        Dim adInfo As Network.ADUserInfo = New Network.ADUserInfo(loginName, displayName, sid.ToString(), _email)
        Return adInfo
    End Function
End Class
End Namespace
