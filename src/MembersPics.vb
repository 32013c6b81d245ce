' Maps pictures attached to members through DAL2 attributes; the class holds data only, with no
' conversion or validation in its properties.
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' One picture of a member, stored as a URL and a display name in CYTEREL_Members_Pics.
''' MemberID is the scope column, and reads are cached for 20 minutes under
''' "CYTEREL_MembersPics".
''' </summary>
<TableName("CYTEREL_Members_Pics")> _
<PrimaryKey("memberPicID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_MembersPics", CacheItemPriority.Normal, 20)> _
<Scope("MemberID")> _
Public Class MembersPics
    Private _memberPicID As Integer
    Private _memberID As Integer
    ''' <summary>
    ''' Stored as given; nothing here checks that the URL is well formed or reachable.
    ''' </summary>
    Private _picURL As String
    Private _picName As String
    ''' <summary>
    ''' Audit fields exposed as Updated_By and Updated_Date; nothing in this class fills them, so an
    ''' unset date reads as Date.MinValue and an unset user as zero.
    ''' </summary>
    Private _updated_Date As Date
    Private _updated_By As Integer

    Public Property MemberPicID() As Integer
        Get
            Return _memberPicID
        End Get
        Set(value As Integer)
            _memberPicID = value
        End Set
    End Property
    ''' <summary>
    ''' MemberID is the scope column named on the class, so scoped repository reads and their cache
    ''' entries are partitioned by member.
    ''' </summary>
    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(value As Integer)
            _memberID = value
        End Set
    End Property
    Public Property PicURL() As String
        Get
            Return _picURL
        End Get
        Set(value As String)
            _picURL = value
        End Set
    End Property
    Public Property PicName() As String
        Get
            Return _picName
        End Get
        Set(value As String)
            _picName = value
        End Set
    End Property
    Public Property Updated_By() As Integer
        Get
            Return _updated_By
        End Get
        Set(value As Integer)
            _updated_By = value
        End Set
    End Property
    Public Property Updated_Date() As Date
        Get
            Return _updated_Date
        End Get
        Set(value As Date)
            _updated_Date = value
        End Set
    End Property

End Class
