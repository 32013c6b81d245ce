' Links a member (memberID) to a membership (membershipID) for a company (CompanyID), along with a
' number string, in CYTEREL_members_membershiplinks. The controller reads a member's links with a
' WHERE clause on the data context and reads a single link through the repository's scoped Get.
' All writes go through the repository. Each call gets its own context from DataContext.Instance
' and disposes it on return.
Imports System.Web
Imports System.Web.Caching
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.Entities
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Common
Imports DotNetNuke.Data
Imports System.Collections.Generic
Imports DotNetNuke.ComponentModel.DataAnnotations

''' <summary>
''' Mapped to CYTEREL_members_membershiplinks and cached for 20 minutes. The Scope attribute makes
''' Get(scopeValue) filter on membershipLinkID.
''' </summary>
<TableName("CYTEREL_members_membershiplinks"), PrimaryKey("membershipLinkID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_members_membershiplinks", CacheItemPriority.Normal, 20)> _
<Scope("membershipLinkID")> _
Public Class MembersMembershipLinks
    ''' <summary>
    ''' Both the auto-increment key and the Scope column, so every scoped cache entry holds at most
    ''' one link.
    ''' </summary>
    Private _membershipLinkID As Integer
    Public Property membershipLinkID() As Integer
        Get
            Return _membershipLinkID
        End Get
        Set(ByVal value As Integer)
            _membershipLinkID = value
        End Set
    End Property
    Private _membershipID As Integer
    Public Property membershipID() As Integer
        Get
            Return _membershipID
        End Get
        Set(ByVal value As Integer)
            _membershipID = value
        End Set
    End Property
    Private _CompanyID As Integer
    Public Property CompanyID() As Integer
        Get
            Return _CompanyID
        End Get
        Set(ByVal value As Integer)
            _CompanyID = value
        End Set
    End Property
    Private _memberID As Integer
    Public Property memberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal value As Integer)
            _memberID = value
        End Set
    End Property
    Private _number As String
    Public Property number() As String
        Get
            Return _number
        End Get
        Set(ByVal value As String)
            _number = value
        End Set
    End Property
End Class
Public Class MembersMembershipLinksController
    ''' <summary>
    ''' Queries the context directly, not the cached repository. It returns all links for the
    ''' member, or an empty sequence when there are none.
    ''' </summary>
    Public Function GetMembersMembershipLinksByMemberID(ByVal _memberId As Integer) As IEnumerable(Of MembersMembershipLinks)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersMembershipLinks)(CommandType.Text, "WHERE memberID = @0", _memberId)
        End Using
    End Function
    ''' <summary>
    ''' Get(scopeValue) filters on the Scope column, which is the primary key here, so the sequence
    ''' holds zero or one link.
    ''' </summary>
    Public Function GetMembersMembershipLinksByMembershipLinkID(ByVal _membershipLinkId As Integer) As IEnumerable(Of MembersMembershipLinks)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of MembersMembershipLinks)().Get(Of Integer)(_membershipLinkId)
        End Using
    End Function
    Public Sub CreateMembersMembershipLinks(ByVal t As MembersMembershipLinks)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersMembershipLinks)()
            rep.Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' Deletes by t's primary key, membershipLinkID.
    ''' </summary>
    Public Sub DeleteMembersMembershipLinks(ByVal t As MembersMembershipLinks)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersMembershipLinks)()
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Writes all mapped properties of t to the row with its membershipLinkID, so fields left unset
    ''' on t overwrite the stored ones.
    ''' </summary>
    Public Sub UpdateMembersMembershipLinks(ByVal t As MembersMembershipLinks)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersMembershipLinks)()
            rep.Update(t)
        End Using
    End Sub
End Class
