' Provides create, read, update and delete operations for ForumForums through DAL2. Each method
' opens its own DataContext, works through a typed repository or a raw WHERE-only query, and
' disposes the context before returning. The methods share no fields, so they can be called in any
' order.
Imports System.Web
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data

Public Class ForumForumsController
    Public Function GetForumForumss() As IEnumerable(Of ForumForums)
        Dim rtn As IEnumerable(Of ForumForums)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumForums) = ctx.GetRepository(Of ForumForums)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function
    ''' <summary>
    ''' GetById looks the row up by the ForumID primary key. It gives Nothing when no row has that
    ''' key, so callers must check the result before using it.
    ''' </summary>
    Public Function GetForumForums(ByVal _forumID As Integer) As ForumForums
        Dim rtn As ForumForums
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumForums) = ctx.GetRepository(Of ForumForums)()
            rtn = rep.GetById(_forumID)
        End Using
        Return rtn
    End Function

    ''' <summary>
    ''' DAL2 expands the WHERE-only SQL into a select from CYTERELForum_Forums. There is no ORDER
    ''' BY, so callers must sort by sortOrder when display order matters.
    ''' </summary>
    Public Function GetForumForumsByGroupID(ByVal _groupID As Integer) As IEnumerable(Of ForumForums)
        Dim rtn As IEnumerable(Of ForumForums)
        Using ctx As IDataContext = DataContext.Instance()

            ' @0 is bound as a parameter to _groupID, so the value is never spliced into the SQL
            ' text. A group with no forums yields an empty sequence rather than Nothing.
            rtn = ctx.ExecuteQuery(Of ForumForums)(Data.CommandType.Text, "WHERE GroupID = @0", _groupID)
        End Using
        Return rtn

    End Function

    Public Sub CreateForumForums(t As ForumForums)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumForums) = ctx.GetRepository(Of ForumForums)()
            rep.Insert(t)
        End Using

    End Sub
    ''' <summary>
    ''' Delete finds the row through the object's ForumID, so the object passed in needs a valid
    ''' key.
    ''' </summary>
    Public Sub DeleteForumForums(t As ForumForums)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumForums) = ctx.GetRepository(Of ForumForums)()
            rep.Delete(t)
        End Using

    End Sub
    ''' <summary>
    ''' Update writes every mapped property from t. Load the record first and change only the fields
    ''' needed; otherwise unset fields on a fresh object overwrite stored values with their
    ''' defaults.
    ''' </summary>
    Public Sub UpdateForumForums(t As ForumForums)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumForums) = ctx.GetRepository(Of ForumForums)()
            rep.Update(t)
        End Using

    End Sub
End Class
