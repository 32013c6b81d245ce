' Reads and writes member awards through DAL2, with one disposed DataContext per call.
Imports System.Web.Caching
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations


Public Class MembersAwardsController

    Public Function GetMembersAwardss() As IEnumerable(Of MembersAwards)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersAwards)().Get()
        End Using
    End Function
    ''' <summary>
    ''' Looks up by memberAwardID, the primary key, not by member.
    ''' </summary>
    Public Function GetMembersAwards(_memberAwardId As Integer) As MembersAwards
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersAwards)().GetById(Of Integer)(_memberAwardId)
        End Using
    End Function
    Public Function GetMembersAwardssByMemberId(_memberId As Integer) As IEnumerable(Of MembersAwards)
        Using ctx = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersAwards)(CommandType.Text, _
                        "WHERE MemberID = " & _
                      " @0", _memberId)
        End Using
    End Function
    Public Sub CreateMembersAwards(t As MembersAwards)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersAwards)().Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' Delete and Update locate the row by the entity's memberAwardID, so the entity must carry a
    ''' stored key.
    ''' </summary>
    Public Sub DeleteMembersAwards(t As MembersAwards)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersAwards)().Delete(t)
        End Using
    End Sub
    Public Sub UpdateMembersAwards(t As MembersAwards)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersAwards)().Update(t)
        End Using
    End Sub
End Class
