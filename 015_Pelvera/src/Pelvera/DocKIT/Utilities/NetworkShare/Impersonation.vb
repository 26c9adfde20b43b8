Namespace Pelvera.DocKIT.Utilities.NetworkShare
    ''' <summary>
    ''' Runs the share reads of Network under another account for as long as it is not disposed.
    ''' Signing on as another account needs the Windows logon API, which this build does not call,
    ''' so creating one reports that the platform does not support it.
    ''' </summary>
    Friend NotInheritable Class Impersonation
        Implements IDisposable

        Friend Sub New(userName As String, password As String, domain As String)
            Throw New PlatformNotSupportedException("Signing on as " & domain & "\" & userName & " needs the Windows logon API.")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
