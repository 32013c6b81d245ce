' Reads and writes CompanyInfo rows through DAL2, opening a fresh data context in each method and
' disposing it before returning. Filtered lookups pass only a WHERE clause, which DAL2 completes
' into a SELECT on the table mapped by CompanyInfo. The create, update and delete methods hand the
' object to the repository.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching
Imports System.Collections.Generic

Public Class CompanyInfoController
    ''' <summary>
    ''' Returns every company row, with no portal filter.
    ''' </summary>
    Public Function GetCompanyInfo() As IEnumerable(Of CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            GetCompanyInfo = ctx.GetRepository(Of CompanyInfo)().Get()
        End Using
    End Function
    ''' <summary>
    ''' This overload matches both key and portal. Because CompanyID is the key, it yields zero or
    ''' one row, still returned as a sequence.
    ''' </summary>
    Public Function GetCompanyInfo(ByVal _companyid As Integer, _portalId As Integer) As IEnumerable(Of CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            GetCompanyInfo = ctx.ExecuteQuery(Of CompanyInfo)(System.Data.CommandType.Text, "WHERE companyId = @0 AND portalId = @1", _companyid, _portalId)
        End Using
    End Function
    Public Function GetCompanyInfoByCompanyId(ByVal _companyId As Integer) As IEnumerable(Of CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            GetCompanyInfoByCompanyId = ctx.ExecuteQuery(Of CompanyInfo)(System.Data.CommandType.Text, "WHERE companyId = @0", _companyId)
        End Using
    End Function
    ''' <summary>
    ''' Forwards to GetCompanyInfosByPortal, so both methods return the same rows.
    ''' </summary>
    Public Function GetCompanyInfos(_portalId As Integer) As IEnumerable(Of CompanyInfo)
        GetCompanyInfos = GetCompanyInfosByPortal(_portalId)
    End Function
    Public Function GetCompanyInfosByPortal(ByVal _portalId As Integer) As IEnumerable(Of CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            GetCompanyInfosByPortal = ctx.ExecuteQuery(Of CompanyInfo)(System.Data.CommandType.Text, "WHERE portalId = @0", _portalId)
        End Using
    End Function

    ''' <summary>
    ''' The key is database-assigned (AutoIncrement), so any CompanyID already on t is not written
    ''' as the key.
    ''' </summary>
    Public Sub CreateCompanyInfo(t As CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of CompanyInfo)
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteCompanyInfo(t As CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of CompanyInfo)
            rep.Delete(t)
        End Using
    End Sub
    Public Sub UpdateCompanyInfo(t As CompanyInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of CompanyInfo)
            rep.Update(t)
        End Using
    End Sub
End Class
