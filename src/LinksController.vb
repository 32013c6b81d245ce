' Reads and writes Links records through the DotNetNuke DAL2 data layer. Every method opens its
' own IDataContext from DataContext.Instance and disposes it at End Using, so no connection or
' state is shared between calls and callers need no call order. Filtered reads pass only a WHERE
' fragment to ExecuteQuery and bind @0, @1 and @2 to the trailing arguments in order. Whole-row
' work goes through the repository for Links, and copying between portals calls a stored
' procedure.
Imports DotNetNuke.Data

Public Class LinksController
	Public Function GetLinksAll() As IEnumerable(Of Links)
		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of Links)
			Return rep.Get()
		End Using
	End Function

	Public Function GetLinksByLinksID(ByVal _linkID As Integer) As Links

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of Links)
			Return rep.GetById(Of Integer)(_linkID)
		End Using

	End Function

	Public Function GetLinks(ByVal _linkCategoryID As Integer, _portalId As Integer) As IEnumerable(Of Links)

		Using ctx As IDataContext = DataContext.Instance()

			' Both filters must match, so a category that exists only in another portal returns
			' nothing.
			Return ctx.ExecuteQuery(Of Links)(CommandType.Text, "WHERE LinkCategoryID = @0 AND PortalID = @1", _linkCategoryID, _portalId)
		End Using

	End Function

	Public Function GetLinksByModuleIDIsApproved(ByVal _moduleID As Integer, ByVal _isApproved As Boolean) As IEnumerable(Of Links)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of Links)(CommandType.Text, "WHERE ModuleID = @0 AND IsApproved = @1", _moduleID, _isApproved)
		End Using

	End Function

	Public Function GetLinksByModuleIDIsApprovedLinksCategoryID(ByVal _moduleID As Integer, ByVal _isApproved As Boolean, ByVal _linksCategoryID As Integer) As IEnumerable(Of Links)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of Links)(CommandType.Text, "WHERE ModuleID = @0 AND IsApproved = @1 AND LinkCategoryID = @2", _moduleID, _isApproved, _linksCategoryID)
		End Using

	End Function


	Public Function GetLinksByIsApproved(ByVal _isApproved As Boolean) As IEnumerable(Of Links)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of Links)(CommandType.Text, "WHERE IsApproved = @0", _isApproved)
		End Using

	End Function

	Public Function GetLinksByPortal(ByVal _portalId As Integer) As IEnumerable(Of Links)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of Links)(CommandType.Text, "WHERE PortalID = @0", _portalId)
		End Using

	End Function

	Public Sub CopyLinks(ByVal _sourcePortalID As Integer, ByVal _destinationPortalID As Integer)

		Using ctx As IDataContext = DataContext.Instance()
			' Args(1) declares two slots, indexes 0 and 1, one per stored procedure parameter;
			' they are passed as named SqlParameter objects, not as positional values.
			Dim args(1) As Object
			args(0) = New SqlClient.SqlParameter("@sourcePortalID", _sourcePortalID)
			args(1) = New SqlClient.SqlParameter("@destinationPortalID", _destinationPortalID)
			' Any rows the procedure returns are discarded; only its effect on the database is
			' used.
			ctx.ExecuteQuery(Of Links)(CommandType.StoredProcedure, "_CYTEREL_links_CopyLinks", args)
		End Using

	End Sub

	Public Sub CreateLinks(t As Links)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of Links)
			rep.Insert(t)
		End Using

	End Sub

	Public Sub DeleteLinks(t As Links)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of Links)
			rep.Delete(t)
		End Using

	End Sub

	Public Sub DeleteLinksByLinksID(ByVal _LinksID As Integer)

		' The row is loaded in one data context and deleted in another, because DeleteLinks takes
		' the whole object rather than the key.
		Dim t As Links = GetLinksByLinksID(_LinksID)
		DeleteLinks(t)

	End Sub

	Public Sub UpdateLinks(t As Links)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of Links)
			' Update writes the object back by its key, so t must carry the ID of an existing row.
			rep.Update(t)
		End Using

	End Sub

End Class
