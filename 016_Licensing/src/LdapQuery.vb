' Runs a paged directory search through System.DirectoryServices and passes each match to
' listeners through events as it is enumerated. The caller sets the server path, optional
' credentials, filter, page size and property list on LdapQuery, subscribes to ResultFound and
' Completed, then calls Search. A ResultFound handler can set StopRequested to end the loop early.
' AttributePair is a separate holder for a name and a value.
Imports System.DirectoryServices

Friend Class LdapQuery
    Public Delegate Sub CompletedCallback()
    Public Delegate Sub ResultCallback(ByVal result As SearchResult)

    Public Event ResultFound As ResultCallback
    Public Event Completed As CompletedCallback

    Private mv_bLDAPAuth As Boolean
    Private mv_sLDAPUname As String
    Private mv_sLDAPPass As String
    Private mv_sLDAPPath As String
    Private mv_lPageSize As Integer
    Private mv_sLDAPFilter As String
    Private mv_Columns() As String
    ''' <summary>
    ''' Checked before each result is raised. Search never resets it, so once it is True, later
    ''' searches raise no ResultFound until the caller sets it back to False.
    ''' </summary>
    Private mv_bAbort As Boolean = False
    Public Property UseCredentials() As Boolean
        Get
            UseCredentials = mv_bLDAPAuth
        End Get
        Set(ByVal Value As Boolean)
            mv_bLDAPAuth = Value
        End Set
    End Property
    Public Property Username() As String
        Get
            Username = mv_sLDAPUname
        End Get
        Set(ByVal Value As String)
            mv_sLDAPUname = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Password = mv_sLDAPPass
        End Get
        Set(ByVal Value As String)
            mv_sLDAPPass = Value
        End Set
    End Property
    Public Property PropertiesToLoad() As String()
        Get
            PropertiesToLoad = mv_Columns
        End Get
        Set(ByVal Value() As String)
            mv_Columns = Value
        End Set
    End Property
    Public Property Filter() As String
        Get
            Filter = mv_sLDAPFilter
        End Get
        Set(ByVal Value As String)
            mv_sLDAPFilter = Value
        End Set
    End Property
    Public Property PageSize() As Integer
        Get
            PageSize = mv_lPageSize
        End Get
        Set(ByVal Value As Integer)
            mv_lPageSize = Value
        End Set
    End Property
    Public Property ServerPath() As String
        Get
            ServerPath = mv_sLDAPPath
        End Get
        Set(ByVal Value As String)
            mv_sLDAPPath = Value
        End Set
    End Property
    Public Property StopRequested() As Boolean
        Get
            StopRequested = mv_bAbort
        End Get
        Set(ByVal Value As Boolean)
            mv_bAbort = Value
        End Set
    End Property

    Public Sub Search()
        ' A failing setup step is not thrown to the caller; execution continues with the next statement.
        ' A failure of the search itself is thrown to the caller once the search objects are released.
        On Error Resume Next
        Dim sd As SearchResultCollection
        Dim oResult As SearchResult
        Dim oDirEntry As New DirectoryEntry(ServerPath)
        ' Without credentials, the DirectoryEntry binds with the process's own identity.
        If UseCredentials = True Then
            oDirEntry.Username = Username
            oDirEntry.Password = Password
        End If
        Dim oLDAPSrch As New DirectorySearcher(oDirEntry)
        oLDAPSrch.PropertiesToLoad.AddRange(PropertiesToLoad)
        oLDAPSrch.PageSize = PageSize
        oLDAPSrch.Filter = Filter
        ' Discards any error left by the setup steps above. Only failures from FindAll onward are
        ' captured and rethrown below.
        Err.Clear()
        sd = oLDAPSrch.FindAll
        For Each oResult In sd
            If StopRequested() = False Then
                RaiseEvent ResultFound(oResult)
            Else
                Exit For
            End If
        Next
        ' Captures the pending error before the disposal calls run. Disposal happens whether or
        ' not the search failed.
        Dim oErr As Exception = Nothing
        If Err.Number <> 0 Then oErr = Err.GetException()
        If sd IsNot Nothing Then sd.Dispose()
        oLDAPSrch.Dispose()
        oDirEntry.Dispose()
        If oErr IsNot Nothing Then
            ' Turns off Resume Next. Without this, the Throw would itself be skipped as a handled
            ' error, and the caller would never see the failure.
            On Error GoTo 0
            Throw oErr
        End If
        ' Raised only when no error was captured, and also after an early stop.
        RaiseEvent Completed()
    End Sub

End Class

''' <summary>
''' Holds two independent strings with no validation. Name is stored in msADsPath and Value in
''' mv_sName.
''' </summary>
Public Class AttributePair
    Private msADsPath As String
    Private mv_sName As String
    Public Property Name() As String
        Get
            Name = msADsPath
        End Get
        Set(ByVal Value As String)
            msADsPath = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Value = mv_sName
        End Get
        Set(ByVal NewValue As String)
            mv_sName = NewValue
        End Set
    End Property


End Class
