Imports System.Web
Imports System.Web.UI
Imports Telbebex.Common
Imports Telbebex.CommonModule
Imports Telbebex.Data
Imports Telbebex.Data.Database
Imports Telbebex.Setup
Imports DomainModel

''' <summary>
''' Shared helpers used across the site: cache-key constants, image size settings read from
''' appSettings, and the accepted image MIME types and file extensions.
''' </summary>
Public Class WebCommon

    ''' <summary>
    ''' A value of 0 means the setting has not been read yet. After the first read, the parsed value
    ''' is kept for the rest of the application domain.
    ''' </summary>
    Private Shared bImageWidth As Byte = 0
    Private Shared bImageHeight As Byte = 0

    Public Const GOODS_CACHE_KEY As String = "nGoods"
    Public Const GOODGROUPS_CACHE_KEY As String = "GoodGroups"
    Public Const ADMIN_GOODS_CACHE_KEY As String = "nAdminGoods"
    Public Const HTML_PAGES_KEY As String = "HtmlPages"
    Public Const CONFIGURATION_KEY As String = "dsConfiguration"
    Public Const APP_CONFIGURATION_KEY As String = "appConfigurations"
    Public Const USER_DATA_KEY As String = "userData"
    Public Const DATABASE_CHECK As String = "CheckDatabase"

    ''' <summary>
    ''' Returns a fixed date written into the code. It is not read from the assembly or from
    ''' configuration.
    ''' </summary>
    Public Shared ReadOnly Property BuildDate As Date
        Get
            Return #9/26/2012#
        End Get
    End Property

    Public Shared ReadOnly Property ImageWidth() As Byte
        Get
            ' Because 0 is the not-yet-read marker, a configured value of 0 is read and parsed
            ' again on every access. CByte accepts only 0 to 255, so a value such as "300" throws.
            If bImageWidth > 0 Then Return bImageWidth

            If Not System.Configuration.ConfigurationManager.AppSettings("ImageWidth") Is Nothing Then
                bImageWidth = CByte(System.Configuration.ConfigurationManager.AppSettings("ImageWidth"))
                Return bImageWidth
            Else
                ' A missing key is an error here. There is no default size.
                Throw New ECommerceProExceptions.WebConfigKeyMissing("'ImageWidth' config key is missing!")
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ImageHeight() As Byte
        Get
            ' Same caching and range rules as ImageWidth, applied to the ImageHeight key.
            If bImageHeight > 0 Then Return bImageHeight

            If Not System.Configuration.ConfigurationManager.AppSettings("ImageHeight") Is Nothing Then
                bImageHeight = CByte(System.Configuration.ConfigurationManager.AppSettings("ImageHeight"))
                Return bImageHeight
            Else
                Throw New ECommerceProExceptions.WebConfigKeyMissing("'ImageHeight' config key is missing!")
            End If
        End Get
    End Property

    Public Shared ReadOnly Property StringFormatPrice As String
        Get
            ' Not cached. It returns Nothing when the key is missing from appSettings.
            Return System.Configuration.ConfigurationManager.AppSettings("StringFormatPrice")
        End Get
    End Property

    ''' <summary>
    ''' Returns a virtual path, which callers pass to Server.MapPath.
    ''' </summary>
    Public Shared Function GetAppConfigPath() As String
        Const appConfigPath As String = "~/Config/App.config"
        Return appConfigPath
    End Function

    ''' <summary>
    ''' Builds a new list on each call, so a caller that changes its copy does not affect anyone
    ''' else.
    ''' </summary>
    Public Shared Function GetImageMimeTypes() As ArrayList
        Dim _mimeTypes As New ArrayList
        _mimeTypes.Add("image/jpeg")
        _mimeTypes.Add("image/pjpeg")
        _mimeTypes.Add("image/gif")
        _mimeTypes.Add("image/png")
        _mimeTypes.Add("image/x-png")
        _mimeTypes.Add("image/bmp")
        Return _mimeTypes
    End Function

    ''' <summary>
    ''' Each extension is also its own key, so callers can look an extension up by key. A new
    ''' Collection is built on each call.
    ''' </summary>
    Public Shared ReadOnly Property ImageExtensions() As Collection
        Get
            Dim extensions As New Collection

            With extensions
                .Add(".jpg", ".jpg")
                .Add(".gif", ".gif")
                .Add(".bmp", ".bmp")
                .Add(".png", ".png")
                .Add(".jpeg", ".jpeg")
            End With
            Return extensions
        End Get
    End Property

End Class

#Region "User Data"

#Region "User Data"

''' <summary>
''' Holds the Configuration and Database for the current user. The instance is reused from the
''' session key "ECommerceProUserData" and is also stored in HttpContext.Items, keyed by the
''' instance itself.
''' </summary>
Public Class UserData

    Private m_config As Configuration
    Private m_dbApplication As Database
    Private m_testConnection As Boolean

    ''' <summary>
    ''' Three paths. With no session, it loads a fresh instance and keeps it only in Items. With a
    ''' stored session entry, it copies that entry's database, configuration and test flag. With a
    ''' session but no entry, it loads and stores a fresh instance. Any exception is logged and then
    ''' rethrown.
    ''' </summary>
    Public Sub New()
        Try
            If HttpContext.Current.Session Is Nothing Then
                m_config = New Configuration(HttpContext.Current.Server.MapPath(WebCommon.GetAppConfigPath))
                Load()
                SaveState()
            Else
                If Not HttpContext.Current.Session("ECommerceProUserData") Is Nothing Then
                    Dim userDataObject As UserData = CType(HttpContext.Current.Session("ECommerceProUserData"), UserData)

                    Me.userDatabase = userDataObject.userDatabase
                    Me.userConfiguration = userDataObject.userConfiguration
                    Me.testConnection = userDataObject.testConnection
                    HttpContext.Current.Items(Me) = Me

                    ' Returns before Load, so no connection is opened and no configuration is read
                    ' again.
                    Return
                Else
                    m_config = New Configuration(HttpContext.Current.Server.MapPath(WebCommon.GetAppConfigPath))
                    Load()
                    SaveState()
                End If
            End If
        Catch ex As Exception
            ErrorReport.LogErrorEx(ex, "UserData")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Always loads a fresh instance, which replaces any session entry. The argument is not read.
    ''' </summary>
    Public Sub New(ByVal bLoadNewInstance As Boolean)

        m_config = New Configuration(HttpContext.Current.Server.MapPath(WebCommon.GetAppConfigPath))
        Load()
        SaveState()

    End Sub

    Public Property userDatabase() As Database
        Get
            Return m_dbApplication
        End Get
        Set(ByVal value As Database)
            m_dbApplication = value
        End Set
    End Property

    Public Property userConfiguration() As Configuration
        Get
            Return m_config
        End Get
        Set(ByVal value As Configuration)
            m_config = value
        End Set
    End Property

    Public Property testConnection() As Boolean
        Get
            Return m_testConnection
        End Get
        Set(value As Boolean)
            m_testConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Items is written first, so the instance is stored for the request even when there is no
    ''' session.
    ''' </summary>
    Private Sub SaveState()
        HttpContext.Current.Items(Me) = Me
        If HttpContext.Current.Session Is Nothing Then Return
        HttpContext.Current.Session("ECommerceProUserData") = Me
    End Sub

    ''' <summary>
    ''' Chooses the Database constructor from the configured type. ODBC and OLE both map to SQL
    ''' Server. The method returns False when the connection test fails or anything throws; in
    ''' either case the threading and transaction settings are not applied.
    ''' </summary>
    Private Function LoadBase() As Boolean
        Try
            Select Case m_config.DatabaseType
                Case TDBAccessType.Access
                    m_dbApplication = New Database(m_config.DatabasePath)

                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    m_dbApplication = New Database(m_config.ServerName, m_config.UserName,
                                            m_config.UserPassword, m_config.DatabaseName, DatabaseTypes.SqlServer)

                Case TDBAccessType.MYSQL
                    m_dbApplication = New Database(m_config.ServerName, m_config.UserName,
                                            m_config.UserPassword, m_config.DatabaseName, DatabaseTypes.MySQL)

                Case TDBAccessType.ORCL
                    m_dbApplication = New Database(m_config.ServerName, m_config.UserName,
                                            m_config.UserPassword, m_config.DatabaseName, DatabaseTypes.OracleSQL, m_config.OracleSID)
            End Select

            ' If DatabaseType matched no case, m_dbApplication has not been set by this call. On a
            ' new instance that leaves it Nothing, this line throws, and the catch returns False.
            m_dbApplication.OracleSID = m_config.OracleSID

            Dim bCanLoad As Boolean = m_dbApplication.TestConnection
            If Not bCanLoad Then Return bCanLoad

            m_dbApplication.UseThreading = m_config.UseThreading
            m_dbApplication.UseTransactions = m_config.UseTransactions

            Return True

        Catch ex As Exception
            ErrorReport.LogErrorEx(ex, "LoadBase")
            Return False

        End Try
    End Function

    Public Sub Load()

        m_config.ConfigFileName = HttpContext.Current.Server.MapPath(WebCommon.GetAppConfigPath)

        ' The configuration file name is set before the connection attempt, and the result of that
        ' attempt is kept as testConnection.
        m_testConnection = LoadBase()

        If m_testConnection = True Then
            Try
                ' The configuration is read from the database only after a successful connection
                ' test. Any failure here is logged and swallowed, so testConnection stays True.
                m_config.Load(m_dbApplication)
            Catch ex As Exception
                ErrorReport.LogErrorEx(ex, "Telbebex Warehouse Pro configuration loading error!")
            End Try
        End If

    End Sub

End Class

#End Region

#End Region

Namespace ECommerceProExceptions

    ''' <summary>
    ''' Exception type whose parameterless constructor supplies a default message about the missing
    ''' configuration cache.
    ''' </summary>
    Public Class EcommerceProCacheMissing

        Inherits ApplicationException

        Public Sub New()
            MyBase.New("EcommercePro Configuration Cache is Missing!")
        End Sub

        Public Sub New(ByVal new_message As String)
            MyBase.New(new_message)
        End Sub

    End Class

End Namespace
