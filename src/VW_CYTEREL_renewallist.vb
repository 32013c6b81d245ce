' Exposes rows of the vw_CYTERELRenewalList view to DAL2 as Renewals objects and lists them
' through RenewalsController. Each row carries a member's name, contract date, renewal date, term
' and active flag. The properties have getters only, so code outside the class cannot change a
' row. The surrounding #Region is only an editor grouping and does not put the classes in a
' namespace.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports System.Web
#Region "Namespace MELSALIN.DNN.Modules.DorneVio.Components"

''' <summary>
''' Maps to vw_CYTERELRenewalList. Rows are cached under "CYTERELRequestPacket" for 20 minutes and
''' scoped by MemberID.
''' </summary>
<TableName("vw_CYTERELRenewalList")>
<PrimaryKey("memberID", AutoIncrement:=True)>
<Cacheable("CYTERELRequestPacket", CacheItemPriority.Normal, 20)>
<Scope("MemberID")>
Public Class Renewals
#Region "Private Members"
    ''' <summary>
    ''' This is the key in the mapping. The view itself decides which members appear.
    ''' </summary>
    Private _memberID As Integer
    Private _firstname As String
    Private _lastname As String
    Private _contractDate As DateTime
    Private _renewal As DateTime
    Private _term As Integer
    Private _IsActive As Boolean
#End Region

#Region "Properties"

    Public ReadOnly Property memberID As Integer
        Get
            Return _memberID
        End Get
    End Property
    Public ReadOnly Property firstname As String
        Get
            Return _firstname
        End Get

    End Property
    Public ReadOnly Property lastname As String
        Get
            Return _lastname
        End Get

    End Property
    Public ReadOnly Property contractdate As DateTime
        Get
            Return _contractDate
        End Get

    End Property
    Public ReadOnly Property renewal As DateTime
        Get
            Return _renewal
        End Get

    End Property
    Public ReadOnly Property term As Integer
        Get
            Return _term
        End Get

    End Property

    ''' <summary>
    ''' The properties are read-only, so an active or renewal status is changed in the underlying
    ''' data, not through this object.
    ''' </summary>
    Public ReadOnly Property isActive As Boolean
        Get
            Return _IsActive
        End Get

    End Property

#End Region

End Class

Public Class RenewalsController

    ''' <summary>
    ''' Returns every row of the view with no filter or order. Any selection by renewal date or
    ''' isActive is left to the caller.
    ''' </summary>
    Public Function GetRenewals() As IEnumerable(Of Renewals)
        Dim rtn As IEnumerable(Of Renewals)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Renewals) = ctx.GetRepository(Of Renewals)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function
End Class
#End Region
