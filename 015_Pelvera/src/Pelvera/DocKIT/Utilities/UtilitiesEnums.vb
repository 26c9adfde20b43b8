Namespace Pelvera.DocKIT.Utilities

''' <summary>
''' Values follow declaration order (0 to 5). Inserting a member shifts every later value.
''' </summary>
Public Enum SPVersionType
    WSS_Version_2
    SPS_2003
    WSS_Version_3
    MOSS_2007 ' It also contains SPS_2007
    SFS_Version_4
    SPS_2010

End Enum


''' <summary>
''' The values are explicit. None = 0 is also the default for an unset field.
''' </summary>
Public Enum SPRoleType

    None = 0
    Guest = 1
    Reader = 2
    Contributor = 3
    WebDesigner = 4
    Administrator = 5

End Enum


Public Enum SPVersionFamily

    SharePoint2003
    SharePoint2007
    SharePoint2010
    SharePoint2013
    SharePoint2016
    SharePointOnline
    ''' <summary>The connection screens' name for SharePointOnline.</summary>
    Office365 = SharePointOnline
    ''' <summary>SharePoint Server 2019, whose feature catalogue SPFeatureReader reads.</summary>
    SharePoint2019
    ''' <summary>A server whose version is not read yet.</summary>
    Unknown = -1

End Enum

Public Enum SPSiteType

    PortalSite
    Area
    Site

End Enum


''' <summary>
''' These are SharePoint list template IDs and must keep their exact numbers. &amp;H68 is 104.
''' InvalidType (-1) marks no valid template.
''' </summary>
Public Enum SPListTemplateType

    Announcements = &H68
    AdministratorTasks = 1200
    AssetLibrary = 851
    BlogPosts = 301
    BlogComments = 302
    BlogCategories = 303
    Circulations = 405
    Contacts = 105
    CustomGrid = 120
    CustomWorkflow = 118
    DashboardsLibrary = 480
    DataConnectionLibrary = 130
    DataSources = 110
    DiscussionBoard = 108
    DocumentLibrary = 101
    Events = 106
    GenericList = 100
    IMEDictionary = 499
    InvalidType = -1
    IssueTracking = 1100
    Links = 103
    ListTemplateCatalog = 114
    MasterPagesGallery = 116
    MeetingSeries = 200
    MeetingAgenda = 201
    MeetingAttendees = 202
    MeetingDecisions = 204
    MeetingObjectives = 207
    MeetingTextBox = 210
    MeetingThingsToBring = 211
    MeetingWorkspacePages = 212
    NoCodeWorkflows = 117
    PhoneCallMemo = 404
    PictureLibrary = 109
    ProjectTasks = 150
    ReportLibrary = 433
    Resources = 402
    ExternalList = 600
    SlideLibrary = 2100
    StatusList = 432
    Survey = 102
    Tasks = 107
    UserInformation = 112
    WebPartCatalog = 113
    WebTemplateCatalog = 111
    Whereabouts = 403
    WikiPageLibrary = 119
    WorkflowHistory = 140
    XMLForm = 115

End Enum

Public Enum SharePointType
    SharePointOnline
    SharePointOnPremise

End Enum

''' <summary>
''' The enum is Integer-based, so &amp;HFFFFFFFF is -1 with all 32 bits set. There is no Flags
''' attribute, so combined values print as numbers.
''' </summary>
Public Enum SPRights

    FullMask = &HFFFFFFFF
    EmptyMask = &H0
    ViewListItems = &H1
    AddListItems = &H2
    EditListItems = &H4
    DeleteListItems = &H8
    CancelCheckOut = &H100
    ManagePersonalViews = &H200
    ManageListPermissions = &H400
    ManageLists = &H800
    OpenWeb = &H10000
    ViewPages = &H20000
    AddAndCustomizePages = &H40000
    ApplyThemeAndBorder = &H80000
    ApplyStyleSheets = &H100000
    ViewUsageData = &H200000
    CreateSSCSite = &H400000
    ManageSubWebs = &H800000
    CreatePersonalGroups = &H1000000
    ManageRoles = &H2000000
    BrowseDirectories = &H4000000
    BrowseUserInfo = &H8000000
    AddDelPrivateWebParts = &H10000000
    UpdatePersonalWebParts = &H20000000
    ManageWeb = &H40000000

End Enum

Public Enum UserGroupType
    User
    DomainGroup
    SharePointGroup

End Enum

''' <summary>
''' ULong is needed because several rights sit above bit 31. For example, 1 &lt;&lt; 36 =
''' 68719476736. FullMask sets every bit except bit 63, which covers EnumeratePermissions at bit 62.
''' </summary>
Public Enum SitePermissions As ULong

    FullMask = &H7FFFFFFFFFFFFFFFUL

    open = CULng(&H10000)

    ViewPages = CULng(&H20000)
    AddAndCustomizePages = CULng(&H40000)
    ApplyThemeAndBorder = CULng(&H80000)
    ApplyStyleSheets = CULng(&H100000)
    ViewUsageData = CULng(&H200000)
    CreateSSCSite = CULng(&H400000)
    ManageSubWebs = CULng(&H800000)
    CreateGroups = CULng(&H1000000)
    ManagePermissions = CULng(&H2000000)
    BrowseDirectories = CULng(&H4000000)
    BrowseUserInfo = CULng(&H8000000)
    AddDelPrivateWebParts = CULng(&H10000000)
    UpdatePersonalWebParts = CULng(&H20000000)
    ManageWeb = CULng(&H40000000)

    UseClientIntegration = CULng(1) << 36
    UseRemoteAPIs = CULng(1) << 37
    ManageAlerts = CULng(1) << 38
    EditMyUserInfo = CULng(1) << 40
    EnumeratePermissions = CULng(1) << 62

End Enum


''' <summary>
''' The values are explicit, so the numbers stay stable if members are reordered.
''' </summary>
Public Enum TaxonomyServiceSearchType

    SearchByLabel = 0
    SearchByAbsoluteTermPath = 1

End Enum

''' <summary>
'''Used to represent the voting experience
''' </summary>
Public Enum VotingExperience

    ''' <summary>Page readers can vote using the Like button or the Star ratings button, depending on the type of site.</summary>
    None = 0
    ''' <summary>Page readers can click on one to five stars to indicate quality.  This option is available only for SharePoint Server publishing sites.</summary>
    Ratings = 1
    ''' <summary>Page readers can select a Like button.  This option is available only for team sites.  The Ratings option can also be available for team sites, but like buttons always take precedence.</summary>
    Likes = 2

End Enum
End Namespace
