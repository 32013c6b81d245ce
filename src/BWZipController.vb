' Reads and writes BWZip records through the DotNetNuke DAL2 data layer. Each method takes
' DataContext.Instance inside its own Using block, so the context is disposed before the method
' returns. No state is kept between calls, and the methods can be called in any order.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web

Imports DotNetNuke
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Entities
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Data
Imports System.Collections.Generic
Imports DotNetNuke.Entities.Users
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Public Class BWZipController

    Public Function GetBWZip() As IEnumerable(Of BWZip)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of BWZip) = ctx.GetRepository(Of BWZip)()
            ' Returns every BWZip row the repository reads for the type, with no filter.
            Return rep.Get()
        End Using
    End Function

    Public Function GetBWZipByBWZipID(ByVal _BWZipID As Integer) As BWZip
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of BWZip) = ctx.GetRepository(Of BWZip)()
            Return rep.GetById(Of Integer)(_BWZipID)
        End Using
    End Function

    Public Function GetBWZipByCompanyID(ByVal _companyID As Integer) As IEnumerable(Of BWZip)
        Using ctx As IDataContext = DataContext.Instance
            ' The text is only a WHERE clause: the data layer adds the SELECT for the BWZip
            ' mapping. @0 binds _companyID, and a company with no rows gives an empty sequence.
            Return ctx.ExecuteQuery(Of BWZip)(CommandType.Text, "WHERE companyId = @0", _companyID)
        End Using
    End Function

    Public Sub CreateBWZip(ByVal t As BWZip)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of BWZip) = ctx.GetRepository(Of BWZip)()
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteBWZip(ByVal t As BWZip)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of BWZip) = ctx.GetRepository(Of BWZip)()
            rep.Delete(t)

        End Using
    End Sub
    Public Sub DeleteBWZipByBWZipID(ByVal _BWZipId As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of BWZip) = ctx.GetRepository(Of BWZip)()
            Dim t As BWZip
            ' The row is read first, in the same context as the delete, so Delete receives a fully
            ' loaded BWZip rather than a bare ID.
            t = rep.GetById(Of Integer)(_BWZipId)
            rep.Delete(t)
        End Using
    End Sub

    Public Sub UpdateBWZip(ByVal t As BWZip)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of BWZip) = ctx.GetRepository(Of BWZip)()
            rep.Update(t)
        End Using
    End Sub
End Class
