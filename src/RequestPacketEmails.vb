' Stores request-packet email texts (subject, body and a title flag) together with who last
' updated them and when, in CYTEREL_RequestPacket_Emails. RequestPacketEmailsController wraps the
' DAL2 repository for reads, inserts, updates and deletes. Each method gets a context from
' DataContext.Instance and disposes it on return.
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
''' Mapped to CYTEREL_RequestPacket_Emails and cached for 20 minutes. The Scope attribute makes
''' Get(scopeValue) filter on requestpacketEmailID.
''' </summary>
<TableName("CYTEREL_RequestPacket_Emails"), PrimaryKey("requestpacketEmailID", AutoIncrement:=True)> _
<Cacheable("CYTERELRequestPacketEmails", CacheItemPriority.Normal, 20)> _
<Scope("requestpacketEmailID")> _
Public Class RequestPacketEmails
    Private _requestpacketEmailID As Integer
    Public Property requestpacketEmailID() As Integer
        Get
            Return _requestpacketEmailID
        End Get
        Set(ByVal value As Integer)
            _requestpacketEmailID = value
        End Set
    End Property

    Private _subject As String
    Public Property subject() As String
        Get
            Return _subject
        End Get
        Set(ByVal value As String)
            _subject = value
        End Set
    End Property

    ''' <summary>
    ''' The field is a String behind a Boolean property. The initial "False" converts to False on
    ''' read, and setting True stores "True", which reads back as True.
    ''' </summary>
    Private _title As String = "False"
    Public Property title() As Boolean
        Get
            Return _title
        End Get
        Set(ByVal value As Boolean)
            _title = value
        End Set
    End Property

    Private _body As String
    Public Property body() As String
        Get
            Return _body
        End Get
        Set(ByVal value As String)
            _body = value
        End Set
    End Property

    Private _updatedBy As Integer
    ''' <summary>
    ''' String property over an Integer field. Unset it reads "0", and setting "17" stores 17. A
    ''' non-numeric string throws InvalidCastException during the conversion.
    ''' </summary>
    Public Property UpdatedBy() As String
        Get
            Return _updatedBy
        End Get
        Set(ByVal value As String)
            _updatedBy = value
        End Set
    End Property

    Private _updatedDate As Date
    Public Property UpdatedDate() As Date
        Get
            Return _updatedDate
        End Get
        Set(ByVal value As Date)
            _updatedDate = value
        End Set
    End Property

End Class

Public Class RequestPacketEmailsController

    ''' <summary>
    ''' All rows through the repository's unscoped Get.
    ''' </summary>
    Public Function GetRequestPacketEmails() As IEnumerable(Of RequestPacketEmails)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            Return rep.Get()
        End Using
    End Function
    ''' <summary>
    ''' Primary-key lookup on requestpacketEmailID.
    ''' </summary>
    Public Function GetRequestPacketEmailsByEmailID(ByVal _requestpacketEmailID As Integer) As RequestPacketEmails
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            Return rep.GetById(Of Integer)(_requestpacketEmailID)
        End Using
    End Function
    ''' <summary>
    ''' Looks up the argument as the primary key requestpacketEmailID, so it returns the same row
    ''' GetRequestPacketEmailsByEmailID would for the same number.
    ''' </summary>
    Public Function GetRequestPacketEmailsBySourceContractID(ByVal _sourceContractID As Integer) As RequestPacketEmails
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            Return rep.GetById(Of Integer)(_sourceContractID)
        End Using
    End Function
    ''' <summary>
    ''' The Boolean is passed as the scope value, so the repository compares it against
    ''' requestpacketEmailID, the Scope column.
    ''' </summary>
    Public Function GetRequestPacketEmailsByDisplaySource(ByVal _DisplaySource As Boolean) As IEnumerable(Of RequestPacketEmails)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            Return rep.Get(Of Boolean)(_DisplaySource)
        End Using
    End Function
    Public Sub CreateRequestPacketEmails(ByVal t As RequestPacketEmails)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            rep.Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' Deletes the row matching t's primary key.
    ''' </summary>
    Public Sub DeleteRequestPacketEmails(ByVal t As RequestPacketEmails)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' Runs the DELETE with a WHERE clause and loads nothing first. An id that matches no row
    ''' deletes nothing.
    ''' </summary>
    Public Sub DeleteRequestPacketEmails(ByVal t As Integer)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            rep.Delete("WHERE requestpacketEmailID = @0", t)
        End Using
    End Sub
    ''' <summary>
    ''' Writes all mapped properties of t to the row keyed by requestpacketEmailID.
    ''' </summary>
    Public Sub UpdateRequestPacketEmails(ByVal t As RequestPacketEmails)
        Using ctx As IDataContext = DataContext.Instance
            Dim rep = ctx.GetRepository(Of RequestPacketEmails)()
            rep.Update(t)
        End Using
    End Sub

End Class
