' Defines one link row. It holds the live title and URL beside new ones (newTitle, newULR), plus
' the approval state and who last updated and approved it. The class has no logic, so nothing here
' copies the new values over the live ones or sets isApproved.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching
''' <summary>
''' A categorised link per module and portal. The database assigns linkID on Insert. It is cached
''' under "Links" for 20 minutes and scoped by PortalID. Properties map to columns by name, so
''' renaming newULR or any other property needs the same change in CYTEREL_Links.
''' </summary>
<TableName("CYTEREL_Links")> _
<PrimaryKey("linkID", AutoIncrement:=True)> _
<Cacheable("Links", CacheItemPriority.Normal, 20)> _
<Scope("PortalID")> _
Public Class Links
    Public Property linkID() As Integer
        Get
            Return _linkID
        End Get
        Set(ByVal value As Integer)
            _linkID = value
        End Set
    End Property
    ''' <summary>
    ''' Stored per module. Only PortalID is the DAL2 scope, so narrowing to a module needs a query
    ''' on this column.
    ''' </summary>
    Public Property ModuleID() As Integer
        Get
            Return _ModuleID
        End Get
        Set(ByVal value As Integer)
            _ModuleID = value
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(ByVal value As Integer)
            _PortalID = value
        End Set
    End Property
    ''' <summary>
    ''' Holds a LinkCategories key by value only. No code here checks that the category exists.
    ''' </summary>
    Public Property linkCategoryID() As Integer
        Get
            Return _linkCategoryID
        End Get
        Set(ByVal value As Integer)
            _linkCategoryID = value
        End Set
    End Property
    Public Property linkTitle() As String
        Get
            Return _linkTitle
        End Get
        Set(ByVal value As String)
            _linkTitle = value
        End Set
    End Property
    Public Property isApproved() As Boolean
        Get
            Return _isApproved
        End Get
        Set(ByVal value As Boolean)
            _isApproved = value
        End Set
    End Property
    Public Property linkURL() As String
        Get
            Return _linkURL
        End Get
        Set(ByVal value As String)
            _linkURL = value
        End Set
    End Property
    Public Property newTitle() As String
        Get
            Return _newTitle
        End Get
        Set(ByVal value As String)
            _newTitle = value
        End Set
    End Property
    ''' <summary>
    ''' Spelled newULR, and the mapping uses that exact name for the column.
    ''' </summary>
    Public Property newULR() As String
        Get
            Return _newULR
        End Get
        Set(ByVal value As String)
            _newULR = value
        End Set
    End Property
    Public Property lastUpdatedBy() As Integer
        Get
            Return _lastUpdatedBy
        End Get
        Set(ByVal value As Integer)
            _lastUpdatedBy = value
        End Set
    End Property
    ''' <summary>
    ''' A non-nullable Date, so an unset value is Date.MinValue, unlike Content, whose audit dates
    ''' are Nullable.
    ''' </summary>
    Public Property lastUpdatedDate() As Date
        Get
            Return _lastUpdatedDate
        End Get
        Set(ByVal value As Date)
            _lastUpdatedDate = value
        End Set
    End Property
    Public Property lastApprovedBy() As Integer
        Get
            Return _lastApprovedBy
        End Get
        Set(ByVal value As Integer)
            _lastApprovedBy = value
        End Set
    End Property
    Public Property lastApprovedDate() As Date
        Get
            Return _lastApprovedDate
        End Get
        Set(ByVal value As Date)
            _lastApprovedDate = value
        End Set
    End Property

#Region " Private Members "
    ''' <summary>
    ''' These backing fields are in a different order from the properties. The order has no effect
    ''' because mapping is by property name.
    ''' </summary>
    Private _linkID As Integer
    Private _ModuleID As Integer
    Private _PortalID As Integer
    Private _linkCategoryID As Integer
    Private _isApproved As Boolean
    Private _linkTitle As String
    Private _linkURL As String
    Private _newTitle As String
    Private _newULR As String
    Private _lastUpdatedBy As Integer
    Private _lastUpdatedDate As Date
    Private _lastApprovedBy As Integer
    Private _lastApprovedDate As Date

#End Region
End Class
