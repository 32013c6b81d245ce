' Defines a link category as an id and a name, mapped to CYTEREL_Link_Categories. The scope is the
' key itself, so each cached scope holds at most one category.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching

<TableName("CYTEREL_Link_Categories")> _
<PrimaryKey("linkCategoryID", AutoIncrement:=True)> _
<Cacheable("Link_Categories", CacheItemPriority.Normal, 20)> _
<Scope("linkCategoryID")> _
Public Class LinkCategories
    ''' <summary>
    ''' Assigned by the database on Insert (AutoIncrement), and also used as the Scope column.
    ''' </summary>
    Public Property linkCategoryID() As Integer
        Get
            Return _linkCategoryID
        End Get
        Set(ByVal value As Integer)
            _linkCategoryID = value
        End Set
    End Property
    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal value As String)
            _Category = value
        End Set
    End Property

#Region " Private Members "
    Private _linkCategoryID As Integer
    Private _Category As String

#End Region
End Class
