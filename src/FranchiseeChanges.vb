' Describes one row of the CYTEREL_frachisee_changes table for DAL2. Each row is a logged change
' holding its time, the member it concerns, portal and franchisee names, the profile section
' touched and the change text. The properties only wrap private fields, and
' FranchiseeChangesController does the reading and writing.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

''' <summary>
''' One logged profile change for a member. Cached as "CYTERELFranchiseeChanges" for 20 minutes and
''' scoped by MemberID.
''' </summary>
<TableName("CYTEREL_frachisee_changes")>
<PrimaryKey("changedID", AutoIncrement:=True)>
<Cacheable("CYTERELFranchiseeChanges", CacheItemPriority.Normal, 20)>
<Scope("MemberID")>
Public Class FranchiseeChanges

#Region "Private Members"

    ''' <summary>
    ''' The key is AutoIncrement, so the database assigns it on insert.
    ''' </summary>
    Private _changedID As Integer
    ''' <summary>
    ''' DateTime is a value type, so this holds DateTime.MinValue unless the writer sets it.
    ''' </summary>
    Private _DateChanged As DateTime
    ''' <summary>
    ''' memberID is the Scope column, so scoped reads group change rows by member.
    ''' </summary>
    Private _memberID As Integer
    Private _PortalName As String
    Private _FranchiseeName As String
    Private _ProfileSection As String
    ''' <summary>
    ''' Changes is free text. No structure is imposed here, so its format is whatever the writer
    ''' stores.
    ''' </summary>
    Private _Changes As String


#End Region

#Region "Properties"
    Public Property changedID As Integer
        Get
            Return _changedID
        End Get
        Set(value As Integer)
            _changedID = value
        End Set
    End Property
    Public Property DateChanged As DateTime
        Get
            Return _DateChanged
        End Get
        Set(value As DateTime)
            _DateChanged = value
        End Set
    End Property

    Public Property memberID As Integer
        Get
            Return _memberID
        End Get
        Set(value As Integer)
            _memberID = value
        End Set
    End Property
    Public Property PortalName As String
        Get
            Return _PortalName
        End Get
        Set(value As String)
            _PortalName = value
        End Set
    End Property

    Public Property FranchiseeName As String
        Get
            Return _FranchiseeName
        End Get
        Set(value As String)
            _FranchiseeName = value
        End Set
    End Property

    Public Property ProfileSection As String
        Get
            Return _ProfileSection
        End Get
        Set(value As String)
            _ProfileSection = value
        End Set
    End Property


    Public Property Changes As String
        Get
            Return _Changes
        End Get
        Set(value As String)
            _Changes = value
        End Set
    End Property


#End Region
End Class
