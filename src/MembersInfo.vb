' Maps one member row to a plain object that the DotNetNuke DAL2 data layer fills and saves by
' property name. Most members are auto-properties, and a few have explicit backing fields.
' CompanyID and License1 through License4 keep an Integer internally but expose String, converting
' on every get and set, so callers handle them as text while the stored value stays numeric. Most
' phone numbers and every license sit beside a Boolean flag whose name contains Show, while home
' has no such flag.
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' memberID is both the key and the scope, so a scoped read returns at most one member. Rows are
''' cached under "CYTEREL_members" at normal priority for 20 minutes.
''' </summary>
<TableName("CYTEREL_Members")> _
<PrimaryKey("memberID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_members", CacheItemPriority.Normal, 20)> _
<Scope("memberID")> _
Public Class MembersInfo
	''' <summary>
	''' AutoIncrement on this key means the database assigns the value on insert.
	''' </summary>
	Public Property memberID() As Integer
	Public Property UserID() As Integer
	Public Property IsActive() As Boolean
	Public Property IsAdmin() As Boolean
	Public Property displayname() As String
	''' <summary>
	''' The data layer matches this name to a column exactly as written, so renaming the property
	''' changes or breaks its mapping.
	''' </summary>
	Public Property displaylocaiton() As String
	Public Property firstname() As String
	Public Property lastname() As String
	Public Property propername() As String
	Public Property email() As String
	Public Property spouse() As String
	Public Property children() As String
	Public Property middle_initial() As String
	Public Property phone() As String
	Public Property phoneShow() As Boolean
	Public Property phone2() As String
	Public Property phone2Show() As Boolean
	Public Property phone3() As String
	Public Property phone3Show() As Boolean
	Public Property phone4() As String
	Public Property phone4Show() As Boolean
	''' <summary>
	''' The home phone number, kept as text.
	''' </summary>
	Private _home As String
	Public Property home() As String
		Get
			Return _home
		End Get
		Set(ByVal value As String)
			_home = value
		End Set
	End Property

	Public Property cell() As String
	Public Property cellShow() As Boolean
	''' <summary>
	''' The fax number, kept as text as home is.
	''' </summary>
	Private _fax As String
	Public Property fax() As String
		Get
			Return _fax
		End Get
		Set(ByVal value As String)
			_fax = value
		End Set
	End Property

	Public Property faxShow() As Boolean
	Public Property address() As String
	Public Property city() As String
	Public Property state() As String
	Public Property zip() As String
	Public Property imgURL() As String
	Public Property webImage() As String
	Public Property webImageApproved() As Boolean
	''' <summary>
	''' Date is a value type, so an instance built in code and never assigned holds Date.MinValue
	''' rather than nothing; the same holds for the other Date and DateTime properties.
	''' </summary>
	Public Property birthdate() As Date
	Public Property po_box() As String
	Public Property po_city() As String
	Public Property po_state() As String
	Public Property po_zip() As String
	''' <summary>
	''' The state license number, kept as text as home is.
	''' </summary>
	Private _state_license As String
	Public Property state_license() As String
		Get
			Return _state_license
		End Get
		Set(ByVal value As String)
			_state_license = value
		End Set
	End Property

	Public Property show_stateLic() As Boolean
	Public Property certifications() As String
	Public Property memberships() As String
	Public Property homepage_dispalytext() As String
	Public Property updated_by() As Integer
	Public Property updated_date() As DateTime
	Public Property webLocation1() As String
	Public Property webLocation2() As String
	Public Property webLocation3() As String
	Public Property fhpID() As Integer
	Public Property SendRequetsToEmail() As Boolean
	Public Property SendRequestsToSMS() As Boolean
	Public Property SMSCarrier() As String
	Public Property BusinessRole() As String
	Public Property ReceiveLibraryUpdates() As Boolean
	''' <summary>
	''' CompanyID converts between this Integer and text: setting "42" stores 42 and reading gives
	''' back "42", while "007" is stored as 7 and reads back as "7"; text that is not a number
	''' throws InvalidCastException.
	''' </summary>
	Private _CompanyID As Integer
	Public Property CompanyID() As String
		Get
			Return _CompanyID
		End Get
		Set(ByVal value As String)
			_CompanyID = value
		End Set
	End Property

	''' <summary>
	''' License1 through License4 follow the same Integer-backed, text-exposed pattern as CompanyID,
	''' so each drops leading zeros and throws on non-numeric text.
	''' </summary>
	Private _License1 As Integer
	Public Property License1() As String
		Get
			Return _License1
		End Get
		Set(ByVal value As String)
			_License1 = value
		End Set
	End Property

	Public Property License1Show() As Boolean
	Private _License2 As Integer
	Public Property License2() As String
		Get
			Return _License2
		End Get
		Set(ByVal value As String)
			_License2 = value
		End Set
	End Property

	Public Property License2Show() As Boolean
	Private _License3 As Integer
	Public Property License3() As String
		Get
			Return _License3
		End Get
		Set(ByVal value As String)
			_License3 = value
		End Set
	End Property

	Public Property License3Show() As Boolean
	Private _License4 As Integer
	Public Property License4() As String
		Get
			Return _License4
		End Get
		Set(ByVal value As String)
			_License4 = value
		End Set
	End Property

	Public Property License4Show() As Boolean
	Public Property SignedNonCompete() As Boolean
	Public Property SignedNonCompeteDate() As DateTime
	Public Property DisplayOnWeb() As Boolean
	''' <summary>
	''' These fields back SortPriority and insurance_proof, whose accessors pass values through
	''' unchanged, so they behave as auto-properties would.
	''' </summary>
	Private _SortPriority As Integer
	Private _insurance_proof As Boolean

	Public Property SortPriority() As Integer
		Get
			Return _SortPriority
		End Get
		Set(ByVal value As Integer)
			_SortPriority = value
		End Set
	End Property

	Public Property insurance_proof() As Boolean
		Get
			Return _insurance_proof
		End Get
		Set(ByVal value As Boolean)
			_insurance_proof = value
		End Set
	End Property

	Public Property insurance_titleorcarrier() As String
	Public Property insurance_startdate() As Date
	Public Property insurance_expdate() As Date
	Public Property insurance_genliability() As String
	Public Property insurance_genaggregate() As String
	Public Property insurance_prodcomp() As String
	Public Property insurance_personalinjury() As String
	Public Property insurance_eachoccur() As String
	Public Property insurance_fire() As String
	Public Property insurance_medical() As String
	Public Property insurance_proffliability() As String
	Public Property insurance_onfile() As Boolean
	Public Property IsStaff() As Boolean
	Public Property insurance_additioninfo() As String

End Class
