' Describes a row in CYTEREL_Members_ZipCodeLink that ties a zip code to a member, a company and a
' member territory. Reads and writes happen through a DAL2 repository of this type, which scopes
' its cached reads by CompanyID.
Imports System.Web
Imports System.Web.Caching
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.Entities
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Common
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations


''' <summary>
''' Mapped to CYTEREL_Members_ZipCodeLink and cached for 20 minutes. The Scope attribute makes
''' Get(scopeValue) filter on CompanyID.
''' </summary>
<TableName("CYTEREL_Members_ZipCodeLink"), PrimaryKey("zipcodelinkID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_Members_ZipCodeLink", CacheItemPriority.Normal, 20)> _
<Scope("CompanyID")> _
Public Class MembersZipCodeLink
    Private _zipcodelinkID As Integer
    Public Property zipcodelinkID() As Integer
        Get
            Return _zipcodelinkID
        End Get
        Set(ByVal value As Integer)
            _zipcodelinkID = value
        End Set
    End Property
    Private _memberID As Integer
    Public Property memberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal value As Integer)
            _memberID = value
        End Set
    End Property
    Private _CompanyID As Integer
    ''' <summary>
    ''' The property is a String but the field is an Integer, so each access converts. Assigning
    ''' "42" stores 42 and reads back as "42". A non-numeric string such as "abc" throws
    ''' InvalidCastException during the conversion.
    ''' </summary>
    Public Property CompanyID() As String
        Get
            Return _CompanyID
        End Get
        Set(ByVal value As String)
            _CompanyID = value
        End Set
    End Property
    Private _memberTerritoryID As Integer
    ''' <summary>
    ''' Same String-over-Integer conversion as CompanyID. An unset value reads back as "0".
    ''' </summary>
    Public Property memberTerritoryID() As String
        Get
            Return _memberTerritoryID
        End Get
        Set(ByVal value As String)
            _memberTerritoryID = value
        End Set
    End Property
    Private _zip As String
    Public Property zip() As String
        Get
            Return _zip
        End Get
        Set(ByVal value As String)
            _zip = value
        End Set
    End Property
    Private _teaser As String
    Private _description As String
    Private _displaydate As Date
    Private _enddate As Date
    Private _postedDate As Date
    Private _postedBy As Integer

End Class
