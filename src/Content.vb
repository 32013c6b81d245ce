' Defines the single content record a module owns. It holds a current version (currentContent,
' currentTeaser) beside a new one (newContent, newTeaser), together with who submitted, updated
' and approved it and when. ContentController loads and saves it. The class has no logic: it never
' copies between the new and current fields and never changes needsApproval itself.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching
''' <summary>
''' Content for a module. ModuleID is the primary key, so each module has at most one row, and
''' Insert writes the ModuleID that the caller sets. DAL2 caches rows under "CYTEREL_Content" for 20 minutes and
''' scopes them by PortalID. Properties map to columns by name, so renaming one needs the same
''' change in CYTEREL_Content.
''' </summary>
<TableName("CYTEREL_Content")> _
<PrimaryKey("ModuleID", AutoIncrement:=False)> _
<Cacheable("CYTEREL_Content", CacheItemPriority.Normal, 20)> _
<Scope("PortalID")> _
Public Class Content
    ''' <summary>
    ''' Must be set before CreateContent because the key is not generated. A second Content with the
    ''' same ModuleID would repeat the key of the existing row.
    ''' </summary>
    Public Property ModuleID() As Integer
        Get
            Return _ModuleID
        End Get
        Set(ByVal value As Integer)
            _ModuleID = value
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(ByVal value As Integer)
            _PortalID = value
        End Set
    End Property
    Public Property currentContent() As String
        Get
            Return _currentContent
        End Get
        Set(ByVal value As String)
            _currentContent = value
        End Set
    End Property
    Public Property newContent() As String
        Get
            Return _newContent
        End Get
        Set(ByVal value As String)
            _newContent = value
        End Set
    End Property
    Public Property currentTeaser() As String
        Get
            Return _currentTeaser
        End Get
        Set(ByVal value As String)
            _currentTeaser = value
        End Set
    End Property
    Public Property newTeaser() As String
        Get
            Return _newTeaser
        End Get
        Set(ByVal value As String)
            _newTeaser = value
        End Set
    End Property

    ''' <summary>
    ''' GetContentsByNeedsApproval filters on this column. Nothing here sets it when newContent or
    ''' newTeaser changes.
    ''' </summary>
    Public Property needsApproval() As Boolean
        Get
            Return _needsapproval
        End Get
        Set(ByVal value As Boolean)
            _needsapproval = value
        End Set
    End Property
    Public Property notes() As String
        Get
            Return _notes
        End Get
        Set(ByVal value As String)
            _notes = value
        End Set
    End Property
    ''' <summary>
    ''' The three ID and date pairs differ in type. The IDs are plain Integers, 0 when unset, while
    ''' the dates are Nullable, so an unset date is Nothing rather than Date.MinValue.
    ''' </summary>
    Public Property submittedByID() As Integer
        Get
            Return _submittedByID
        End Get
        Set(ByVal value As Integer)
            _submittedByID = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here means no date was recorded. Test HasValue before reading Value, which throws
    ''' when the value is empty.
    ''' </summary>
    Public Property submittedByDate() As Nullable(Of Date)
        Get
            Return _submittedByDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _submittedByDate = value
        End Set
    End Property
    Public Property updatedByID() As Integer
        Get
            Return _updatedByID
        End Get
        Set(ByVal value As Integer)
            _updatedByID = value
        End Set
    End Property
    Public Property updatedByDate() As Nullable(Of Date)
        Get
            Return _updatedByDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _updatedByDate = value
        End Set
    End Property
    Public Property approvedByID() As Integer
        Get
            Return _approvedByID
        End Get
        Set(ByVal value As Integer)
            _approvedByID = value
        End Set
    End Property
    Public Property approvedByDate() As Nullable(Of Date)
        Get
            Return _approvedByDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _approvedByDate = value
        End Set
    End Property


#Region " Private Members "
    ''' <summary>
    ''' Backing fields. Mapping reads the properties, so the lowercase name _needsapproval has no
    ''' effect on the needsApproval column.
    ''' </summary>
    Private _ModuleID As Integer
    Private _PortalID As Integer
    Private _currentContent As String
    Private _newContent As String
    Private _currentTeaser As String
    Private _newTeaser As String
    Private _needsapproval As Boolean
    Private _notes As String
    Private _submittedByID As Integer
    Private _submittedByDate As Nullable(Of Date)
    Private _updatedByID As Integer
    Private _updatedByDate As Nullable(Of Date)
    Private _approvedByID As Integer
    Private _approvedByDate As Nullable(Of Date)
#End Region
End Class
