' Wraps DAL2 repository calls for FranchiseeChanges: lookup by key, list all, insert, update and
' delete. Each call runs in its own DataContext, which is disposed before the method returns.
' DeleteFranchiseeChangesBychangedID chains two of these calls: it loads the row first and deletes
' it in a separate context.
Imports DotNetNuke.Data

Public Class FranchiseeChangesController

    Public Function GetFranchiseeChangesByChangedID(ByVal _changedID As Integer) As FranchiseeChanges
        Dim rtn As FranchiseeChanges

        Using ctx As IDataContext = DataContext.Instance()
            ' GetById uses the changedID primary key and returns Nothing when the row does not
            ' exist.
            rtn = ctx.GetRepository(Of FranchiseeChanges)().GetById(_changedID)

        End Using

        Return rtn
    End Function

    Public Sub CreateFranchiseeChanges(t As FranchiseeChanges)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FranchiseeChanges) = ctx.GetRepository(Of FranchiseeChanges)()
            rep.Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' Returns every logged change in one unfiltered, unordered sequence, so the whole log comes
    ''' back on each call.
    ''' </summary>
    Public Function GetFranchiseeChangesAll() As IEnumerable(Of FranchiseeChanges)
        Dim rtn As IEnumerable(Of FranchiseeChanges)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FranchiseeChanges) = ctx.GetRepository(Of FranchiseeChanges)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function
    Public Sub DeleteFranchiseeChanges(t As FranchiseeChanges)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FranchiseeChanges) = ctx.GetRepository(Of FranchiseeChanges)()
            rep.Delete(t)
        End Using

    End Sub
    ''' <summary>
    ''' No existence check is made. An unknown ID passes Nothing to DeleteFranchiseeChanges.
    ''' </summary>
    Public Sub DeleteFranchiseeChangesBychangedID(ByVal _FranchiseechangedID As Integer)
        Dim t As FranchiseeChanges = GetFranchiseeChangesByChangedID(_FranchiseechangedID)
        DeleteFranchiseeChanges(t)

    End Sub
    ''' <summary>
    ''' Update writes all mapped columns from t, so load the row before changing it.
    ''' </summary>
    Public Sub UpdateFranchiseeChanges(t As FranchiseeChanges)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of FranchiseeChanges) = ctx.GetRepository(Of FranchiseeChanges)()
            rep.Update(t)
        End Using

    End Sub
End Class
