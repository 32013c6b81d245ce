' Maps franchise contracts keyed by company and wraps DAL2 repository calls to list, fetch,
' insert, update and delete them. The entity is a flat property bag: every field has a plain
' getter and setter, and no field is validated, derived or converted here. Fees and royalties are
' kept as free text, dates as non-nullable Date values, and two flags as Boolean. Each controller
' method opens its own DataContext and disposes it before returning, so calls share no state and
' need no particular order.
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web.Caching

''' <summary>
''' Maps one franchise contract row in CYTEREL_Members_Contracts. DAL2 reads these attributes.
''' The database generates the key, and repository reads are cached under "MembersContracts" at
''' normal priority for 20 minutes. CompanyID is the scope column that partitions scoped queries
''' and their cache entries.
''' </summary>
<TableName("CYTEREL_Members_Contracts")> _
<PrimaryKey("MemberContractID", AutoIncrement:=True)> _
<Cacheable("MembersContracts", CacheItemPriority.Normal, 20)> _
<Scope("CompanyID")> _
Public Class MembersContracts
    ''' <summary>
    ''' Database-generated key; Update and entity-based Delete reach a row only when this holds that
    ''' row's stored value.
    ''' </summary>
    Private _memberContractID As Integer
    ''' <summary>
    ''' Scope column: GetMembersContractssByCompanyId filters on it, and scoped repository reads and
    ''' their cache entries are partitioned by it.
    ''' </summary>
    Private _companyID As Integer
    Private _title As String
    ''' <summary>
    ''' Date is a value type, so this and every other Date field reads as Date.MinValue when never
    ''' set, not Nothing; an unset date cannot be told apart from that value.
    ''' </summary>
    Private _contractDate As Date
    ''' <summary>
    ''' Term is free text; no length or unit is parsed from it.
    ''' </summary>
    Private _term As String
    ''' <summary>
    ''' The sent and received dates that follow are independent values; nothing here checks that a
    ''' received date falls after its sent date.
    ''' </summary>
    Private _renewal As Date
    Private _renewalSentDate As Date
    Private _renewalReceivedDate As Date
    ''' <summary>
    ''' Royalties for the first three years are stored as text, so any arithmetic on them needs
    ''' parsing by the caller and can fail on non-numeric input.
    ''' </summary>
    Private _royalties1stYear As String
    Private _royalties2ndYear As String
    Private _royalties3rdYear As String
    ''' <summary>
    ''' Transfer, training, franchise and late fees are likewise text, not numbers.
    ''' </summary>
    Private _transferFee As String
    ''' <summary>
    ''' The allowance and its maximum are separate text values; nothing compares one against the
    ''' other.
    ''' </summary>
    Private _trainingallowance As String
    Private _trainingallowancemax As String
    Private _trainingFee As String
    ''' <summary>
    ''' Addendum text with its own sent and received dates, stored the same way as the renewal pair.
    ''' </summary>
    Private _addendum As String
    Private _addendumSentDate As Date
    Private _addendumReceivedDate As Date
    Private _notes As String
    Private _franchiseFee As String
    ''' <summary>
    ''' CorporateName and DateIncorporated are plain values with no link to CompanyID in this code.
    ''' </summary>
    Private _corporateName As String
    Private _dateIncorporated As Date
    Private _royaltyLateFee As String
    Private _servicesLateFee As String
    ''' <summary>
    ''' The flag and the date it was added are separate columns; setting one does not set the other.
    ''' </summary>
    Private _isCreditCardOnFile As Boolean
    Private _dateCreditCardAdded As Date
    ''' <summary>
    ''' Three fixed sent/cleared pairs for notices to cure; a fourth notice would need new fields,
    ''' columns and properties, and a cleared date of Date.MinValue cannot be told from one never
    ''' recorded.
    ''' </summary>
    Private _noticeToCureDateSent1 As Date
    Private _noticeToCureDateCleared1 As Date
    Private _noticeToCureDateSent2 As Date
    Private _noticeToCureDateCleared2 As Date
    Private _noticeToCureDateSent3 As Date
    Private _noticeToCureDateCleared3 As Date
    ''' <summary>
    ''' Guaranty flag with its sent and received dates; the flag is independent of the dates.
    ''' </summary>
    Private _guarnty_received As Boolean
    Private _guarnty_sentdate As Date
    Private _guarnty_receiveddate As Date
    ''' <summary>
    ''' Audit fields exposed as UpdatedBy and UpdatedDate; no controller method fills them, so
    ''' callers set them before Create or Update or they are written as zero and Date.MinValue.
    ''' </summary>
    Private _updated_by As Integer
    Private _updated_date As Date

    Public Property MemberContractID() As Integer
        Get
            Return _memberContractID
        End Get
        Set(value As Integer)
            _memberContractID = value
        End Set
    End Property
    Public Property CompanyID() As Integer
        Get
            Return _companyID
        End Get
        Set(value As Integer)
            _companyID = value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
        End Set
    End Property
    Public Property ContractDate() As Date
        Get
            Return _contractDate
        End Get
        Set(value As Date)
            _contractDate = value
        End Set
    End Property
    Public Property Term() As String
        Get
            Return _term
        End Get
        Set(value As String)
            _term = value
        End Set
    End Property
    Public Property Renewal() As Date
        Get
            Return _renewal
        End Get
        Set(value As Date)
            _renewal = value
        End Set
    End Property
    Public Property RenewalSentDate() As Date
        Get
            Return _renewalSentDate
        End Get
        Set(value As Date)
            _renewalSentDate = value
        End Set
    End Property
    Public Property RenewalReceivedDate() As Date
        Get
            Return _renewalReceivedDate
        End Get
        Set(value As Date)
            _renewalReceivedDate = value
        End Set
    End Property
    Public Property Royalties1stYear() As String
        Get
            Return _royalties1stYear
        End Get
        Set(value As String)
            _royalties1stYear = value
        End Set
    End Property
    Public Property Royalties2ndYear() As String
        Get
            Return _royalties2ndYear
        End Get
        Set(value As String)
            _royalties2ndYear = value
        End Set
    End Property
    Public Property Royalties3rdYear() As String
        Get
            Return _royalties3rdYear
        End Get
        Set(value As String)
            _royalties3rdYear = value
        End Set
    End Property
    Public Property TransferFee() As String
        Get
            Return _transferFee
        End Get
        Set(value As String)
            _transferFee = value
        End Set
    End Property
    Public Property TrainingAllowance() As String
        Get
            Return _trainingallowance
        End Get
        Set(value As String)
            _trainingallowance = value
        End Set
    End Property
    Public Property TrainingAllowanceMax() As String
        Get
            Return _trainingallowancemax
        End Get
        Set(value As String)
            _trainingallowancemax = value
        End Set
    End Property
    Public Property TrainingFee() As String
        Get
            Return _trainingFee
        End Get
        Set(value As String)
            _trainingFee = value
        End Set
    End Property
    Public Property FranchiseFee() As String
        Get
            Return _franchiseFee
        End Get
        Set(value As String)
            _franchiseFee = value
        End Set
    End Property
    Public Property Addendum() As String
        Get
            Return _addendum
        End Get
        Set(value As String)
            _addendum = value
        End Set
    End Property
    Public Property AddendumSentDate() As Date
        Get
            Return _addendumSentDate
        End Get
        Set(value As Date)
            _addendumSentDate = value
        End Set
    End Property
    Public Property AddendumReceivedDate() As Date
        Get
            Return _addendumReceivedDate
        End Get
        Set(value As Date)
            _addendumReceivedDate = value
        End Set
    End Property
    Public Property Notes() As String
        Get
            Return _notes
        End Get
        Set(value As String)
            _notes = value
        End Set
    End Property
    Public Property CorporateName() As String
        Get
            Return _corporateName
        End Get
        Set(value As String)
            _corporateName = value
        End Set
    End Property
    Public Property DateIncorporated() As Date
        Get
            Return _dateIncorporated
        End Get
        Set(value As Date)
            _dateIncorporated = value
        End Set
    End Property
    Public Property RoyaltyLateFee() As String
        Get
            Return _royaltyLateFee
        End Get
        Set(value As String)
            _royaltyLateFee = value
        End Set
    End Property
    Public Property ServicesLateFee() As String
        Get
            Return _servicesLateFee
        End Get
        Set(value As String)
            _servicesLateFee = value
        End Set
    End Property
    Public Property IsCreditCardOnFile() As Boolean
        Get
            Return _isCreditCardOnFile
        End Get
        Set(value As Boolean)
            _isCreditCardOnFile = value
        End Set
    End Property
    Public Property DateCreditCardAdded() As Date
        Get
            Return _dateCreditCardAdded
        End Get
        Set(value As Date)
            _dateCreditCardAdded = value
        End Set
    End Property
    Public Property NoticeToCureDateSent1() As Date
        Get
            Return _noticeToCureDateSent1
        End Get
        Set(value As Date)
            _noticeToCureDateSent1 = value
        End Set
    End Property
    Public Property NoticeToCureDateCleared1() As Date
        Get
            Return _noticeToCureDateCleared1
        End Get
        Set(value As Date)
            _noticeToCureDateCleared1 = value
        End Set
    End Property
    Public Property NoticeToCureDateSent2() As Date
        Get
            Return _noticeToCureDateSent2
        End Get
        Set(value As Date)
            _noticeToCureDateSent2 = value
        End Set
    End Property
    Public Property NoticeToCureDateCleared2() As Date
        Get
            Return _noticeToCureDateCleared2
        End Get
        Set(value As Date)
            _noticeToCureDateCleared2 = value
        End Set
    End Property
    Public Property NoticeToCureDateSent3() As Date
        Get
            Return _noticeToCureDateSent3
        End Get
        Set(value As Date)
            _noticeToCureDateSent3 = value
        End Set
    End Property
    Public Property NoticeToCureDateCleared3() As Date
        Get
            Return _noticeToCureDateCleared3
        End Get
        Set(value As Date)
            _noticeToCureDateCleared3 = value
        End Set
    End Property
    Public Property Guarnty_received() As Boolean
        Get
            Return _guarnty_received
        End Get
        Set(value As Boolean)
            _guarnty_received = value
        End Set
    End Property
    Public Property Guarnty_sentdate() As Date
        Get
            Return _guarnty_sentdate
        End Get
        Set(value As Date)
            _guarnty_sentdate = value
        End Set
    End Property
    Public Property Guarnty_receiveddate() As Date
        Get
            Return _guarnty_receiveddate
        End Get
        Set(value As Date)
            _guarnty_receiveddate = value
        End Set
    End Property
    Public Property UpdatedBy() As Integer
        Get
            Return _updated_by
        End Get
        Set(value As Integer)
            _updated_by = value
        End Set
    End Property
    Public Property UpdatedDate() As Date
        Get
            Return _updated_date
        End Get
        Set(value As Date)
            _updated_date = value
        End Set
    End Property

End Class

Public Class MembersContractsController
    ''' <summary>
    ''' Returns every contract row for all companies through the repository Get.
    ''' </summary>
    Public Function GetMembersContractss() As IEnumerable(Of MembersContracts)
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersContracts)().Get()
        End Using
    End Function
    ''' <summary>
    ''' Looks the contract up by its primary key; the argument is MemberContractID, not CompanyID.
    ''' </summary>
    Public Function GetMembersContracts(_MembersContractsId As Integer) As MembersContracts
        Using ctx = DataContext.Instance()
            Return ctx.GetRepository(Of MembersContracts)().GetById(Of Integer)(_MembersContractsId)
        End Using
    End Function
    Public Function GetMembersContractssByCompanyId(_companyId As Integer) As IEnumerable(Of MembersContracts)
        Using ctx = DataContext.Instance()
            Return ctx.ExecuteQuery(Of MembersContracts)(CommandType.Text, "WHERE CompanyID = @0", _companyId)
        End Using
    End Function
    ''' <summary>
    ''' Inserts the record; MemberContractID is generated by the database because the key is marked
    ''' AutoIncrement.
    ''' </summary>
    Public Sub CreateMembersContracts(t As MembersContracts)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersContracts)().Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' Removes the row whose MemberContractID matches the entity passed in.
    ''' </summary>
    Public Sub DeleteMembersContracts(t As MembersContracts)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersContracts)().Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Deletes by condition in one statement without loading the row first, so an ID that matches
    ''' nothing deletes nothing rather than handing an absent entity to Delete.
    ''' </summary>
    Public Sub DeleteMembersContracts(_memberContractId As Integer)
        Using ctx = DataContext.Instance()
            ctx.GetRepository(Of MembersContracts)().Delete("WHERE MemberContractID = @0", _memberContractId)
        End Using
    End Sub
    ''' <summary>
    ''' The record's MemberContractID picks the row. Update writes every mapped column, so unset
    ''' fields overwrite stored values with Nothing, False, zero or Date.MinValue.
    ''' </summary>
    Public Sub UpdateMembersContracts(t As MembersContracts)
        Using ctx = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersContracts)()
            rep.Update(t)
        End Using
    End Sub
End Class
