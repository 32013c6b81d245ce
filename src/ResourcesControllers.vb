' Maps four CYTEREL tables (resources, resource categories, newsletters and alerts) to classes
' carrying DotNetNuke DAL2 table, key, cache and scope attributes. Resources and categories also
' get controller classes that read and write them. Every controller method opens
' DataContext.Instance in its own Using block and disposes it before returning, so no state is
' shared between calls. Reads go through the typed repository, a WHERE-clause query or one stored
' procedure. The delete-by-key methods first read the row and then hand the whole object to the
' repository's Delete.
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
''' One row of CYTEREL_Resources. The repository caches rows per portalID for 20 minutes under the
''' CYTEREL_Resources key. Its Insert, Update and Delete clear that cache, so rows changed by other SQL
''' stay unseen by cached reads until the entry expires.
''' </summary>
<TableName("CYTEREL_Resources")> _
<PrimaryKey("resourceID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_Resources", CacheItemPriority.Normal, 20)> _
<Scope("portalID")> _
Public Class Resources
#Region "Private Members"
    ''' <summary>
    ''' Auto-increment primary key: Insert leaves it out of the column list and writes the new value
    ''' back onto the object, so after CreateResources the caller's instance holds the assigned ID.
    ''' </summary>
    Private _resourceID As Integer
    ''' <summary>
    ''' Scope column, so repository reads that take a scope value, and the cache entries behind
    ''' them, are split by this portal number.
    ''' </summary>
    Private _PortalID As Integer
    Private _ModuleID As Integer
    ''' <summary>
    ''' Links a resource to a ResourcesCategories row; the category filters in ResourcesController
    ''' match on this column.
    ''' </summary>
    Private _categoryID As Integer
    Private _Type As String
    Private _Content As String
    Private _FileName As String
    Private _Title As String
    Private _Description As String
    ''' <summary>
    ''' The added and updated audit columns are plain values; no method in ResourcesController sets
    ''' them, so they hold whatever the caller put on the object before Insert or Update.
    ''' </summary>
    Private _DateAdded As DateTime
    Private _AddedBy As Integer
    Private _DateUpdated As DateTime
    Private _UpdatedBy As Integer
    Private _dSource As String
    ''' <summary>
    ''' Both display flags are Boolean fields behind String properties; see displayCYTEREL for how
    ''' text converts.
    ''' </summary>
    Private _displayCYTEREL As Boolean
    Private _displayGPI As Boolean
#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Its name matches the PrimaryKey attribute, which ties this property to the key the
    ''' repository uses in GetById, Update and Delete.
    ''' </summary>
    Public Property resourceID() As Integer
        Get
            Return _resourceID
        End Get
        Set(value As Integer)
            _resourceID = Value
        End Set
    End Property
    Public Property ModuleID() As Integer
        Get
            Return _ModuleID
        End Get
        Set(value As Integer)
            _ModuleID = value
        End Set
    End Property
    Public Property categoryID() As Integer
        Get
            Return _categoryID
        End Get
        Set(value As Integer)
            _categoryID = value
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(value As Integer)
            _PortalID = value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(value As String)
            _Type = value
        End Set
    End Property
    Public Property Content() As String
        Get
            Return _Content
        End Get
        Set(value As String)
            _Content = value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
        End Set
    End Property

    Public Property DateUpdated() As DateTime
        Get
            Return _DateUpdated
        End Get
        Set(value As DateTime)
            _DateUpdated = value
        End Set
    End Property

    Public Property UpdatedBy() As Integer
        Get
            Return _UpdatedBy
        End Get
        Set(value As Integer)
            _UpdatedBy = value
        End Set
    End Property
    Public Property DateAdded() As DateTime
        Get
            Return _DateAdded
        End Get
        Set(value As DateTime)
            _DateAdded = value
        End Set
    End Property

    Public Property AddedBy() As Integer
        Get
            Return _AddedBy
        End Get
        Set(value As Integer)
            _AddedBy = value
        End Set
    End Property

    Public Property dSource() As String
        Get
            Return _dSource
        End Get
        Set(value As String)
            _dSource = value
        End Set
    End Property

    ''' <summary>
    ''' String view of a Boolean field, relying on VB's implicit conversions. The getter yields
    ''' "True" or "False". The setter accepts "True" or "False" in any letter case, or numeric text
    ''' where zero is False and any other number True, so "1" stores True and "0" stores False.
    ''' Other text throws InvalidCastException.
    ''' </summary>
    Public Property displayCYTEREL() As String
        Get
            Return _displayCYTEREL
        End Get
        Set(value As String)
            _displayCYTEREL = value
        End Set
    End Property

    ''' <summary>
    ''' Same String-to-Boolean rules as displayCYTEREL above.
    ''' </summary>
    Public Property displayGPI() As String
        Get
            Return _displayGPI
        End Get
        Set(value As String)
            _displayGPI = value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' One row of CYTEREL_ResourcesCategories, kept 20 minutes in the cache under CYTEREL_ResourcesCategories.
''' The scope column is the primary key itself, so each cached scope list holds at most one
''' category.
''' </summary>
<TableName("CYTEREL_ResourcesCategories")> _
<PrimaryKey("categoryID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_ResourcesCategories", CacheItemPriority.Normal, 20)> _
<Scope("categoryID")> _
Public Class ResourcesCategories
#Region "Private Members"
    Private _categoryID As Integer
    ''' <summary>
    ''' PortalID is a plain column here, not the scope, so per-portal category reads go through a
    ''' WHERE query rather than a scoped cache entry.
    ''' </summary>
    Private _PortalID As Integer
    Private _ModuleID As Integer
    ''' <summary>
    ''' Held as Integer but exposed as String through parentCategory.
    ''' </summary>
    Private _parentCategory As Integer
    Private _categoryName As String
    ''' <summary>
    ''' Held as DateTime but exposed as String through dSource.
    ''' </summary>
    Private _dSource As DateTime


#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"
    Public Property categoryID() As Integer
        Get
            Return _categoryID
        End Get
        Set(value As Integer)
            _categoryID = Value
        End Set
    End Property


    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(value As Integer)
            _PortalID = value
        End Set
    End Property

    Public Property ModuleID() As Integer
        Get
            Return _ModuleID
        End Get
        Set(value As Integer)
            _ModuleID = Value
        End Set
    End Property

    ''' <summary>
    ''' String view of an Integer field. The getter returns the number as decimal text, so 12 reads
    ''' as "12". The setter converts text back to Integer, so "12" stores 12, and non-numeric text
    ''' throws InvalidCastException.
    ''' </summary>
    Public Property parentCategory() As String
        Get
            Return _parentCategory
        End Get
        Set(value As String)
            _parentCategory = Value
        End Set
    End Property

    Public Property categoryName() As String
        Get
            Return _categoryName
        End Get
        Set(value As String)
            _categoryName = Value
        End Set
    End Property

    ''' <summary>
    ''' String view of a DateTime field. The getter formats the stored date as text, and the setter
    ''' parses text as a date, so text that does not parse as a date throws InvalidCastException.
    ''' </summary>
    Public Property dSource() As String
        Get
            Return _dSource
        End Get
        Set(value As String)
            _dSource = Value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' One row of CYTEREL_Newsletter, cached for 20 minutes under the CYTEREL_Newsletter key, with
''' scoped reads split by PortalID.
''' </summary>
<TableName("CYTEREL_Newsletter")> _
<PrimaryKey("newsLetterID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_Newsletter", CacheItemPriority.Normal, 20)> _
<Scope("PortalID")> _
Public Class Newsletter
#Region "Private Members"
    Private _newsLetterID As Integer
    Private _PortalID As Integer
    Private _ModuleID As Integer
    ''' <summary>
    ''' Integer field behind the Boolean isCYTEREL property.
    ''' </summary>
    Private _IsCYTEREL As Integer
    Private _newsLetterTitle As String
    Private _newsLetterDescription As String
    Private _newsLetterDate As Date
    Private _newsLetterContent As String
    ''' <summary>
    ''' Beside its main title, date and content, a newsletter holds four sections, A to D, each with
    ''' its own content, date and title.
    ''' </summary>
    Private _newsLetterAContent As String
    Private _newsLetterADate As Date
    Private _newsLetterATitle As String
    Private _newsLetterBContent As String
    Private _newsLetterBDate As Date
    Private _newsLetterBTitle As String
    Private _newsLetterCContent As String
    Private _newsLetterCDate As Date
    Private _newsLetterCTitle As String
    Private _newsLetterDContent As String
    Private _newsLetterDDate As Date
    Private _newsLetterDTitle As String
    ''' <summary>
    ''' Last-change audit columns; nothing in the class fills them, so the caller sets them before a
    ''' write.
    ''' </summary>
    Private _newsUpdatedDate As Date
    Private _newsUpdatedBy As Integer
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

#End Region

#Region "Public Properties"
    Public Property newsLetterID() As Integer
        Get
            Return _newsLetterID
        End Get
        Set(value As Integer)
            _newsLetterID = Value
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(value As Integer)
            _PortalID = Value
        End Set
    End Property
    Public Property ModuleID() As Integer
        Get
            Return _ModuleID
        End Get
        Set(value As Integer)
            _ModuleID = Value
        End Set
    End Property
    ''' <summary>
    ''' Boolean view of an Integer field. VB converts True to -1 and False to 0 on set, and the
    ''' getter turns 0 into False and any other value into True. A stored 1 therefore also reads as
    ''' True, but writing True back stores -1.
    ''' </summary>
    Public Property isCYTEREL() As Boolean
        Get
            Return _IsCYTEREL
        End Get
        Set(value As Boolean)
            _IsCYTEREL = value
        End Set
    End Property
    Public Property newsletterTitle() As String
        Get
            Return _newsLetterTitle
        End Get
        Set(value As String)
            _newsLetterTitle = value
        End Set
    End Property
    Public Property newsletterDescription() As String
        Get
            Return _newsLetterDescription
        End Get
        Set(value As String)
            _newsLetterDescription = Value
        End Set
    End Property
    Public Property newsletterDate() As Date
        Get
            Return _newsLetterDate
        End Get
        Set(value As Date)
            _newsLetterDate = Value
        End Set
    End Property
    Public Property newsletterContent() As String
        Get
            Return _newsLetterContent
        End Get
        Set(value As String)
            _newsLetterContent = Value
        End Set
    End Property
#Region "Section A"
    Public Property newsletterAContent() As String
        Get
            Return _newsLetterAContent
        End Get
        Set(value As String)
            _newsLetterAContent = Value
        End Set
    End Property
    Public Property newsLetterADate() As Date
        Get
            Return _newsLetterADate
        End Get
        Set(value As Date)
            _newsLetterADate = Value
        End Set
    End Property
    Public Property newsletterAtitle() As String
        Get
            Return _newsLetterATitle
        End Get
        Set(value As String)
            _newsLetterATitle = Value
        End Set
    End Property
#End Region
#Region "Section B"
    Public Property newsLetterBContent() As String
        Get
            Return _newsLetterBContent
        End Get
        Set(value As String)
            _newsLetterBContent = Value
        End Set
    End Property
    Public Property newsLetterBDate() As Date
        Get
            Return _newsLetterBDate
        End Get
        Set(value As Date)
            _newsLetterBDate = Value
        End Set
    End Property
    Public Property newsLetterBtitle() As String
        Get
            Return _newsLetterBTitle
        End Get
        Set(value As String)
            _newsLetterBTitle = Value
        End Set
    End Property
#End Region
#Region "Section C"
    Public Property newsLetterCContent() As String
        Get
            Return _newsLetterCContent
        End Get
        Set(value As String)
            _newsLetterCContent = Value
        End Set
    End Property
    Public Property newsLetterCDate() As Date
        Get
            Return _newsLetterCDate
        End Get
        Set(value As Date)
            _newsLetterCDate = Value
        End Set
    End Property
    Public Property newsLetterCtitle() As String
        Get
            Return _newsLetterCTitle
        End Get
        Set(value As String)
            _newsLetterCTitle = Value
        End Set
    End Property
#End Region
#Region "Section D"
    Public Property newsLetterDContent() As String
        Get
            Return _newsLetterDContent
        End Get
        Set(value As String)
            _newsLetterDContent = Value
        End Set
    End Property
    Public Property newsLetterDDate() As Date
        Get
            Return _newsLetterDDate
        End Get
        Set(value As Date)
            _newsLetterDDate = Value
        End Set
    End Property
    Public Property newsLetterDtitle() As String
        Get
            Return _newsLetterDTitle
        End Get
        Set(value As String)
            _newsLetterDTitle = Value
        End Set
    End Property
#End Region
    Public Property newsUpdatedDate() As Date
        Get
            Return _newsUpdatedDate
        End Get
        Set(value As Date)
            _newsUpdatedDate = Value
        End Set
    End Property
    Public Property newsUpdatedBy() As Integer
        Get
            Return _newsUpdatedBy
        End Get
        Set(value As Integer)
            _newsUpdatedBy = Value
        End Set
    End Property
#End Region


End Class

''' <summary>
''' One row of CYTEREL_Alerts, cached per portalID for 20 minutes under the CYTEREL_Alerts key.
''' </summary>
<TableName("CYTEREL_Alerts")> _
<PrimaryKey("alertID", AutoIncrement:=True)> _
<Cacheable("CYTEREL_Alerts", CacheItemPriority.Normal, 20)> _
<Scope("portalID")> _
Public Class Alerts
#Region "Private Members"
    Private _toName As String
    Private _fromName As String
    Private _alertID As Integer
    Private _PortalID As Integer
    Private _UserID As Integer
    Private _Archived As Boolean
    Private _ArchivedDate As Date
    Private _ArchivedBy As Integer
    ''' <summary>
    ''' Exposed as AlertDate, so the mapping uses the property name AlertDate, not the field name.
    ''' </summary>
    Private _Date As DateTime
    Private _Subject As String
    Private _Body As String
    Private _Type As String
    Private _SentDate As Date
    Private _SentBy As Integer

#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' IgnoreColumn keeps ToName and FromName out of the column mapping, so inserts and updates
    ''' never write them. Loaded rows leave them Nothing until code sets them, for example with
    ''' display names looked up from UserID and SentBy.
    ''' </summary>
    <IgnoreColumn()> _
    Public Property ToName() As String
        Get
            Return _toName
        End Get
        Set(value As String)
            _toName = value
        End Set
    End Property
    <IgnoreColumn()> _
    Public Property FromName() As String
        Get
            Return _fromName
        End Get
        Set(value As String)
            _fromName = value
        End Set
    End Property
    Public Property alertID() As Integer
        Get
            Return _alertID
        End Get
        Set(value As Integer)
            _alertID = value
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            Return _PortalID
        End Get
        Set(value As Integer)
            _PortalID = value
        End Set
    End Property
    Public Property UserID() As Integer
        Get
            Return _UserID
        End Get
        Set(value As Integer)
            _UserID = value
        End Set
    End Property
    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(value As Boolean)
            _Archived = value
        End Set
    End Property
    Public Property ArchivedBy() As Integer
        Get
            Return _ArchivedBy
        End Get
        Set(value As Integer)
            _ArchivedBy = value
        End Set
    End Property

    Public Property AlertDate() As DateTime
        Get
            Return _Date
        End Get
        Set(value As DateTime)
            _Date = value
        End Set
    End Property
    Public Property Subject() As String
        Get
            Return _Subject
        End Get
        Set(value As String)
            _Subject = value
        End Set
    End Property
    Public Property Body() As String
        Get
            Return _Body
        End Get
        Set(value As String)
            _Body = value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(value As String)
            _Type = value
        End Set
    End Property
    Public Property SentDate() As Date
        Get
            Return _SentDate
        End Get
        Set(value As Date)
            _SentDate = value
        End Set
    End Property
    Public Property SentBy() As Integer
        Get
            Return _SentBy
        End Get
        Set(value As Integer)
            _SentBy = value
        End Set
    End Property

#End Region

End Class



Public Class ResourcesController

    Public Function GetResourcesAll() As IEnumerable(Of Resources)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of Resources) = ctx.GetRepository(Of Resources)()
            ' No scope value is passed, so this returns resources from every portal rather than
            ' one portal's cached list.
            Return rep.Get()
        End Using
    End Function

    Public Function GetResources(ByVal _resourceId As Integer, ByVal portalId As Integer) As Resources
        Using ctx As IDataContext = DataContext.Instance
            ' Matches on ResourceID alone with a WHERE-clause query that reads the database
            ' directly, not the repository cache. The first row is returned, or Nothing when no
            ' row matches.
            Return ctx.ExecuteQuery(Of Resources)(CommandType.Text, "WHERE ResourceID = @0", _resourceId).FirstOrDefault()

        End Using
    End Function
    Public Function GetResourcesByPortalID(ByVal _portalId As Integer) As IEnumerable(Of Resources)
        Using ctx As IDataContext = DataContext.Instance
            ' Gives the same rows a scoped repository read for this portal would, but fetched from
            ' the database on every call rather than from the 20-minute cache.
            Return ctx.ExecuteQuery(Of Resources)(CommandType.Text, "WHERE PortalID = @0", _portalId)

        End Using
    End Function


    Public Function GetResourcesByResourcesID(ByVal _resourceId As Integer) As Resources
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of Resources) = ctx.GetRepository(Of Resources)()
            ' Primary-key lookup through the repository; an unknown ID gives Nothing.
            Return rep.GetById(Of Integer)(_resourceId)
        End Using
    End Function

    Public Function GetResourcesByCategoryID(ByVal _categoryId As Integer) As IEnumerable(Of Resources)
        Using ctx As IDataContext = DataContext.Instance
            ' @0 binds _categoryId; a category with no resources gives an empty sequence.
            Return ctx.ExecuteQuery(Of Resources)(CommandType.Text, "WHERE CategoryID = @0", _categoryId)
        End Using
    End Function
    Public Function GetResourcesByCategoryIDAndDisplayGPI(ByVal _categoryId As Integer, ByVal _displayGPI As Boolean) As IEnumerable(Of Resources)
        Using ctx As IDataContext = DataContext.Instance
            ' Positional parameters: @0 takes the category and @1 the Boolean flag, so passing
            ' False returns the category's rows whose DisplayGPI column is false.
            Return ctx.ExecuteQuery(Of Resources)(CommandType.Text, "WHERE CategoryID = @0 AND DisplayGPI = @1", _categoryId, _displayGPI)
        End Using
    End Function
    Public Function GetResourcesByCategoryIDAndDisplayCYTEREL(ByVal _categoryId As Integer, ByVal _displayCYTEREL As Boolean) As IEnumerable(Of Resources)
        Using ctx As IDataContext = DataContext.Instance
            ' Same shape as the DisplayGPI filter above, but matching on the DisplayCYTEREL
            ' column.
            Return ctx.ExecuteQuery(Of Resources)(CommandType.Text, "WHERE CategoryID = @0 AND DisplayCYTEREL = @1", _categoryId, _displayCYTEREL)
        End Using
    End Function
    ''' <summary>
    ''' The parameters are named, so each name must match a parameter of
    ''' _CYTEREL_Resources_GetCurrentResources. params(3) sets the upper bound, giving four slots, 0 to
    ''' 3. A Nothing argument leaves its SqlParameter without a value, and ADO.NET does not send it;
    ''' the procedure then needs a default for that parameter. The flags are passed as text, not
    ''' Boolean.
    ''' </summary>
    Public Function GetCurrentResources(ByVal _categoryID As Integer, ByVal _displayCYTEREL As String, ByVal _displayGPI As String, ByVal _searchText As String) As IEnumerable(Of Resources)
        Using ctx As IDataContext = DataContext.Instance
            Dim params(3) As Object
            params(0) = New System.Data.SqlClient.SqlParameter("@CategoryID", _categoryID)
            params(1) = New System.Data.SqlClient.SqlParameter("@DisplayCYTEREL", _displayCYTEREL)
            params(2) = New System.Data.SqlClient.SqlParameter("@DisplayGPT", _displayGPI)
            params(3) = New System.Data.SqlClient.SqlParameter("@SearchText", _searchText)
            ' The result set is mapped onto Resources by column name, so any procedure column
            ' without a matching property is dropped, and any property without a column keeps its
            ' default value.
            Return ctx.ExecuteQuery(Of Resources)(CommandType.StoredProcedure, "_CYTEREL_Resources_GetCurrentResources", params)
        End Using
    End Function
    Public Sub CreateResources(ByVal t As Resources)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of Resources) = ctx.GetRepository(Of Resources)()
            ' After Insert, t carries the new resourceID assigned by the database.
            rep.Insert(t)
        End Using
    End Sub

    Public Sub DeleteResources(ByVal t As Integer, ByVal portalId As Integer)
        ' The lookup and the delete each open and dispose their own context. Whatever GetResources
        ' returns, the row or Nothing, goes straight to the overload below.
        Dim Resources As Resources = GetResources(t, portalId)
        DeleteResources(Resources)
    End Sub

    Public Sub DeleteResources(ByVal t As Resources)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of Resources) = ctx.GetRepository(Of Resources)()
            ' Delete finds the row by t's resourceID and uses t's PortalID to pick the cache entry
            ' to clear.
            rep.Delete(t)

        End Using
    End Sub
    Public Sub DeleteResourcesByResourcesID(ByVal _resourcesID As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of Resources) = ctx.GetRepository(Of Resources)()
            Dim t As Resources
            ' Unlike the two-argument overload, the lookup and delete here share one context, and
            ' the row is read by primary key through the repository.
            t = rep.GetById(Of Integer)(_resourcesID)
            rep.Delete(t)
        End Using
    End Sub

    Public Sub UpdateResources(ByVal t As Resources)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of Resources) = ctx.GetRepository(Of Resources)()
            ' Update writes every mapped column from t, so a field left unset on t overwrites the
            ' stored value. For example, a Title left as Nothing is written as NULL.
            rep.Update(t)
        End Using
    End Sub

End Class
''' <summary>
''' Data access for CYTEREL_ResourcesCategories. Each method uses and disposes its own context, as in
''' ResourcesController.
''' </summary>
Public Class ResourcesCategoriesController

    Public Function GetResourcesCategoriesByCategoryID(ByVal _categoryId As Integer) As ResourcesCategories
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of ResourcesCategories) = ctx.GetRepository(Of ResourcesCategories)()
            ' Passing the ID as a scope value makes this a cached read, unlike
            ' GetResourcesCategories, which queries the database each time. FirstOrDefault returns
            ' Nothing when the ID is unknown.
            Return rep.Get(Of Integer )(_categoryId).FirstOrDefault()
        End Using
    End Function

    Public Sub CreateResourcesCategories(ByVal t As ResourcesCategories)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of ResourcesCategories) = ctx.GetRepository(Of ResourcesCategories)()
            ' After Insert, t carries the new categoryID assigned by the database.
            rep.Insert(t)
        End Using
    End Sub

    Public Function GetResourcesCategories(ByVal categoryId As Integer, ByVal portalId As Integer) As ResourcesCategories
        Using ctx As IDataContext = DataContext.Instance
            ' Both conditions must hold, so asking for category 5 with the wrong portal returns
            ' Nothing even though category 5 exists.
            Return ctx.ExecuteQuery(Of ResourcesCategories)(CommandType.Text, "WHERE categoryID = @0 AND PortalID = @1", categoryId, portalId).FirstOrDefault()

        End Using
    End Function

    Public Function GetResourcesCategoriesAll() As IEnumerable(Of ResourcesCategories)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of ResourcesCategories) = ctx.GetRepository(Of ResourcesCategories)()
            ' Returns categories from every portal in one sequence.
            Return rep.Get()
        End Using

    End Function

    Public Function GetResourcesCategoriesByParentCategory(ByVal _parentCategory As Integer) As IEnumerable(Of ResourcesCategories)
        Using ctx As IDataContext = DataContext.Instance
            ' Finds direct children only, one level down; a deeper tree needs a further call with
            ' each child's categoryID.
            Return ctx.ExecuteQuery(Of ResourcesCategories)(CommandType.Text, "WHERE parentCategory = @0", _parentCategory)
        End Using
    End Function

    Public Function GetResourcesCategoriesByPortalID(ByVal _portalId As Integer) As IEnumerable(Of ResourcesCategories)
        Using ctx As IDataContext = DataContext.Instance
            ' Reads the database on every call; PortalID is not this type's scope column, so no
            ' repository cache entry exists per portal.
            Return ctx.ExecuteQuery(Of ResourcesCategories)(CommandType.Text, "WHERE PortalID = @0", _portalId)
        End Using
    End Function

    Public Sub DeleteResourcesCategories(ByVal t As Integer, ByVal portalId As Integer)
        ' The lookup is limited to portalId, and its result, the row or Nothing, is passed
        ' unchanged to the overload below.
        Dim ResourcesCategories As ResourcesCategories = GetResourcesCategories(t, portalId)
        DeleteResourcesCategories(ResourcesCategories)
    End Sub

    Public Sub DeleteResourcesCategories(ByVal t As ResourcesCategories)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of ResourcesCategories) = ctx.GetRepository(Of ResourcesCategories)()
            ' Delete also drops the cached scope entry for this category's ID, so the next
            ' GetResourcesCategoriesByCategoryID call reloads from the table.
            rep.Delete(t)

        End Using
    End Sub
    Public Sub DeleteResourcesCategoriesByCategoryID(ByVal _categoryID As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of ResourcesCategories) = ctx.GetRepository(Of ResourcesCategories)()
            Dim t As ResourcesCategories
            ' The primary-key read and the delete run on the same context.
            t = rep.GetById(Of Integer)(_categoryID)
            rep.Delete(t)
        End Using
    End Sub

    Public Sub UpdateResourcesCategories(ByVal t As ResourcesCategories)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep As IRepository(Of ResourcesCategories) = ctx.GetRepository(Of ResourcesCategories)()
            ' Update writes every mapped column from t and clears the category's cached entry, so
            ' a following cached read by ID sees the new values.
            rep.Update(t)
        End Using
    End Sub


End Class
