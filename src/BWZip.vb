Imports System
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data
Imports DotNetNuke.Services.Search.Internals

''' <summary>
''' Rows come from CYTEREL_members_bwzip and the database assigns bwZipID on insert. Scoped
''' repository reads filter by MemberID and are cached for 20 minutes per member.
''' </summary>
<TableName("CYTEREL_members_bwzip")> _
<PrimaryKey("bwZipID", AutoIncrement:=True)> _
<Cacheable("MembersBWZip", CacheItemPriority.[Default], 20)> _
<Scope("MemberID")> _
Public Class BWZip
  Public Property bwZipID() As Integer
     Get
        Return m_bwZipID
     End Get
     Set(value As Integer)
        m_bwZipID = value
     End Set
  End Property
  Private m_bwZipID As Integer
  Public Property memberID() As Integer
     Get
        Return m_memberID
     End Get
     Set(value As Integer)
        m_memberID = value
     End Set
  End Property
  Private m_memberID As Integer
  Public Property CompanyID() As Integer
     Get
        Return m_CompanyID
     End Get
     Set(value As Integer)
        m_CompanyID = value
     End Set
  End Property
  Private m_CompanyID As Integer
  Public Property zip() As String
     Get
        Return m_zip
     End Get
     Set(value As String)
        m_zip = value
     End Set
  End Property
  ''' <summary>
  ''' Text keeps leading zeros that an Integer would drop.
  ''' </summary>
  Private m_zip As String
End Class
