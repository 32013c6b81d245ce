' Holds marketing e-mail settings in a DAL2 record on CYTEREL_Marketingr and provides
' MarketingController to read and write it. A record carries two numbered sets of messages, NPI
' and GPI, plus two standalone e-mail fields. Every property is a plain wrapper over its field.
' The Scope attribute names the primary key itself, so a scoped read by marketingID selects at
' most the one row with that key. GetMarketingByMarketingID depends on this.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports System.Web

''' <summary>
''' Because the scope column is also the primary key, a scoped repository read amounts to a lookup
''' by key.
''' </summary>
<TableName("CYTEREL_Marketingr")>
<PrimaryKey("marketingID", AutoIncrement:=True)>
<Cacheable("Marketing", CacheItemPriority.Normal, 20)>
<Scope("marketingID")>
Public Class Marketing
#Region "Private Members"
    ''' <summary>
    ''' The database assigns this value on insert. It is also the scope value that
    ''' GetMarketingByMarketingID passes to the repository's scoped Get.
    ''' </summary>
    Private _marketingID As Integer
    ''' <summary>
    ''' CYTEREL and GPI each have four numbered messages, and each message is a subject paired with
    ''' a body. Add or remove both halves of a pair together.
    ''' </summary>
    Private _NPIfirstEmailSubject As String
    Private _NPIfirstEmail As String
    Private _NPIsecondEmailSubject As String
    Private _NPIsecondEmail As String
    Private _NPIthirdEmailSubject As String
    Private _NPIthirdEmail As String
    Private _NPIforthEmailSubject As String
    Private _NPIforthEmail As String
    ''' <summary>
    ''' The GPI set mirrors the NPI set above it, numbered first to forth in the same way. Code that
    ''' picks a message by number must therefore name the set as well as the number.
    ''' </summary>
    Private _GPIfirstEmailSubject As String
    Private _GPIfirstEmail As String
    Private _GPIsecondEmailSubject As String
    Private _GPIsecondEmail As String
    Private _GPIthirdEmailSubject As String
    Private _GPIthirdEmail As String
    Private _GPIforthEmailSubject As String
    Private _GPIforthEmail As String

    ''' <summary>
    ''' CYTERELEmail and GPIEmail sit outside the numbered subject and body pairs.
    ''' </summary>
    Private _CYTERELEmail As String
    Private _GPIEmail As String

#End Region

#Region "Properties"
    ''' <summary>
    ''' The key exposed for scoped reads and for Delete and Update, which find the row through it.
    ''' </summary>
    Public Property marketingID As Integer
        Get
            Return _marketingID
        End Get
        Set(value As Integer)
            _marketingID = value
        End Set
    End Property

    Public Property NPIfirstEmailSubject As String
        Get
            Return _NPIfirstEmailSubject
        End Get
        Set(value As String)
            _NPIfirstEmailSubject = value
        End Set
    End Property

    Public Property NPIfirstEmail As String
        Get
            Return _NPIfirstEmail
        End Get
        Set(value As String)
            _NPIfirstEmail = value
        End Set
    End Property
    Public Property NPIsecondEmailSubject As String
        Get
            Return _NPIsecondEmailSubject
        End Get
        Set(value As String)
            _NPIsecondEmailSubject = value
        End Set
    End Property

    Public Property NPIsecondEmail As String
        Get
            Return _NPIsecondEmail
        End Get
        Set(value As String)
            _NPIsecondEmail = value
        End Set
    End Property
    Public Property NPIthirdEmailSubject As String
        Get
            Return _NPIthirdEmailSubject
        End Get
        Set(value As String)
            _NPIthirdEmailSubject = value
        End Set
    End Property

    Public Property NPIthirdEmail As String
        Get
            Return _NPIthirdEmail
        End Get
        Set(value As String)
            _NPIthirdEmail = value
        End Set
    End Property
    Public Property NPIforthEmailSubject As String
        Get
            Return _NPIforthEmailSubject
        End Get
        Set(value As String)
            _NPIforthEmailSubject = value
        End Set
    End Property

    Public Property NPIforthEmail As String
        Get
            Return _NPIforthEmail
        End Get
        Set(value As String)
            _NPIforthEmail = value
        End Set
    End Property
    Public Property GPIfirstEmailSubject As String
        Get
            Return _GPIfirstEmailSubject
        End Get
        Set(value As String)
            _GPIfirstEmailSubject = value
        End Set
    End Property

    Public Property GPIfirstEmail As String
        Get
            Return _GPIfirstEmail
        End Get
        Set(value As String)
            _GPIfirstEmail = value
        End Set
    End Property
    Public Property GPIsecondEmailSubject As String
        Get
            Return _GPIsecondEmailSubject
        End Get
        Set(value As String)
            _GPIsecondEmailSubject = value
        End Set
    End Property

    Public Property GPIsecondEmail As String
        Get
            Return _GPIsecondEmail
        End Get
        Set(value As String)
            _GPIsecondEmail = value
        End Set
    End Property
    Public Property GPIthirdEmailSubject As String
        Get
            Return _GPIthirdEmailSubject
        End Get
        Set(value As String)
            _GPIthirdEmailSubject = value
        End Set
    End Property

    Public Property GPIthirdEmail As String
        Get
            Return _GPIthirdEmail
        End Get
        Set(value As String)
            _GPIthirdEmail = value
        End Set
    End Property
    Public Property GPIforthEmailSubject As String
        Get
            Return _GPIforthEmailSubject
        End Get
        Set(value As String)
            _GPIforthEmailSubject = value
        End Set
    End Property

    Public Property GPIforthEmail As String
        Get
            Return _GPIforthEmail
        End Get
        Set(value As String)
            _GPIforthEmail = value
        End Set
    End Property

    Public Property CYTERELEmail As String
        Get
            Return _CYTERELEmail
        End Get
        Set(value As String)
            _CYTERELEmail = value
        End Set
    End Property

    Public Property GPIEmail As String
        Get
            Return _GPIEmail
        End Get
        Set(value As String)
            _GPIEmail = value
        End Set
    End Property
#End Region
End Class

''' <summary>
''' Each method opens and disposes its own DataContext. The delete-by-ID method composes the lookup
''' and the delete in two contexts.
''' </summary>
Public Class MarketingController

    ''' <summary>
    ''' Reads every Marketing row, unfiltered and unordered.
    ''' </summary>
    Public Function GetMarketing() As IEnumerable(Of Marketing)
        Dim rtn As IEnumerable(Of Marketing)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Marketing) = ctx.GetRepository(Of Marketing)()
            rtn = rep.Get()
        End Using
        Return rtn
    End Function

    ''' <summary>
    ''' An alias that returns exactly what GetMarketing returns.
    ''' </summary>
    Public Function GetMarketingAll() As IEnumerable(Of Marketing)
        Return GetMarketing()
    End Function

    ''' <summary>
    ''' Get with an argument is the repository's scoped read. Since the scope column is marketingID,
    ''' passing 5 selects the rows whose marketingID is 5, which is at most one, and FirstOrDefault
    ''' turns that into the record or Nothing.
    ''' </summary>
    Public Function GetMarketingByMarketingID(ByVal _marketingId As Integer) As Marketing
        Dim rtn As IEnumerable(Of Marketing)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Marketing) = ctx.GetRepository(Of Marketing)()
            rtn = rep.Get(_marketingId)
        End Using
        Return rtn.FirstOrDefault()
    End Function
    Public Sub CreateMarketing(t As Marketing)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Marketing) = ctx.GetRepository(Of Marketing)()
            rep.Insert(t)
        End Using
    End Sub
    Public Sub DeleteMarketing(t As Marketing)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Marketing) = ctx.GetRepository(Of Marketing)()
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' No existence check is made. An unknown ID hands Nothing to DeleteMarketing.
    ''' </summary>
    Public Sub DeleteMarketingByMarketingID(ByVal _MarketingID As Integer)
        Dim t As Marketing = GetMarketingByMarketingID(_MarketingID)
        DeleteMarketing(t)
    End Sub

    ''' <summary>
    ''' Update writes all sixteen subject and body fields and both e-mail fields from t. An object
    ''' with only some fields filled therefore stores Nothing for the rest.
    ''' </summary>
    Public Sub UpdateMarketing(t As Marketing)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of Marketing) = ctx.GetRepository(Of Marketing)()
            rep.Update(t)
        End Using
    End Sub
End Class
