' Stand-in for the CMS's data-annotation attributes: they only carry the mapping that Repository reads.

Namespace DotNetNuke.ComponentModel.DataAnnotations

    <AttributeUsage(AttributeTargets.Class)>
    Public Class TableNameAttribute
        Inherits Attribute
        Public Sub New(tableName As String)
            Me.TableName = tableName
        End Sub
        Public Property TableName As String
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class PrimaryKeyAttribute
        Inherits Attribute
        Public Sub New(columnName As String)
            Me.ColumnName = columnName
        End Sub
        Public Property ColumnName As String
        Public Property AutoIncrement As Boolean
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class ScopeAttribute
        Inherits Attribute
        Public Sub New(columnName As String)
            Me.ColumnName = columnName
        End Sub
        Public Property ColumnName As String
    End Class

    ''' <summary>Kept for the mapping's sake; the stand-in caches nothing.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class CacheableAttribute
        Inherits Attribute
        ''' <summary>
        ''' This constructor discards its three arguments. DotNetNuke's attribute keeps them as its
        ''' CacheKey, CachePriority and CacheTimeOut properties.
        ''' </summary>
        Public Sub New(cacheKey As String, priority As CacheItemPriority, timeOut As Integer)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public Class IgnoreColumnAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace DotNetNuke.Common.Utilities

    ''' <summary>The CMS's "no value" markers.</summary>
    Public Class Null
        Public Shared ReadOnly Property NullInteger As Integer = -1
        Public Shared ReadOnly Property NullString As String = ""
    End Class

End Namespace
