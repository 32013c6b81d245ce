' Persists quote requests in CYTEREL_GetAQuote and reads them back by id or by portal. Each
' controller method opens and disposes its own data context. Because PortalID is the cache scope,
' GetGetAQuote and the two-argument delete look a quote up only among the given portal's rows.
' GetGetAQuoteByQuoteID and the id-only delete search the whole table.
Imports System.Collections.Generic
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports System.Collections


''' <summary>
''' Maps to CYTEREL_GetAQuote. Cached reads are grouped by PortalID, and scoped lookups search
''' within one portal.
''' </summary>
<TableName("CYTEREL_GetAQuote")>
<PrimaryKey("quoteID", AutoIncrement:=True)>
<Cacheable("CYTERELGetAQuote", System.Web.Caching.CacheItemPriority.Normal, 20)>
<Scope("PortalID")>
Public Class GetAQuote
    ''' <summary>
    ''' Only public properties are mapped to columns, so these private fields are stored only where
    ''' a property exposes them, as ddate does for _date.
    ''' </summary>
    Private _IsCYTEREL As Integer
    Private _date As DateTime

    Public Property quoteID As Integer
    Public Property ModuleID As Integer
    Public Property PortalID As Integer
    Public Property name As String
    Public Property address As String
    Public Property city As String
    Public Property state As String
    Public Property zip As String
    Public Property email As String
    Public Property workphone As String
    Public Property homephone As String
    Public Property homestate As String
    Public Property comments As String

    ''' <summary>
    ''' Saved and loaded under the column name ddate, since no attribute renames it, with _date
    ''' holding its value.
    ''' </summary>
    Public Property ddate As DateTime
        Get
            Return _date
        End Get
        Set(value As DateTime)
            _date = value
        End Set
    End Property
End Class

Public Class GetAQuoteController

    Public Function GetGetAQuoteAll() As IEnumerable(Of GetAQuote)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of GetAQuote)().Get()
        End Using
    End Function

    Public Function GetGetAQuoteByQuoteID(_quoteID As Integer) As GetAQuote
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of GetAQuote) = ctx.GetRepository(Of GetAQuote)()
            Return rep.GetById(_quoteID)
        End Using
    End Function
    Public Function GetGetAQuote(_quoteId As Integer, portalId As Integer) As GetAQuote
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of GetAQuote) = ctx.GetRepository(Of GetAQuote)()
            ' The second argument is the scope value: the repository draws the rows for portalId
            ' and picks the one with _quoteId. For example, quote 7 asked for with portal 2 comes
            ' back only if its PortalID is 2, and otherwise the result is Nothing.
            Return rep.GetById(_quoteId, portalId)
        End Using
    End Function
    Public Function GetGetAQuoteByPortalId(_portalId As Integer) As IEnumerable(Of GetAQuote)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of GetAQuote)(System.Data.CommandType.Text, "WHERE PortalID = @0 ", _portalId)
        End Using
    End Function

    Public Sub CreateGetAQuote(t As GetAQuote)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of GetAQuote) = ctx.GetRepository(Of GetAQuote)()
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteGetAQuote(t As GetAQuote)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of GetAQuote)().Delete(t)
        End Using
    End Sub


    Public Sub DeleteGetAQuoteByGetAQuoteID(_quoteId As Integer)
        Dim t As GetAQuote = GetGetAQuoteByQuoteID(_quoteId)
        DeleteGetAQuote(t)
    End Sub

    ''' <summary>
    ''' Looks the quote up within _portalId before deleting, so an id that belongs to another portal
    ''' is not matched.
    ''' </summary>
    Public Sub DeleteGetAQuote(_quoteId As Integer, _portalId As Integer)
        Dim t As GetAQuote = GetGetAQuote(_quoteId, _portalId)
        DeleteGetAQuote(t)
    End Sub

    Public Sub UpdateGetAQuote(t As GetAQuote)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of GetAQuote) = ctx.GetRepository(Of GetAQuote)()
            rep.Update(t)
        End Using
    End Sub
End Class
