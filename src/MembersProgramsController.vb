Imports System.Web.Caching
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations

''' <summary>
''' Data access for MembersPrograms records; each call opens and disposes its own DataContext.
''' </summary>
Public Class MembersProgramsController

    ''' <summary>
    ''' Gives DNN DAL2 repository access to MembersPrograms rows: it reads all rows, one row by id,
    ''' or the rows of one member, and it inserts, updates and deletes rows. Each method opens and
    ''' disposes its own DataContext, so no state is shared. Deleting by id is the one path that
    ''' combines methods: it calls the by-id read and then the object delete, each in a separate
    ''' context.
    ''' </summary>
    Public Function GetMembersProgramss() As IEnumerable(Of MembersPrograms)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersPrograms)().Get()
        End Using
    End Function
    Public Function GetMembersPrograms(_memberProgramId As Integer) As MembersPrograms
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersPrograms)().GetById(Of Integer)(_memberProgramId)
        End Using
    End Function
    Public Function GetMembersProgramssByMemberId(_memberId As Integer) As IEnumerable(Of MembersPrograms)
        Using ctx = DataContext.Instance()
            ' Only a WHERE clause is written here, and @0 binds _memberId as a query parameter.
            Return ctx.ExecuteQuery(Of MembersPrograms)(CommandType.Text, _
                        "WHERE MemberID = " & _
                      "@0", _memberId)
        End Using
    End Function
    Public Sub CreateMembersPrograms(t As MembersPrograms)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersPrograms)().Insert(t)
        End Using
    End Sub
    Public Sub DeleteMembersPrograms(t As MembersPrograms)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersPrograms)().Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Loads the program first and then deletes the loaded object, using two separate contexts
    ''' one after the other.
    ''' </summary>
    Public Sub DeleteMembersPrograms(t As Integer)
        Dim m As MembersPrograms = GetMembersPrograms(t)
        ' Because m is typed MembersPrograms, this call resolves to the overload that takes an
        ' object, not back to this Integer overload.
        DeleteMembersPrograms(m)
    End Sub
    Public Sub UpdateMembersPrograms(t As MembersPrograms)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersPrograms)().Update(t)
        End Using
    End Sub
End Class
