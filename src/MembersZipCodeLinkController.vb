Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web

Imports DotNetNuke
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Entities
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Data
Imports System.Collections.Generic
Imports DotNetNuke.Entities.Users
Imports System.Security.Cryptography
Imports System.Data.SqlClient
''' <summary>
''' Repository access for MembersZipCodeLink. Each call opens and disposes its own data context, so
''' separate calls never share a transaction.
''' </summary>
Public Class MembersZipCodeLinkController

    ''' <summary>
    ''' Returns every link row, with no territory or zip filter.
    ''' </summary>
    Public Function GetMembersZipCodeLink() As IEnumerable(Of MembersZipCodeLink)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of MembersZipCodeLink) = ctx.GetRepository(Of MembersZipCodeLink)()
            ' Builds a repository for the mapped table and returns its unfiltered Get, in whatever
            ' order the database yields rows.
            Return rep.Get()
        End Using
    End Function

    Public Function GetMembersZipCodeLinkByMembersZipCodeLinkID(ByVal _membersZipCodeLinkID As Integer) As MembersZipCodeLink
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of MembersZipCodeLink) = ctx.GetRepository(Of MembersZipCodeLink)()
            ' Looks the row up by the primary key that the entity mapping declares.
            Return rep.GetById(Of Integer)(_membersZipCodeLinkID)
        End Using
    End Function

    Public Function GetMembersZipCodeLinkByZipCode(ByVal _zip As String) As MembersZipCodeLink
        Using ctx As IDataContext = DataContext.Instance
            ' Sends only a WHERE clause, and the data layer supplies the SELECT over the mapped
            ' table, with the zip bound as parameter @0 rather than concatenated. FirstOrDefault
            ' yields Nothing when no row matches, and if several rows share a zip only one comes
            ' back, with no ordering to say which.
            Return ctx.ExecuteQuery(Of MembersZipCodeLink)(CommandType.Text, "WHERE Zip = @0", _zip).FirstOrDefault()
        End Using
    End Function
    Public Function GetByMemberTerritoryID(ByVal _memberTerritoryId As Integer) As IEnumerable(Of MembersZipCodeLink)
        Using ctx As IDataContext = DataContext.Instance
            ' Uses the same parameterized WHERE-clause pattern, so a territory with no links gives
            ' an empty sequence.
            Return ctx.ExecuteQuery(Of MembersZipCodeLink)(CommandType.Text, "WHERE MemberTerritoryID = @0", _memberTerritoryId)
        End Using
    End Function

    Public Sub CreateMembersZipCodeLink(ByVal t As MembersZipCodeLink)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of MembersZipCodeLink) = ctx.GetRepository(Of MembersZipCodeLink)()
            ' Inserts t as a new row; a row that already exists goes through
            ' UpdateMembersZipCodeLink instead.
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteMembersZipCodeLink(ByVal t As MembersZipCodeLink)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of MembersZipCodeLink) = ctx.GetRepository(Of MembersZipCodeLink)()
            ' The row to remove is identified by t's key, so t must carry the ID of a stored row.
            rep.Delete(t)

        End Using
    End Sub
    Public Sub DeleteMembersZipCodeLinkByMembersZipCodeLinkID(ByVal _zipcodelinkID As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of MembersZipCodeLink) = ctx.GetRepository(Of MembersZipCodeLink)()
            Dim t As MembersZipCodeLink
            ' Delete takes an entity, so the row is loaded by ID first, in the same context, and
            ' then removed.
            t = rep.GetById(Of Integer)(_zipcodelinkID)
            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Writes every mapped column of t, so t must hold the complete row. Fields left unset
    ''' overwrite stored values.
    ''' </summary>
    Public Sub UpdateMembersZipCodeLink(ByVal t As MembersZipCodeLink)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of MembersZipCodeLink) = ctx.GetRepository(Of MembersZipCodeLink)()
            ' The row to overwrite is matched by t's primary key.
            rep.Update(t)
        End Using
    End Sub
End Class
