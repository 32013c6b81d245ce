' Stores and queries forum threads in CYTERELForum_Threads, with rows linked to other rows through
' ParentThread. Each controller method opens and disposes its own data context. Id and full-table
' reads and all writes use the typed repository, and inline filters use text queries that begin at
' WHERE. Searching and unread tracking go to two stored procedures, so their matching rules are
' set in the database, not here.
Imports System.Collections.Generic
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports System.Data.SqlClient
Imports System.Data

''' <summary>
''' Maps to CYTERELForum_Threads. Cached reads are grouped by ForumID, so each forum's threads share
''' one cache entry.
''' </summary>
<TableName("CYTERELForum_Threads")>
<PrimaryKey("ThreadID", AutoIncrement:=True)>
<Cacheable("CYTERELForumThreads", System.Web.Caching.CacheItemPriority.Normal, 20)>
<Scope("ForumID")>
Public Class ForumThreads
    Public Property ThreadID As Integer
    Public Property ParentThread As Integer
    Public Property ForumID As Integer
    Public Property IsLocked As Boolean
    Public Property IsPinned As Boolean
    Public Property Views As Integer
    Public Property Replies As Integer
    Public Property LastPostedBy As Integer
    Public Property LastPostedDate As DateTime
    Public Property UserID As Integer
    Public Property activeThread As Boolean
    Public Property ThreadDate As DateTime
    Public Property ThreadSubject As String
    Public Property ThreadBody As String
    Public Property threadImage As String
    Public Property UpdatedBy As Integer
    Public Property UpdatedDate As DateTime
End Class

Public Class ForumThreadsController

    Public Function GetForumThreadss() As IEnumerable(Of ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of ForumThreads)().Get()
        End Using
    End Function

    Public Function GetForumThreads(_threadID As Integer) As ForumThreads
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of ForumThreads)().GetById(_threadID)
        End Using
    End Function

    Public Function GetForumThreadsByForumID(_forumID As Integer) As IEnumerable(Of ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of ForumThreads)(System.Data.CommandType.Text, "WHERE forumID = @0 ", _forumID)
        End Using
    End Function
    ''' <summary>
    ''' Selects the rows whose ParentThread equals the argument; for example, 12 returns every row
    ''' pointing to thread 12, and row 12 itself appears only if its own ParentThread is 12.
    ''' </summary>
    Public Function GetForumThreadsByParentThread(_parentThread As Integer) As IEnumerable(Of ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of ForumThreads)(System.Data.CommandType.Text, "WHERE ParentThread = @0 ", _parentThread)
        End Using
    End Function

    Public Function GetForumThreadsSearchThreads(_strSubject As String, _strBody As String) As IEnumerable(Of ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            ' Dim args(1) declares an upper bound of 1, so the array has exactly two slots for the
            ' two parameters. Each is passed as a SqlParameter with its name set here rather than
            ' as a bare positional value.
            Dim args(1) As Object
            args(0) = New SqlParameter("@Subject", _strSubject)
            args(1) = New SqlParameter("@Body", _strBody)
            Return ctx.ExecuteQuery(Of ForumThreads)(System.Data.CommandType.StoredProcedure, "_CYTERELForum_Threads_SearchThreads", args)
        End Using
    End Function

    Public Function GetForumThreadsGetUnReadThreads(_forumID As Integer, _parentThreadID As Integer, _userID As Integer) As IEnumerable(Of ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            ' Bound 2 gives three slots for forum, parent thread and user; which rows count as
            ' unread is decided inside the stored procedure.
            Dim args(2) As Object
            args(0) = New SqlParameter("@ForumID", _forumID)
            args(1) = New SqlParameter("@ParentThreadID", _parentThreadID)
            args(2) = New SqlParameter("@UserID", _userID)
            Return ctx.ExecuteQuery(Of ForumThreads)(System.Data.CommandType.StoredProcedure, "_CYTERELForum_Threads_GetUnReadThreads", args)
        End Using
    End Function


    Public Function GetForumThreadsFind(_findString As String) As IEnumerable(Of ForumThreads)
        ' Wrapping with % turns the input into a contains-match, so "lock" becomes "%lock%". An
        ' empty or Nothing input concatenates to "%%", which matches every row with a non-null
        ' subject or body, and any % or _ the caller types also acts as a wildcard.
        Dim findString As String = "%" + _findString + "%"
        Using ctx As IDataContext = DataContext.Instance()
            ' @0 appears twice and binds the same findString to both LIKE tests, so a row matches
            ' if either column contains the text.
            Return ctx.ExecuteQuery(Of ForumThreads)(System.Data.CommandType.Text, "WHERE ThreadSubject LIKE @0 OR ThreadBody LIKE @0 ", findString)
        End Using
    End Function

    Public Sub CreateForumThreads(t As ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumThreads) = ctx.GetRepository(Of ForumThreads)()
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteForumThreads(t As ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of ForumThreads)().Delete(t)
        End Using
    End Sub


    ''' <summary>
    ''' The row is loaded first because the repository deletes by entity; the lookup and the delete
    ''' each open their own context.
    ''' </summary>
    Public Sub DeleteForumThreadsByThreadID(_threadID As Integer)
        Dim t As ForumThreads = GetForumThreads(_threadID)
        DeleteForumThreads(t)
    End Sub

    Public Sub UpdateForumThreads(t As ForumThreads)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of ForumThreads)().Update(t)
        End Using
    End Sub

End Class
