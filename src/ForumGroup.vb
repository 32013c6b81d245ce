' Maps forum groups onto CYTERELForum_Groups for DAL2 and supplies ForumGroupsController to read
' and write them. The class attributes give the table, the auto-increment key, the cache entry and
' the PortalID scope, and the properties simply wrap private fields. Groups sit above forums: a
' ForumForums row carries a GroupID that points back here. Deleting a group through this
' controller removes only the group row.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

''' <summary>
''' A forum group within one portal, keyed by the auto-increment GroupID. Cached as
''' "CYTERELForumGroups" for 20 minutes and scoped by PortalID.
''' </summary>
<TableName("CYTERELForum_Groups")>
<PrimaryKey("GroupID", AutoIncrement:=True)>
<Cacheable("CYTERELForumGroups", CacheItemPriority.Normal, 20)>
<Scope("PortalID")>
Public Class ForumGroups
#Region "Private Members"

    Private _GroupID As Integer
    ''' <summary>
    ''' PortalID is the Scope column, so scoped repository reads split groups by portal.
    ''' </summary>
    Private _PortalID As Integer
    Private _GroupName As String
    Private _GroupDescription As String
    ''' <summary>
    ''' This value is stored only. The controller's reads do not order by it.
    ''' </summary>
    Private _sortOrder As Integer

#End Region

#Region "Properties"
    Public Property GroupID As Integer
        Get
            Return _GroupID
        End Get
        Set(value As Integer)
            _GroupID = value
        End Set
    End Property
    Public Property PortalID As Integer
        Get
            Return _PortalID
        End Get
        Set(value As Integer)
            _PortalID = value
        End Set
    End Property
    Public Property GroupName As String
        Get
            Return _GroupName
        End Get
        Set(value As String)
            _GroupName = value
        End Set
    End Property
    Public Property GroupDescription As String
        Get
            Return _GroupDescription
        End Get
        Set(value As String)
            _GroupDescription = value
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

#End Region
End Class

Public Class ForumGroupsController
    ''' <summary>
    ''' Finds the group with a WHERE-only query on GroupID, which DAL2 expands the same way as the
    ''' forum lookup by group, instead of calling GetById. FirstOrDefault returns Nothing when no
    ''' row matches.
    ''' </summary>
    Public Function GetForumGroups(ByVal _groupsID As Integer) As ForumGroups
        Dim rtn As ForumGroups

        Using ctx As IDataContext = DataContext.Instance()
            rtn = ctx.ExecuteQuery(Of ForumGroups)(Data.CommandType.Text, "WHERE GroupID = @0", _groupsID).FirstOrDefault()
        End Using

        Return rtn
    End Function
    Public Function GetForumGroupss() As IEnumerable(Of ForumGroups)
        Dim rtn As IEnumerable(Of ForumGroups)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumGroups) = ctx.GetRepository(Of ForumGroups)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function
    Public Sub CreateForumGroups(t As ForumGroups)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumGroups) = ctx.GetRepository(Of ForumGroups)()
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteForumGroups(t As ForumGroups)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumGroups) = ctx.GetRepository(Of ForumGroups)()
            rep.Delete(t)
        End Using

    End Sub
    ''' <summary>
    ''' Loads the group in one data context and then deletes it in a second one. No existence check
    ''' is made, so an unknown ID hands Nothing to DeleteForumGroups. Forums that belong to the
    ''' group are not removed by this method.
    ''' </summary>
    Public Sub DeleteForumGroupsByGroupID(ByVal _groupId As Integer)
        Dim t As ForumGroups = GetForumGroups(_groupId)
        DeleteForumGroups(t)

    End Sub
    ''' <summary>
    ''' Update rewrites every mapped column from t, so t should come from GetForumGroups with only
    ''' the intended fields changed.
    ''' </summary>
    Public Sub UpdateForumGroups(t As ForumGroups)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of ForumGroups) = ctx.GetRepository(Of ForumGroups)()
            rep.Update(t)
        End Using

    End Sub
End Class
