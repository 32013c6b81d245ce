' Maps certification categories to a database table through DAL2 attributes and exposes create,
' read, update and delete calls over that table. Every controller method opens its own DataContext
' in a Using block and disposes it before returning, so no connection or repository is shared
' between calls. The delete-by-ID path chains two of these calls: a lookup by key, then a delete
' of the returned entity.
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' The key is database-generated, reads are cached at normal priority for 20 minutes under
''' "MembersCertificationsCategories", and the scope column is the key column itself.
''' </summary>
<TableName("CYTEREL_Members_Certifications_Categories")> _
<PrimaryKey("certCategoryID", AutoIncrement:=True)> _
<Cacheable("MembersCertificationsCategories", CacheItemPriority.Normal, 20)> _
<Scope("certCategoryID")> _
Public Class MembersCertificationsCategories
    Private _certCategoryID As Integer
    Private _categoryName As String

    Public Property certCategoryID() As Integer
        Get
            Return _certCategoryID
        End Get
        Set(value As Integer)
            _certCategoryID = value
        End Set
    End Property
    Public Property categoryName() As String
        Get
            Return _categoryName
        End Get
        Set(value As String)
            _categoryName = value
        End Set
    End Property
End Class

Public Class MembersCertificationsCategoriesController
    Public Function GetMembersCertificationsCategories(_certCategoriesId As Integer) As MembersCertificationsCategories
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersCertificationsCategories)().GetById(Of Integer)(_certCategoriesId)
        End Using
    End Function
    Public Function GetMembersCertificationsCategoriess() As IEnumerable(Of MembersCertificationsCategories)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersCertificationsCategories)().Get()
        End Using
    End Function
    ''' <summary>
    ''' Runs the same repository Get as GetMembersCertificationsCategoriess, so both return the full
    ''' category table.
    ''' </summary>
    Public Function GetMembersList() As IEnumerable(Of MembersCertificationsCategories)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersCertificationsCategories)().Get()
        End Using
    End Function

    Public Sub CreateMembersCertificationsCategories(t As MembersCertificationsCategories)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersCertificationsCategories)().Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Delete needs an entity, so the row is fetched by key first; the fetch and the delete each
    ''' open a separate DataContext.
    ''' </summary>
    Public Sub DeleteMembersCertificationsCategoriesByCategory(_certCategoryID As Integer)
        Dim c As MembersCertificationsCategories = GetMembersCertificationsCategories(_certCategoryID)
        DeleteMembersCertificationsCategories(c)
    End Sub
    Public Sub DeleteMembersCertificationsCategories(t As MembersCertificationsCategories)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersCertificationsCategories)().Delete(t)
        End Using
    End Sub
    Public Sub UpdateMembersCertificationsCategories(t As MembersCertificationsCategories)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersCertificationsCategories)().Update(t)
        End Using
    End Sub
End Class
