' Loads, saves and deletes Newsletter records through DAL2, opening and disposing a fresh data
' context in every method. Reads by id use the repository, filtered lists use WHERE-only queries,
' and selection by date is handed to a stored procedure. The two delete-by-id methods differ: one
' matches id and portal through a query, while the other uses GetById and Delete on a single
' context.
Imports System
Imports System.Data
Imports DotNetNuke
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data

Public Class NewsLetterController
    Public Function GetNewsLetterAll() As IEnumerable(Of Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            GetNewsLetterAll = ctx.GetRepository(Of Newsletter)().Get()
        End Using
    End Function
    Public Function GetNewsLetterByNewsLetterID(ByVal _newsletterID As Integer) As Newsletter
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Newsletter)
            GetNewsLetterByNewsLetterID = rep.GetById(_newsletterID)
        End Using
    End Function
    ''' <summary>
    ''' The date filtering happens inside _CYTEREL_newsLetter_GetByDate. The parameter names must
    ''' match the procedure's parameter names.
    ''' </summary>
    Public Function GetNewsLetterByNewsLetterDate(_newsletterDate As Date, _isCYTEREL As String) As IEnumerable(Of Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            Dim args(1) As Object
            args(0) = New SqlClient.SqlParameter("@NewsletterDate", _newsletterDate)
            args(1) = New SqlClient.SqlParameter("@IsCYTEREL", _isCYTEREL)

            GetNewsLetterByNewsLetterDate = ctx.ExecuteQuery(Of Newsletter)(CommandType.StoredProcedure, "_CYTEREL_newsLetter_GetByDate", args)
        End Using
    End Function
    Public Function GetNewsLetterByIsCYTEREL(ByVal _isCYTEREL As Boolean) As IEnumerable(Of Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            GetNewsLetterByIsCYTEREL = ctx.ExecuteQuery(Of Newsletter)(CommandType.Text, "WHERE IsCYTEREL = @0", _isCYTEREL)
        End Using
    End Function
    ''' <summary>
    ''' FirstOrDefault returns Nothing when no row has this id in this portal. For example, id 7
    ''' stored under portal 0 but requested with portal 1 gives Nothing.
    ''' </summary>
    Public Function GetNewsLetter(ByVal _newsletterID As Integer, _portalId As Integer) As Newsletter
        Using ctx As IDataContext = DataContext.Instance()
            GetNewsLetter = ctx.ExecuteQuery(Of Newsletter)(System.Data.CommandType.Text, "WHERE NewsLetterID = @0 AND PortalID = @1", _newsletterID, _portalId).FirstOrDefault()
        End Using
    End Function
    Public Function GetNewsLetterByPortalId(ByVal _portalId As Integer) As IEnumerable(Of Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            GetNewsLetterByPortalId = ctx.ExecuteQuery(Of Newsletter)(System.Data.CommandType.Text, "WHERE PortalID = @0", _portalId)
        End Using
    End Function
    Public Sub CreateNewsLetter(t As Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Newsletter)
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteNewsLetter(t As Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Newsletter)
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' The lookup requires the portal to match, so an id that belongs to another portal yields
    ''' Nothing, which is then passed to DeleteNewsLetter(Newsletter).
    ''' </summary>
    Public Sub DeleteNewsLetter(ByVal t As Integer, portalId As Integer)
        Dim objNewsLetter As Newsletter = GetNewsLetter(t, portalId)
        DeleteNewsLetter(objNewsLetter)
    End Sub
    ''' <summary>
    ''' Lookup and delete share one context, unlike the overload above, which uses two.
    ''' </summary>
    Public Sub DeleteNewsLetterByNewsLetterID(ByVal _newsletterId As Integer)
        Dim objNewsLetter As Newsletter
        Dim ctx As IDataContext = DataContext.Instance()
        ' The Finally disposes the context even when GetById or Delete throws, the same guarantee
        ' a Using block gives.
        Try
            Dim rep = ctx.GetRepository(Of Newsletter)
            objNewsLetter = rep.GetById(_newsletterId)
            rep.Delete(objNewsLetter)
        Finally
            If Not ctx Is Nothing Then
                ctx.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes every mapped column of t, keyed by its primary key, so fields left unset overwrite
    ''' the stored values.
    ''' </summary>
    Public Sub UpdateNewsLetter(t As Newsletter)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Newsletter)
            rep.Update(t)
        End Using
    End Sub
End Class
