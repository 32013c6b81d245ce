' Keeps per-user view markers for forum threads and gives DAL2 read and write access to them.
' ForumRead maps CYTERELForum_Read with an auto-increment ID and a ThreadID scope.
' ForumReadController offers lookups by key, by user, forum and thread together, and by user and
' forum. Nothing here enforces one marker per combination, so code that records a view has to look
' the marker up first and then choose between CreateForumRead and UpdateForumRead.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

''' <summary>
''' One read marker per user, forum and thread, recording when that user last viewed it. Cached
''' as "CYTERELForumRead" for 20 minutes and scoped by ThreadID.
''' </summary>
<TableName("CYTERELForum_Read")>
<PrimaryKey("ID", AutoIncrement:=True)>
<Cacheable("CYTERELForumRead", CacheItemPriority.Normal, 20)>
<Scope("ThreadID")>
Public Class ForumRead
#Region "Private Members"
    ''' <summary>
    ''' The database assigns this key on insert. The other three IDs identify what the marker refers
    ''' to.
    ''' </summary>
    Private _ID As Integer
    Private _userID As Integer
    Private _forumID As Integer
    Private _threadID As Integer
    ''' <summary>
    ''' DateTime is a value type, so this holds DateTime.MinValue until set.
    ''' </summary>
    Private _lastViewed As DateTime
#End Region

#Region "Properties"
    Public Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property
    Public Property userID As Integer
        Get
            Return _userID
        End Get
        Set(value As Integer)
            _userID = value
        End Set
    End Property
    Public Property forumID As Integer
        Get
            Return _forumID
        End Get
        Set(value As Integer)
            _forumID = value
        End Set
    End Property
    Public Property threadID As Integer
        Get
            Return _threadID
        End Get
        Set(value As Integer)
            _threadID = value
        End Set
    End Property
    Public Property lastViewed As DateTime
        Get
            Return _lastViewed
        End Get
        Set(value As DateTime)
            _lastViewed = value
        End Set
    End Property
#End Region
End Class

Public Class ForumReadController
    Public Function GetForumRead(ByVal _ID As Integer) As ForumRead
        Dim rtn As ForumRead
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumRead) = ctx.GetRepository(Of ForumRead)()
            rtn = rep.GetById(_ID)
        End Using
        Return rtn
    End Function
    Public Function GetForumReads() As IEnumerable(Of ForumRead)
        Dim rtn As IEnumerable(Of ForumRead)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumRead) = ctx.GetRepository(Of ForumRead)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function

    ''' <summary>
    ''' The three conditions together identify one marker. FirstOrDefault gives Nothing when no
    ''' marker exists for that user, forum and thread. If duplicates exist, an unordered one of them
    ''' is returned, because the query has no ORDER BY.
    ''' </summary>
    Public Function GetForumReadByUserIDForumIDThreadID(ByVal _userID As Integer, ByVal _forumID As Integer, ByVal _threadID As Integer) As ForumRead
        Dim rtn As ForumRead

        Using ctx As IDataContext = DataContext.Instance()
            rtn = ctx.ExecuteQuery(Of ForumRead)(Data.CommandType.Text, "WHERE UserID = @0 AND ForumID = @1 AND ThreadID = @2", _userID, _forumID, _threadID).FirstOrDefault()

        End Using

        Return rtn
    End Function
    ''' <summary>
    ''' Returns all of the user's markers in one forum, or an empty sequence when there are none.
    ''' There is at most one marker per thread only if callers keep the combination unique.
    ''' </summary>
    Public Function GetForumReadByUserIDForumID(ByVal _userID As Integer, ByVal _forumID As Integer) As IEnumerable(Of ForumRead)
        Dim rtn As IEnumerable(Of ForumRead)

        Using ctx As IDataContext = DataContext.Instance()
            rtn = ctx.ExecuteQuery(Of ForumRead)(Data.CommandType.Text, "WHERE UserID = @0 AND ForumID = @1", _userID, _forumID)

        End Using

        Return rtn
    End Function
    ''' <summary>
    ''' Insert does not check for an existing marker with the same user, forum and thread.
    ''' </summary>
    Public Sub CreateForumRead(t As ForumRead)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumRead) = ctx.GetRepository(Of ForumRead)()
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteForumRead(t As ForumRead)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumRead) = ctx.GetRepository(Of ForumRead)()
            rep.Delete(t)
        End Using

    End Sub
    ''' <summary>
    ''' No existence check is made. An unknown ID hands Nothing to DeleteForumRead.
    ''' </summary>
    Public Sub DeleteForumReadByID(ByVal _id As Integer)
        Dim t As ForumRead = GetForumRead(_id)
        DeleteForumRead(t)

    End Sub
    ''' <summary>
    ''' Update rewrites every mapped column from t, so t should come from a prior lookup, with
    ''' lastViewed changed as needed.
    ''' </summary>
    Public Sub UpdateForumRead(t As ForumRead)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumRead) = ctx.GetRepository(Of ForumRead)()
            rep.Update(t)
        End Using

    End Sub

End Class
