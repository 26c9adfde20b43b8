' Declares the COM interop view of an e-mail task action, extending IAction with server, subject,
' addresses, body and attachments, each reached through its dispatch ID.
Imports TaskScheduler
Imports System.Runtime.InteropServices

Namespace TaskScheduler
    <ComImport()> _
    <Guid("10F62C64-7E16-4314-A0C2-0C3683F99D40")> _
    Public Interface IEmailAction
        Inherits IAction

#Region "property"

        <DispId(&HA)> _
         Property Server As String

        <DispId(11)> _
         Property Subject As String

        <DispId(12)> _
        Property [To] As String

        <DispId(13)> _
        Property Cc As String

        <DispId(14)> _
        Property Bcc As String

        <DispId(&H10)> _
        Property From As String

        <DispId(&H12)> _
        Property Body As String

        ''' <summary>
        ''' Exposed as an untyped Array, so a List(Of String) must be converted to an array before
        ''' assignment.
        ''' </summary>
        <DispId(&H13)> _
        Property Attachments As Array

#End Region

    End Interface
End Namespace
