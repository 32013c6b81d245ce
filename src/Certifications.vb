' Maps certifications, each tied to a category by certCategoryID, and wraps DAL2 repository calls
' for listing, fetching, inserting, updating and deleting them. Each controller method opens and
' disposes its own DataContext, so calls share no state. Reads by category go through a
' parameterized query on the context, while the other methods use the typed repository for the
' class. The verification flag is kept as text internally and converted to and from Boolean by its
' property.
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' One certification in CYTEREL_Members_Certifications, tied to a category through
''' certCategoryID. That column is also the scope for cached and scoped reads. The key is
''' database-generated, and reads are cached for 20 minutes under "MembersCertifications".
''' </summary>
<TableName("CYTEREL_Members_Certifications")> _
<PrimaryKey("certID", AutoIncrement:=True)> _
<Cacheable("MembersCertifications", CacheItemPriority.Normal, 20)> _
<Scope("certCategoryID")> _
Public Class MembersCertifications
    Private _certID As Integer
    Private _certCategoryID As Integer
    Private _certName As String
    Private _certDescription As String
    Private _picURL As String
    Private _certComment As String
    ''' <summary>
    ''' Held as a String though exposed as Boolean; the initial "False" makes a new record read as
    ''' False until it is set.
    ''' </summary>
    Private _certVerification As String = "False"

    Public Property certID() As Integer
        Get
            Return _certID
        End Get
        Set(value As Integer)
            _certID = value
        End Set
    End Property
    Public Property certCategoryID() As Integer
        Get
            Return _certCategoryID
        End Get
        Set(value As Integer)
            _certCategoryID = value
        End Set
    End Property
    Public Property certName() As String
        Get
            Return _certName
        End Get
        Set(value As String)
            _certName = value
        End Set
    End Property
    Public Property certDescription() As String
        Get
            Return _certDescription
        End Get
        Set(value As String)
            _certDescription = value
        End Set
    End Property
    Public Property picURL() As String
        Get
            Return _picURL
        End Get
        Set(value As String)
            _picURL = value
        End Set
    End Property
    Public Property certComment() As String
        Get
            Return _certComment
        End Get
        Set(value As String)
            _certComment = value
        End Set
    End Property
    ''' <summary>
    ''' Relies on implicit conversion: the getter converts the stored text to Boolean, so "False"
    ''' gives False, and the setter stores True as "True"; stored text that is neither a Boolean
    ''' word nor a number throws InvalidCastException on read.
    ''' </summary>
    Public Property certVerification() As Boolean
        Get
            Return _certVerification
        End Get
        Set(value As Boolean)
            _certVerification = value
        End Set
    End Property


End Class

Public Class MembersCertificationsController
    Public Function GetMembersCertificationss() As IEnumerable(Of MembersCertifications)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersCertifications)().Get()
        End Using
    End Function
    Public Function GetMembersCertifications(_membersCertificationsId As Integer) As MembersCertifications
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersCertifications)().GetById(Of Integer)(_membersCertificationsId)
        End Using
    End Function
    Public Function GetMembersCertificationssByCertificationCategoryId(_certificationCategoryId As Integer) As IEnumerable(Of MembersCertifications)
        Using ctx = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersCertifications)(CommandType.Text, _
                        "WHERE certCategoryID = " & _
                      " @0", _certificationCategoryId)
        End Using
    End Function
    Public Sub CreateMembersCertifications(t As MembersCertifications)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersCertifications)().Insert(t)
        End Using
    End Sub
    Public Sub DeleteMembersCertifications(t As MembersCertifications)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersCertifications)().Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Fetches and deletes through one repository inside a single DataContext, unlike the overload
    ''' that deletes an entity the caller already holds.
    ''' </summary>
    Public Sub DeleteMembersCertifications(_certID As Integer)
        Using ctx = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersCertifications)()
            Dim t As MembersCertifications = rep.GetById(Of Integer)(_certID)
            rep.Delete(t)
        End Using
    End Sub
    Public Sub UpdateMembersCertifications(t As MembersCertifications)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersCertifications)().Update(t)
        End Using
    End Sub
End Class
