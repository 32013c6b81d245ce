' Defines the forum record that DAL2 maps onto the CYTERELForum_Forums table through the class
' attributes, which name the table, the auto-increment key, the cache entry and the GroupID scope.
' Each public property is a plain pass-through to one private field. ForumForumsController reads
' and writes these objects. Nothing here validates values, so counts, dates and flags hold
' whatever a caller or a database row supplies.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

''' <summary>
''' A forum inside a group, keyed by ForumID. Cached as "CYTERELForumFOrums" for 20 minutes and
''' scoped by GroupID.
''' </summary>
<TableName("CYTERELForum_Forums")>
<PrimaryKey("ForumID", AutoIncrement:=True)>
<Cacheable("CYTERELForumFOrums", CacheItemPriority.Normal, 20)>
<Scope("GroupID")>
Public Class ForumForums
#Region "Private Members"

    ''' <summary>
    ''' The key is marked AutoIncrement, so the database assigns ForumID on insert. A new object can
    ''' leave it at 0.
    ''' </summary>
    Private _ForumID As Integer
    ''' <summary>
    ''' GroupID is also the Scope column, so scoped repository reads group forums by it.
    ''' GetForumForumsByGroupID filters on the same column.
    ''' </summary>
    Private _GroupID As Integer
    Private _ParentThread As Integer
    Private _isAdmin As Boolean
    Private _forumName As String
    Private _forumDescription As String
    ''' <summary>
    ''' TotalThreads and TotalPosts are stored counts. Nothing here recomputes them, so they change
    ''' only when a caller sets them and saves the record through UpdateForumForums.
    ''' </summary>
    Private _totalThreads As Integer
    Private _totalPosts As Integer
    Private _lastPostedBy As Integer
    ''' <summary>
    ''' DateTime is a value type, so this holds DateTime.MinValue rather than Nothing until it is
    ''' set.
    ''' </summary>
    Private _lastPostedDate As DateTime
    ''' <summary>
    ''' None of the controller's queries order by this value, so it affects display only where a
    ''' caller sorts on it.
    ''' </summary>
    Private _sortOrder As Integer
    Private _isLocked As Boolean

#End Region

#Region "Properties"
    Public Property ForumID As Integer
        Get
            Return _ForumID
        End Get
        Set(value As Integer)
            _ForumID = value
        End Set
    End Property
    Public Property GroupID As Integer
        Get
            Return _GroupID
        End Get
        Set(value As Integer)
            _GroupID = value
        End Set
    End Property
    Public Property ParentThread As Integer
        Get
            Return _ParentThread
        End Get
        Set(value As Integer)
            _ParentThread = value
        End Set
    End Property
    Public Property IsAdmin As Boolean
        Get
            Return _isAdmin
        End Get
        Set(value As Boolean)
            _isAdmin = value
        End Set
    End Property


    Public Property ForumName As String
        Get
            Return _forumName
        End Get
        Set(value As String)
            _forumName = value
        End Set
    End Property
    Public Property ForumDescription As String
        Get
            Return _forumDescription
        End Get
        Set(value As String)
            _forumDescription = value
        End Set
    End Property
    Public Property TotalThreads As Integer
        Get
            Return _totalThreads
        End Get
        Set(value As Integer)
            _totalThreads = value
        End Set
    End Property
    Public Property TotalPosts As Integer
        Get
            Return _totalPosts
        End Get
        Set(value As Integer)
            _totalPosts = value
        End Set
    End Property
    Public Property LastPostedBy As Integer
        Get
            Return _lastPostedBy
        End Get
        Set(value As Integer)
            _lastPostedBy = value
        End Set
    End Property
    Public Property LastPostedDate As DateTime
        Get
            Return _lastPostedDate
        End Get
        Set(value As DateTime)
            _lastPostedDate = value
        End Set
    End Property
    Public Property sortOrder As Integer
        Get
            Return _sortOrder
        End Get
        Set(value As Integer)
            _sortOrder = value
        End Set
    End Property

    Public Property isLocked As Boolean
        Get
            Return _isLocked
        End Get
        Set(value As Boolean)
            _isLocked = value
        End Set
    End Property


#End Region
End Class
