Namespace Pelvera.DocKIT.Utilities.FileSystem
    ''' <summary>
    ''' Property ids of the summary information property set.
    ''' </summary>
    Friend Enum FSSummaryPropertyID As Integer
        PID_CODEPAGE = 1
        PID_TITLE = 2
        PID_SUBJECT = 3
        PID_AUTHOR = 4
        PID_KEYWORDS = 5
        PID_COMMENTS = 6
        PID_TEMPLATE = 7
        PID_LASTAUTHOR = 8
        PID_REVNUMBER = 9
        PID_EDITTIME = 10
        PID_LASTPRINTED = 11
        PID_CREATE_DTM = 12
        PID_LASTSAVE_DTM = 13
        PID_PAGECOUNT = 14
        PID_WORDCOUNT = 15
        PID_CHARCOUNT = 16
        PID_THUMBNAIL = 17
        PID_APPNAME = 18
        PID_SECURITY = 19
    End Enum

    ''' <summary>
    ''' Variant types of property values that are read as text.
    ''' </summary>
    Friend NotInheritable Class VarTypes
        Friend Const VT_LPSTR As Short = 30
        Friend Const VT_LPWSTR As Short = 31
    End Class

End Namespace
