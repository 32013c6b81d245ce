' Holds news rows and the controller that reads, creates, updates and deletes them through
' DotNetNuke's DataContext. Each controller method opens its own contexts and disposes them before
' returning, so no context lives past one call. Reads go either through the repository, for the
' whole table or by primary key, or through ExecuteQuery with a WHERE fragment that filters by
' portal. Deleting by ID first looks the row up and then deletes the fetched entity.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports DotNetNuke.Services.Search.Internals

''' <summary>
''' Maps to CYTEREL_News with a database-generated newsID. Scoped repository reads filter by
''' ModuleID and are cached for 20 minutes under CYTEREL_News per module.
''' </summary>
<TableName("CYTEREL_News")> _
<PrimaryKey("newsID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_News", CacheItemPriority.[Default], 20)> _
<Scope("ModuleID")> _
Public Class News
	Private _newsID, _portalID, _moduleID As Integer
       Private _title, _teaser, _description As String
	Private _displaydate, _enddate As DateTime
	Private _postedDate As DateTime
	Private _postedBy As Integer

       Public Property newsID() As Integer
           Get
               Return Me._newsID
           End Get
           Set(ByVal value As Integer)
               Me._newsID = value
           End Set
       End Property

	''' <summary>
	''' moduleID is the column the Scope attribute names, so scoped repository reads and their cache
	''' entries are keyed on this value.
	''' </summary>
	Public Property moduleID() As Integer
		Get
			Return Me._moduleID
		End Get
		Set(ByVal value As Integer)
               Me._moduleID = value
		End Set
       End Property

       ''' <summary>
       ''' portalID is the column GetNewsByPortalID and GetcurrentNews filter on; it is not the
       ''' cache scope.
       ''' </summary>
       Public Property portalID() As Integer
           Get
               Return Me._portalID
           End Get
           Set(ByVal value As Integer)
               Me._portalID = value
           End Set
       End Property

       Public Property title() As String
           Get
               Return Me._title
           End Get
           Set(ByVal value As String)
               Me._title = value
           End Set
       End Property

	  Public Property description() As String
		  Get
			 Return Me._description
		  End Get
		  Set(ByVal value As String)
			 Me._description = value
		  End Set
	  End Property

       Public Property teaser() As String
           Get
               Return Me._teaser
           End Get
           Set(ByVal value As String)
               Me._teaser = value
           End Set
       End Property

       Public Property displaydate() As DateTime
           Get
               Return Me._displaydate
           End Get
           Set(ByVal value As DateTime)
               Me._displaydate = value
           End Set
       End Property
       Public Property enddate() As DateTime
           Get
               Return Me._enddate
           End Get
           Set(ByVal value As DateTime)
               Me._enddate = value
           End Set
       End Property


       Public Property postedDate() As DateTime
		Get
			Return Me._postedDate
		End Get
		Set(ByVal value As DateTime)
               Me._postedDate = value
		End Set
       End Property

       Public Property postedBy() As Integer
           Get
               Return Me._postedBy
           End Get
           Set(ByVal value As Integer)
               Me._postedBy = value
           End Set
       End Property

End Class

Public Class NewsController
	''' <summary>
	''' Get() with no scope value returns every row of the table across all modules.
	''' </summary>
	Public Function GetNewsAll() As IEnumerable(Of News)

		Dim _News As IEnumerable(Of News)
           Using ctx As IDataContext = DataContext.Instance()
               _News = ctx.GetRepository(Of News)().Get()
           End Using

           Return _News

       End Function
       ''' <summary>
       ''' Looks the row up by primary key; GetNewsByNewsID does the same lookup, and
       ''' DeleteNews(Integer) relies on this one.
       ''' </summary>
       Public Function GetNews(_newsId As Integer) As News

           Dim _News As News
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of News)()
               _News = rep.GetById(_newsId)
           End Using

           Return _News

       End Function
       Public Function GetNewsByPortalID(_portalId As Integer) As IEnumerable(Of News)
           Dim _News As IEnumerable(Of News)
           Using ctx As IDataContext = DataContext.Instance()
               ' The SQL starts at WHERE, so the SELECT comes from the News table mapping, and the
               ' read skips the module-scoped cache.
               _News = ctx.ExecuteQuery(Of News)(CommandType.Text, "WHERE PortalID = @0 ", _portalId)
           End Using

           Return _News
       End Function
       ''' <summary>
       ''' _today is compared together with its time part, so a midnight value keeps a row whose
       ''' EndDate is 14:00 that same day, because 14:00 is on or after 00:00.
       ''' </summary>
       Public Function GetcurrentNews(_today As Date, _portalId As Integer) As IEnumerable(Of News)
           Dim _News As IEnumerable(Of News)
           Using ctx As IDataContext = DataContext.Instance()
               ' Keeps only rows of this portal whose EndDate is on or after _today, newest posted first.
               _News = ctx.ExecuteQuery(Of News)(CommandType.Text, "WHERE EndDate >= @0 AND PortalID = @1 ORDER BY PostedDate DESC ", _today, _portalId)
           End Using

           Return _News
       End Function
       Public Function GetNewsByNewsID(_newsId As Integer) As News
		Dim _News As News
		Using ctx As IDataContext = DataContext.Instance()
			_News = ctx.GetRepository(Of News)().GetById(_newsId)
		End Using

           Return _News

       End Function
       ''' <summary>
       ''' After Insert, t.newsID holds the key the database generated.
       ''' </summary>
       Public Sub CreateNews(t As News)
		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of News)()
			rep.Insert(t)
		End Using
	End Sub

	Public Sub DeleteNews(t As News)
		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of News)()
			rep.Delete(t)
		End Using
	End Sub

	''' <summary>
	''' Looks the row up first because the repository deletes an entity, not a key; the lookup and
	''' the delete run in two separate contexts.
	''' </summary>
	Public Sub DeleteNews(t As Integer)

		Dim _News As News
		_News = GetNews(t)
		DeleteNews(_News)

	End Sub

	Public Sub DeleteNewsByNewsID(_newsID As Integer)

		Dim _News As News
		' One context serves both the lookup and the delete, and the Finally block disposes it as
		' a Using block would, even if either call throws.
		Dim ctx As IDataContext = DataContext.Instance()
		Try
			Dim rep = ctx.GetRepository(Of News)()
			_News = rep.GetById(_newsID)
			rep.Delete(_News)
		Finally
			If (ctx IsNot Nothing) Then
				ctx.Dispose()
			End If
		End Try

	End Sub

	''' <summary>
	''' Update writes every mapped column of t, keyed on newsID, so properties left unset are saved
	''' as their defaults.
	''' </summary>
	Public Sub UpdateNews(t As News)
		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of News)()
			rep.Update(t)
		End Using
	End Sub

End Class
