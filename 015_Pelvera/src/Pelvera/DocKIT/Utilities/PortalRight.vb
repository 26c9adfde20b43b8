Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Bit flags in a 32-bit Integer; FullMask = -1 has every bit set, so it contains every member.
    ''' </summary>
    Public Enum PortalRight

        ' Full access
        FullMask = -1

        ' Nothing
        EmptyMask = &H0

        'Site
        ViewArea = &H1

        AddListItems = &H2



        EditListItems = &H4
        DeleteListItems = &H8

        CancelCheckout = &H10

        ManagePersonalViews = &H20

        ViewPages = &H40

        AddAndCustomizePages = &H80

        ApplyStyleSheets = &H100
        BrowseDirectories = &H200
        AddDelPrivateWebParts = &H400
        UpdatePersonalWebParts = &H800
        'Category 
        CreateCategory = &H1000
        ManageCategory = &H2000
        ManageCategorySecurity = &H4000
        ''' <summary>
        ''' &amp;H7FFF sets bits 0 to 14, so it covers every value from ViewArea through
        ''' ManageCategorySecurity, not only the category ones.
        ''' </summary>
        AllCategoryRights = &H7FFF
        'Profile
        ManagePeople = &H10000
        UseSubscriptions = &H20000
        ManageAudiences = &H40000
        CreatePersonalSite = &H80000
        ManageSearchIndexing = &H100000
        UseSearch = &H200000
        ManageSubscriptions = &H400000

        ManageSite = &H800000
        CreateSSCSite = &H1000000

        BrowseUserInfo = &H2000000

        ''' <summary>
        ''' &amp;H3FF0000 sets bits 16 to 25, exactly ManagePeople through BrowseUserInfo; no member
        ''' uses bit 15.
        ''' </summary>
        AllSiteRights = &H3FF0000

    End Enum
End Namespace
