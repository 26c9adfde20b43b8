Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Each value is a distinct power of two, so values combine with Or; for example, ViewListItems
    ''' Or EditListItems = 5. No member uses 1024.
    ''' </summary>
    Public Enum ListPermissions
        EmptyMask = 0
        ViewListItems = 1
        AddListItems = 2
        EditListItems = 4
        DeleteListItems = 8
        ApproveItems = 16
        OpenItems = 32
        ViewVersions = 64
        DeleteVersions = 128
        CancelCheckOut = 256
        ManagePersonalViews = 512
        ManageLists = 2048
        ViewFormPages = 4096
    End Enum
End Namespace
