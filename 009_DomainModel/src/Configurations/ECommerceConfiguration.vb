Imports System
Imports System.Data
Imports Telbebex.Data
Imports System.Web

Namespace Configurations
''' <summary>
''' Holds the store-wide settings read from the StoreConfigurations table and shares them between
''' requests through the ASP.NET cache under the key "ECommerceConfiguration". The database
''' constructor copies from the cached instance when there is one. Otherwise it loads from the
''' database and caches itself. SaveConfiguration writes the values back and drops the cache entry,
''' so the next construction reads fresh data.
''' </summary>
Public Class ECommerceConfiguration
    Implements ICloneable

#Region "properties"
    Public Property PartnerID() As Integer
        Get
            Return _partnerID
        End Get
        Set(ByVal value As Integer)
            _partnerID = value
        End Set
    End Property

    Public Property ObjectID() As Integer
        Get
            Return _objectID
        End Get
        Set(ByVal value As Integer)
            _objectID = value
        End Set
    End Property

    Public Property OperatorID() As Integer
        Get
            Return _operatorID
        End Get
        Set(ByVal value As Integer)
            _operatorID = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns only the part before the first colon when the stored host still holds a
    ''' colon. That happens only when the setter received more than one colon and kept the value
    ''' whole.
    ''' </summary>
    Public Property SmtpHost() As String
        Get
            If (_smtpHost.Contains(":")) Then
                Return _smtpHost.Split(":")(0)
            Else
                Return _smtpHost
            End If
        End Get
        Set(ByVal value As String)
            ' A "host:port" value is split, so "mailhost:587" stores host "mailhost" and port 587.
            ' CShort throws if the part after the colon is not a number or is above 32767. A value
            ' with two or more colons is stored unchanged. A Nothing value throws on Contains.
            If (value.Contains(":")) Then
                Dim arr As String() = _
                    value.Split(":")
                If (arr.Length = 2) Then
                    _smtpPort = CShort(arr(1))
                    _smtpHost = _
                        arr(0)
                Else
                    _smtpHost = value
                End If
            Else
                _smtpHost = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' There is no setter, so the port changes only through the SmtpHost setter or by the
    ''' constructor writing _smtpPort directly. If the stored host still holds colons, the second
    ''' segment is parsed as the port instead of the field.
    ''' </summary>
    Public ReadOnly Property SmtpPort() As Short
        Get
            If _smtpHost.Contains(":") Then
                Return CShort(_smtpHost.Split(":")(1))
            Else
                Return _smtpPort
            End If
        End Get
    End Property
    Public Property SmtpUser() As String
        Get
            Return _smtpUser
        End Get
        Set(ByVal value As String)
            _smtpUser = value
        End Set
    End Property

    Public Property SmtpPassword() As String
        Get
            Return _smtpPassword
        End Get
        Set(ByVal value As String)
            _smtpPassword = value
        End Set
    End Property

    Public Property SmtpSender() As String
        Get
            Return _smtpSender
        End Get
        Set(ByVal value As String)
            _smtpSender = value
        End Set
    End Property

    Public Property SmtpSubject() As String
        Get
            Return _smtpSubject
        End Get
        Set(ByVal value As String)
            _smtpSubject = value
        End Set
    End Property

    Public Property MailsList() As String
        Get
            Return _mailsList
        End Get
        Set(ByVal value As String)
            _mailsList = value
        End Set
    End Property

    Public Property PageTheme() As String
        Get
            Return _pageTheme
        End Get
        Set(ByVal value As String)
            _pageTheme = value
        End Set
    End Property

    Public Property PriceGroup() As Short
        Get
            Return _priceGroup
        End Get
        Set(ByVal value As Short)
            _priceGroup = value
        End Set
    End Property

    Public Property DeliveryNote() As String
        Get
            Return _deliveryNote
        End Get
        Set(ByVal value As String)
            _deliveryNote = value
        End Set
    End Property

    Public Property Currency() As String
        Get
            Return _currency
        End Get
        Set(ByVal value As String)
            _currency = value
        End Set
    End Property

    Public Property DefaultGroupID() As Integer
        Get
            Return _defaultGroupID
        End Get
        Set(ByVal value As Integer)
            _defaultGroupID = value
        End Set
    End Property

    Public Property KIN() As String
        Get
            Return _KIN
        End Get
        Set(ByVal value As String)
            _KIN = value
        End Set
    End Property


    Public Property PageTitle() As String
        Get
            Return _pageTitle
        End Get
        Set(ByVal value As String)
            _pageTitle = value
        End Set
    End Property

    Public Property SeoKeywords() As String
        Get
            Return _seoKeywords
        End Get
        Set(ByVal value As String)
            _seoKeywords = value
        End Set
    End Property

    Public Property SeoDescription() As String
        Get
            Return _seoDescription
        End Get
        Set(ByVal value As String)
            _seoDescription = value
        End Set
    End Property
    Public Property PageSize() As Integer
        Get
            Return _pageSize
        End Get
        Set(ByVal value As Integer)
            _pageSize = value
        End Set
    End Property

    Public Property Columns() As String
        Get
            Return _columns
        End Get
        Set(ByVal value As String)
            _columns = value
        End Set
    End Property
#End Region

#Region "constructors"
    ''' <summary>
    ''' Creates an empty instance of type Configuration
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates an instance of type Configuration
    ''' </summary>
    Public Sub New(ByVal db As Database)
        ' HttpContext.Current must be available, so this constructor only works inside a web
        ' request.
        Dim cachedConfiguration As ECommerceConfiguration = TryCast(System.Web.HttpContext.Current.Cache("ECommerceConfiguration"), ECommerceConfiguration)
        If cachedConfiguration IsNot Nothing Then
            ' Clone is a MemberwiseClone, so the values are a shallow copy of the cached
            ' instance's fields.
            With CType(cachedConfiguration.Clone(), ECommerceConfiguration)

                ' The cached SmtpHost getter already strips any port, so this assignment leaves
                ' _smtpPort alone. The next line copies the port explicitly.
                SmtpHost = .SmtpHost
                ' The field is written directly because SmtpPort is read-only.
                _smtpPort = .SmtpPort
                SmtpUser = .SmtpUser
                SmtpPassword = .SmtpPassword
                SmtpSender = .SmtpSender
                SmtpSubject = .SmtpSubject
                MailsList = .MailsList
                PageTheme = .PageTheme
                PriceGroup = .PriceGroup
                DeliveryNote = .DeliveryNote
                PartnerID = .PartnerID
                ObjectID = .ObjectID
                OperatorID = .OperatorID
                Currency = .Currency
                DefaultGroupID = .DefaultGroupID
                KIN = .KIN
                PageTitle = .PageTitle
                SeoKeywords = .SeoKeywords
                SeoDescription = .SeoDescription
                PageSize = .PageSize
                Columns = .Columns
            End With
        Else
            ' On a cache miss the instance loads itself and then caches itself, so the cache holds
            ' a reference to this very object. Later changes to it are seen by every later copy.
            Load(db)
            SaveState()
        End If
    End Sub
#End Region

#Region "methods"


    ''' <summary>
    ''' Save state in http context
    ''' </summary>
    Public Sub SaveState()
        ' Insert is called without an expiration or dependency, so the entry stays until
        ' SaveConfiguration removes it or the cache evicts it.
        HttpContext.Current.Cache.Insert("ECommerceConfiguration", Me)
    End Sub
    ''' <summary>
    ''' Initialization of Configuration instance
    ''' </summary>
    Public Sub Load(ByVal db As Database)
        ' Only the first row of the result is read. An empty result throws the initialization
        ' exception below.
        Dim ds As DataSet _
            = db.ExecuteDataset("SELECT * FROM StoreConfigurations")
        If (ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0) Then
            ' DBNull.ToString gives an empty string. The text columns therefore tolerate NULL, but
            ' CShort or CInt on the numeric columns throws when they are NULL.
            SmtpHost = ds.Tables(0).Rows(0).Item("SmtpHost").ToString()
            SmtpUser = ds.Tables(0).Rows(0).Item("SmtpUser").ToString()
            SmtpPassword = ds.Tables(0).Rows(0).Item("SmtpPassword").ToString()
            SmtpSender = ds.Tables(0).Rows(0).Item("smtpSender").ToString()
            SmtpSubject = ds.Tables(0).Rows(0).Item("smtpSubject").ToString()
            MailsList = ds.Tables(0).Rows(0).Item("mailsList").ToString()
            PageTheme = ds.Tables(0).Rows(0).Item("pageTheme").ToString()
            PriceGroup = CShort(ds.Tables(0).Rows(0).Item("priceGroup").ToString())
            DeliveryNote = ds.Tables(0).Rows(0).Item("deliveryNote").ToString()
            PartnerID = CInt(ds.Tables(0).Rows(0).Item("partnerID").ToString())
            ObjectID = CInt(ds.Tables(0).Rows(0).Item("objectID").ToString())
            OperatorID = CInt(ds.Tables(0).Rows(0).Item("operatorID").ToString())
            Currency = ds.Tables(0).Rows(0).Item("currency").ToString()
            DefaultGroupID = CInt(ds.Tables(0).Rows(0).Item("defaultGroupID").ToString())
            KIN = ds.Tables(0).Rows(0).Item("KIN").ToString()
            PageTitle = ds.Tables(0).Rows(0).Item("pageTitle").ToString()
            SeoKeywords = ds.Tables(0).Rows(0).Item("seoKeywords").ToString()
            SeoDescription = ds.Tables(0).Rows(0).Item("seoDescription").ToString()
            PageSize = CInt(ds.Tables(0).Rows(0).Item("pageSize").ToString())
            ' The Columns value is the list returned by the grid-view web service.
            Columns = ds.Tables(0).Rows(0).Item("Columns").ToString()
        Else
            ' Raised when StoreConfigurations has no table or no rows, so a database construction
            ' never yields an unloaded instance.
            Throw New ECommerceProExceptions.EcommerceProConfigurationInitializationException()
        End If
    End Sub

    ''' <summary>
    ''' The method saves the current state of ECommerceConfiguration instance
    ''' into ECommercePro database config table.
    ''' </summary>
    Public Function SaveConfiguration(ByVal db As Database) As Boolean
        Dim saveSuccessful As Boolean = True
        ' The ? placeholders are positional, so the argument order in ExecuteNonQuery must match
        ' the SET order exactly. Only the row with ID 1 is updated.
        Dim sql As String = _
            "UPDATE StoreConfigurations " & _
            "SET SmtpHost = ?, " & _
            "SmtpUser = ?, " & _
            "SmtpPassword = ?, " & _
            "smtpSender = ?, " & _
            "smtpSubject = ?, " & _
            "mailsList = ?, " & _
            "pageTheme = ?, " & _
            "priceGroup = ?, " & _
            "deliveryNote = ?, " & _
            "partnerID = ?, " & _
            "objectID = ?, " & _
            "operatorID = ?, " & _
            "currency = ?, " & _
            "defaultGroupID = ?, " & _
            "KIN = ?, " & _
            "pageTitle = ?, " & _
            "seoKeywords = ?, " & _
            "seoDescription = ?, " & _
            "pageSize = ?," & _
            "Columns = ? " & _
            "WHERE ID = 1"
        Try
            ' The host and port are recombined, so host "mailhost" with port 25 is stored as
            ' "mailhost:25". The next Load splits it back through the SmtpHost setter.
            db.ExecuteNonQuery(sql, _
                                SmtpHost & ":" & CInt(SmtpPort), _
                                SmtpUser, _
                                SmtpPassword, _
                                SmtpSender, _
                                SmtpSubject, _
                                MailsList, _
                                PageTheme, _
                                PriceGroup, _
                                DeliveryNote, _
                                PartnerID, _
                                ObjectID, _
                                OperatorID, _
                                Currency, _
                                DefaultGroupID, _
                                KIN, _
                                PageTitle, _
                                SeoKeywords, _
                                SeoDescription, _
                                PageSize, _
                Columns)
        Catch ex As System.Data.SqlClient.SqlException
            ' Only SqlException is caught here. Any other exception propagates and skips the cache
            ' removal below.
            saveSuccessful = False
            ErrorReport.LogErrorEx(ex, "ECommerceConfiguration:SaveConfiguration")
        End Try
        ' Removing the entry forces the next database construction to reload from the database.
        ' This happens whether or not the update succeeded.
        HttpContext.Current.Cache.Remove("ECommerceConfiguration")
        Return saveSuccessful
    End Function

#End Region

    ''' <summary>
    ''' This is a shallow copy, used by the constructor so it reads from a separate object rather
    ''' than the cached one.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#Region "private variables"
    ''' <summary>
    ''' These integers default to 0 until Load or the cache copy sets them.
    ''' </summary>
    Private _partnerID, _objectID, _operatorID As Integer
    ''' <summary>
    ''' Starting as an empty string lets the SmtpHost getter call Contains on a freshly constructed
    ''' instance.
    ''' </summary>
    Private _smtpHost As String = ""
    ''' <summary>
    ''' The port defaults to 25 when the host value carries no port.
    ''' </summary>
    Private _smtpPort As Short = 25
    Private _smtpUser As String = ""
    Private _smtpPassword As String = ""
    Private _smtpSender As String = ""
    Private _smtpSubject As String = ""
    Private _mailsList As String = ""
    Private _pageTheme As String = ""
    Private _priceGroup As Short
    Private _deliveryNote As String = ""
    Private _currency As String = ""
    Private _defaultGroupID As Integer
    Private _KIN As String = ""
    Private _pageTitle As String = ""
    Private _seoKeywords As String = ""
    Private _seoDescription As String = ""
    Private _pageSize As Integer
    Private _columns As String = ""
#End Region

End Class
End Namespace
