' Maps the Users table for DAL2, with the class attributes naming the table, the auto-increment
' UserID key, the cache entry and the scope. Most properties simply wrap a private field, with two
' exceptions. AffiliateID exposes a String while storing an Integer, so VB converts on every get
' and set. LoweredEmail is read-only and lowercases its field each time it is read.
Imports System.Web.Caching
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports DotNetNuke.Data

<TableName("Users")>
<PrimaryKey("UserID", AutoIncrement:=True)>
<Cacheable("Users", CacheItemPriority.Normal, 20)>
<Scope("userID")>
Public Class Users
#Region "Private Members"
    Private _UserID As Integer
    Private _username As String
    Private _firstname As String
    Private _lastname As String
    Private _isSuperUser As Boolean
    ''' <summary>
    ''' The field is an Integer even though the AffiliateID property exposes a String. The
    ''' conversion happens in that property.
    ''' </summary>
    Private _affiliateID As Integer
    Private _email As String
    Private _displayName As String
    Private _updatePassword As Boolean
    Private _lastIPAddress As String
    Private _isDeleted As Boolean
    Private _createdByUserID As Integer
    Private _createdOnDate As DateTime
    Private _lastModifiedByUserID As Integer
    Private _lastModifiedOnDate As DateTime
    ''' <summary>
    ''' Guid is a value type, so an unset token is Guid.Empty rather than Nothing.
    ''' </summary>
    Private _passwordResetToken As Guid
    Private _passworResetExpiration As DateTime
    ''' <summary>
    ''' This field backs LoweredEmail, which has no setter.
    ''' </summary>
    Private _loweredEmail As String
#End Region

#Region "Properties"

    Public Property UserID As Integer
        Get
            Return _UserID
        End Get
        Set(value As Integer)
            _UserID = value
        End Set
    End Property
    Public Property Username As String
        Get
            Return _username
        End Get
        Set(value As String)
            _username = value
        End Set
    End Property


    Public Property Firstname As String
        Get
            Return _firstname
        End Get
        Set(value As String)
            _firstname = value
        End Set
    End Property
    Public Property Lastname As String
        Get
            Return _lastname
        End Get
        Set(value As String)
            _lastname = value
        End Set
    End Property

    Public Property IsSuperUser As Boolean
        Get
            Return _isSuperUser
        End Get
        Set(value As Boolean)
            _isSuperUser = value
        End Set
    End Property

    ''' <summary>
    ''' VB converts implicitly in both directions. The getter turns the Integer into its decimal
    ''' text. The setter parses the string, so "2.6" becomes 3 and non-numeric text raises
    ''' InvalidCastException.
    ''' </summary>
    Public Property AffiliateID As String
        Get
            Return _affiliateID
        End Get
        Set(value As String)
            _affiliateID = value
        End Set
    End Property


    Public Property Email As String
        Get
            Return _email
        End Get
        Set(value As String)
            _email = value
        End Set
    End Property

    Public Property DisplayName As String
        Get
            Return _displayName
        End Get
        Set(value As String)
            _displayName = value
        End Set
    End Property

    ''' <summary>
    ''' UpdatePassword and IsDeleted are plain flags here. Nothing in the class acts on them.
    ''' </summary>
    Public Property UpdatePassword As Boolean
        Get
            Return _updatePassword
        End Get
        Set(value As Boolean)
            _updatePassword = value
        End Set
    End Property

    Public Property LastIPAddress As String
        Get
            Return _lastIPAddress
        End Get
        Set(value As String)
            _lastIPAddress = value
        End Set
    End Property

    Public Property IsDeleted As Boolean
        Get
            Return _isDeleted
        End Get
        Set(value As Boolean)
            _isDeleted = value
        End Set
    End Property
    Public Property CreatedByUserID As Integer
        Get
            Return _createdByUserID
        End Get
        Set(value As Integer)
            _createdByUserID = value
        End Set
    End Property
    Public Property CreatedOnDate As DateTime
        Get
            Return _createdOnDate
        End Get
        Set(value As DateTime)
            _createdOnDate = value
        End Set
    End Property
    Public Property LastModifiedByUserID As Integer
        Get
            Return _lastModifiedByUserID
        End Get
        Set(value As Integer)
            _lastModifiedByUserID = value
        End Set
    End Property
    Public Property LastModifiedOnDate As DateTime
        Get
            Return _lastModifiedOnDate
        End Get
        Set(value As DateTime)
            _lastModifiedOnDate = value
        End Set
    End Property
    Public Property PasswordResetToken As Guid
        Get
            Return _passwordResetToken
        End Get
        Set(value As Guid)
            _passwordResetToken = value
        End Set
    End Property
    Public Property PasswordResetExpiration As DateTime
        Get
            Return _passworResetExpiration
        End Get
        Set(value As DateTime)
            _passworResetExpiration = value
        End Set
    End Property

    ''' <summary>
    ''' The value is computed on each read by calling ToLower on _loweredEmail, so a Nothing field
    ''' raises NullReferenceException. ToLower follows the current culture, so the result can vary
    ''' with the server's culture settings.
    ''' </summary>
    Public ReadOnly Property LoweredEmail As String
        Get
            Return _loweredEmail.ToLower()
        End Get
    End Property

#End Region

End Class
