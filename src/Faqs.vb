' Maps FAQ records, each holding question and answer text, an approval state and update stamps,
' onto a database table, and provides a controller that reads and writes them through the
' DotNetNuke data layer. Each database call opens its own data context from DataContext.Instance
' and disposes it when its Using block ends, so no connection is held between calls. Whole-table
' and by-ID reads go through the repository, where the class's caching and scope attributes apply.
' Filtered reads hand a bare WHERE clause to ExecuteQuery, and the portal copy runs a stored
' procedure. Deleting by ID chains a lookup and a delete, each in its own context.
Imports DotNetNuke.Data
Imports DotNetNuke.Common
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Web.Caching
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Collections
Imports System.Data.SqlClient
Imports DotNetNuke.Services.Search.Entities
''' <summary>
''' Maps to CYTEREL_Faqs, with faqID as an identity column that the database fills on insert.
''' Repository reads are cached for 20 minutes under the CYTEREL_Faqs key and are scoped by
''' PortalID.
''' </summary>
<TableName("CYTEREL_Faqs")>
<PrimaryKey("faqID", AutoIncrement:=True)>
<Cacheable("CYTEREL_Faqs", CacheItemPriority.Normal, 20)>
<Scope("PortalID")>
Public Class Faqs

#Region "Private Members"
    ''' <summary>
    ''' These are the backing fields for the properties below. The data layer maps each public
    ''' property to the column with the same name, so renaming a property changes the column it
    ''' reads and writes.
    ''' </summary>
    Private _faqID As Integer
    Private _moduleID As Integer
    Private _PortalID As Integer
    Private _isApproved As Boolean
    Private _Question As String
    Private _Answer As String
    Private _newQuestion As String
    Private _newAnswer As String
    Private _lastUpdatedBy As Integer
    Private _lastUpdatedDate As Date
    Private _lastApprovedBy As Integer
    Private _lastApprovedDate As Date
#End Region

#Region "Properties"
    ''' <summary>
    ''' This is the identity key named in the PrimaryKey attribute. On a new object it stays 0 until
    ''' Insert, and the data layer then sets it from the value the database generates.
    ''' </summary>
    Public Property faqID As Integer
        Get
            Return _faqID
        End Get

        Set(value As Integer)
            _faqID = value
        End Set
    End Property
    Public Property ModuleID As Integer
        Get
            Return _moduleID
        End Get

        Set(value As Integer)
            _moduleID = value
        End Set
    End Property
    Public Property PortalID As Integer
        Get
            Return _PortalID
        End Get

        Set(value As Integer)
            _PortalID = value
        End Set
    End Property
    Public Property isApproved As Integer
        Get
            Return _isApproved
        End Get

        Set(value As Integer)
            _isApproved = value
        End Set
    End Property
    Public Property Question As String
        Get
            Return _Question
        End Get

        Set(value As String)
            _Question = value
        End Set
    End Property
    Public Property Answer As String
        Get
            Return _Answer
        End Get

        Set(value As String)
            _Answer = value
        End Set
    End Property
    Public Property newQuestion As String
        Get
            Return _newQuestion
        End Get

        Set(value As String)
            _newQuestion = value
        End Set
    End Property
    Public Property newAnswer As String
        Get
            Return _newAnswer
        End Get

        Set(value As String)
            _newAnswer = value
        End Set
    End Property
    Public Property lastUpdatedBy As Integer
        Get
            Return _lastUpdatedBy
        End Get

        Set(value As Integer)
            _lastUpdatedBy = value
        End Set
    End Property
    ''' <summary>
    ''' Date is a value type, so an unset date holds Date.MinValue rather than Nothing.
    ''' </summary>
    Public Property lastUpdatedDate As Date
        Get
            Return _lastUpdatedDate
        End Get

        Set(value As Date)
            _lastUpdatedDate = value
        End Set
    End Property
    Public Property lastApprovedBy As Integer
        Get
            Return _lastApprovedBy
        End Get

        Set(value As Integer)
            _lastApprovedBy = value
        End Set
    End Property
    Public Property lastApprovedDate As Date
        Get
            Return _lastApprovedDate
        End Get

        Set(value As Date)
            _lastApprovedDate = value
        End Set
    End Property
#End Region
End Class


''' <summary>
''' This class has no fields, so every method works only from its arguments and the data context it
''' opens.
''' </summary>
Public Class FaqsController

    ''' <summary>
    ''' Full read through the repository, so the class's caching and scope attributes govern what
    ''' comes back.
    ''' </summary>
    Public Function GetFaqsAll() As IEnumerable(Of Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of Faqs)().Get()
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by faqID alone and returns Nothing when no row has that ID.
    ''' </summary>
    Public Function GetFaqsByFaqsID(_faqId As Integer) As Faqs
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of Faqs).GetById(_faqId)
        End Using
    End Function

    ''' <summary>
    ''' The two-type GetById overload also takes a scope value, so the faqID is matched only within
    ''' the given PortalID.
    ''' </summary>
    Public Function GetFaqs(faqId As Integer, portalId As Integer) As Faqs
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.GetRepository(Of Faqs)().GetById(Of Integer, Integer)(faqId, portalId)
        End Using
    End Function

    Public Function GetFaqsByPortal(_portalId As Integer) As IEnumerable(Of Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            ' The text starts at WHERE, so the data layer adds the SELECT for CYTEREL_Faqs.
            Return ctx.ExecuteQuery(Of Faqs)(CommandType.Text, "WHERE PortalID = @0", _portalId)
        End Using
    End Function
    Public Function GetFaqsByIsApproved(_isApproved As Boolean) As IEnumerable(Of Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of Faqs)(CommandType.Text, "WHERE isApproved = @0", _isApproved)
        End Using
    End Function
    Public Function GetFaqsByModuleIDAndIsApproved(_moduleId As Integer, _isApproved As Boolean) As IEnumerable(Of Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            Return ctx.ExecuteQuery(Of Faqs)(CommandType.Text, "WHERE moduleId = @0 AND isApproved = @1", _moduleId, _isApproved)
        End Using
    End Function
    Public Function GetFaqsBySentBy(_sentBy As Integer) As Faqs
        Using ctx As IDataContext = DataContext.Instance()
            ' FirstOrDefault keeps only the first matching row and yields Nothing when none match.
            Return ctx.ExecuteQuery(Of Faqs)(CommandType.Text, "WHERE sentBy = @0", _sentBy).FirstOrDefault()
        End Using
    End Function
    Public Sub CopyFaqs(_sourcePortal As Integer, _destinationPortalId As Integer)
        Using ctx As IDataContext = DataContext.Instance()
            ' Dim arrParams(1) sets an upper bound of 1, which gives two slots. Because it is an
            ' Object array, it is passed as the ParamArray itself, so each SqlParameter arrives as
            ' its own argument.
            Dim arrParams(1) As Object
            arrParams(0) = New SqlParameter("@SourcePortalID", _sourcePortal)
            arrParams(1) = New SqlParameter("@DestinationPortalID", _destinationPortalId)
            ' Any rows the procedure returns are mapped to Faqs and then dropped, since this Sub
            ' returns nothing.
            ctx.ExecuteQuery(Of Faqs)(CommandType.StoredProcedure, "_CYTEREL_faqs_CopyFaqs", arrParams)
        End Using
    End Sub
    Public Sub CreateFaqs(t As Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            ' The object is inserted as given. ModuleID, PortalID and the stamp columns are
            ' whatever the caller set, since nothing here fills them.
            ctx.GetRepository(Of Faqs)().Insert(t)
        End Using
    End Sub
    Public Sub DeleteFaqs(t As Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of Faqs)().Delete(t)
        End Using
    End Sub
    Public Sub DeleteFaqsByFaqsID(_FaqsID As Integer)
        ' Deletes by ID in two steps, each with its own context: fetch the row by faqID, then pass
        ' the fetched object, as returned, to DeleteFaqs.
        Dim objFaqs As Faqs = GetFaqsByFaqsID(_FaqsID)
        DeleteFaqs(objFaqs)
    End Sub
    Public Sub UpdateFaqs(t As Faqs)
        Using ctx As IDataContext = DataContext.Instance()
            ' Update writes every mapped column of t to the row with its faqID, so a partly filled
            ' object overwrites the other stored values with its defaults.
            ctx.GetRepository(Of Faqs)().Update(t)
        End Using
    End Sub

End Class
