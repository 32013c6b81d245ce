''' <summary>
''' Each enum names the zero-based position of every column in one table's or view's result, so a
''' row can be read by ordinal through a named constant instead of a bare number. The values follow
''' the source's column order, so adding, removing or reordering a column means renumbering every
''' member after it. Nothing in these enums checks that a reader's columns actually line up with
''' them.
''' </summary>
Public Enum CYTERELForum_ForumsColumn As Integer
    ForumID = 0
    GroupID = 1
    IsAdmin = 2
    ForumName = 3
    ForumDescription = 4
    TotalThreads = 5
    TotalPosts = 6
    LastPostBy = 7
    LastPostDate = 8
    SortOrder = 9
    IsLocked = 10
End Enum

Public Enum CYTERELForum_GroupsColumn As Integer
    GroupID = 0
    PortalID = 1
    GroupName = 2
    GroupDescription = 3
    SortOrder = 4
End Enum

Public Enum CYTERELForum_NotificationColumn As Integer
    NotificationID = 0
    ThreadID = 1
    UserID = 2
    CreatedDate = 3
End Enum

Public Enum CYTERELForum_ReadColumn As Integer
    ID = 0
    UserID = 1
    ForumID = 2
    ThreadID = 3
    LastViewed = 4
End Enum

''' <summary>
''' Positions run from 0 to 16, covering seventeen columns, so ThreadBody is read at ordinal 13.
''' </summary>
Public Enum CYTERELForum_ThreadsColumn As Integer
    ThreadID = 0
    ParentThread = 1
    ForumID = 2
    IsLocked = 3
    IsPinned = 4
    Views = 5
    Replies = 6
    LastPostedBy = 7
    LastPostedDate = 8
    UserID = 9
    ActiveThread = 10
    ThreadDate = 11
    ThreadSubject = 12
    ThreadBody = 13
    ThreadImage = 14
    UpdatedDate = 15
    UpdatedBy = 16
End Enum

''' <summary>
''' Positions 0 to 20 cover 21 columns. The tab IDs sit in two runs, 8 to 12 and 17 to 20, with the
''' created and modified columns at 13 to 16 between them.
''' </summary>
Public Enum PortalLocalizationColumn As Integer
    PortalID = 0
    CultureCode = 1
    PortalName = 2
    LogoFile = 3
    FooterText = 4
    Description = 5
    KeyWords = 6
    BackgroundFile = 7
    HomeTabId = 8
    LoginTabId = 9
    UserTabId = 10
    AdminTabId = 11
    SplashTabId = 12
    CreatedByUserID = 13
    CreatedOnDate = 14
    LastModifiedByUserID = 15
    LastModifiedOnDate = 16
    RegisterTabId = 17
    SearchTabId = 18
    Custom404TabId = 19
    Custom500TabId = 20
End Enum

''' <summary>
''' Positions 0 to 24 cover 25 columns, with PortalGroupID last at 24.
''' </summary>
Public Enum PortalsColumn As Integer
    PortalID = 0
    ExpiryDate = 1
    UserRegistration = 2
    BannerAdvertising = 3
    AdministratorId = 4
    Currency = 5
    HostFee = 6
    HostSpace = 7
    AdministratorRoleId = 8
    RegisteredRoleId = 9
    GUID = 10
    PaymentProcessor = 11
    ProcessorUserId = 12
    ProcessorPassword = 13
    SiteLogHistory = 14
    DefaultLanguage = 15
    TimezoneOffset = 16
    HomeDirectory = 17
    PageQuota = 18
    UserQuota = 19
    CreatedByUserID = 20
    CreatedOnDate = 21
    LastModifiedByUserID = 22
    LastModifiedOnDate = 23
    PortalGroupID = 24
End Enum

''' <summary>
''' Vw_CYTERELRenewalList positions run from 0 to 6 in the order the columns are returned.
''' </summary>
Public Enum Vw_CYTERELRenewalListColumn As Integer
    MemberID = 0
    Firstname = 1
    Lastname = 2
    ContractDate = 3
    Renewal = 4
    Term = 5
    IsActive = 6
End Enum
