' Maps notes kept against a member and company onto a database table and provides a controller to
' create, read, update and delete them through the DotNetNuke data layer. Lookup by noteID and all
' writes go through the repository. Company filters, optionally narrowed by the alert flag, pass a
' WHERE clause to ExecuteQuery. Every database call opens and disposes its own data context.
Imports DotNetNuke.Data
Imports DotNetNuke.Common
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Web.Caching
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Collections
''' <summary>
''' Maps to the CYTEREL_members_notes table. noteID is an identity column, so Insert leaves its
''' value to the database. Repository reads are cached for 20 minutes under the
''' CYTEREL_members_notes key and are scoped by memberID.
''' </summary>
<TableName("CYTEREL_members_notes")>
<PrimaryKey("noteID", AutoIncrement:=True)>
<Cacheable("CYTEREL_members_notes", CacheItemPriority.Normal, 20)>
<Scope("memberID")>
Public Class MembersNotes

#Region "Private Members"
    ''' <summary>
    ''' Each property below maps to the column with the same name.
    ''' </summary>
    Private _noteID As Integer
    Private _memberID As Integer
    Private _CompanyID As Integer
    Private _note As String
    Private _IsNews As Boolean
    Private _IsAlert As Boolean
    Private _addedDate As Date
    Private _addedBy As Integer
#End Region

#Region "Properties"
    Public Property noteID As Integer
        Get
            Return _noteID
        End Get

        Set(value As Integer)
            _noteID = value
        End Set
    End Property
    Public Property memberID As Integer
        Get
            Return _memberID
        End Get

        Set(value As Integer)
            _memberID = value
        End Set
    End Property
    Public Property CompanyID As Integer
        Get
            Return _CompanyID
        End Get

        Set(value As Integer)
            _CompanyID = value
        End Set
    End Property
    Public Property note As String
        Get
            Return _note
        End Get

        Set(value As String)
            _note = value
        End Set
    End Property
    Public Property IsNews As Boolean
        Get
            Return _IsNews
        End Get

        Set(value As Boolean)
            _IsNews = value
        End Set
    End Property
    Public Property IsAlert As Boolean
        Get
            Return _IsAlert
        End Get

        Set(value As Boolean)
            _IsAlert = value
        End Set
    End Property
    ''' <summary>
    ''' An unset addedDate holds Date.MinValue, because a Date cannot be Nothing.
    ''' </summary>
    Public Property addedDate As Date
        Get
            Return _addedDate
        End Get

        Set(value As Date)
            _addedDate = value
        End Set
    End Property
    Public Property addedBy As Integer
        Get
            Return _addedBy
        End Get

        Set(value As Integer)
            _addedBy = value
        End Set
    End Property
#End Region
End Class


Public Class MembersNotesController

    Public Sub CreateMembersNotes(t As MembersNotes)
        Using ctx As IDataContext = DataContext.Instance()
            ' addedDate and addedBy are written exactly as the caller set them, since nothing here
            ' stamps them.
            ctx.GetRepository(Of MembersNotes)().Insert(t)
        End Using
    End Sub

    Public Function GetMembersNotesByNoteID(_noteId As Integer) As MembersNotes
        Using ctx As IDataContext = DataContext.Instance()
            ' Primary-key lookup that returns Nothing when no note has that noteID.
            Return ctx.GetRepository(Of MembersNotes).GetById(_noteId)
        End Using
    End Function

    Public Function GetMembersNotesByCompanyId(_companyId As Integer) As IEnumerable(Of MembersNotes)
        Using ctx As IDataContext = DataContext.Instance()
            ' The text starts at WHERE, so the data layer adds the SELECT for
            ' CYTEREL_members_notes. Notes are filtered by CompanyID here, not by the memberID
            ' scope.
            Return ctx.ExecuteQuery(Of MembersNotes)(CommandType.Text, "WHERE CompanyID = @0", _companyId)
        End Using
    End Function

    Public Function GetMembersNotesByCompanyIdIsAlert(_companyId As Integer, _isAlert As Boolean) As IEnumerable(Of MembersNotes)
        Using ctx As IDataContext = DataContext.Instance()
            ' _companyId binds to @0 and the alert flag to @1, so passing False returns the
            ' company's non-alert notes.
            Return ctx.ExecuteQuery(Of MembersNotes)(CommandType.Text, "WHERE CompanyID = @0 AND IsAlert = @1", _companyId, _isAlert)
        End Using
    End Function

    Public Sub DeleteMembersNotes(t As Integer)
        ' Deletes by noteID in two steps: the lookup and the delete run in separate contexts, one
        ' after the other.
        Dim objMembers As MembersNotes = GetMembersNotesByNoteID(t)
        DeleteMembersNotes(objMembers)
    End Sub

    ''' <summary>
    ''' This overload is chosen when the argument is a MembersNotes object, and the Integer overload
    ''' above is chosen for an ID. Overload resolution depends on the argument type.
    ''' </summary>
    Public Sub DeleteMembersNotes(t As MembersNotes)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of MembersNotes)().Delete(t)
        End Using
    End Sub

    Public Sub UpdateMembersNotes(t As MembersNotes)
        Using ctx As IDataContext = DataContext.Instance()
            ' Update writes all mapped columns, so fields left unset on t replace the stored
            ' values.
            ctx.GetRepository(Of MembersNotes)().Update(t)
        End Using
    End Sub

End Class
