Namespace FileParsers
    ''' <summary>
    ''' Keys and markers of internet shortcut (.url) files and mail headers (.mht, .eml).
    ''' </summary>
    Friend NotInheritable Class PropertyName
        Friend Const BEGIN_PARENT_OBJECT As String = "[InternetShortcut]"
        Friend Const EQUAL As String = "="
        Friend Const Url As String = "URL"
        Friend Const IconFile As String = "IconFile"
        Friend Const IconIndex As String = "IconIndex"
        Friend Const HotKey As String = "HotKey"
        Friend Const FeedUrl As String = "FeedURL"
        Friend Const IsLivePreview As String = "IsLivePreview"
        Friend Const PreviewSize As String = "PreviewSize"
        Friend Const InvalidShortcutFile As String = "The file is not an internet shortcut."
        Friend Const Content As String = "content-type"
        Friend Const ContentType As String = "Content-Type"
        Friend Const [Date] As String = "Date"
        Friend Const From As String = "From"
        Friend Const Subject As String = "Subject"
        Friend Const MIMEVersion As String = "MIME-Version"
        Friend Const XMimeOle As String = "X-MimeOLE"
        Friend Const InvalidMailFile As String = "The file is not a mail file."
        Friend Const existing As String = "^[ \t]+"
        Friend Const mailformat As String = "^[^@\s]+@[^@\s]+$"
        Friend Const newidentity As String = " "
    End Class
End Namespace
