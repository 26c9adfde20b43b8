Namespace FileParsers
    ' The encoded string table of the mail reader is not part of these sources. Each getter the
    ' files call is declared so that they compile; nothing is decoded, so each returns an empty
    ' string.
    Friend NotInheritable Class ResourceStrings
        Friend Shared Function AttachmentAttachmntid() As String
            Return String.Empty
        End Function
        Friend Shared Function CharColon() As String
            Return String.Empty
        End Function
        Friend Shared Function CharComma() As String
            Return String.Empty
        End Function
        Friend Shared Function CharTab() As String
            Return String.Empty
        End Function
        Friend Shared Function ContentClass() As String
            Return String.Empty
        End Function
        Friend Shared Function ContentTypeTest() As String
            Return String.Empty
        End Function
        Friend Shared Function HasAttachment() As String
            Return String.Empty
        End Function
        Friend Shared Function InternetAddress() As String
            Return String.Empty
        End Function
        Friend Shared Function MessageId() As String
            Return String.Empty
        End Function
        Friend Shared Function MimeVersion() As String
            Return String.Empty
        End Function
        Friend Shared Function Received() As String
            Return String.Empty
        End Function
        Friend Shared Function ReturnPath() As String
            Return String.Empty
        End Function
        Friend Shared Function ThreadIndex() As String
            Return String.Empty
        End Function
        Friend Shared Function Xmimole() As String
            Return String.Empty
        End Function
        Friend Shared Function Xpriority() As String
            Return String.Empty
        End Function
        Friend Shared Function Xunsent() As String
            Return String.Empty
        End Function
        Friend Shared Function matchBinaryApplication() As String
            Return String.Empty
        End Function
        Friend Shared Function matchCC() As String
            Return String.Empty
        End Function
        Friend Shared Function matchCompo() As String
            Return String.Empty
        End Function
        Friend Shared Function matchFrom() As String
            Return String.Empty
        End Function
        Friend Shared Function matchGif() As String
            Return String.Empty
        End Function
        Friend Shared Function matchMultipart() As String
            Return String.Empty
        End Function
        Friend Shared Function matchReplyTo() As String
            Return String.Empty
        End Function
        Friend Shared Function matchSize() As String
            Return String.Empty
        End Function
        Friend Shared Function matchSubject() As String
            Return String.Empty
        End Function
        Friend Shared Function matchText() As String
            Return String.Empty
        End Function
        Friend Shared Function matchTo() As String
            Return String.Empty
        End Function
        Friend Shared Function matchXbit() As String
            Return String.Empty
        End Function
        Friend Shared Function patternOfSpace() As String
            Return String.Empty
        End Function
        Friend Shared Function sMessageInfo1() As String
            Return String.Empty
        End Function
        Friend Shared Function sMessageInfo2() As String
            Return String.Empty
        End Function
        Friend Shared Function sMessageInfo3() As String
            Return String.Empty
        End Function
        Friend Shared Function sMessageInfo4() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsEmail() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsEmailCheck() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsHeaderValid() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsPropertyread() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgAddressError() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgAddressRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgAttachmentFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgBccFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgBccHostError() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgBccHostRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgBccUserError() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgBccUserRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgBoundary() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCDataRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCDisplayNameError() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCDisplayNameRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCHeaderRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCHostError() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCHostRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCUserError() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCCUserRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgContentType() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgCountFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgDispose() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgDisposing() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgFromFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgFromHeaderRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgHeaderFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgHeaderLookup() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgHeaderProp() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgHeaderValid() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgLoading() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgPropertyread() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgReading() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgReadingDisplayNames() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgReadingHosts() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgReadingUsers() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgReplyToFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgReplyToHeaderRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgSubject() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgSubjectHeaderRead() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgToFields() As String
            Return String.Empty
        End Function
        Friend Shared Function sMsgToHeaderRead() As String
            Return String.Empty
        End Function
        Friend Shared Function [Date]() As String
            Return String.Empty
        End Function
    End Class
End Namespace
