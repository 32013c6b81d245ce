' Maps postal codes assigned to members and companies, and wraps DAL2 calls to list, fetch by key
' or by code, insert, update and delete them. Each controller method uses its own DataContext; the
' two single-row lookups copy their result into a local before the context is disposed and return
' it afterwards. CompanyID is stored as an integer but passed in and out as text.
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' One service-area postal code assigned to a member and company, in CYTEREL_Members_BWZIP.
''' CompanyID is the scope column, and reads are cached for 20 minutes under
''' "CYTEREL_Members_BWZip".
''' </summary>
<TableName("CYTEREL_Members_BWZIP")> _
<PrimaryKey("bwZipID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_Members_BWZip", CacheItemPriority.Normal, 20)> _
<Scope("CompanyID")> _
Public Class MembersBWZip
    Private _bwZipID As Integer
    Private _memberID As Integer
    Private _CompanyID As Integer
    Private _zip As String

    Public Property bwZipID() As Integer
        Get
            Return _bwZipID
        End Get
        Set(value As Integer)
            _bwZipID = value
        End Set
    End Property
    Public Property memberID() As Integer
        Get
            Return _memberID
        End Get
        Set(value As Integer)
            _memberID = value
        End Set
    End Property
    ''' <summary>
    ''' Implicit conversion both ways: the getter turns the integer into text, and the setter parses
    ''' text into an Integer, so "42" stores 42, "4.5" rounds to 4, and non-numeric or empty text
    ''' throws InvalidCastException.
    ''' </summary>
    Public Property CompanyID() As String
        Get
            Return _CompanyID
        End Get
        Set(value As String)
            _CompanyID = value
        End Set
    End Property
    Public Property zip() As String
        Get
            Return _zip
        End Get
        Set(value As String)
            _zip = value
        End Set
    End Property
End Class

Public Class MembersbwZipController
    Public Function GetMembersbwZip() As IEnumerable(Of MembersBWZip)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersBWZip)().Get()
        End Using
    End Function

    Public Function GetMembersbwZipByBwZipID(_bwZipID As Integer) As MembersBWZip
        Dim t As MembersBWZip
        Using ctx = DataContext.Instance()
            t = ctx.GetRepository(Of MembersBWZip)().GetById(Of Integer)(_bwZipID)
        End Using
        Return t
    End Function
    ''' <summary>
    ''' Returns the first matching row or Nothing when none match; the query has no ORDER BY, so if
    ''' several rows share a code, which one comes first is not fixed here.
    ''' </summary>
    Public Function GetMembersbwZipByZipCode(_zip As String) As MembersBWZip
        Dim t As IEnumerable(Of MembersBWZip)
        Using ctx = DataContext.Instance()
            t = ctx.ExecuteQuery(Of MembersBWZip)(CommandType.Text, _
                        "WHERE ZIP = " & _
                      " @0", _zip)
        End Using
        Return t.FirstOrDefault()
    End Function
    Public Sub CreateMembersbwZip(t As MembersBWZip)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersBWZip)().Insert(t)
        End Using
    End Sub
    Public Sub DeleteMembersbwZip(t As MembersBWZip)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersBWZip)().Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Fetch and delete share one repository and context, so the row is loaded and removed within a
    ''' single DataContext.
    ''' </summary>
    Public Sub DeleteMembersbwZipBybwZipID(_bwZipID As Integer)
        Using ctx = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersBWZip)()
            Dim t As MembersBWZip = rep.GetById(Of Integer)(_bwZipID)
            rep.Delete(t)
        End Using
    End Sub
    Public Sub UpdateMembersbwZip(t As MembersBWZip)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersBWZip)().Update(t)
        End Using
    End Sub
End Class
