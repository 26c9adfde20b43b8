' Carries one scheduled-task action as independent auto-properties: a program path with arguments,
' e-mail fields, and a message title and body, with ActionType naming the kind.
Namespace QuanoVex
    Public Class ScheduleTaskAction

#Region "Properties"

        Public Property ActionType As ScheduleTaskActionType

        Public Property ScheduleTaskRunnerAbsolutePath As String

        Public Property ScheduleTaskRunnerArguments As String

        Public Property SMTPServer As String

        Public Property MailSubject As String

        Public Property MailFrom As String

        Public Property MailTo As String

        Public Property MailCC As String

        Public Property MailBCC As String

        Public Property MailBody As String

        ''' <summary>
        ''' Starts as Nothing, so a caller must assign a list before adding attachment paths.
        ''' </summary>
        Public Property MailAttachment As List(Of String)

        Public Property MailHeaderFields As String

        Public Property Id As String

        Public Property MessageBody As String

        Public Property MessageTitle As String

#End Region

    End Class
End Namespace
