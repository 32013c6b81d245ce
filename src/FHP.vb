' Reads and writes CYTEREL_FHP rows through the DotNetNuke data layer, one FHP object per row.
' Every controller method opens its own data context from DataContext.Instance and disposes it
' before returning, so calls share no connection or state. Id lookups, full reads and writes go
' through the typed repository, which applies the Cacheable setting on FHP, while the portal
' lookup runs a text query on the context instead.
Imports System.Collections.Generic
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports System.Data.SqlClient


''' <summary>
''' Maps to CYTEREL_FHP. The scope column is the key itself, so each cached group holds one row.
''' </summary>
<TableName("CYTEREL_FHP")>
<PrimaryKey("fhpID", AutoIncrement:=True)>
<Cacheable("FHP", System.Web.Caching.CacheItemPriority.Normal, 20)>
<Scope("fhpID")>
Public Class FHP
    Public Property fhpID As Integer
    Public Property PortalID As Integer
    Public Property hpTitle As String
    Public Property hpText As String
End Class

Public Class FHPController

    Public Function GetFHPByFHPID(_fhpID As Integer) As FHP
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FHP) = ctx.GetRepository(Of FHP)()
            Return rep.GetById(_fhpID)
        End Using
    End Function

    Public Function GetFHPAll() As IEnumerable(Of FHP)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of FHP)().Get()
        End Using
    End Function
    Public Function GetFHPByPortalID(_portalID As Integer) As IEnumerable(Of FHP)
        Using ctx As IDataContext = DataContext.Instance()
            ' The statement starts at WHERE and the data layer builds the SELECT for FHP's mapped
            ' table, with @0 bound to _portalID; for example, 3 yields every row whose portalId is
            ' 3, or an empty sequence if there are none.
            Return ctx.ExecuteQuery(Of FHP)(System.Data.CommandType.Text, "WHERE portalId = @0", _portalID)
        End Using
    End Function


    Public Sub CreateFHP(t As FHP)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FHP) = ctx.GetRepository(Of FHP)()
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteFHP(t As FHP)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of FHP)().Delete(t)
        End Using
    End Sub


    ''' <summary>
    ''' The repository deletes by entity, not by id, so the row is loaded first through
    ''' GetFHPByFHPID and then passed to the entity overload, each step opening its own context.
    ''' </summary>
    Public Sub DeleteFHP(_fhpId As Integer)
        Dim t As FHP = GetFHPByFHPID(_fhpId)
        DeleteFHP(t)
    End Sub

    ''' <summary>
    ''' Same result in one context.
    ''' </summary>
    Public Sub DeleteFHPByFHPID(_fhpID As Integer)
        Dim t As FHP
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FHP) = ctx.GetRepository(Of FHP)()
            t = rep.GetById(_fhpID)
            rep.Delete(t)
        End Using
    End Sub

    Public Sub UpdateFHP(t As FHP)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FHP) = ctx.GetRepository(Of FHP)()
            rep.Update(t)
        End Using
    End Sub

End Class
