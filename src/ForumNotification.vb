' Stores thread-follow records and gives DAL2 access to them. ForumNotification maps
' CYTERELForum_Notification with an auto-increment NotificationID key and a UserID scope.
' ForumNotificationController adds two lookups, by thread and by thread plus user, on top of the
' generic repository reads and writes. Each controller method opens and disposes its own
' DataContext, and no state is shared between calls. Nothing here enforces a single row per thread
' and user, so a caller adding a follow must look the pair up first.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

''' <summary>
''' One row for each user following a thread. Cached as "CYTERELForumNotification" for 20 minutes
''' and scoped by UserID.
''' </summary>
<TableName("CYTERELForum_Notification")>
<PrimaryKey("NotificationID", AutoIncrement:=True)>
<Cacheable("CYTERELForumNotification", CacheItemPriority.Normal, 20)>
<Scope("UserID")>
Public Class ForumNotification


#Region "Private Members"

    ''' <summary>
    ''' The database assigns this key on insert because it is AutoIncrement.
    ''' </summary>
    Private _NotificationID As Integer
    Private _ThreadID As Integer
    Private _UserID As Integer
    ''' <summary>
    ''' This holds DateTime.MinValue until a caller sets it. Nothing here stamps it automatically.
    ''' </summary>
    Private _createdDate As DateTime

#End Region

#Region "Properties"
    Public Property NotificationID As Integer
        Get
            Return _NotificationID
        End Get
        Set(value As Integer)
            _NotificationID = value
        End Set
    End Property
    Public Property ThreadID As Integer
        Get
            Return _ThreadID
        End Get
        Set(value As Integer)
            _ThreadID = value
        End Set
    End Property
    Public Property UserID As Integer
        Get
            Return _UserID
        End Get
        Set(value As Integer)
            _UserID = value
        End Set
    End Property
    Public Property CreatedDate As DateTime
        Get
            Return _createdDate
        End Get
        Set(value As DateTime)
            _createdDate = value
        End Set
    End Property


#End Region
End Class

Public Class ForumNotificationController
    Public Function GetForumNotifications() As IEnumerable(Of ForumNotification)
        Dim rtn As IEnumerable(Of ForumNotification)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumNotification) = ctx.GetRepository(Of ForumNotification)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function
    Public Function GetForumNotification(ByVal _notificationID As Integer) As ForumNotification
        Dim rtn As ForumNotification
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumNotification) = ctx.GetRepository(Of ForumNotification)()
            rtn = rep.GetById(_notificationID)
        End Using
        Return rtn
    End Function

    ''' <summary>
    ''' Returns the follow record for one user on one thread, or Nothing when that user does not
    ''' follow it. The query has no ORDER BY, so if duplicate pairs exist, which row comes back is
    ''' not fixed. Call this before CreateForumNotification to keep one row per pair.
    ''' </summary>
    Public Function GetForumNotificationByThreadIDUserID(ByVal _threadID As Integer, ByVal _userID As Integer) As ForumNotification
        Dim rtn As ForumNotification

        Using ctx As IDataContext = DataContext.Instance()
            rtn = ctx.ExecuteQuery(Of ForumNotification)(Data.CommandType.Text, "WHERE ThreadID = @0 AND UserID = @1", _threadID, _userID).FirstOrDefault()

        End Using

        Return rtn
    End Function
    ''' <summary>
    ''' Returns every follower row for the thread, with both values bound as parameters. The result
    ''' is an empty sequence when nobody follows the thread.
    ''' </summary>
    Public Function GetForumNotificationsByThreadID(ByVal _threadID As Integer) As IEnumerable(Of ForumNotification)
        Dim rtn As IEnumerable(Of ForumNotification)

        Using ctx As IDataContext = DataContext.Instance()
            rtn = ctx.ExecuteQuery(Of ForumNotification)(Data.CommandType.Text, "WHERE ThreadID = @0 ", _threadID)

        End Using

        Return rtn
    End Function
    ''' <summary>
    ''' Insert adds a row unconditionally, so a second call for the same thread and user creates a
    ''' duplicate.
    ''' </summary>
    Public Sub CreateForumNotification(t As ForumNotification)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumNotification) = ctx.GetRepository(Of ForumNotification)()
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteForumNotification(t As ForumNotification)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumNotification) = ctx.GetRepository(Of ForumNotification)()
            rep.Delete(t)
        End Using

    End Sub
    ''' <summary>
    ''' Looks the row up by key and then deletes it. An unknown ID passes Nothing on to
    ''' DeleteForumNotification.
    ''' </summary>
    Public Sub DeleteForumNotificationByNotificationID(ByVal _notificationID As Integer)
        Dim t As ForumNotification = GetForumNotification(_notificationID)
        DeleteForumNotification(t)

    End Sub
    Public Sub UpdateForumNotification(t As ForumNotification)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumNotification) = ctx.GetRepository(Of ForumNotification)()
            rep.Update(t)
        End Using

    End Sub

End Class
