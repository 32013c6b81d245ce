' Gives module code access to Content rows. It uses repository calls for single-row reads and
' writes, WHERE-only queries for filtered lists, and three stored procedures for portal-wide copy,
' per-state settings and deletion. Each public method opens its own DAL2 context in a Using block,
' so no state is kept between calls and no two calls share a transaction. DeleteContent(Integer)
' in particular reads and deletes through two separate contexts.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching
Imports System.Collections.Generic

Public Class ContentController

    ''' <summary>
    ''' The primary key of Content is ModuleID, so the content is looked up by its module.
    ''' </summary>
    Public Function GetContent(ByVal _moduleId As Integer) As Content
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Content) = ctx.GetRepository(Of Content)
            GetContent = rep.GetById(_moduleId)
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows across every portal.
    ''' </summary>
    Public Function GetContents() As IEnumerable(Of Content)
        Using ctx As IDataContext = DataContext.Instance()
            GetContents = ctx.GetRepository(Of Content)().Get()
        End Using
    End Function
    ''' <summary>
    ''' Filters on the scope column. DAL2 completes the WHERE text into a full SELECT on
    ''' CYTEREL_Content.
    ''' </summary>
    Public Function GetContentsByPortalId(ByVal _portalId As Integer) As IEnumerable(Of Content)
        Using ctx As IDataContext = DataContext.Instance()
            GetContentsByPortalId = ctx.ExecuteQuery(Of Content)(CommandType.Text, "WHERE portalId = @0", _portalId)
        End Using
    End Function
    ''' <summary>
    ''' Returns the same row as GetContent, but through a query instead of GetById. ModuleID is the
    ''' key, so at most one row matches, and FirstOrDefault returns Nothing when the module has no
    ''' content.
    ''' </summary>
    Public Function GetContentsByModuleId(ByVal _moduleId As Integer) As Content
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of Content)(CommandType.Text, "WHERE moduleId = @0", _moduleId).FirstOrDefault()
        End Using
    End Function
    Public Function GetContentsByNeedsApproval(ByVal _needsApproval As Boolean) As IEnumerable(Of Content)
        Using ctx As IDataContext = DataContext.Instance()
            GetContentsByNeedsApproval = ctx.ExecuteQuery(Of Content)(CommandType.Text, "WHERE needsApproval = @0", _needsApproval)
        End Using
    End Function

    Public Sub CopyContent(ByVal _sourcePortalID As Integer, _destinationPortalId As Integer)
        Using ctx As IDataContext = DataContext.Instance()
            Dim args(1) As Object
            args(0) = New SqlClient.SqlParameter("@SourcePortalID", _sourcePortalID)
            args(1) = New SqlClient.SqlParameter("@DestinationPortalID", _destinationPortalId)
            ' ExecuteQuery is used here only to run the procedure. Any rows it returns are
            ' discarded, and the copy itself is done by _CYTEREL_content_CopyContent.
            ctx.ExecuteQuery(Of Content)(CommandType.StoredProcedure, "_CYTEREL_content_CopyContent", args)
        End Using
    End Sub
    Public Sub SetStateSettings(ByVal _portalId As Integer, _State As String)
        Using ctx As IDataContext = DataContext.Instance()
            Dim args(1) As Object
            args(0) = New SqlClient.SqlParameter("@PortalID", _portalId)
            args(1) = New SqlClient.SqlParameter("@State", _State)
            ' The per-state changes for the portal are made by _CYTEREL_content_SetStateSettings. Any
            ' rows returned are discarded.
            ctx.ExecuteQuery(Of Content)(CommandType.StoredProcedure, "_CYTEREL_content_SetStateSettings", args)
        End Using
    End Sub

    Public Sub CreateContent(t As Content)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Content) = ctx.GetRepository(Of Content)()
            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Looks the row up by module id in one context, then deletes it in another. Whatever
    ''' GetContent returns for a missing key is passed unchanged to DeleteContent(Content).
    ''' </summary>
    Public Sub DeleteContent(ByVal t As Integer)
        Dim objContent As Content = GetContent(t)
        DeleteContent(objContent)
    End Sub

    Public Sub DeleteContent(t As Content)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Content) = ctx.GetRepository(Of Content)()
            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Removes the portal's content inside _CYTEREL_content_DeleteAllContent. As in CopyContent,
    ''' ExecuteQuery only runs the procedure and any rows it returns are discarded.
    ''' </summary>
    Public Sub DeleteAllContent(ByVal _portalId As Integer)
        Using ctx As IDataContext = DataContext.Instance()
            Dim args(0) As Object
            args(0) = New SqlClient.SqlParameter("@PortalID", _portalId)
            ctx.ExecuteQuery(Of Content)(CommandType.StoredProcedure, "_CYTEREL_content_DeleteAllContent", args)
        End Using
    End Sub

    ''' <summary>
    ''' Update locates the row by ModuleID and writes every mapped property. A partly filled Content
    ''' therefore overwrites stored values with its own; for example, notes left as Nothing replaces
    ''' the stored notes.
    ''' </summary>
    Public Sub UpdateContent(t As Content)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Content) = ctx.GetRepository(Of Content)()
            rep.Update(t)
        End Using
    End Sub
End Class
