' Describes a note attached to a request packet (packetID), with a category, type, note text and
' the user and date of the last update. Reads and writes go through a DAL2 repository of this
' type.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Caching
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.Entities
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Common
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations

''' <summary>
''' Mapped to CYTEREL_RequestPacketNotes and cached for 20 minutes. The Scope attribute makes
''' Get(scopeValue) filter on requestpacketNoteID. No controller is declared here, so reads and
''' writes go through a repository directly.
''' </summary>
<TableName("CYTEREL_RequestPacketNotes"), PrimaryKey("requestpacketNoteID", AutoIncrement:=True)> _
<Cacheable("CYTERELRequestPacketNotes", CacheItemPriority.Normal, 20)> _
<Scope("requestpacketNoteID")> _
Public Class RequestPacketNotes
    ''' <summary>
    ''' This field has no declared type, so it holds an Object, and the Integer property converts on
    ''' each access. An unset value reads back as 0, which is also the value a new note carries
    ''' before the auto-increment key is assigned.
    ''' </summary>
    Private _requestpacketNoteID
    Public Property requestpacketNoteID() As Integer
        Get
            Return _requestpacketNoteID
        End Get
        Set(ByVal value As Integer)
            _requestpacketNoteID = value
        End Set
    End Property
    ''' <summary>
    ''' Notes for one packet share this value. Because the Scope is requestpacketNoteID, a scoped
    ''' Get returns a single note, not all the notes of a packet.
    ''' </summary>
    Private _packetID As Integer
    Public Property packetID() As Integer
        Get
            Return _packetID
        End Get
        Set(ByVal value As Integer)
            _packetID = value
        End Set
    End Property
    Private _category As String
    Public Property category() As String
        Get
            Return _category
        End Get
        Set(ByVal value As String)
            _category = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing in this class sets updatedDate or updatedBy, so whoever saves the note must fill
    ''' them.
    ''' </summary>
    Private _updateddate As Date
    Public Property updatedDate() As Date
        Get
            Return _updateddate
        End Get
        Set(ByVal value As Date)
            _updateddate = value
        End Set
    End Property
    Private _updatedby As Integer
    Public Property updatedBy() As Integer
        Get
            Return _updatedby
        End Get
        Set(ByVal value As Integer)
            _updatedby = value
        End Set
    End Property
    Private _type As String
    Public Property type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property
    Private _note As String
    Public Property note() As String
        Get
            Return _note
        End Get
        Set(ByVal value As String)
            _note = value
        End Set
    End Property
End Class
