' Defines two catalogue tables, services and memberships, each with a name, description,
' verification text, url, notes and image. Memberships also carry a number and a numberRequired
' value. One controller per type wraps the DAL2 repository, and every method gets a context from
' DataContext.Instance and disposes it on return. The delete-by-id methods first load the row with
' the by-key getter and then pass the loaded object to the entity delete, so each one uses two
' separate contexts in that order.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Caching
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.Entities
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Common
Imports DotNetNuke.Data
Imports System.Collections.Generic
Imports DotNetNuke.ComponentModel.DataAnnotations

''' <summary>
''' Services table with the Scope set on its own primary key, servicesID, so a scoped Get caches
''' each service under its own entry, separate from the all-rows entry.
''' </summary>
<TableName("CYTEREL_members_services"), PrimaryKey("servicesID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_Members_Services", CacheItemPriority.Normal, 20)> _
<Scope("servicesID")> _
Public Class MembersServices
    Private _servicesID As Integer
    Public Property servicesID() As Integer
        Get
            Return _servicesID
        End Get
        Set(ByVal value As Integer)
            _servicesID = value
        End Set
    End Property
    Private _name As String
    Public Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Private _description As String
    Public Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property
    Private _verification As String
    Public Property verification() As String
        Get
            Return _verification
        End Get
        Set(ByVal value As String)
            _verification = value
        End Set
    End Property
    Private _url As String
    Public Property url() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property
    Private _notes As String
    Public Property notes() As String
        Get
            Return _notes
        End Get
        Set(ByVal value As String)
            _notes = value
        End Set
    End Property
    Private _image As String
    Public Property image() As String
        Get
            Return _image
        End Get
        Set(ByVal value As String)
            _image = value
        End Set
    End Property

End Class
''' <summary>
''' Memberships are cached for 20 minutes under the CYTEREL_members key, scoped by memberID.
''' </summary>
<TableName("CYTEREL_Members_Memberships"), PrimaryKey("membershipID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_members", CacheItemPriority.Normal, 20)> _
<Scope("memberID")> _
Public Class MembersMemberships
    Private _membershipID As Integer
    Public Property membershipID() As Integer
        Get
            Return _membershipID
        End Get
        Set(ByVal value As Integer)
            _membershipID = value
        End Set
    End Property
    Private _name As String
    Public Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Private _description As String
    Public Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property
    Private _verification As String
    Public Property verification() As String
        Get
            Return _verification
        End Get
        Set(ByVal value As String)
            _verification = value
        End Set
    End Property
    Private _url As String
    Public Property url() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property
    Private _notes As String
    Public Property notes() As String
        Get
            Return _notes
        End Get
        Set(ByVal value As String)
            _notes = value
        End Set
    End Property
    Private _image As String
    Public Property image() As String
        Get
            Return _image
        End Get
        Set(ByVal value As String)
            _image = value
        End Set
    End Property
    ''' <summary>
    ''' number and numberRequired are free-text strings, and no rule between them is enforced in
    ''' this file.
    ''' </summary>
    Private _number As String
    Public Property number() As String
        Get
            Return _number
        End Get
        Set(ByVal value As String)
            _number = value
        End Set
    End Property
    Private _numberRequired As String
    Public Property numberRequired() As String
        Get
            Return _numberRequired
        End Get
        Set(ByVal value As String)
            _numberRequired = value
        End Set
    End Property
End Class

Public Class MembersServicesController
    ''' <summary>
    ''' All services through the repository's unscoped Get.
    ''' </summary>
    Public Function GetMembersServicess() As IEnumerable(Of MembersServices)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersServices)()
            Return rep.Get()
        End Using
    End Function
    ''' <summary>
    ''' Key lookup on servicesID through the repository.
    ''' </summary>
    Public Function GetMembersServices(ByVal _servicesID As Integer) As MembersServices
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersServices)()
            Return rep.GetById(Of Integer)(_servicesID)
        End Using
    End Function
    Public Sub CreateMembersServices(ByVal t As MembersServices)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersServices)()
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteMembersServices(ByVal t As MembersServices)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersServices)()
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' The entity delete needs an object, so the row is loaded first and then deleted. Whatever
    ''' GetMembersServices returns for the id, including Nothing when no row has that key, is passed
    ''' straight to DeleteMembersServices.
    ''' </summary>
    Public Sub DeleteMembersServicesByServicesID(ByVal t As Integer)
        Dim services = GetMembersServices(t)
        Me.DeleteMembersServices(services)
    End Sub
    ''' <summary>
    ''' Writes every mapped property of t to the row keyed by servicesID, so load the row first to
    ''' keep the fields you are not changing.
    ''' </summary>
    Public Sub UpdateMembersServices(ByVal t As MembersServices)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersServices)()
            rep.Update(t)
        End Using
    End Sub

End Class
Public Class MembersMembershipsController
    ''' <summary>
    ''' All memberships through the repository's unscoped Get.
    ''' </summary>
    Public Function GetMembersMembershipss() As IEnumerable(Of MembersMemberships)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersMemberships)()
            Return rep.Get()
        End Using
    End Function
    ''' <summary>
    ''' Key lookup on membershipID.
    ''' </summary>
    Public Function GetMembersMemberships(ByVal _membershipID As Integer) As MembersMemberships
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersMemberships)()
            Return rep.GetById(Of Integer)(_membershipID)
        End Using
    End Function
    Public Sub CreateMembersMemberships(ByVal t As MembersMemberships)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersMemberships)()
            rep.Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' Load-then-delete in two steps, like DeleteMembersServicesByServicesID. The result of
    ''' GetMembersMemberships, including Nothing for an unknown id, goes straight to
    ''' DeleteMembersMemberships.
    ''' </summary>
    Public Sub DeleteMembersMembershipsByMembershipID(ByVal t As Integer)
        Dim membership = Me.GetMembersMemberships(t)
        Me.DeleteMembersMemberships(membership)
    End Sub
    Public Sub DeleteMembersMemberships(ByVal t As MembersMemberships)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersMemberships)()
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Writes all mapped properties of t to the row keyed by membershipID.
    ''' </summary>
    Public Sub UpdateMembersMemberships(ByVal t As MembersMemberships)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersMemberships)()
            rep.Update(t)
        End Using
    End Sub
End Class
