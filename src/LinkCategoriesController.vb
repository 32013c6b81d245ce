' Reads and writes LinkCategories through a DAL2 repository, with each method opening and
' disposing its own context. Deleting by id is a lookup followed by a repository delete in a
' second context.
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching
Imports System.Collections.Generic

Public Class LinkCategoriesController
    ''' <summary>
    ''' Returns every category, with no filter.
    ''' </summary>
    Public Function GetLinkCategoriesAll() As IEnumerable(Of LinkCategories)
        Using ctx As IDataContext = DataContext.Instance()
            GetLinkCategoriesAll = ctx.GetRepository(Of LinkCategories)().Get()
        End Using
    End Function
    Public Function GetLinkCategoriesByLinkCategoriesID(ByVal _linkCategoryID As Integer) As LinkCategories
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of LinkCategories)
            GetLinkCategoriesByLinkCategoriesID = rep.GetById(_linkCategoryID)
        End Using
    End Function

    Public Sub CreateLinkCategories(t As LinkCategories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of LinkCategories)
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteLinkCategories(t As LinkCategories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of LinkCategories)
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Takes two round trips in two contexts. GetLinkCategoriesByLinkCategoriesID loads the row,
    ''' then DeleteLinkCategories removes it by its key.
    ''' </summary>
    Public Sub DeleteLinkCategoriesByLinkCategoriesID(ByVal _LinkCategoriesID As Integer)
        Dim objLinkCategories As LinkCategories = GetLinkCategoriesByLinkCategoriesID(_LinkCategoriesID)
        DeleteLinkCategories(objLinkCategories)
    End Sub
    ''' <summary>
    ''' Writes every mapped column of t, keyed by linkCategoryID.
    ''' </summary>
    Public Sub UpdateLinkCategories(t As LinkCategories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of LinkCategories)
            rep.Update(t)
        End Using
    End Sub
End Class
