Imports System.Net
Imports Pelvera.Office.Application.Logging

''' <summary>
''' The service the agent window hosts.
''' </summary>
Public Class SharePointAgent
    Implements ISharePointAgent

    ''' <summary>
    ''' The account last handed in by a client; shared, since the host makes a new instance for
    ''' every call.
    ''' </summary>
    Public Shared Property AgentCredential As NetworkCredential

    Public Sub UpdateUserNameAndPassword(ByVal userName As String, ByVal password As String, ByVal domain As String) Implements ISharePointAgent.UpdateUserNameAndPassword
        AgentCredential = New NetworkCredential(userName, password, domain)
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointAgent", "UpdateUserNameAndPassword", "Account updated: " & domain & "\" & userName)
    End Sub

End Class
