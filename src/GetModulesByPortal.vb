Imports System.Data
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports DotNetNuke.Framework
Imports System.Web

''' <summary>
''' Result shape for the _CYTEREL_content_GetModulesByPortal procedure. Returned columns are matched
''' to these properties by name.
''' </summary>
<TableName("ModulesByPortal")>
<PrimaryKey("ModuleID", AutoIncrement:=True)>
<Cacheable("ModulesByPortal", CacheItemPriority.Normal, 20)>
<Scope("ModuleID")>
Public Class GetModulesByPortal
#Region "Private Members"
    Private _ModuleID As Integer
    Private _ModuleDefID As String
    Private _ModuleTitle As Object
    Private _PortalID As String
#End Region

#Region "Properties"
    ''' <summary>
    ''' Key property named in the PrimaryKey attribute above; the Scope attribute also names it as
    ''' its key.
    ''' </summary>
    Public Property ModuleID As Integer
        Get
            Return _ModuleID
        End Get
        Set(value As Integer)
            _ModuleID = value
        End Set
    End Property
    Public Property ModuleDefID As Integer
        Get
            Return _ModuleDefID
        End Get
        Set(value As Integer)
            _ModuleDefID = value
        End Set
    End Property
    Public Property ModuleTitle As String
        Get
            Return _ModuleTitle
        End Get
        Set(value As String)
            _ModuleTitle = value
        End Set
    End Property
    Public Property PortalID As String
        Get
            Return _PortalID
        End Get
        Set(value As String)
            _PortalID = value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' Reads the module rows for one portal through the DotNetNuke data context.
''' </summary>
Public Class GetModulesByPortalController

    ''' <summary>
    ''' Returns one GetModulesByPortal per row that the stored procedure yields, filling each object
    ''' by matching column names to property names.
    ''' </summary>
    Public Function GetModulesByPortal(ByVal _portalID As Integer) As IEnumerable(Of GetModulesByPortal)
        Dim rtn As IEnumerable(Of GetModulesByPortal)

        ' The context is released at End Using, and rtn is handed back only after that.
        Using ctx As IDataContext = DataContext.Instance()
            ' The portal number is passed as the stored procedure's only parameter, @PortalID, so
            ' the procedure chooses which rows to return.
            rtn = ctx.ExecuteQuery(Of GetModulesByPortal)(CommandType.StoredProcedure, "_CYTEREL_content_GetModulesByPortal", New Data.SqlClient.SqlParameter("@PortalID", _portalID))
        End Using
        Return rtn

    End Function
End Class
