' Maps the CYTEREL_States lookup table to the States class and gives StatesController the reads
' and writes on it. Each controller method opens DataContext.Instance in a Using block and
' disposes it before returning. Work goes either through the DAL2 repository for States or through
' a WHERE-clause query. The query methods filter by country or abbreviation, and the repository
' methods handle ID lookup, listing, insert, update and delete.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Caching

Imports DotNetNuke
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Entities
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Data
Imports System.Collections.Generic
Imports DotNetNuke.Entities.Users
Imports System.Security.Cryptography
Imports System.Data.SqlClient
''' <summary>
''' A lookup row of CYTEREL_States, cached for 20 minutes under the key CYTERELStates, which differs
''' from the table name. The scope column is the primary key, so each cached scope list holds at
''' most one state.
''' </summary>
<TableName("CYTEREL_States")> _
<PrimaryKey("stateID", AutoIncrement:=True)> _
<Cacheable("CYTERELStates", CacheItemPriority.Normal, 20)> _
<Scope("stateID")> _
Public Class States
#Region "Private Members"
    ''' <summary>
    ''' Auto-increment primary key: Insert leaves it out of the column list and writes the new key
    ''' back onto the object, so after CreateStates the caller's instance holds the
    ''' database-assigned ID.
    ''' </summary>
    Private _stateID As Int32
    Private _abbr As String
    Private _name As String
    Private _country As String

#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"

    Public Property stateID() As Int32
        Get
            Return _stateID
        End Get
        Set(value As Int32)
            _stateID = Value
        End Set
    End Property
    Public Property abbr() As String
        Get
            Return _abbr
        End Get
        Set(value As String)
            _abbr = Value
        End Set
    End Property
    Public Property name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = Value
        End Set
    End Property
    Public Property country() As String
        Get
            Return _country
        End Get
        Set(value As String)
            _country = Value
        End Set
    End Property

#End Region

End Class

Public Class StatesController

    ''' <summary>
    ''' Returns all states, of every country, in one sequence.
    ''' </summary>
    Public Function GetStates() As IEnumerable(Of States)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of States) = ctx.GetRepository(Of States)()
            Return rep.Get()
        End Using
    End Function

    Public Function GetStatesByStatesID(ByVal _StateID As Integer) As States
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of States) = ctx.GetRepository(Of States)()
            ' Primary-key lookup through the repository; an unknown ID gives Nothing.
            Return rep.GetById(Of Integer)(_StateID)
        End Using
    End Function
    Public Function GetStatesByCountry(ByVal _country As String) As IEnumerable(Of States)
        Using ctx As IDataContext = DataContext.Instance
            ' @0 binds _country against the Country column. The query goes straight to the
            ' database rather than through the repository cache, and an unknown country gives an
            ' empty sequence.
            Return ctx.ExecuteQuery(Of States)(CommandType.Text, "WHERE Country = @0", _country)
        End Using
    End Function
    Public Function GetStatesByAbbr(ByVal _abbr As String) As States
        Using ctx As IDataContext = DataContext.Instance
            ' Only the first match is kept, so if two rows share an abbreviation, the one the
            ' database returns first wins. No match gives Nothing.
            Return ctx.ExecuteQuery(Of States)(CommandType.Text, "WHERE Abbr = @0", _abbr).FirstOrDefault()
        End Using
    End Function

    Public Sub CreateStates(ByVal t As States)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of States) = ctx.GetRepository(Of States)()
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteStates(ByVal t As States)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of States) = ctx.GetRepository(Of States)()
            rep.Delete(t)
        End Using
    End Sub
    Public Sub DeleteStatesByStatesID(ByVal _stateID As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of States) = ctx.GetRepository(Of States)()
            Dim t As States
            ' The lookup and the delete share one context, so Delete gets the mapped object read
            ' by primary key rather than an ID.
            t = rep.GetById(Of Integer)(_stateID)
            rep.Delete(t)
        End Using
    End Sub

    Public Sub UpdateStates(ByVal t As States)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of States) = ctx.GetRepository(Of States)()
            ' Update writes every mapped column from t, so a field left as Nothing on t is stored
            ' as NULL.
            rep.Update(t)
        End Using
    End Sub

End Class
