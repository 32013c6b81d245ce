' Maps a member's territories, insurance records and programs, plus state, county, map and
' services link rows, to database tables through DotNetNuke DAL2 attributes, and pairs most of
' these classes with a controller that reads and writes them. Every controller method opens its
' own DataContext in a Using block and disposes it before returning, so no connection or object
' state is shared between calls. Whole-table and by-key reads go through a typed repository, which
' carries the Cacheable settings. Reads by member, company or territory instead run a PetaPoco
' query that starts at WHERE, with one positional @0 parameter. State, county and map link rows
' point back to a territory through MemberTerritoryID, so the ByMemberTerritoryID queries return a
' territory's links when given that territory's key.
#Region "Using"

Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

#End Region

''' <summary>
''' Maps one row of the state link table. The database assigns the primary key on Insert. Cacheable
''' has the repository cache its results under the given key at normal priority for 20 minutes.
''' Scope names CompanyID as the column for the repository's scoped reads, though the controller
''' below filters with SQL instead.
''' </summary>
<TableName("CYTEREL_members_statelink"), PrimaryKey("stateLinkID", AutoIncrement:=True), Cacheable("CYTEREL_Members_StateLink", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("CompanyID")> _
Public Class MembersStateLink

#Region "Private Members"

    Private _StateLinkID As Integer
    Private _memberID As Integer
    Private _companyID As Integer
    Private _memberTerritoryID As Integer
    ''' <summary>
    ''' Holds the state as free text; nothing in this class checks its form or case.
    ''' </summary>
    Private _state As String


#End Region

#Region "Public Properties"

    Property StateLinkID() As Integer
        Get
            Return _StateLinkID
        End Get
        Set(ByVal Value As Integer)
            _StateLinkID = Value
        End Set
    End Property

    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    ''' <summary>
    ''' Points at the MembersTerritories row this state belongs to;
    ''' GetMembersStateLinksByMemberTerritoryID filters on this value.
    ''' </summary>
    Property MemberTerritoryID() As Integer
        Get
            Return _memberTerritoryID
        End Get
        Set(ByVal Value As Integer)
            _memberTerritoryID = Value
        End Set
    End Property

    Public Property CompanyID() As Integer
        Get
            Return _companyID
        End Get
        Set(ByVal Value As Integer)
            _companyID = Value
        End Set
    End Property

    ''' <summary>
    ''' The brackets only escape the identifier; the property and its column are still named State.
    ''' </summary>
    Property [State]() As String
        Get
            Return _state
        End Get
        Set(ByVal Value As String)
            _state = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Maps a services link row, with the same Cacheable and CompanyID scope settings as the state
''' link. Unlike the state, county and map links, this row carries no territory key, only a services
''' key, the member and the company.
''' </summary>
<TableName("CYTEREL_members_serviceslink"), PrimaryKey("servicesLinkID", AutoIncrement:=True), Cacheable("CYTEREL_Members_ServicesLink", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("CompanyID")> _
Public Class MembersServicesLink

#Region "Private Members"

    Private _servicesLinkID As Integer
    Private _servicesID As Integer
    Private _memberID As Integer
    Private _companyID As Integer
    ''' <summary>
    ''' DateAdded is a non-nullable DateTime, so it reads as DateTime.MinValue until a caller
    ''' assigns it; nothing here stamps it on Insert.
    ''' </summary>
    Private _dateAdded As DateTime


#End Region

#Region "Public Properties"

    Property ServicesLinkID() As Integer
        Get
            Return _servicesLinkID
        End Get
        Set(ByVal Value As Integer)
            _servicesLinkID = Value
        End Set
    End Property

    Property servicesID() As Integer
        Get
            Return _servicesID
        End Get
        Set(ByVal Value As Integer)
            _servicesID = Value
        End Set
    End Property

    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    Public Property CompanyID() As Integer
        Get
            Return _companyID
        End Get
        Set(ByVal Value As Integer)
            _companyID = Value
        End Set
    End Property

    Public Property DateAdded() As DateTime
        Get
            Return _dateAdded
        End Get
        Set(ByVal Value As DateTime)
            _dateAdded = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Stateless wrapper over the services link table; each method owns its context for the length of
''' one call, so an instance can be created wherever it is needed.
''' </summary>
Public Class MembersServicesLinkController
    ''' <summary>
    ''' Returns every services link row, not narrowed by member or company.
    ''' </summary>
    Public Function GetMembersServicesLinks() As IEnumerable(Of MembersServicesLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersServicesLink) = ctx.GetRepository(Of MembersServicesLink)()

            Return rep.Get()
        End Using
    End Function

    ''' <summary>
    ''' Looks the row up by its primary key and returns Nothing when no row has that key.
    ''' </summary>
    Public Function GetMembersServicesLink(ByVal _ServicesLinkID As Integer) As MembersServicesLink
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersServicesLink) = ctx.GetRepository(Of MembersServicesLink)()

            Return rep.GetById(Of Integer)(_ServicesLinkID)
        End Using
    End Function

    ''' <summary>
    ''' Returns only the first matching row, or Nothing when the company has none. There is no ORDER
    ''' BY, so when a company has several rows, the database decides which one comes first.
    ''' </summary>
    Public Function GetMembersServicesLinkByCompanyId(ByVal _CompanyID As Integer) As MembersServicesLink

        Using ctx As IDataContext = DataContext.Instance()
            ' PetaPoco expands a query that begins at WHERE into a full SELECT of the mapped
            ' columns, and @0 binds _CompanyID as a parameter rather than as SQL text.
            Return ctx.ExecuteQuery(Of MembersServicesLink)(CommandType.Text, "WHERE CompanyID = @0", _CompanyID).FirstOrDefault()
        End Using

    End Function

    ''' <summary>
    ''' Inserts t as a new row. Because the key is auto-increment, the database assigns
    ''' ServicesLinkID and it is written back onto t, so callers can read it after this returns.
    ''' </summary>
    Public Sub CreateMembersServicesLink(ByVal t As MembersServicesLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersServicesLink) = ctx.GetRepository(Of MembersServicesLink)()

            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Removes the row whose primary key equals t.ServicesLinkID; the other property values on t
    ''' play no part in choosing the row.
    ''' </summary>
    Public Sub DeleteMembersServicesLink(ByVal t As MembersServicesLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersServicesLink) = ctx.GetRepository(Of MembersServicesLink)()

            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by key in two steps, each with its own context: read the row by ID, then hand that
    ''' object to DeleteMembersServicesLink. Nothing between the two steps checks that the read
    ''' found a row.
    ''' </summary>
    Public Sub DeleteMembersServicesLinkByServicesLinkID(ByVal t As Integer)
        Dim link = GetMembersServicesLink(t)
        DeleteMembersServicesLink(link)
    End Sub

    ''' <summary>
    ''' Writes every mapped property of t to the row with the same key. Pass an object that was
    ''' loaded and then changed; a fresh object with only some properties set would overwrite the
    ''' rest with defaults such as 0 or Nothing.
    ''' </summary>
    Public Sub UpdateMembersServicesLink(ByVal t As MembersServicesLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersServicesLink) = ctx.GetRepository(Of MembersServicesLink)()

            rep.Update(t)
        End Using
    End Sub
End Class

''' <summary>
''' Maps a map link row for a member's territory. The table name is used exactly as written in the
''' attribute, and Scope names companyID for scoped repository reads.
''' </summary>
<TableName("CYTEREL_Members_Mapink"), PrimaryKey("mapLinkID", AutoIncrement:=True), Cacheable("CYTEREL_MembersMapLink", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("companyID")> _
Public Class MembersMapLink

#Region "Private Members"

    Private _mapLinkID As Integer
    Private _memberID As Integer
    Private _companyID As Integer
    Private _memberTerritoryID As Integer
    ''' <summary>
    ''' MapURL and MapDescriptions are plain strings; no format check is made on the URL here.
    ''' </summary>
    Private _mapURL As String
    Private _mapDescriptions As String

#End Region

#Region "Public Properties"

    Public Property MapLinkID() As Integer
        Get
            Return _mapLinkID
        End Get
        Set(ByVal Value As Integer)
            _mapLinkID = Value
        End Set
    End Property

    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    Public Property CompanyID() As Integer
        Get
            Return _companyID
        End Get
        Set(ByVal Value As Integer)
            _companyID = Value
        End Set
    End Property

    Public Property MemberTerritoryID() As Integer
        Get
            Return _memberTerritoryID
        End Get
        Set(ByVal Value As Integer)
            _memberTerritoryID = Value
        End Set
    End Property

    Public Property MapURL() As String
        Get
            Return _mapURL
        End Get
        Set(ByVal Value As String)
            _mapURL = Value
        End Set
    End Property

    Public Property MapDescriptions() As String
        Get
            Return _mapDescriptions
        End Get
        Set(ByVal Value As String)
            _mapDescriptions = Value
        End Set
    End Property


#End Region

End Class

''' <summary>
''' Maps a county link row. Unlike the state and services links, its Scope column is MemberID, so
''' scoped repository reads and their cache entries are divided by member rather than by company.
''' </summary>
<TableName("CYTEREL_Members_CountyLink"), PrimaryKey("countyLinkID", AutoIncrement:=True), Cacheable("CYTEREL_MembersCountyLink", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("MemberID")> _
Public Class MembersCountyLink

#Region "Private Members"

    Private _countyLinkID As Integer
    Private _memberID As Integer
    Private _companyID As Integer
    ''' <summary>
    ''' Ties the county to a MembersTerritories row; GetMembersCountyLinksByMemberTerritoryID
    ''' filters on this value.
    ''' </summary>
    Private _memberTerritoryID As Integer
    Private _county As String

#End Region

#Region "Public Properties"

    Property CountyLinkID() As Integer
        Get
            Return _countyLinkID
        End Get
        Set(ByVal Value As Integer)
            _countyLinkID = Value
        End Set
    End Property

    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    Public Property CompanyID() As Integer
        Get
            Return _companyID
        End Get
        Set(ByVal Value As Integer)
            _companyID = Value
        End Set
    End Property

    Public Property MemberTerritoryID() As Integer
        Get
            Return _memberTerritoryID
        End Get
        Set(ByVal Value As Integer)
            _memberTerritoryID = Value
        End Set
    End Property

    Property County() As String
        Get
            Return _county
        End Get
        Set(ByVal Value As String)
            _county = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Map link reads come in two kinds: the whole table or a single key through the repository, and
''' member, company or territory filters through ExecuteQuery.
''' </summary>
Public Class MembersMapLinkController
    Public Function GetMembersMapLinks() As IEnumerable(Of MembersMapLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersMapLink) = ctx.GetRepository(Of MembersMapLink)()

            Return rep.Get()
        End Using
    End Function

    ''' <summary>
    ''' Returns the map link with this key, or Nothing; the Integer overload of DeleteMembersMapLink
    ''' relies on it.
    ''' </summary>
    Public Function GetMembersMapLink(ByVal _mapLinkId As Integer) As MembersMapLink
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersMapLink) = ctx.GetRepository(Of MembersMapLink)()

            Return rep.GetById(Of Integer)(_mapLinkId)
        End Using
    End Function

    ''' <summary>
    ''' Returns all map links for one member, possibly none. ExecuteQuery reads straight from the
    ''' database, so these results are not served from the repository cache.
    ''' </summary>
    Public Function GetMembersMapLinksByMemberId(ByVal _memberId As Integer) As IEnumerable(Of MembersMapLink)

        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersMapLink)(CommandType.Text, "WHERE MemberID = @0", _memberId)
        End Using

    End Function

    Public Function GetMembersMapLinksByCompanyId(ByVal _companyId As Integer) As IEnumerable(Of MembersMapLink)

        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersMapLink)(CommandType.Text, "WHERE CompanyID = @0", _companyId)
        End Using

    End Function

    ''' <summary>
    ''' For example, passing 12 yields every map row whose MemberTerritoryID column is 12, in no set
    ''' order.
    ''' </summary>
    Public Function GetMembersMapLinksByMemberTerritoryID(ByVal _memberTerritoryID As Integer) As IEnumerable(Of MembersMapLink)

        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersMapLink)(CommandType.Text, "WHERE MemberTerritoryID = @0", _memberTerritoryID)
        End Using

    End Function

    ''' <summary>
    ''' Inserts t; the database assigns MapLinkID and it is set on t afterwards.
    ''' </summary>
    Public Sub CreateMembersMapLink(ByVal t As MembersMapLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersMapLink) = ctx.GetRepository(Of MembersMapLink)()

            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Delete overload that takes a key. It resolves the object with GetMembersMapLink, then calls
    ''' the object overload. VB chooses between the two overloads by argument type: Integer here,
    ''' MembersMapLink below.
    ''' </summary>
    Public Sub DeleteMembersMapLink(ByVal t As Integer)
        Dim link = GetMembersMapLink(t)
        DeleteMembersMapLink(link)
    End Sub

    ''' <summary>
    ''' Removes the row keyed by t.MapLinkID.
    ''' </summary>
    Public Sub DeleteMembersMapLink(ByVal t As MembersMapLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersMapLink) = ctx.GetRepository(Of MembersMapLink)()

            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Full-row write, as with the other Update methods: load the row, change it, then pass it
    ''' back.
    ''' </summary>
    Public Sub UpdateMembersMapLink(ByVal t As MembersMapLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersMapLink) = ctx.GetRepository(Of MembersMapLink)()

            rep.Update(t)
        End Using
    End Sub
End Class

''' <summary>
''' Applies the map link controller's pattern to the state link table; it holds no fields, so all
''' state lives in the database.
''' </summary>
Public Class MembersStateLinkController

    Public Function GetMembersStateLinks() As IEnumerable(Of MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersStateLink) = ctx.GetRepository(Of MembersStateLink)()

            Return rep.Get()
        End Using
    End Function

    ''' <summary>
    ''' Single state link by key, or Nothing when the key is unknown.
    ''' </summary>
    Public Function GetMembersStateLink(ByVal _stateLinkId As Integer) As MembersStateLink
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersStateLink) = ctx.GetRepository(Of MembersStateLink)()

            Return rep.GetById(Of Integer)(_stateLinkId)
        End Using
    End Function

    ''' <summary>
    ''' Lists a member's state links across all of that member's territories; use the
    ''' ByMemberTerritoryID query to narrow the list to one territory.
    ''' </summary>
    Public Function GetMembersStateLinksByMemberId(ByVal _memberId As Integer) As IEnumerable(Of MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersStateLink)(CommandType.Text, "WHERE MemberID = @0", _memberId)
        End Using
    End Function

    Public Function GetMembersStateLinksByCompanyId(ByVal _companyId As Integer) As IEnumerable(Of MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersStateLink)(CommandType.Text, "WHERE CompanyID = @0", _companyId)
        End Using
    End Function

    ''' <summary>
    ''' Example: for territory 5 with rows for two states, this returns those two rows and none from
    ''' the member's other territories.
    ''' </summary>
    Public Function GetMembersStateLinksByMemberTerritoryID(ByVal _memberTerritoryID As Integer) As IEnumerable(Of MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersStateLink)(CommandType.Text, "WHERE MemberTerritoryID = @0", _memberTerritoryID)
        End Using
    End Function

    ''' <summary>
    ''' Inserts t; StateLinkID holds the database-assigned key once this returns.
    ''' </summary>
    Public Sub CreateMembersStateLink(ByVal t As MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersStateLink) = ctx.GetRepository(Of MembersStateLink)()

            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Removes the row whose key equals t.StateLinkID.
    ''' </summary>
    Public Sub DeleteMembersStateLink(ByVal t As MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersStateLink) = ctx.GetRepository(Of MembersStateLink)()

            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Two-step delete by key: fetch through GetMembersStateLink, then pass whatever it returned to
    ''' the object overload.
    ''' </summary>
    Public Sub DeleteMembersStateLink(ByVal t As Integer)
        Dim link = GetMembersStateLink(t)
        DeleteMembersStateLink(link)
    End Sub

    ''' <summary>
    ''' Overwrites the whole row identified by t.StateLinkID with t's current values.
    ''' </summary>
    Public Sub UpdateMembersStateLink(ByVal t As MembersStateLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersStateLink) = ctx.GetRepository(Of MembersStateLink)()

            rep.Update(t)
        End Using
    End Sub
End Class

''' <summary>
''' Matches the state link controller, except that its key-based delete runs a single SQL DELETE
''' instead of reading the row first.
''' </summary>
Public Class MembersCountyLinkController

    Public Function GetMembersCountyLinks() As IEnumerable(Of MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersCountyLink) = ctx.GetRepository(Of MembersCountyLink)()

            Return rep.Get()
        End Using
    End Function

    Public Function GetMembersCountyLink(ByVal _countyLinkId As Integer) As MembersCountyLink
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersCountyLink) = ctx.GetRepository(Of MembersCountyLink)()

            Return rep.GetById(Of Integer)(_countyLinkId)
        End Using
    End Function

    ''' <summary>
    ''' A member's county links across all territories, read directly from the database.
    ''' </summary>
    Public Function GetMembersCountyLinksByMemberId(ByVal _memberId As Integer) As IEnumerable(Of MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersCountyLink)(CommandType.Text, "WHERE MemberID = @0", _memberId)
        End Using
    End Function

    Public Function GetMembersCountyLinksByCompanyId(ByVal _companyId As Integer) As IEnumerable(Of MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersCountyLink)(CommandType.Text, "WHERE CompanyID = @0", _companyId)
        End Using
    End Function

    ''' <summary>
    ''' County links for one territory, found by that territory's key.
    ''' </summary>
    Public Function GetMembersCountyLinksByMemberTerritoryID(ByVal _memberTerritoryID As Integer) As IEnumerable(Of MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersCountyLink)(CommandType.Text, "WHERE MemberTerritoryID = @0", _memberTerritoryID)
        End Using
    End Function

    ''' <summary>
    ''' Inserts t; CountyLinkID is filled from the database-generated key.
    ''' </summary>
    Public Sub CreateMembersCountyLink(ByVal t As MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersCountyLink) = ctx.GetRepository(Of MembersCountyLink)()

            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Removes the row keyed by t.CountyLinkID.
    ''' </summary>
    Public Sub DeleteMembersCountyLink(ByVal t As MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersCountyLink) = ctx.GetRepository(Of MembersCountyLink)()

            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by key with one conditional statement and no read first, so no MembersCountyLink
    ''' object is built. When no row has the key, the statement simply affects no rows.
    ''' </summary>
    Public Sub DeleteMembersCountyLink(ByVal _countyLinkId As Integer)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersCountyLink) = ctx.GetRepository(Of MembersCountyLink)()

            ' The repository supplies the DELETE FROM part, so the condition must start at WHERE;
            ' @0 binds the key as a parameter.
            rep.Delete("WHERE CountyLinkID = @0", _countyLinkId)
        End Using
    End Sub

    ''' <summary>
    ''' Full-row update by CountyLinkID, so every mapped property of t must hold the intended value.
    ''' </summary>
    Public Sub UpdateMembersCountyLink(ByVal t As MembersCountyLink)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersCountyLink) = ctx.GetRepository(Of MembersCountyLink)()

            rep.Update(t)
        End Using
    End Sub
End Class


#Region "Territories"

''' <summary>
''' Maps one territory held by a member, with its contract, renewal, royalty, training and addendum
''' details. State, county and map link rows point here through MemberTerritoryID, which the
''' database assigns on Insert.
''' </summary>
<TableName("CYTEREL_Members_Territories"), PrimaryKey("MemberTerritoryID", AutoIncrement:=True), Cacheable("MembersTerritories", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("MCompanyID")> _
Public Class MembersTerritories
#Region "Private Members"
    Private _memberTerritoryID As Integer
    Private _memberID As Integer
    Private _CompanyID As Integer
    Private _title As String
    ''' <summary>
    ''' State and County here are single text values on the territory itself, kept apart from the
    ''' per-territory rows in the state and county link tables.
    ''' </summary>
    Private _state As String
    Private _county As String
    Private _contractDate As DateTime
    ''' <summary>
    ''' Term is free text rather than a count of months or years, so no date arithmetic against
    ''' ContractDate or Renewal happens here.
    ''' </summary>
    Private _term As String
    ''' <summary>
    ''' The renewal date and its sent and received dates are non-nullable DateTime values, so an
    ''' unset date reads as DateTime.MinValue, never Nothing.
    ''' </summary>
    Private _renewal As DateTime
    Private _renewalSentDate As DateTime
    Private _renewalReceivedDate As DateTime
    ''' <summary>
    ''' Royalty, transfer, training and addendum values are held as strings, so this class never
    ''' parses or range-checks an amount.
    ''' </summary>
    Private _royalties1stYear As String
    Private _royalties2ndYear As String
    Private _royalties3rdYear As String
    Private _transferFee As String
    Private _trainingallowance As String
    Private _trainingallowancemax As String
    Private _trainingFee As String
    Private _addendum As String
    Private _addendumSentDate As DateTime
    Private _addendumReceivedDate As DateTime
    ''' <summary>
    ''' Records who last changed the row and when; the controller does not fill these in, so Update
    ''' writes whatever the caller set.
    ''' </summary>
    Private _updated_by As Integer
    Private _updated_date As DateTime
    Private _notes As String
    ''' <summary>
    ''' TmpState, TmpCounty and TmpPostal are extra text fields beside State and County; nothing in
    ''' this file reads or sets them.
    ''' </summary>
    Private _tmpState As String
    Private _tmpCounty As String
    Private _tmpPostal As String

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Primary key; it stays 0 on a new object until Insert stores the value assigned by the
    ''' database.
    ''' </summary>
    Property MemberTerritoryID() As Integer
        Get
            Return _memberTerritoryID
        End Get
        Set(ByVal Value As Integer)
            _memberTerritoryID = Value
        End Set
    End Property

    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    Public Property CompanyID() As Integer
        Get
            Return _CompanyID
        End Get
        Set(ByVal Value As Integer)
            _CompanyID = Value
        End Set
    End Property

    Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            _title = Value
        End Set
    End Property

    Property State() As String
        Get
            Return _state
        End Get
        Set(ByVal Value As String)
            _state = Value
        End Set
    End Property

    Property County() As String
        Get
            Return _county
        End Get
        Set(ByVal Value As String)
            _county = Value
        End Set
    End Property

    Property ContractDate() As DateTime
        Get
            Return _contractDate
        End Get
        Set(ByVal Value As DateTime)
            _contractDate = Value
        End Set
    End Property

    Property Term() As String
        Get
            Return _term
        End Get
        Set(ByVal Value As String)
            _term = Value
        End Set
    End Property

    Property Renewal() As DateTime
        Get
            Return _renewal
        End Get
        Set(ByVal Value As DateTime)
            _renewal = Value
        End Set
    End Property

    Property RenewalSentDate() As DateTime
        Get
            Return _renewalSentDate
        End Get
        Set(ByVal Value As DateTime)
            _renewalSentDate = Value
        End Set
    End Property

    Property RenewalReceivedDate() As DateTime
        Get
            Return _renewalReceivedDate
        End Get
        Set(ByVal Value As DateTime)
            _renewalReceivedDate = Value
        End Set
    End Property

    Property Royalties1stYear() As String
        Get
            Return _royalties1stYear
        End Get
        Set(ByVal Value As String)
            _royalties1stYear = Value
        End Set
    End Property

    Property Royalties2ndYear() As String
        Get
            Return _royalties2ndYear
        End Get
        Set(ByVal Value As String)
            _royalties2ndYear = Value
        End Set
    End Property

    Property TransferFee() As String
        Get
            Return _transferFee
        End Get
        Set(ByVal Value As String)
            _transferFee = Value
        End Set
    End Property

    Property TrainingAllowance() As String
        Get
            Return _trainingallowance
        End Get
        Set(ByVal Value As String)
            _trainingallowance = Value
        End Set
    End Property

    Property TrainingAllowanceMax() As String
        Get
            Return _trainingallowancemax
        End Get
        Set(ByVal Value As String)
            _trainingallowancemax = Value
        End Set
    End Property


    Property TrainingFee() As String
        Get
            Return _trainingFee
        End Get
        Set(ByVal Value As String)
            _trainingFee = Value
        End Set
    End Property

    Property Addendum() As String
        Get
            Return _addendum
        End Get
        Set(ByVal Value As String)
            _addendum = Value
        End Set
    End Property

    Property AddendumSentDate() As DateTime
        Get
            Return _addendumSentDate
        End Get
        Set(ByVal Value As DateTime)
            _addendumSentDate = Value
        End Set
    End Property

    Property AddendumReceivedDate() As DateTime
        Get
            Return _addendumReceivedDate
        End Get
        Set(ByVal Value As DateTime)
            _addendumReceivedDate = Value
        End Set
    End Property

    Property Notes() As String
        Get
            Return _notes
        End Get
        Set(ByVal Value As String)
            _notes = Value
        End Set
    End Property

    Property UpdatedBy() As Integer
        Get
            Return _updated_by
        End Get
        Set(ByVal Value As Integer)
            _updated_by = Value
        End Set
    End Property

    Property UpdatedDate() As DateTime
        Get
            Return _updated_date
        End Get
        Set(ByVal Value As DateTime)
            _updated_date = Value
        End Set
    End Property

    Property TmpState() As String
        Get
            Return _tmpState
        End Get
        Set(ByVal Value As String)
            _tmpState = Value
        End Set
    End Property

    Property TmpCounty() As String
        Get
            Return _tmpCounty
        End Get
        Set(ByVal Value As String)
            _tmpCounty = Value
        End Set
    End Property

    Property TmpPostal() As String
        Get
            Return _tmpPostal
        End Get
        Set(ByVal Value As String)
            _tmpPostal = Value
        End Set
    End Property


#End Region

End Class

''' <summary>
''' List reads here return sequences, while GetMembersTerritories returns one object or Nothing.
''' </summary>
Public Class MembersTerritoriesController
    ''' <summary>
    ''' Reads every territory in the table, across all members and companies.
    ''' </summary>
    Public Function GetMembersTerritoriess() As IEnumerable(Of MembersTerritories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersTerritories) = ctx.GetRepository(Of MembersTerritories)()

            Return rep.Get()
        End Using
    End Function

    ''' <summary>
    ''' Single territory by primary key. It returns Nothing for an unknown key, and the Integer
    ''' overload of DeleteMembersTerritories passes that result straight on.
    ''' </summary>
    Public Function GetMembersTerritories(ByVal _memberTerritoriesId As Integer) As MembersTerritories
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersTerritories) = ctx.GetRepository(Of MembersTerritories)()

            Return rep.GetById(Of Integer)(_memberTerritoriesId)
        End Using
    End Function

    ''' <summary>
    ''' This filters on the primary key, so the sequence holds one row for an existing key and none
    ''' otherwise; passing 9 gives only the territory whose key is 9.
    ''' </summary>
    Public Function GetMembersTerritoriessByMembersTerritoryId(ByVal _memberTerritoryId As Integer) As IEnumerable(Of MembersTerritories)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersTerritories)(CommandType.Text, "WHERE MemberTerritoryID = @0", _memberTerritoryId)
        End Using
    End Function

    Public Function GetMembersTerritoriessByCompanyId(ByVal _companyId As Integer) As IEnumerable(Of MembersTerritories)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersTerritories)(CommandType.Text, "WHERE CompanyID = @0", _companyId)
        End Using
    End Function

    ''' <summary>
    ''' Inserts the territory; read t.MemberTerritoryID afterwards to get the key that the link
    ''' tables reference.
    ''' </summary>
    Public Sub CreateMembersTerritories(ByVal t As MembersTerritories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersTerritories) = ctx.GetRepository(Of MembersTerritories)()

            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Deletes only the territory row; this method does not touch the state, county or map link
    ''' rows that carry its MemberTerritoryID.
    ''' </summary>
    Public Sub DeleteMembersTerritories(ByVal t As MembersTerritories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersTerritories) = ctx.GetRepository(Of MembersTerritories)()

            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Two-step delete: fetch the territory by key, then delete the fetched object, each step in
    ''' its own context.
    ''' </summary>
    Public Sub DeleteMembersTerritories(ByVal t As Integer)
        Dim territory = GetMembersTerritories(t)
        DeleteMembersTerritories(territory)
    End Sub

    ''' <summary>
    ''' Overwrites every mapped column of the territory with t's values, including UpdatedBy and
    ''' UpdatedDate exactly as the caller left them.
    ''' </summary>
    Public Sub UpdateMembersTerritories(ByVal t As MembersTerritories)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersTerritories) = ctx.GetRepository(Of MembersTerritories)()

            rep.Update(t)
        End Using
    End Sub
End Class

''' <summary>
''' Maps a member's insurance record. It has no company column, and Scope names the primary key
''' itself, so a scoped repository read by value matches at most one row.
''' </summary>
<TableName("CYTEREL_Members_Insurance"), PrimaryKey("memberInsuranceID", AutoIncrement:=True), Cacheable("MembersCInsurances", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("memberInsuranceID")> _
Public Class MembersInsurance

#Region "Private Members"
    Private _memberInsuranceID As Integer
    Private _memberID As Integer
    Private _title As String
    Private _startdate As DateTime
    Private _expirationdate As DateTime
    ''' <summary>
    ''' Coverage figures are strings, so limits are stored as entered and never compared numerically
    ''' here.
    ''' </summary>
    Private _genliability As String
    Private _genaggregate As String
    Private _prodcomp As String
    Private _personalinjury As String
    Private _eachoccur As String
    Private _fire As String
    Private _medical As String
    Private _proffliability As String
    ''' <summary>
    ''' OnFile is a plain Boolean and is False on a new object.
    ''' </summary>
    Private _onfile As Boolean
    Private _updated_by As Integer
    Private _updated_date As DateTime

#End Region

#Region "Public Properties"

    Property MemberInsuranceID() As Integer
        Get
            Return _memberInsuranceID
        End Get
        Set(ByVal Value As Integer)
            _memberInsuranceID = Value
        End Set
    End Property

    Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            _title = Value
        End Set
    End Property

    Property StartDate() As DateTime
        Get
            Return _startdate
        End Get
        Set(ByVal Value As DateTime)
            _startdate = Value
        End Set
    End Property

    Property ExpirationDate() As DateTime
        Get
            Return _expirationdate
        End Get
        Set(ByVal Value As DateTime)
            _expirationdate = Value
        End Set
    End Property


    Property ProdComp() As String
        Get
            Return _prodcomp
        End Get
        Set(ByVal Value As String)
            _prodcomp = Value
        End Set
    End Property

    Property PersonalInjury() As String
        Get
            Return _personalinjury
        End Get
        Set(ByVal Value As String)
            _personalinjury = Value
        End Set
    End Property

    Property EachOccur() As String
        Get
            Return _eachoccur
        End Get
        Set(ByVal Value As String)
            _eachoccur = Value
        End Set
    End Property

    Property Fire() As String
        Get
            Return _fire
        End Get
        Set(ByVal Value As String)
            _fire = Value
        End Set
    End Property

    Property Medical() As String
        Get
            Return _medical
        End Get
        Set(ByVal Value As String)
            _medical = Value
        End Set
    End Property

    Property Proffliability() As String
        Get
            Return _proffliability
        End Get
        Set(ByVal Value As String)
            _proffliability = Value
        End Set
    End Property

    Property GenLiability() As String
        Get
            Return _genliability
        End Get
        Set(ByVal Value As String)
            _genliability = Value
        End Set
    End Property

    Property GenAggregate() As String
        Get
            Return _genaggregate
        End Get
        Set(ByVal Value As String)
            _genaggregate = Value
        End Set
    End Property

    Property OnFile() As Boolean
        Get
            Return _onfile
        End Get
        Set(ByVal Value As Boolean)
            _onfile = Value
        End Set
    End Property

    Property Updated_By() As Integer
        Get
            Return _updated_by
        End Get
        Set(ByVal Value As Integer)
            _updated_by = Value
        End Set
    End Property

    Property Updated_Date() As DateTime
        Get
            Return _updated_date
        End Get
        Set(ByVal Value As DateTime)
            _updated_date = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Insurance controller; unlike the link controllers, it has no company or territory filter, only
''' member and key lookups.
''' </summary>
Public Class MembersInsuranceController
    Public Function GetMembersInsurances() As IEnumerable(Of MembersInsurance)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInsurance) = ctx.GetRepository(Of MembersInsurance)()

            Return rep.Get()
        End Using
    End Function

    ''' <summary>
    ''' One insurance record by key, or Nothing.
    ''' </summary>
    Public Function GetMembersInsurance(ByVal _memberInsuranceId As Integer) As MembersInsurance
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInsurance) = ctx.GetRepository(Of MembersInsurance)()

            Return rep.GetById(Of Integer)(_memberInsuranceId)
        End Using
    End Function

    ''' <summary>
    ''' All insurance records for one member, in no set order.
    ''' </summary>
    Public Function GetMembersInsurancesByMemberId(ByVal _memberId As Integer) As IEnumerable(Of MembersInsurance)

        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersInsurance)(CommandType.Text, "WHERE MemberID = @0", _memberId)
        End Using

    End Function

    ''' <summary>
    ''' Uses the repository's scoped Get, which filters on the Scope column. Because that column is
    ''' memberInsuranceID, passing 4 returns a sequence holding only record 4, or an empty sequence
    ''' when there is none.
    ''' </summary>
    Public Function GetMembersInsurancesByMemberInsuranceId(ByVal _memberInsuranceId As Integer) As IEnumerable(Of MembersInsurance)

        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInsurance) = ctx.GetRepository(Of MembersInsurance)()

            Return rep.Get(Of Integer)(_memberInsuranceId)
        End Using

    End Function

    ''' <summary>
    ''' Inserts t; MemberInsuranceID receives the generated key.
    ''' </summary>
    Public Sub CreateMembersInsurance(ByVal t As MembersInsurance)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInsurance) = ctx.GetRepository(Of MembersInsurance)()

            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' Delete by key: read the record, then pass the result to the object overload.
    ''' </summary>
    Public Sub DeleteMembersInsurance(ByVal t As Integer)
        Dim insurance = GetMembersInsurance(t)
        DeleteMembersInsurance(insurance)
    End Sub

    ''' <summary>
    ''' Removes the row keyed by t.MemberInsuranceID.
    ''' </summary>
    Public Sub DeleteMembersInsurance(ByVal t As MembersInsurance)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInsurance) = ctx.GetRepository(Of MembersInsurance)()

            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Full-row write by key; load, change and pass back, so unset properties do not overwrite
    ''' stored values.
    ''' </summary>
    Public Sub UpdateMembersInsurance(ByVal t As MembersInsurance)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInsurance) = ctx.GetRepository(Of MembersInsurance)()

            rep.Update(t)
        End Using
    End Sub
End Class

#End Region

#Region "Programs"
''' <summary>
''' Maps a program name attached to a member. Scope is MemberID, and the database assigns
''' memberProgramID on Insert.
''' </summary>
<TableName("CYTEREL_Members_Programs"), PrimaryKey("memberProgramID", AutoIncrement:=True), Cacheable("CYTEREL_MembersPrograms", System.Web.Caching.CacheItemPriority.Normal, 20), Scope("MemberID")> _
Public Class MembersPrograms
#Region "Private Members"

    Private _memberProgramID As Integer
    Private _memberID As Integer
    ''' <summary>
    ''' Free text, with no length or uniqueness check in this class.
    ''' </summary>
    Private _programName As String
    Private _updated_by As Integer
    Private _updated_date As DateTime

#End Region

#Region "Public Properties"
    Public Property MemberProgramID() As Integer
        Get
            Return _memberProgramID
        End Get
        Set(ByVal Value As Integer)
            _memberProgramID = Value
        End Set
    End Property

    Public Property MemberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal Value As Integer)
            _memberID = Value
        End Set
    End Property

    Public Property programName() As String
        Get
            Return _programName
        End Get
        Set(ByVal Value As String)
            _programName = Value
        End Set
    End Property

    Property Updated_By() As Integer
        Get
            Return _updated_by
        End Get
        Set(ByVal Value As Integer)
            _updated_by = Value
        End Set
    End Property

    Property Updated_Date() As DateTime
        Get
            Return _updated_date
        End Get
        Set(ByVal Value As DateTime)
            _updated_date = Value
        End Set
    End Property

#End Region

End Class
#End Region
