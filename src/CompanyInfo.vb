' Defines a plain data record for one franchisee company, which DAL2 reads and writes through
' CompanyInfoController. Each public property is backed by a private field in the region at the
' end, and neither accessor holds any logic. Nothing in the class checks its values, so rules that
' link one property to another are left to callers. The Date properties are not nullable, so an
' object created in code whose dates were never assigned holds Date.MinValue (1 January 0001) in
' each of them.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching
''' <summary>
''' A franchisee company record. The database assigns CompanyID on Insert. DAL2 caches the records
''' under "CYTEREL_CompanyInfo" for 20 minutes and scopes them by PortalID. Properties map to columns by
''' name, so renaming one also needs the same change in CYTEREL_CompanyInfo.
''' </summary>
<TableName("CYTEREL_CompanyInfo")> _
<PrimaryKey("CompanyID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_CompanyInfo", CacheItemPriority.Normal, 20)> _
<Scope("PortalID")> _
Public Class CompanyInfo
    ''' <summary>
    ''' Zero on a newly constructed object. Update and Delete locate the row by this key, so it must
    ''' carry the stored value before either is called.
    ''' </summary>
    Public Property CompanyID() As Integer
        Get
            Return _CompanyID
        End Get
        Set(ByVal value As Integer)
            _CompanyID = value
        End Set
    End Property
    ''' <summary>
    ''' This is the scope column. GetCompanyInfo(companyId, portalId) and GetCompanyInfosByPortal
    ''' both filter on it, so a record saved with the wrong PortalID drops out of its own portal's
    ''' lists.
    ''' </summary>
    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(ByVal value As Integer)
            _PortalID = value
        End Set
    End Property
    Public Property IsCYTEREL() As Boolean
        Get
            Return _IsCYTEREL
        End Get
        Set(ByVal value As Boolean)
            _IsCYTEREL = value
        End Set
    End Property
    ''' <summary>
    ''' A plain flag. Setting NonRenew, Termination, LeftSystem or SoldFranchise does not change it,
    ''' and the class does not tie any of them together.
    ''' </summary>
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    ''' <summary>
    ''' No code here links this flag to web_address. web_address may hold text while this is False,
    ''' and the reverse is also accepted.
    ''' </summary>
    Public Property hasWebsite() As Boolean
        Get
            Return _hasWebsite
        End Get
        Set(ByVal value As Boolean)
            _hasWebsite = value
        End Set
    End Property
    Public Property web_address() As String
        Get
            Return _web_address
        End Get
        Set(ByVal value As String)
            _web_address = value
        End Set
    End Property
    Public Property corp_name() As String
        Get
            Return _corp_name
        End Get
        Set(ByVal value As String)
            _corp_name = value
        End Set
    End Property
    Public Property showcorp_name() As Boolean
        Get
            Return _showcorp_name
        End Get
        Set(ByVal value As Boolean)
            _showcorp_name = value
        End Set
    End Property
    Public Property guarnty_received() As Boolean
        Get
            Return _guarnty_received
        End Get
        Set(ByVal value As Boolean)
            _guarnty_received = value
        End Set
    End Property
    Public Property address() As String
        Get
            Return _address
        End Get
        Set(ByVal value As String)
            _address = value
        End Set
    End Property
    Public Property city() As String
        Get
            Return _city
        End Get
        Set(ByVal value As String)
            _city = value
        End Set
    End Property
    Public Property state() As String
        Get
            Return _state
        End Get
        Set(ByVal value As String)
            _state = value
        End Set
    End Property
    ''' <summary>
    ''' Held as a String, so a value such as "02134" keeps its leading zero, which an Integer would
    ''' drop.
    ''' </summary>
    Public Property zip() As String
        Get
            Return _zip
        End Get
        Set(ByVal value As String)
            _zip = value
        End Set
    End Property
    ''' <summary>
    ''' The second address is held as four separate strings that mirror address, city, state and zip
    ''' one for one.
    ''' </summary>
    Public Property ups_address() As String
        Get
            Return _ups_address
        End Get
        Set(ByVal value As String)
            _ups_address = value
        End Set
    End Property
    Public Property ups_city() As String
        Get
            Return _ups_city
        End Get
        Set(ByVal value As String)
            _ups_city = value
        End Set
    End Property
    Public Property ups_state() As String
        Get
            Return _ups_state
        End Get
        Set(ByVal value As String)
            _ups_state = value
        End Set
    End Property
    Public Property ups_zip() As String
        Get
            Return _ups_zip
        End Get
        Set(ByVal value As String)
            _ups_zip = value
        End Set
    End Property
    ''' <summary>
    ''' Only a stored flag. Nothing here copies address, city, state and zip into the ups_
    ''' properties when it is True, or checks that they match.
    ''' </summary>
    Public Property shipping_same() As Boolean
        Get
            Return _shipping_same
        End Get
        Set(ByVal value As Boolean)
            _shipping_same = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text rather than a number, so any ordering or arithmetic on ratings needs parsing
    ''' by the caller.
    ''' </summary>
    Public Property performance_rating() As String
        Get
            Return _performance_rating
        End Get
        Set(ByVal value As String)
            _performance_rating = value
        End Set
    End Property
    Public Property franchisee_number() As String
        Get
            Return _franchisee_number
        End Get
        Set(ByVal value As String)
            _franchisee_number = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a String, so a list of years is kept as whatever text the caller writes, and
    ''' nothing here parses it.
    ''' </summary>
    Public Property years_annual_meeting() As String
        Get
            Return _years_annual_meeting
        End Get
        Set(ByVal value As String)
            _years_annual_meeting = value
        End Set
    End Property
    Public Property awards() As String
        Get
            Return _awards
        End Get
        Set(ByVal value As String)
            _awards = value
        End Set
    End Property
    Public Property slogan() As String
        Get
            Return _slogan
        End Get
        Set(ByVal value As String)
            _slogan = value
        End Set
    End Property
    Public Property companyemail() As String
        Get
            Return _companyemail
        End Get
        Set(ByVal value As String)
            _companyemail = value
        End Set
    End Property
    Public Property officephone() As String
        Get
            Return _officephone
        End Get
        Set(ByVal value As String)
            _officephone = value
        End Set
    End Property
    ''' <summary>
    ''' Not filled in automatically. Update writes whatever user id and updated_date the caller last
    ''' assigned, so both are set before UpdateCompanyInfo if they are to be current.
    ''' </summary>
    Public Property update_by() As Integer
        Get
            Return _update_by
        End Get
        Set(ByVal value As Integer)
            _update_by = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Date.MinValue on a new object. Being non-nullable, it cannot express "never
    ''' updated" except by that value.
    ''' </summary>
    Public Property updated_date() As Date
        Get
            Return _updated_date
        End Get
        Set(ByVal value As Date)
            _updated_date = value
        End Set
    End Property
    ''' <summary>
    ''' Each of the four status flags (NonRenew, Termination, LeftSystem, SoldFranchise) is paired
    ''' with a Date. The two halves of a pair are stored independently, so a True flag with
    ''' Date.MinValue, or a real date with a False flag, is accepted as it is.
    ''' </summary>
    Public Property NonRenew() As Boolean
        Get
            Return _NonRenew
        End Get
        Set(ByVal value As Boolean)
            _NonRenew = value
        End Set
    End Property
    Public Property NonRenewDate() As Date
        Get
            Return _NonRenewDate
        End Get
        Set(ByVal value As Date)
            _NonRenewDate = value
        End Set
    End Property
    Public Property Termination() As Boolean
        Get
            Return _Termination
        End Get
        Set(ByVal value As Boolean)
            _Termination = value
        End Set
    End Property
    Public Property TerminationDate() As Date
        Get
            Return _TerminationDate
        End Get
        Set(ByVal value As Date)
            _TerminationDate = value
        End Set
    End Property
    Public Property LeftSystem() As Boolean
        Get
            Return _LeftSystem
        End Get
        Set(ByVal value As Boolean)
            _LeftSystem = value
        End Set
    End Property
    Public Property LeftSystemDate() As Date
        Get
            Return _LeftSystemDate
        End Get
        Set(ByVal value As Date)
            _LeftSystemDate = value
        End Set
    End Property
    Public Property SoldFranchise() As Boolean
        Get
            Return _SoldFranchise
        End Get
        Set(ByVal value As Boolean)
            _SoldFranchise = value
        End Set
    End Property
    Public Property SoldFranchiseDate() As Date
        Get
            Return _SoldFranchiseDate
        End Get
        Set(ByVal value As Date)
            _SoldFranchiseDate = value
        End Set
    End Property
    ''' <summary>
    ''' Free text rather than a CompanyID, so no lookup ties it to another CompanyInfo record.
    ''' </summary>
    Public Property SoldFranchiseTo() As String
        Get
            Return _SoldFranchiseTo
        End Get
        Set(ByVal value As String)
            _SoldFranchiseTo = value
        End Set
    End Property


#Region " Private Members "
    ''' <summary>
    ''' Backing field for CompanyID. DAL2 maps the public properties above, so renaming a field
    ''' alone leaves the column mapping unchanged.
    ''' </summary>
    Private _CompanyID As Integer
    Private _PortalID As Integer
    Private _IsCYTEREL As Boolean
    Private _IsActive As Boolean
    Private _hasWebsite As Boolean
    Private _web_address As String
    Private _corp_name As String
    Private _showcorp_name As Boolean
    Private _guarnty_received As Boolean
    Private _address As String
    Private _city As String
    Private _state As String
    Private _zip As String
    Private _ups_address As String
    Private _ups_city As String
    Private _ups_state As String
    Private _ups_zip As String
    Private _shipping_same As Boolean
    Private _performance_rating As String
    Private _franchisee_number As String
    Private _years_annual_meeting As String
    Private _awards As String
    Private _slogan As String
    Private _companyemail As String
    Private _officephone As String
    Private _update_by As Integer
    Private _updated_date As Date

    ''' <summary>
    ''' These are the backing fields for the four status flag and date pairs. The Date fields start
    ''' at Date.MinValue, the Booleans at False and SoldFranchiseTo at Nothing.
    ''' </summary>
    Private _NonRenew As Boolean
    Private _NonRenewDate As Date
    Private _Termination As Boolean
    Private _TerminationDate As Date
    Private _LeftSystem As Boolean
    Private _LeftSystemDate As Date
    Private _SoldFranchise As Boolean
    Private _SoldFranchiseDate As Date
    Private _SoldFranchiseTo As String

#End Region
End Class
