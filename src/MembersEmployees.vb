' Stores employee records for members in the CYTEREL_MembersEmployees table and handles create,
' read, update and delete through DotNetNuke's DAL2. MembersEmployees is the row shape: plain
' properties over private fields. MembersEmployeesController holds no state. Every method asks
' DataContext.Instance for a context and disposes it in a Using block when the call returns, so
' nothing is held between calls. Whole-table and by-key reads go through the repository, while the
' by-employee and with-picture lookups run WHERE clauses on the context itself. Deletes can go by
' entity or by key number.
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
''' DAL2 maps this class to CYTEREL_MembersEmployees. Repository reads are cached for 20 minutes
''' under the CYTEREL_MembersEmployees key. The Scope attribute makes Get(scopeValue) filter on
''' MemberID and keeps a separate cache entry for each member.
''' </summary>
<TableName("CYTEREL_MembersEmployees"), PrimaryKey("memberEmployeeID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_MembersEmployees", CacheItemPriority.Normal, 20)> _
<Scope("MemberID")> _
Public Class MembersEmployees
    ''' <summary>
    ''' Auto-increment key, so it stays 0 on a new object passed to CreateMembersEmployees and the
    ''' database assigns the real value.
    ''' </summary>
    Private _memberEmployeeID As Integer
    Public Property memberEmployeeID() As Integer
        Get
            Return _memberEmployeeID
        End Get
        Set(ByVal value As Integer)
            _memberEmployeeID = value
        End Set
    End Property

    ''' <summary>
    ''' The Scope column: rows that share this value are read and cached together by the
    ''' repository's scoped Get.
    ''' </summary>
    Private _memberID As Integer
    Public Property memberID() As Integer
        Get
            Return _memberID
        End Get
        Set(ByVal value As Integer)
            _memberID = value
        End Set
    End Property

    Private _firstname As String
    Public Property firstname() As String
        Get
            Return _firstname
        End Get
        Set(ByVal value As String)
            _firstname = value
        End Set
    End Property

    Private _lastname As String
    Public Property lastname() As String
        Get
            Return _lastname
        End Get
        Set(ByVal value As String)
            _lastname = value
        End Set
    End Property

    ''' <summary>
    ''' This field has no declared type, so it holds an Object. The String property converts it on
    ''' each read, and an unset field reads back as Nothing.
    ''' </summary>
    Private _address
    Public Property address() As String
        Get
            Return _address
        End Get
        Set(ByVal value As String)
            _address = value
        End Set
    End Property

    Private _city As String
    Public Property city() As String
        Get
            Return _city
        End Get
        Set(ByVal value As String)
            _city = value
        End Set
    End Property

    Private _state As String
    Public Property state() As String
        Get
            Return _state
        End Get
        Set(ByVal value As String)
            _state = value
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

    Private _phone As String
    Public Property phone() As String
        Get
            Return _phone
        End Get
        Set(ByVal value As String)
            _phone = value
        End Set
    End Property

    Private _cell As String
    Public Property cell() As String
        Get
            Return _cell
        End Get
        Set(ByVal value As String)
            _cell = value
        End Set
    End Property

    Private _email As String
    Public Property email() As String
        Get
            Return _email
        End Get
        Set(ByVal value As String)
            _email = value
        End Set
    End Property

    Private _state_license As String
    Public Property statelicense() As String
        Get
            Return _state_license
        End Get
        Set(ByVal value As String)
            _state_license = value
        End Set
    End Property

    Private _noncompete_signed As Boolean
    Public Property noncompetesigned() As Boolean
        Get
            Return _noncompete_signed
        End Get
        Set(ByVal value As Boolean)
            _noncompete_signed = value
        End Set
    End Property

    ''' <summary>
    ''' A Date that is never set holds Date.MinValue (1 January 0001), and that is the value Insert
    ''' or Update sends for it.
    ''' </summary>
    Private _noncompete_date As Date
    Public Property noncompetedate() As Date
        Get
            Return _noncompete_date
        End Get
        Set(ByVal value As Date)
            _noncompete_date = value
        End Set
    End Property

    Private _imgURL As String
    Public Property imgURL() As String
        Get
            Return _imgURL
        End Get
        Set(ByVal value As String)
            _imgURL = value
        End Set
    End Property

    ''' <summary>
    ''' insuranceproof and insurance_proof both read and write _insurance_proof, so setting either
    ''' one changes the other. For example, setting insurance_proof = True makes insuranceproof
    ''' return True.
    ''' </summary>
    Private _insurance_proof As Boolean
    Public Property insuranceproof() As Boolean
        Get
            Return _insurance_proof
        End Get
        Set(ByVal value As Boolean)
            _insurance_proof = value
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

    Private _insurance_startdate As Date
    Public Property insurance_startdate() As Date
        Get
            Return _insurance_startdate
        End Get
        Set(ByVal value As Date)
            _insurance_startdate = value
        End Set
    End Property

    Private _insurance_expdate As Date
    Public Property insurance_expdate() As Date
        Get
            Return _insurance_expdate
        End Get
        Set(ByVal value As Date)
            _insurance_expdate = value
        End Set
    End Property

    Private _insurance_genliability As String
    Public Property insurance_genliability() As String
        Get
            Return _insurance_genliability
        End Get
        Set(ByVal value As String)
            _insurance_genliability = value
        End Set
    End Property

    Private _insurance_genaggregate As String
    Public Property insurance_genaggregate() As String
        Get
            Return _insurance_genaggregate
        End Get
        Set(ByVal value As String)
            _insurance_genaggregate = value
        End Set
    End Property

    Private _insurance_prodcomp As String
    Public Property insurance_prodcomp() As String
        Get
            Return _insurance_prodcomp
        End Get
        Set(ByVal value As String)
            _insurance_prodcomp = value
        End Set
    End Property

    Private _insurance_personalinjury As String
    Public Property insurance_personalinjury() As String
        Get
            Return _insurance_personalinjury
        End Get
        Set(ByVal value As String)
            _insurance_personalinjury = value
        End Set
    End Property

    Private _insurance_eachoccur As String
    Public Property insurance_eachoccur() As String
        Get
            Return _insurance_eachoccur
        End Get
        Set(ByVal value As String)
            _insurance_eachoccur = value
        End Set
    End Property

    Private _insurance_fire As String
    Public Property insurance_fire() As String
        Get
            Return _insurance_fire
        End Get
        Set(ByVal value As String)
            _insurance_fire = value
        End Set
    End Property

    Private _insurance_medical As String
    Public Property insurance_medical() As String
        Get
            Return _insurance_medical
        End Get
        Set(ByVal value As String)
            _insurance_medical = value
        End Set
    End Property

    Private _insurance_proffliability As String
    Public Property insurance_proffliability() As String
        Get
            Return _insurance_proffliability
        End Get
        Set(ByVal value As String)
            _insurance_proffliability = value
        End Set
    End Property

    Private _insurance_onfile As Boolean
    Public Property insurance_onfile() As Boolean
        Get
            Return _insurance_onfile
        End Get
        Set(ByVal value As Boolean)
            _insurance_onfile = value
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

    Private _certifications As String
    Public Property certifications() As String
        Get
            Return _certifications
        End Get
        Set(ByVal value As String)
            _certifications = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this file fills updatedby or updateddate, so callers must stamp them before
    ''' CreateMembersEmployees or UpdateMembersEmployees.
    ''' </summary>
    Private _upated_by As Integer
    Public Property updatedby() As Integer
        Get
            Return _upated_by
        End Get
        Set(ByVal value As Integer)
            _upated_by = value
        End Set
    End Property

    Private _updated_date As Date
    Public Property updateddate() As Date
        Get
            Return _updated_date
        End Get
        Set(ByVal value As Date)
            _updated_date = value
        End Set
    End Property

End Class

''' <summary>
''' Every method opens and disposes its own data context, so calls can be made in any order without
''' setup.
''' </summary>
Public Class MembersEmployeesController

    ''' <summary>
    ''' Returns every row through the repository's unscoped Get. The doubled "s" is what separates
    ''' this name from the single-row GetMembersEmployees.
    ''' </summary>
    Public Function GetMembersEmployeess() As IEnumerable(Of MembersEmployees)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of MembersEmployees)()
            Return rep.Get()
        End Using
    End Function

    ''' <summary>
    ''' Primary-key lookup through the repository. The argument is a memberEmployeeID, not a
    ''' memberID.
    ''' </summary>
    Public Function GetMembersEmployees(ByVal _memberEmployeeId As Integer) As MembersEmployees
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersEmployees)()
            Return rep.GetById(Of Integer)(_memberEmployeeId)
        End Using
    End Function

    ''' <summary>
    ''' Runs the WHERE clause on the context instead of the repository, so the repository's cached
    ''' Get is not used. The key match comes back as a sequence rather than a single object, unlike
    ''' GetMembersEmployees.
    ''' </summary>
    Public Function GetMembersEmployeesByMemberEmployeeID(ByVal _employeeId As Integer) As IEnumerable(Of MembersEmployees)
        Using ctx As IDataContext = DataContext.Instance
            Return ctx.ExecuteQuery(Of MembersEmployees)(CommandType.Text, "WHERE MemberEmployeeID = @0", _employeeId)
        End Using
    End Function
    ''' <summary>
    ''' T-SQL LEN returns NULL for a NULL value and ignores trailing spaces. So a row with imgURL
    ''' NULL, '' or '  ' is left out, while 'a.jpg' (LEN 5) is kept.
    ''' </summary>
    Public Function GetByMemberIDWithPics(ByVal _memberID As Integer) As IEnumerable(Of MembersEmployees)
        Using ctx As IDataContext = DataContext.Instance
            Return ctx.ExecuteQuery(Of MembersEmployees)(CommandType.Text, "WHERE MemberID = @0 AND len(imgURL)>0", _memberID)
        End Using
    End Function

    ''' <summary>
    ''' Inserts t as a new row. Its memberEmployeeID is not used as the key, because the column is
    ''' auto-increment.
    ''' </summary>
    Public Sub CreateMembersEmployees(ByVal t As MembersEmployees)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersEmployees)()
            rep.Insert(t)
        End Using
    End Sub

    ''' <summary>
    ''' The repository deletes the row matching t's primary key, so only memberEmployeeID has to be
    ''' correct on t.
    ''' </summary>
    Public Sub DeleteMembersEmployees(ByVal t As MembersEmployees)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersEmployees)()
            rep.Delete(t)
        End Using
    End Sub

    ''' <summary>
    ''' Runs the DELETE with a WHERE clause and loads nothing first. An id that matches no row
    ''' deletes nothing.
    ''' </summary>
    Public Sub DeleteMembersEmployees(ByVal _memberEmployeeID As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersEmployees)()
            rep.Delete("WHERE MemberEmployeeID = @0", _memberEmployeeID)
        End Using
    End Sub

    ''' <summary>
    ''' Update writes every mapped property of t to the row with t's key. Load the row first with
    ''' GetMembersEmployees so that fields you are not changing keep their stored values instead of
    ''' defaults.
    ''' </summary>
    Public Sub UpdateMembersEmployees(ByVal t As MembersEmployees)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of MembersEmployees)()
            rep.Update(t)
        End Using
    End Sub

End Class
