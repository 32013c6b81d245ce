Imports System.Web.Caching
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations

''' <summary>
''' Data access for member pictures; each call opens and disposes its own DataContext.
''' </summary>
Public Class MembersPicsController

    ''' <summary>
    ''' Wraps the DNN DAL2 repository for MembersPics rows: it reads all rows, one row by id, or the
    ''' rows of one member, and it inserts, updates and deletes single rows. Each method opens its
    ''' own DataContext in a Using block and disposes it on return, so calls share no state and need
    ''' no set order.
    ''' </summary>
    Public Function GetMembersPicss() As IEnumerable(Of MembersPics)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersPics)().Get()
        End Using
    End Function
    Public Function GetMembersPics(_memberPicId As Integer) As MembersPics
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersPics)().GetById(Of Integer)(_memberPicId)
        End Using
    End Function
    Public Function GetMembersPicssByMemberId(_memberId As Integer) As IEnumerable(Of MembersPics)
        Using ctx = DataContext.Instance()
            ' The query text is only a WHERE clause, and @0 is a positional placeholder that
            ' receives _memberId as a parameter rather than being joined into the SQL string.
            Return ctx.ExecuteQuery(Of MembersPics)(CommandType.Text, _
                        "WHERE MemberID = " & _
                      "@0", _memberId)
        End Using
    End Function
    Public Sub CreateMembersPics(t As MembersPics)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersPics)().Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' The row to remove is found by the object's MemberPicID.
    ''' </summary>
    Public Sub DeleteMembersPics(t As MembersPics)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersPics)().Delete(t)
        End Using
    End Sub
    Public Sub UpdateMembersPics(t As MembersPics)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersPics)().Update(t)
        End Using
    End Sub
End Class
