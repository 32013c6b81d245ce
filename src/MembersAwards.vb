' Maps awards given to members through DAL2 attributes; the class holds data only, and its queries
' live in MembersAwardsController. The award date is stored as a Date and exposed as text.
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' One award given to a member, in CYTEREL_MembersAwards, with a database-generated key.
''' MemberID is the scope column, and reads are cached for 20 minutes under
''' "CYTEREL_MembersAwards".
''' </summary>
<TableName("CYTEREL_MembersAwards")> _
<PrimaryKey("memberAwardID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_MembersAwards", CacheItemPriority.Normal, 20)> _
<Scope("MemberID")> _
Public Class MembersAwards
    Private _memberAwardID As Integer
    Private _memberID As Integer
    Private _awardName As String
    ''' <summary>
    ''' Kept as Date while AwardDate is a String property; when unset it reads back as the text form
    ''' of Date.MinValue.
    ''' </summary>
    Private _awardDate As Date
    Private _updatedBy As Integer
    Private _updatedDate As Date


    Public Property memberAwardID() As Integer
        Get
            Return _memberAwardID
        End Get
        Set(value As Integer)
            _memberAwardID = value
        End Set
    End Property
    Public Property memberID() As Integer
        Get
            Return _memberID
        End Get
        Set(value As Integer)
            _memberID = value
        End Set
    End Property
    Public Property AwardName() As String
        Get
            Return _awardName
        End Get
        Set(value As String)
            _awardName = value
        End Set
    End Property
    ''' <summary>
    ''' Implicit conversions run both ways using the current culture: the getter formats the Date as
    ''' text, and the setter parses text into a Date, throwing InvalidCastException for an empty or
    ''' unparsable string.
    ''' </summary>
    Public Property AwardDate() As String
        Get
            Return _awardDate
        End Get
        Set(value As String)
            _awardDate = value
        End Set
    End Property
    Public Property UpdatedBy() As Integer
        Get
            Return _updatedBy
        End Get
        Set(value As Integer)
            _updatedBy = value
        End Set
    End Property
    Public Property UpdatedDate() As Date
        Get
            Return _updatedDate
        End Get
        Set(value As Date)
            _updatedDate = value
        End Set
    End Property
End Class
