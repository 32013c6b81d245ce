' Defines the MembersCertlink row type and a controller that reads and writes it through the
' DotNetNuke DAL2 data layer. The attributes map the class to its table, make certlinkID a
' database-generated key, cache rows under MembersCertlink at normal priority for 20 minutes and
' scope them by CompanyID. Each controller method opens and disposes its own data context, so
' calls share no state. Filtered reads go to the context's ExecuteQuery with a WHERE fragment and
' positional @n parameters, while key-based and full-row work goes through the repository.
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

<TableName("CYTEREL_Members_Certlink")> _
<PrimaryKey("certlinkID", AutoIncrement:=True)> _
<Cacheable("MembersCertlink", CacheItemPriority.Normal, 20)> _
<Scope("CompanyID")> _
Public Class MembersCertlink

	Public Property certlinkID() As Integer
	Public Property memberID() As Integer
	Public Property CompanyID() As Integer
	Public Property certID() As Integer
	Public Property EffectiveDate() As DateTime
	Public Property Title() As String
	Public Property verificationURL() As String
	''' <summary>
	''' The field is Boolean but display is exposed as String, so VB converts on each access: the
	''' getter yields "True" or "False", and the setter accepts text such as "true" or a number,
	''' where any nonzero value means True.
	''' </summary>
	Private _display As Boolean
	Public Property display() As String
		Get
			Return _display
		End Get
		Set(ByVal value As String)
			_display = value
		End Set
	End Property

	Public Property isApproved() As Boolean

End Class

Public Class MembersCertlinkController
	Public Function GetMembersCertlinks() As IEnumerable(Of MembersCertlink)
		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of MembersCertlink)
			Return rep.Get()
		End Using
	End Function
	Public Function GetMembersCertlink(ByVal _certlinkId As Integer) As MembersCertlink

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of MembersCertlink)
			Return rep.GetById(Of Integer)(_certlinkId)
		End Using

	End Function
	Public Function GetMembersCertlinksByCompanyId(ByVal _companyId As Integer) As IEnumerable(Of MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of MembersCertlink)(CommandType.Text, "WHERE CompanyID =  @0", _companyId)
		End Using

	End Function
	Public Function GetMembersCertlinksByIsApproved(ByVal _isApproved As Integer) As IEnumerable(Of MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of MembersCertlink)(CommandType.Text, "WHERE IsApproved =  @0", _isApproved)
		End Using

	End Function
	Public Function GetMembersCertlinksByCompanyIDDisplayIsApproved(ByVal _companyId As Integer, ByVal _display As Boolean, ByVal _isApproved As Boolean) As IEnumerable(Of MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of MembersCertlink)(CommandType.Text, "WHERE CompanyID = @0 AND Display = @1 AND IsApproved =  @2", _companyId, _display, _isApproved)
		End Using

	End Function

	Public Function GetByCompanyIDDisplay(ByVal _companyId As Integer, ByVal _display As Boolean) As IEnumerable(Of MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()

			' Display is matched against a Boolean parameter although the property reads back as
			' text; IsApproved is not filtered, so unapproved rows are included.
			Return ctx.ExecuteQuery(Of MembersCertlink)(CommandType.Text, "WHERE CompanyID = @0 AND Display = @1 ", _companyId, _display)
		End Using

	End Function
	Public Function GetMembersCertlinksByCompanyIDIsApproved(ByVal _companyId As Integer, ByVal _isApproved As Boolean) As IEnumerable(Of MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()

			Return ctx.ExecuteQuery(Of MembersCertlink)(CommandType.Text, "WHERE CompanyID = @0 AND  IsApproved =  @1", _companyId, _isApproved)
		End Using

	End Function

	Public Sub CreateMembersCertlink(t As MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of MembersCertlink)
			rep.Insert(t)
		End Using

	End Sub

	Public Sub DeleteMembersCertlink(t As MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of MembersCertlink)
			rep.Delete(t)
		End Using

	End Sub
	''' <summary>
	''' Deletes by key with a single conditional DELETE, without loading the row first; an ID with
	''' no matching row removes nothing.
	''' </summary>
	Public Sub DeleteMembersCertlink(ByVal _certLinkId As Integer)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of MembersCertlink)
			rep.Delete("WHERE certlinkID = @0", _certLinkId)
		End Using
	End Sub

	Public Sub UpdateMembersCertlink(t As MembersCertlink)

		Using ctx As IDataContext = DataContext.Instance()
			Dim rep = ctx.GetRepository(Of MembersCertlink)
			rep.Update(t)
		End Using

	End Sub
End Class
