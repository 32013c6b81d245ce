' Maps request packets, source contracts, sources and notes to DotNetNuke DAL2 entities, and gives
' each of them a controller for reads and writes. Each controller method opens its own contexts
' and disposes them before returning, so no context is shared across calls. The rows link by
' integer keys: a contract names a source by sourceID, notes are fetched and deleted by packetID,
' and packets are selected by a SourceID column in queries and procedures. Reads go through the
' repository (whole table, primary key or scope value), through ExecuteQuery with a WHERE
' fragment, or through stored procedures.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports DotNetNuke.Services.Search.Internals

''' <summary>
''' Maps to CYTEREL_RequestPacket with a database-generated packetID. Scoped repository reads
''' filter by PortalID and are cached for 20 minutes per portal. Inserts, updates and deletes
''' through the repository clear that cache, while ExecuteQuery reads bypass it.
''' </summary>
<TableName("CYTEREL_RequestPacket")> _
<PrimaryKey("packetID", AutoIncrement:=True)> _
<Cacheable("CYTERELRequestPacket", CacheItemPriority.[Default], 20)> _
<Scope("PortalID")> _
Public Class RequestPacket
       ''' <summary>
       ''' Value-type fields start at 0, False or DateTime.MinValue, so a packet inserted without
       ''' setting them stores those defaults.
       ''' </summary>
       Private _packetID, _ModuleID, _PortalID As Integer
       Private _firstname, _lastname, _name, _address, _city, _state, _county, _zip As String
       Private _email, _phone, _cell, _desiredlocation As String
       ''' <summary>
       ''' _howdidyouhear is stored as an Integer, even though the property that exposes it below is
       ''' typed String.
       ''' </summary>
       Private _howdidyouhear As Integer
       Private _howdidyouhearother, _comments As String
       ''' <summary>
       ''' _date backs the adate property; no property here is named date.
       ''' </summary>
       Private _date As Date
       Private _status As String
       Private _isCYTEREL As Boolean
       Private _notes, _shippingcosts As String
       Private _updateddate As Date
       Private _updatedby As Integer
       Private _packetSent As Boolean
       Private _optOut As Boolean
       ''' <summary>
       ''' Each of these follow-up dates stays at DateTime.MinValue until it is assigned or loaded.
       ''' </summary>
       Private _email1Sent As Date
       Private _email2Sent As Date
       Private _email3Sent As Date
       Private _email4Sent As Date
       Private _businessphone, _howcontact, _besttime As String
       Private _dob As Date
       ''' <summary>
       ''' These are kept as strings, including yearsatjob and annualincome, so this class does no
       ''' numeric parsing or range checking on them.
       ''' </summary>
       Private _maritalstatus, _firstchoice, _secondchoice, _whenstart, _fulltime, _currentduties, _yearsatjob, _annualincome, _joblastyears, _capital, _funding As String
       ''' <summary>
       ''' Four independent flags; nothing here makes them mutually exclusive, so any combination
       ''' can be stored.
       ''' </summary>
       Private _sbabankloan, _rollover, _savings, _homeequity As Boolean
       Private _otherloantype, _otherfundingsource As String
       ''' <summary>
       ''' Plain integers; this class enforces no range on them.
       ''' </summary>
       Private _publicrelations, _construction, _meetinggoals, _timemanagement As Integer
       Private _contactsoon As Boolean
       Private _questions As String
       Private _nextstepdate As Date

       ''' <summary>
       ''' The database assigns this key on insert, so it is left 0 for a new packet; Update and
       ''' Delete locate the row by it, so it must be set before either call.
       ''' </summary>
       Public Property packetID() As Integer
           Get
               Return Me._packetID
           End Get
           Set(ByVal Value As Integer)
               Me._packetID = Value
           End Set
       End Property

       ''' <summary>
       ''' ModuleID is stored but is not the scope; scoped reads group packets by PortalID, so
       ''' packets from different modules of one portal share a cache entry.
       ''' </summary>
       Public Property ModuleID() As Integer
           Get
               Return Me._ModuleID
           End Get
           Set(ByVal Value As Integer)
               Me._ModuleID = Value
           End Set
       End Property

       Public Property PortalID() As Integer
           Get
               Return Me._PortalID
           End Get
           Set(ByVal Value As Integer)
               Me._PortalID = Value
           End Set
       End Property

       Public Property firstname() As String
           Get
               Return Me._firstname
           End Get
           Set(ByVal value As String)
               Me._firstname = value
           End Set
       End Property
       Public Property lastname() As String
           Get
               Return Me._lastname
           End Get
           Set(ByVal value As String)
               Me._lastname = value
           End Set
       End Property
       ''' <summary>
       ''' name is a separate column from firstname and lastname, and nothing here keeps them in
       ''' step; the filtered-search procedure receives only this name value.
       ''' </summary>
       Public Property name() As String
           Get
               Return Me._name
           End Get
           Set(ByVal value As String)
               Me._name = value
           End Set
       End Property

       Public Property address() As String
           Get
               Return Me._address
           End Get
           Set(ByVal value As String)
               Me._address = value
           End Set
       End Property
       Public Property city() As String
           Get
               Return Me._city
           End Get
           Set(ByVal value As String)
               Me._city = value
           End Set
       End Property

       Public Property state() As String
           Get
               Return Me._state
           End Get
           Set(ByVal value As String)
               Me._state = value
           End Set
       End Property

       Public Property county() As String
           Get
               Return Me._county
           End Get
           Set(ByVal value As String)
               Me._county = value
           End Set
       End Property

       Public Property zip() As String
           Get
               Return Me._zip
           End Get
           Set(ByVal value As String)
               Me._zip = value
           End Set
       End Property

       Public Property email() As String
           Get
               Return Me._email
           End Get
           Set(ByVal value As String)
               Me._email = value
           End Set
       End Property

       Public Property phone() As String
           Get
               Return Me._phone
           End Get
           Set(ByVal value As String)
               Me._phone = value
           End Set
       End Property

       Public Property cell() As String
           Get
               Return Me._cell
           End Get
           Set(ByVal value As String)
               Me._cell = value
           End Set
       End Property

       Public Property desiredlocation() As String
           Get
               Return Me._desiredlocation
           End Get
           Set(ByVal value As String)
               Me._desiredlocation = value
           End Set
       End Property

       ''' <summary>
       ''' Visual Basic converts implicitly in both directions: assigning "3" stores 3 and reads
       ''' back as "3", non-numeric text raises InvalidCastException, and Nothing stores 0.
       ''' </summary>
       Public Property howdidyouhear() As String
           Get
               Return Me._howdidyouhear
           End Get
           Set(ByVal Value As String)
               Me._howdidyouhear = Value
           End Set
       End Property

       Public Property howdidyouhearother() As String
           Get
               Return Me._howdidyouhearother
           End Get
           Set(ByVal value As String)
               Me._howdidyouhearother = value
           End Set
       End Property

       Public Property comments() As String
           Get
               Return Me._comments
           End Get
           Set(ByVal value As String)
               Me._comments = value
           End Set
       End Property

       ''' <summary>
       ''' Backed by _date; the column is mapped from the property name adate.
       ''' </summary>
       Public Property adate() As DateTime
           Get
               Return Me._date
           End Get
           Set(ByVal value As DateTime)
               Me._date = value
           End Set
       End Property

       ''' <summary>
       ''' Free-form text; GetRequestPacketGetFiltered passes a status string to its stored
       ''' procedure to filter on.
       ''' </summary>
       Public Property status() As String
           Get
               Return Me._status
           End Get
           Set(ByVal value As String)
               Me._status = value
           End Set
       End Property

       Public Property isCYTEREL() As Boolean
           Get
               Return Me._isCYTEREL
           End Get
           Set(ByVal value As Boolean)
               Me._isCYTEREL = value
           End Set
       End Property

       Public Property notes() As String
           Get
               Return Me._notes
           End Get
           Set(ByVal value As String)
               Me._notes = value
           End Set
       End Property

       Public Property shippingcosts() As String
           Get
               Return Me._shippingcosts
           End Get
           Set(ByVal value As String)
               Me._shippingcosts = value
           End Set
       End Property

       ''' <summary>
       ''' updatedDate and updatedBy are plain columns; nothing in this file sets them when a packet
       ''' is updated.
       ''' </summary>
       Public Property updatedDate() As DateTime
           Get
               Return Me._updateddate
           End Get
           Set(ByVal value As DateTime)
               Me._updateddate = value
           End Set
       End Property

       Public Property updatedBy() As Integer
           Get
               Return Me._updatedby
           End Get
           Set(ByVal value As Integer)
               Me._updatedby = value
           End Set
       End Property

       Public Property packetSent() As Boolean
           Get
               Return Me._packetSent
           End Get
           Set(ByVal value As Boolean)
               Me._packetSent = value
           End Set
       End Property
       Public Property optOut() As Boolean
           Get
               Return Me._optOut
           End Get
           Set(ByVal value As Boolean)
               Me._optOut = value
           End Set
       End Property

       ''' <summary>
       ''' email1Sent through email4Sent are plain dates, and no method in this file writes them.
       ''' </summary>
       Public Property email1Sent() As DateTime
           Get
               Return Me._email1Sent
           End Get
           Set(ByVal value As DateTime)
               Me._email1Sent = value
           End Set
       End Property
       Public Property email2Sent() As DateTime
           Get
               Return Me._email2Sent
           End Get
           Set(ByVal value As DateTime)
               Me._email2Sent = value
           End Set
       End Property
       Public Property email3Sent() As DateTime
           Get
               Return Me._email3Sent
           End Get
           Set(ByVal value As DateTime)
               Me._email3Sent = value
           End Set
       End Property
       Public Property email4Sent() As DateTime
           Get
               Return Me._email4Sent
           End Get
           Set(ByVal value As DateTime)
               Me._email4Sent = value
           End Set
       End Property

       Public Property businessphone() As String
           Get
               Return Me._businessphone
           End Get
           Set(ByVal value As String)
               Me._businessphone = value
           End Set
       End Property
       Public Property howcontact() As String
           Get
               Return Me._howcontact
           End Get
           Set(ByVal value As String)
               Me._howcontact = value
           End Set
       End Property
       Public Property besttime() As String
           Get
               Return Me._besttime
           End Get
           Set(ByVal value As String)
               Me._besttime = value
           End Set
       End Property
       Public Property dob() As DateTime
           Get
               Return Me._dob
           End Get
           Set(ByVal value As DateTime)
               Me._dob = value
           End Set
       End Property

       Public Property maritalstatus() As String
           Get
               Return Me._maritalstatus
           End Get
           Set(ByVal value As String)
               Me._maritalstatus = value
           End Set
       End Property
       Public Property firstchoice() As String
           Get
               Return Me._firstchoice
           End Get
           Set(ByVal value As String)
               Me._firstchoice = value
           End Set
       End Property
       Public Property secondchoice() As String
           Get
               Return Me._secondchoice
           End Get
           Set(ByVal value As String)
               Me._secondchoice = value
           End Set
       End Property
       Public Property whenstart() As String
           Get
               Return Me._whenstart
           End Get
           Set(ByVal value As String)
               Me._whenstart = value
           End Set
       End Property
       Public Property fulltime() As String
           Get
               Return Me._fulltime
           End Get
           Set(ByVal value As String)
               Me._fulltime = value
           End Set
       End Property
       Public Property currentduties() As String
           Get
               Return Me._currentduties
           End Get
           Set(ByVal value As String)
               Me._currentduties = value
           End Set
       End Property
       Public Property yearsatjob() As String
           Get
               Return Me._yearsatjob
           End Get
           Set(ByVal value As String)
               Me._yearsatjob = value
           End Set
       End Property
       Public Property annualincome() As String
           Get
               Return Me._annualincome
           End Get
           Set(ByVal value As String)
               Me._annualincome = value
           End Set
       End Property
       Public Property joblastyears() As String
           Get
               Return Me._joblastyears
           End Get
           Set(ByVal value As String)
               Me._joblastyears = value
           End Set
       End Property
       Public Property capital() As String
           Get
               Return Me._capital
           End Get
           Set(ByVal value As String)
               Me._capital = value
           End Set
       End Property
       Public Property funding() As String
           Get
               Return Me._funding
           End Get
           Set(ByVal value As String)
               Me._funding = value
           End Set
       End Property
       Public Property sbabankloan() As Boolean
           Get
               Return Me._sbabankloan
           End Get
           Set(ByVal value As Boolean)
               Me._sbabankloan = value
           End Set
       End Property
       Public Property rollover() As Boolean
           Get
               Return Me._rollover
           End Get
           Set(ByVal value As Boolean)
               Me._rollover = value
           End Set
       End Property
       Public Property savings() As Boolean
           Get
               Return Me._savings
           End Get
           Set(ByVal value As Boolean)
               Me._savings = value
           End Set
       End Property
       Public Property homeequity() As Boolean
           Get
               Return Me._homeequity
           End Get
           Set(ByVal value As Boolean)
               Me._homeequity = value
           End Set
       End Property
       Public Property otherloantype() As String
           Get
               Return Me._otherloantype
           End Get
           Set(ByVal value As String)
               Me._otherloantype = value
           End Set
       End Property
       Public Property otherfundingsource() As String
           Get
               Return Me._otherfundingsource
           End Get
           Set(ByVal value As String)
               Me._otherfundingsource = value
           End Set
       End Property
       Public Property publicrelations() As Integer
           Get
               Return Me._publicrelations
           End Get
           Set(ByVal value As Integer)
               Me._publicrelations = value
           End Set
       End Property
       Public Property construction() As Integer
           Get
               Return Me._construction
           End Get
           Set(ByVal value As Integer)
               Me._construction = value
           End Set
       End Property
       Public Property meetinggoals() As Integer
           Get
               Return Me._meetinggoals
           End Get
           Set(ByVal value As Integer)
               Me._meetinggoals = value
           End Set
       End Property
       Public Property timemanagement() As Integer
           Get
               Return Me._timemanagement
           End Get
           Set(ByVal value As Integer)
               Me._timemanagement = value
           End Set
       End Property
       Public Property contactsoon() As Boolean
           Get
               Return Me._contactsoon
           End Get
           Set(ByVal value As Boolean)
               Me._contactsoon = value
           End Set
       End Property
       Public Property questions() As String
           Get
               Return Me._questions
           End Get
           Set(ByVal value As String)
               Me._questions = value
           End Set
       End Property
       Public Property nextstepdate() As DateTime
           Get
               Return Me._nextstepdate
           End Get
           Set(ByVal value As DateTime)
               Me._nextstepdate = value
           End Set
       End Property
   End Class
   ''' <summary>
   ''' Maps to CYTEREL_RequestPacket_Contracts. The scope column is the primary key itself, so a
   ''' scoped read and its 20-minute cache entry cover at most one contract.
   ''' </summary>
   <TableName("CYTEREL_RequestPacket_Contracts")> _
   <PrimaryKey("sourceContractID", AutoIncrement:=True)> _
<Cacheable("CYTERELRequestPacketContracts", CacheItemPriority.[Default], 20)> _
<Scope("sourceContractID")> _
Public Class RequestPacketContracts

	''' <summary>
	''' _sourceID links a contract to a RequestPacketSources row;
	''' GetRequestPacketContractsBySourceID and the display-source subquery both match on it.
	''' </summary>
	Private _sourceContractID, _sourceID As Integer
	Private _contractStart, _contractEnd As DateTime
       Private _contractType, _contractCost, _contractNotes As String

	Public Property sourceContractID() As Integer

		Get
			Return Me._sourceContractID
		End Get
		Set(ByVal Value As Integer)
			Me._sourceContractID = Value
		End Set
       End Property

       Public Property sourceID() As Integer

           Get
               Return Me._sourceID
           End Get
           Set(ByVal Value As Integer)
               Me._sourceID = Value
           End Set
       End Property

       ''' <summary>
       ''' contractStart and contractEnd are stored as given; nothing here checks that the start
       ''' comes before the end.
       ''' </summary>
       Public Property contractStart() As DateTime
           Get
               Return Me._contractStart
           End Get
           Set(ByVal Value As DateTime)
               Me._contractStart = Value
           End Set
       End Property

       Public Property contractEnd() As DateTime
           Get
               Return Me._contractEnd
           End Get
           Set(ByVal Value As DateTime)
               Me._contractEnd = Value
           End Set
       End Property

       Public Property contractType() As String
           Get
               Return Me._contractType
           End Get
           Set(ByVal Value As String)
               Me._contractType = Value
           End Set
       End Property
       ''' <summary>
       ''' The contract's cost, kept as text.
       ''' </summary>
       Public Property contractCost() As String
           Get
               Return Me._contractCost
           End Get
           Set(ByVal Value As String)
               Me._contractCost = Value
           End Set
       End Property
       Public Property contractNotes() As String
           Get
               Return Me._contractNotes
           End Get
           Set(ByVal Value As String)
               Me._contractNotes = Value
           End Set
       End Property
   End Class

   ''' <summary>
   ''' Reads and writes RequestPacketContracts rows; the single-contract lookup goes through the
   ''' scoped Get because the scope column is the key.
   ''' </summary>
   Public Class RequestPacketContractsController
       Public Function GetRequestPacketContracts() As IEnumerable(Of RequestPacketContracts)

           Dim _t As IEnumerable(Of RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               ' An unscoped Get returns every contract in the table.
               _t = ctx.GetRepository(Of RequestPacketContracts)().Get()
           End Using

           Return _t

       End Function
       Public Function GetRequestPacketContractsBySourceID(_sourceID As Integer) As IEnumerable(Of RequestPacketContracts)

           Dim _t As IEnumerable(Of RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               ' Runs as a WHERE fragment against the contracts table; a sourceID with no
               ' contracts yields an empty sequence, not Nothing.
               _t = ctx.ExecuteQuery(Of RequestPacketContracts)(CommandType.Text, "WHERE sourceID = @0", _sourceID)
           End Using
           Return _t

       End Function
       Public Function GetRequestPacketContractsBySourceContractID(_sourceContractID As Integer) As RequestPacketContracts
           Dim _t As IEnumerable(Of RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketContracts)()
               ' Get with a value passes it as the scope value; since the scope is
               ' sourceContractID, this returns zero or one row.
               _t = rep.Get(_sourceContractID)
           End Using
           ' FirstOrDefault turns the empty case into Nothing, so callers have to test for Nothing
           ' before reading properties.
           Return _t.FirstOrDefault()
       End Function

       Public Function GetRequestPacketContractsByDisplaySource(_DisplaySource As Boolean) As IEnumerable(Of RequestPacketContracts)

           Dim _t As IEnumerable(Of RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               ' Selects contracts whose source row has displaySource equal to the flag, so True
               ' returns only contracts of sources flagged for display; a contract whose sourceID
               ' has no source row matches neither True nor False.
               _t = ctx.ExecuteQuery(Of RequestPacketContracts)(CommandType.Text, "WHERE sourceID IN (SELECT sourceID FROM CYTEREL_RequestPacket_Sources WHERE displaySource = @0)", _DisplaySource)
           End Using

           Return _t
       End Function

       ''' <summary>
       ''' Insert fills in sourceContractID from the database; the source-based queries find the
       ''' contract only if its sourceID names an existing source.
       ''' </summary>
       Public Sub CreateRequestPacketContracts(t As RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketContracts)()
               rep.Insert(t)
           End Using
       End Sub

       ''' <summary>
       ''' Delete locates the row by t.sourceContractID.
       ''' </summary>
       Public Sub DeleteRequestPacketContracts(t As RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketContracts)()
               rep.Delete(t)
           End Using
       End Sub

       ''' <summary>
       ''' Update writes all mapped columns of t by its key, so t should be a fully loaded contract.
       ''' </summary>
       Public Sub UpdateRequestPacketContracts(t As RequestPacketContracts)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketContracts)()
               rep.Update(t)
           End Using
       End Sub
   End Class
   ''' <summary>
   ''' Works the same way as the contracts controller, over RequestPacketSources.
   ''' </summary>
   Public Class RequestPacketSourcesController

       Public Function GetRequestPacketSources() As IEnumerable(Of RequestPacketSources)

           Dim _t As IEnumerable(Of RequestPacketSources)
           Using ctx As IDataContext = DataContext.Instance()
               _t = ctx.GetRepository(Of RequestPacketSources)().Get()
           End Using

           Return _t

       End Function
       Public Function GetRequestPacketSourcesBySourceID(_sourceID As Integer) As RequestPacketSources

           Dim _t As IEnumerable(Of RequestPacketSources)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketSources)()
               ' The scope is sourceID, which is also the key, so this Get yields at most one
               ' source, and FirstOrDefault returns Nothing when the ID is unknown.
               _t = rep.Get(_sourceID)
           End Using
           Return _t.FirstOrDefault()

       End Function

       Public Function GetRequestPacketSourcesByDisplaySource(_displaySource As Boolean) As IEnumerable(Of RequestPacketSources)
           Dim _t As IEnumerable(Of RequestPacketSources)
           Using ctx As IDataContext = DataContext.Instance()
               ' Matches the DisplaySource bit directly, so False returns the sources with the
               ' flag unset, not all sources.
               _t = ctx.ExecuteQuery(Of RequestPacketSources)(CommandType.Text, "WHERE DisplaySource = @0", _displaySource)
           End Using

           Return _t
       End Function

       Public Sub CreateRequestPacketSources(t As RequestPacketSources)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketSources)()
               rep.Insert(t)
           End Using
       End Sub

       ''' <summary>
       ''' Delete removes only the source row through the repository; this method does not touch the
       ''' contracts or packets tied to it.
       ''' </summary>
       Public Sub DeleteRequestPacketSources(t As RequestPacketSources)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketSources)()
               rep.Delete(t)
           End Using
       End Sub

       Public Sub UpdateRequestPacketSources(t As RequestPacketSources)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketSources)()
               rep.Update(t)
           End Using
       End Sub
   End Class
   ''' <summary>
   ''' Controller for RequestPacketNotes; notes are grouped by packetID for listing and bulk
   ''' deletion.
   ''' </summary>
   Public Class RequestPacketNotesController
       Public Function GetRequestPacketNotes() As IEnumerable(Of RequestPacketNotes)

           Dim _t As IEnumerable(Of RequestPacketNotes)
           Using ctx As IDataContext = DataContext.Instance()
               _t = ctx.GetRepository(Of RequestPacketNotes)().Get()
           End Using

           Return _t

       End Function
       Public Function GetRequestPacketNotesByPacketID(_packetID As Integer) As IEnumerable(Of RequestPacketNotes)
           Dim _t As IEnumerable(Of RequestPacketNotes)
           Using ctx As IDataContext = DataContext.Instance()
               ' Matches on packetID with a WHERE fragment and returns every note of one packet,
               ' which may be none.
               _t = ctx.ExecuteQuery(Of RequestPacketNotes)(CommandType.Text, "WHERE packetID = @0", _packetID)
           End Using
           Return _t
       End Function
       Public Function GetRequestPacketNotesByRequestPacketNoteID(_RequestPacketNotesID As Integer) As IEnumerable(Of RequestPacketNotes)
           Dim _t As IEnumerable(Of RequestPacketNotes)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketNotes)()
               ' The repository's scoped Get matches the value against the column
               ' RequestPacketNotes is scoped on, and the result stays a sequence rather than a
               ' single note.
               _t = rep.Get(_RequestPacketNotesID)
           End Using
           Return _t
       End Function

       Public Sub CreateRequestPacketNotes(t As RequestPacketNotes)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketNotes)()
               rep.Insert(t)
           End Using
       End Sub

       Public Sub DeleteRequestPacketNotes(t As RequestPacketNotes)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketNotes)()
               rep.Delete(t)
           End Using
       End Sub

       Public Sub DeleteRequestPacketNotesByPacketID(_packetID As Integer)

           ' Deletes notes one at a time: the inner query opens its own context to list the
           ' packet's notes, and each note is removed through this context's repository. No
           ' transaction wraps the loop, so if one delete throws, the notes removed before it stay
           ' deleted and the rest remain.
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketNotes)()
               For Each objRequestPacketNotes As RequestPacketNotes In GetRequestPacketNotesByPacketID(_packetID)
                   rep.Delete(objRequestPacketNotes)
               Next
           End Using
       End Sub
       ''' <summary>
       ''' Update writes t by its key with all of its mapped columns.
       ''' </summary>
       Public Sub UpdateRequestPacketNotes(t As RequestPacketNotes)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacketNotes)()
               rep.Update(t)
           End Using
       End Sub
   End Class
   ''' <summary>
   ''' Maps to CYTEREL_RequestPacket_Sources. It is scoped on its own key, so a scoped read
   ''' returns at most one source, cached for 20 minutes.
   ''' </summary>
   <TableName("CYTEREL_RequestPacket_Sources")> _
       <PrimaryKey("sourceID", AutoIncrement:=True)> _
       <Cacheable("CYTERELRequestPacketSources", CacheItemPriority.[Default], 20)> _
       <Scope("sourceID")> _
       Public Class RequestPacketSources

       ''' <summary>
       ''' sourceID is both key and scope, and _displaySource is the flag both display-source
       ''' queries filter on.
       ''' </summary>
       Private _sourceID As Integer
       Private _sourceName As String
       Private _displaySource As Boolean
       Private _notes As String

       Public Property sourceID() As Integer

           Get
               Return Me._sourceID
           End Get
           Set(ByVal Value As Integer)
               Me._sourceID = Value
           End Set
       End Property
       Public Property sourceName() As String

           Get
               Return Me._sourceName
           End Get
           Set(ByVal Value As String)
               Me._sourceName = Value
           End Set
       End Property
       Public Property displaySource() As Boolean

           Get
               Return Me._displaySource
           End Get
           Set(ByVal Value As Boolean)
               Me._displaySource = Value
           End Set
       End Property
       Public Property notes() As String

           Get
               Return Me._notes
           End Get
           Set(ByVal Value As String)
               Me._notes = Value
           End Set
       End Property
   End Class
   ''' <summary>
   ''' Controller for RequestPacket: repository calls for whole-table, key and write access,
   ''' ExecuteQuery for column filters, and stored procedures for the email lists and filtered
   ''' searches.
   ''' </summary>
   Public Class RequestPacketController
       Public Function GetRequestPacket() As IEnumerable(Of RequestPacket)

           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               ' An unscoped Get returns every packet across all portals.
               _t = ctx.GetRepository(Of RequestPacket)().Get()
           End Using

           Return _t

       End Function
       Public Function GetRequestPacketByEmail(_eMail As String) As IEnumerable(Of RequestPacket)

           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               ' Exact match on Email; case sensitivity and trailing spaces follow the database's
               ' own comparison rules.
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.Text, "WHERE Email = @0", _eMail)
           End Using

           Return _t

       End Function
       Public Function GetRequestPacketByFirstNameLastName(_firstName As String, _LastName As String) As IEnumerable(Of RequestPacket)

           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               ' Both names have to match, so a packet matching only the first or only the last
               ' name is left out.
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.Text, "WHERE Firstname = @0 AND Lastname = @1", _firstName, _LastName)
           End Using

           Return _t

       End Function
       ''' <summary>
       ''' Each of the four email-list methods calls a parameterless stored procedure, so the
       ''' procedure alone decides which packets come back; the rows are mapped onto RequestPacket
       ''' by column name.
       ''' </summary>
       Public Function GetEmailList1() As IEnumerable(Of RequestPacket)
           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.StoredProcedure, "_CYTEREL_requestpacket_GetEmailList1")
           End Using
           Return _t
       End Function
       Public Function GetEmailList2() As IEnumerable(Of RequestPacket)
           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.StoredProcedure, "_CYTEREL_requestpacket_GetEmailList2")
           End Using
           Return _t
       End Function
       Public Function GetEmailList3() As IEnumerable(Of RequestPacket)
           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.StoredProcedure, "_CYTEREL_requestpacket_GetEmailList3")
           End Using
           Return _t
       End Function
       Public Function GetEmailList4() As IEnumerable(Of RequestPacket)
           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.StoredProcedure, "_CYTEREL_requestpacket_GetEmailList4")
           End Using
           Return _t
       End Function
       Public Function GetRequestPacketByPacketID(_PacketID As Integer) As RequestPacket
           Dim _t As RequestPacket
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacket)()
               ' GetById queries by packetID and returns Nothing when no row has that key.
               _t = rep.GetById(_PacketID)
           End Using
           Return _t
       End Function

       Public Function GetRequestPacketGetFiltered(_status As String, _state As String, _name As String, _city As String, _email As String) As IEnumerable(Of RequestPacket)

           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               ' Five named SqlParameter values go to the procedure; their names must match its
               ' parameter list, and the procedure decides how blank or missing values are
               ' treated.
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.StoredProcedure, "_CYTEREL_requestpacket_GetFiltered", New SqlClient.SqlParameter("@Status", _status), New SqlClient.SqlParameter("@State", _state), New SqlClient.SqlParameter("@Name", _name), New SqlClient.SqlParameter("@City", _city), New SqlClient.SqlParameter("@Email", _email))
           End Using
           Return _t

       End Function
       Public Function GetByFilter(_sourceID As Integer, _startDate As Date, _endDate As Date) As IEnumerable(Of RequestPacket)
           Dim _t As IEnumerable(Of RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               ' Passes a source ID and a date range to the procedure, which decides whether the
               ' bounds are inclusive, so a time part on _endDate can change which rows match.
               _t = ctx.ExecuteQuery(Of RequestPacket)(CommandType.StoredProcedure, "_CYTEREL_requestpacket_getByFilter", New SqlClient.SqlParameter("@SourceID", _sourceID), New SqlClient.SqlParameter("@StartDate", _startDate), New SqlClient.SqlParameter("@EndDate", _endDate))
           End Using
           Return _t
       End Function
       Public Sub CreateRequestPacket(t As RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacket)()
               ' Insert fills t.packetID with the generated key; every other field is written as
               ' it stands, unset defaults included.
               rep.Insert(t)
           End Using
       End Sub

       Public Sub DeleteRequestPacket(t As RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacket)()
               ' Delete removes only the packet row; this method does not touch the packet's
               ' notes, which DeleteRequestPacketNotesByPacketID removes.
               rep.Delete(t)
           End Using
       End Sub

       ''' <summary>
       ''' Removes packets one at a time through DeleteRequestPacket, so each deletion goes through
       ''' the repository rather than through one bulk statement.
       ''' </summary>
       Public Sub DeleteRequestPacketBySourceID(_sourceID As Integer)
           ' This context stays open while the query results are enumerated, and each packet is
           ' deleted in a context of its own; the Finally block disposes this one even if a delete
           ' throws.
           Dim ctx As IDataContext = DataContext.Instance()
           Try
               For Each _t As RequestPacket In ctx.ExecuteQuery(Of RequestPacket)(CommandType.Text, "WHERE SourceID = @0", _sourceID)
                   DeleteRequestPacket(_t)
               Next
           Finally
               If (ctx IsNot Nothing) Then
                   ctx.Dispose()
               End If
           End Try
       End Sub

       Public Sub UpdateRequestPacket(t As RequestPacket)
           Using ctx As IDataContext = DataContext.Instance()
               Dim rep = ctx.GetRepository(Of RequestPacket)()
               ' Update writes every mapped column keyed on packetID, so a packet that was loaded,
               ' edited and saved keeps its other values, while a newly constructed one overwrites
               ' them with defaults.
               rep.Update(t)
           End Using
       End Sub
   End Class
