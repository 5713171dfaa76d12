Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web
Imports Telbebex.Common
Imports Operations
Imports ErrorReport

Namespace DataContext
    ''' <summary>
    ''' Keeps the shop tables of the user's database in the shape the rest of the code reads.
    ''' CheckDBExtension is the entry point. For each table a Check method probes with a SELECT.
    ''' When the probe fails it calls the matching Install method; otherwise, for tables that have a
    ''' new-column list, it replays each ALTER from that list. Install methods write T-SQL for ODBC
    ''' and OLE connections and MySQL syntax for MySQL, and some of them seed first rows.
    ''' CheckDBVersion separately compares the stored schema version with a configured one.
    ''' </summary>
    Public Class DataContextManager


        ' new columns in existing tables
        Private m_usrData As UserData
        ''' <summary>
        ''' Column definitions in "name type constraints" form, appended after "ALTER TABLE
        ''' &lt;table&gt; ADD" for tables that already exist. A table created by the Install methods
        ''' already contains these columns, so the lists matter only for existing tables whose
        ''' definition lacks them.
        ''' </summary>
        Private StoreConfigurationsNewColumns As List(Of String)
        Private StoreCustomersNewColumns As List(Of String)
        Private StoreOrdersNewColumns As List(Of String)
        Private StorePagesNewColumns As List(Of String)
        Private Ticks As Long

        ''' <summary>
        ''' Default title, keywords and description written into the seeded StoreConfigurations row.
        ''' They go into the SQL text without quote doubling, so they must contain no single quote
        ''' for the insert to parse.
        ''' </summary>
        Private Const PAGE_TITLE As String = "Telbebex eCommerce Pro"
        Private Const PAGE_META_KEYWORDS As String = "Telbebex eCommerce Pro, online shop, cart"
        Private Const PAGE_META_DESCRIPTION As String = "Telbebex eCommerce Pro - онлайн магазин към Weldavel Склад Про"

        ' UserData is a parameter of the constructor
        Public Sub New(ByVal usrData As UserData)
            Ticks = DateTime.Now.Ticks
            m_usrData = usrData

            StoreConfigurationsNewColumns = New List(Of String)
            ' NOT NULL columns carry a DEFAULT so that ALTER TABLE can fill rows that already
            ' exist. On SQL Server a NOT NULL column without a default cannot be added to a
            ' non-empty table, and here that failure would only be logged.
            StoreConfigurationsNewColumns.Add("defaultGroupID INT NOT NULL DEFAULT 1")

            StoreCustomersNewColumns = New List(Of String)
            StoreCustomersNewColumns.Add("VatNumber NVARCHAR(30) NULL")
            StoreCustomersNewColumns.Add("Bulstat NVARCHAR(30) NULL")
            StoreCustomersNewColumns.Add("MOL NVARCHAR(255) NULL")
            StoreCustomersNewColumns.Add("UserType SMALLINT NOT NULL DEFAULT 1")
            StoreCustomersNewColumns.Add("PartnerID INT NOT NULL DEFAULT 1")
            ' When these columns are added, existing customer rows receive the username and
            ' password given by these defaults.
            StoreCustomersNewColumns.Add("Username NVARCHAR(30) NOT NULL DEFAULT 'UPGRADE'")
            StoreCustomersNewColumns.Add("Password NVARCHAR(30) NOT NULL DEFAULT 'UPGRADE12'")

            StoreOrdersNewColumns = New List(Of String)
            StoreOrdersNewColumns.Add("DeliveryAddress NVARCHAR(255) null")

            StorePagesNewColumns = New List(Of String)
            StorePagesNewColumns.Add("IsUpdateable BIT NOT NULL DEFAULT 1")
        End Sub

        ''' <summary>
        ''' Adds one column and relies on the database to reject a column that already exists. Each
        ''' Check run replays its whole list, so on an up-to-date table every ALTER fails. The
        ''' DbException, which is the base type of both the SqlClient and the MySqlConnector
        ''' exceptions, is logged and swallowed, so the call can be repeated. Any other error of
        ''' that type is swallowed the same way.
        ''' </summary>
        Private Sub AddColumnToTable(ByVal tableName As String, ByVal columnDefinition As String)
            Try
                m_usrData.userDatabase.ExecuteNonQuery("ALTER TABLE " & tableName & " ADD " & columnDefinition)
            Catch ex As System.Data.Common.DbException
                LogErrorEx(ex, "AddColumnToTable")
            End Try
        End Sub

        ' store configurations
        Private Sub CheckTableStoreConfigurations()
            ' Assumed present until the probe below throws.
            Dim storeConfigExists As Boolean = True

            Try
                ' The probe matters only for whether it throws; the result set is discarded. Any
                ' DbException, not only one caused by a missing table (a lost connection, for
                ' example), is read as "table absent" and leads to the Install path.
                Dim retValue As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM StoreConfigurations")
            Catch ex As System.Data.Common.DbException
                ' On a new database a missing table is logged here like any other error, even
                ' though it is the expected case.
                LogErrorEx(ex, "CheckTableStoreConfigurations")
                storeConfigExists = False
            End Try

            ' Install and column upgrade exclude each other, because a newly created table already
            ' has every column in StoreConfigurationsNewColumns.
            If Not storeConfigExists Then
                InstallTableStoreConfigurations()
            Else
                ' Runs only after a successful probe. Each definition is attempted on every run,
                ' even if it failed before.
                For Each column As String In StoreConfigurationsNewColumns
                    AddColumnToTable("StoreConfigurations", column)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Creates StoreConfigurations and inserts its default row. It is called only when the
        ''' probe failed, so on a healthy database the insert runs once. If the table exists and the
        ''' probe failed for another reason, the T-SQL guard skips the CREATE but the insert below
        ''' still runs.
        ''' </summary>
        Private Sub InstallTableStoreConfigurations()
            Dim command As String = ""

            ' A DatabaseType other than ODBC, OLE or MySQL matches no case. No CREATE is issued,
            ' and the method goes straight to the default-row insert.
            Select Case m_usrData.userConfiguration.DatabaseType
                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    ' The existence test and the CREATE are sent as one batch, so the CREATE runs
                    ' only when no object of that name exists.
                    command = command & " IF NOT EXISTS (SELECT * FROM sysobjects WHERE id = object_id(N'[dbo].[StoreConfigurations]'))"
                    command = command & " CREATE TABLE [StoreConfigurations] ("
                    command = command & " [ID] [int] IDENTITY(1,1) NOT NULL, "
                    command = command & " [SmtpHost] [nvarchar](100) NOT NULL, "
                    command = command & " [SmtpUser] [nvarchar](100) NOT NULL, "
                    command = command & " [SmtpPassword] [nvarchar](100) NOT NULL, "
                    command = command & " [smtpSender] [nvarchar](100) NOT NULL, "
                    command = command & " [smtpSubject] [nvarchar](100) NOT NULL, "
                    command = command & " [mailsList] [nvarchar](255) NOT NULL, "
                    command = command & " [pageTheme] [nvarchar](100) NOT NULL, "
                    command = command & " [priceGroup] [smallint] NOT NULL, "
                    command = command & " [deliveryNote] [nvarchar](255) NOT NULL, "
                    command = command & " [partnerID] [int] NOT NULL DEFAULT 1, "
                    command = command & " [objectID] [int] NOT NULL DEFAULT 1, "
                    command = command & " [operatorID] [int] NOT NULL DEFAULT 1, "
                    command = command & " [currency] [nvarchar](10) NOT NULL, "
                    command = command & " [defaultGroupID] int NOT NULL, "
                    command = command & " [KIN] [nvarchar](50) NOT NULL, "
                    command = command & " [pageTitle] [nvarchar](4000) NOT NULL, "
                    command = command & " [seoKeywords] [nvarchar](4000) NOT NULL, "
                    command = command & " [seoDescription] [nvarchar](4000) NOT NULL, "
                    command = command & " [HideFeedBack] [int] NOT NULL DEFAULT 0, "
                    command = command & " [HidePaymentTypes] [int] NOT NULL DEFAULT 0, "
                    command = command & " [pageSize] [int] NOT NULL DEFAULT 10, "
                    ' Holds an 8-character string; the seed below writes '11111111', which exactly
                    ' fills it.
                    command = command & " [columns] [nvarchar](8) NOT NULL, "
                    command = command & Environment.NewLine
                    command = command & " CONSTRAINT [PK_StoreConfigurations] PRIMARY KEY CLUSTERED ([ID] ASC) ON [PRIMARY] " & Environment.NewLine
                    command = command & " ) ON [PRIMARY] "
                    ' Creation errors are logged and swallowed, so a failed CREATE still leads to
                    ' the insert below, and that insert's own error is not caught.
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As SqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreConfigurations")
                    End Try
                Case TDBAccessType.MySQL
                    ' Has the same column set as the T-SQL branch, with AUTO_INCREMENT in place of
                    ' IDENTITY. pageTitle and the SEO columns are limited to 255 characters here
                    ' against 4000 on SQL Server, so the seeded texts must fit the smaller size.
                    command = command & " CREATE TABLE IF NOT EXISTS StoreConfigurations ("
                    command = command & " ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, "
                    command = command & " SmtpHost varchar(100) NOT NULL, "
                    command = command & " SmtpUser varchar(100) NOT NULL, "
                    command = command & " SmtpPassword varchar(100) NOT NULL, "
                    command = command & " smtpSender varchar(100) NOT NULL, "
                    command = command & " smtpSubject varchar(100) NOT NULL, "
                    command = command & " mailsList varchar(255) NOT NULL, "
                    command = command & " pageTheme varchar(100) NOT NULL, "
                    command = command & " priceGroup INT NOT NULL, "
                    command = command & " deliveryNote varchar(255) NOT NULL, "
                    command = command & " partnerID INT NOT NULL DEFAULT 1, "
                    command = command & " objectID INT NOT NULL DEFAULT 1, "
                    command = command & " operatorID INT NOT NULL DEFAULT 1, "
                    command = command & " currency varchar(10) NOT NULL, "
                    command = command & " defaultGroupID int NOT NULL, "
                    command = command & " KIN varchar(50) NOT NULL, "
                    command = command & " pageTitle varchar(255) NOT NULL, "
                    command = command & " seoKeywords varchar(255) NOT NULL, "
                    command = command & " seoDescription varchar(255) NOT NULL, "
                    command = command & " HideFeedBack INT NOT NULL DEFAULT 0, "
                    command = command & " HidePaymentTypes INT NOT NULL DEFAULT 0, "
                    command = command & " pageSize INT NOT NULL DEFAULT 10, "
                    command = command & " columns varchar(8) NOT NULL);"
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As MySqlConnector.MySqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreConfigurations")
                    End Try
            End Select
            ' The theme comes from the DefaultTheme application setting. Single quotes are doubled
            ' before it is placed in the SQL literal.
            Dim pageTheme As String = ConfigurationManager.AppSettings("DefaultTheme")
            Dim defaultCurrency As String = Nothing
            Try
                ' The first Currencies row supplies the default currency. Only SqlException is
                ' caught here.
                defaultCurrency = CType(m_usrData.userDatabase.ExecuteScalar("SELECT TOP 1 Currency FROM Currencies"), String)
            Catch ex As SqlException
                LogErrorEx(ex, "InstallTableStoreConfigurations()")
            End Try
            ' A caught error or an empty value both lead to "EUR". For example, if the query
            ' fails, defaultCurrency keeps Nothing and the seed row is written with EUR.
            If (String.IsNullOrEmpty(defaultCurrency)) Then defaultCurrency = "EUR"

            ' The seed row has single-space SMTP and mail fields (which satisfy NOT NULL), empty
            ' deliveryNote and KIN, price group 1, default group 1, HideFeedBack 0, page size 10
            ' and columns '11111111'. ID, partnerID, objectID, operatorID and HidePaymentTypes are
            ' omitted and take their identity or DEFAULT values of 1, 1, 1 and 0.
            command = " INSERT INTO StoreConfigurations (SmtpHost, SmtpUser, SmtpPassword, smtpSender, smtpSubject, mailsList, pageTheme, priceGroup, deliveryNote, currency, DefaultGroupID, KIN, pageTitle, seoKeywords, seoDescription, HideFeedBack, pageSize, columns) VALUES (' ', ' ', ' ', ' ', ' ', ' ', '" & Replace(pageTheme, "'", "''") & "', '1', '', '" & Replace(defaultCurrency, "'", "''") & "', 1, '', '" & PAGE_TITLE & "', '" & PAGE_META_KEYWORDS & "', '" & PAGE_META_DESCRIPTION & "', '0', 10,'11111111');"
            ' This call is outside any Try. An error here propagates through
            ' CheckTableStoreConfigurations to CheckDBExtension, which then returns False and
            ' skips every later table check.
            m_usrData.userDatabase.ExecuteNonQuery(command)

        End Sub

        'store customers
        Private Sub CheckTableStoreCustomers()
            Dim storeCustomerExists As Boolean = True

            Try
                ' Same probe pattern as for StoreConfigurations: any DbException counts as a
                ' missing table.
                Dim retValue As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM StoreCustomers")
            Catch ex As System.Data.Common.DbException
                LogErrorEx(ex, "CheckTableStoreCustomers")
                storeCustomerExists = False
            End Try

            If Not storeCustomerExists Then
                InstallTableStoreCustomers()
            Else
                ' Each of the seven definitions is attempted separately, so one failing ALTER does
                ' not stop the rest.
                For Each column As String In StoreCustomersNewColumns
                    AddColumnToTable("StoreCustomers", column)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Creates an empty StoreCustomers table; no rows are seeded. In a table created here,
        ''' UserType, PartnerID, Username and Password are NOT NULL without defaults, so every
        ''' insert must supply them. Upgraded tables differ: there the ALTER defaults apply.
        ''' </summary>
        Private Sub InstallTableStoreCustomers()
            Dim command As String = ""
            Select Case m_usrData.userConfiguration.DatabaseType
                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    ' The guard and the CREATE form one batch, so the statement does nothing when
                    ' the table already exists.
                    command = command & " IF NOT EXISTS (SELECT * FROM sysobjects WHERE id = object_id(N'[dbo].[StoreCustomers]'))"
                    command = command & " CREATE TABLE [StoreCustomers]("
                    command = command & " [ID] [int] IDENTITY(1,1) NOT NULL, "
                    command = command & " [Address] [nvarchar](255) NOT NULL, "
                    command = command & " [Names] [nvarchar](255) NOT NULL, "
                    command = command & " [PostCode] [nvarchar](30) NOT NULL, "
                    command = command & " [Phone] [nvarchar](30) NULL, "
                    command = command & " [Email] [nvarchar](30) NULL, "
                    command = command & " [VatNumber] [nvarchar](30) NULL, "
                    command = command & " [Bulstat] [nvarchar](30) NULL, "
                    command = command & " [MOL] [nvarchar](255) NULL, "
                    command = command & " [UserType] smallint NOT NULL, "
                    command = command & " [PartnerID] int NOT NULL, "
                    command = command & " [Username] [nvarchar](30) NOT NULL, "
                    command = command & " [Password] [nvarchar](30) NOT NULL, " & Environment.NewLine
                    command = command & " CONSTRAINT [PK_StoreCustomers] PRIMARY KEY CLUSTERED ([ID] ASC) ON [PRIMARY] " & Environment.NewLine
                    command = command & " ) ON [PRIMARY] "
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As SqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreCustomers")
                    End Try
                Case TDBAccessType.MySQL
                    command = command & " CREATE TABLE IF NOT EXISTS StoreCustomers ("
                    command = command & " ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, "
                    command = command & " Address varchar(255) NOT NULL, "
                    command = command & " Names varchar(255) NOT NULL, "
                    command = command & " PostCode varchar(30) NOT NULL, "
                    command = command & " Phone varchar(30) NULL, "
                    command = command & " Email varchar(30) NULL, "
                    command = command & " VatNumber varchar(30) NULL, "
                    command = command & " Bulstat varchar(30) NULL, "
                    command = command & " MOL varchar(255) NULL, "
                    command = command & " UserType smallint NOT NULL, "
                    command = command & " PartnerID int NOT NULL, "
                    command = command & " Username varchar(30) NOT NULL, "
                    command = command & " Password varchar(30) NOT NULL); " & Environment.NewLine
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As MySqlConnector.MySqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreCustomers")
                    End Try
            End Select
        End Sub

        ' store orders
        Private Sub CheckTableStoreOrders()
            Dim storeOrderExists As Boolean = True

            Try
                ' The probe reads every order row only to test that the table exists.
                Dim retValue As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM StoreOrders")
            Catch ex As System.Data.Common.DbException
                LogErrorEx(ex, "CheckTableStoreOrders")
                storeOrderExists = False
            End Try

            If Not storeOrderExists Then
                InstallTableStoreOrders()
            Else
                For Each column As String In StoreOrdersNewColumns
                    AddColumnToTable("StoreOrders", column)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Creates an empty StoreOrders table. Price is decimal(18,2) in both dialects, so stored
        ''' prices keep two decimal places.
        ''' </summary>
        Private Sub InstallTableStoreOrders()
            Dim command As String = ""
            Select Case m_usrData.userConfiguration.DatabaseType
                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    ' The guarded CREATE already includes DeliveryAddress, so the ALTER path is
                    ' needed only for existing tables that lack it.
                    command = command & " IF NOT EXISTS (SELECT * FROM sysobjects WHERE id = object_id(N'[dbo].[StoreOrders]'))"
                    command = command & " CREATE TABLE [StoreOrders] ("
                    command = command & " [ID] [int] IDENTITY(1,1) NOT NULL, "
                    command = command & " [CustomerID] [int] NOT NULL, "
                    command = command & " [GoodID] [int] NOT NULL, "
                    command = command & " [Qtty] [int] NOT NULL, "
                    command = command & " [Measure] [nvarchar](100) NOT NULL, "
                    command = command & " [OrderRealTime] [datetime] NOT NULL, "
                    command = command & " [DeliveryAddress] varchar(255) NULL,"
                    command = command & " [Comment] [nvarchar](255) NULL, "
                    command = command & " [OrderCode] [nvarchar](255) NOT NULL, "
                    command = command & " [Price] [decimal](18,2) NOT NULL, " & Environment.NewLine
                    command = command & " CONSTRAINT [PK_StoreOrders] PRIMARY KEY CLUSTERED ([ID] ASC) ON [PRIMARY] " & Environment.NewLine
                    command = command & " ) ON [PRIMARY] "
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As SqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreOrders")
                    End Try
                ' In the MySQL variant, IF NOT EXISTS plays the role of the sysobjects guard.
                Case TDBAccessType.MySQL
                    command = command & " CREATE TABLE IF NOT EXISTS StoreOrders ("
                    command = command & " ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, "
                    command = command & " CustomerID int NOT NULL, "
                    command = command & " GoodID int NOT NULL, "
                    command = command & " Qtty int NOT NULL, "
                    command = command & " Measure varchar(100) NOT NULL, "
                    command = command & " OrderRealTime datetime NOT NULL, "
                    command = command & " DeliveryAddress varchar(255) NULL, "
                    command = command & " Comment varchar(255) NULL, "
                    command = command & " OrderCode varchar(255) NOT NULL, "
                    command = command & " Price decimal(18,2) NOT NULL); " & Environment.NewLine
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As MySqlConnector.MySqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreOrders")
                    End Try
            End Select
        End Sub

        ' store pages
        Private Sub CheckTableStorePages()
            Dim storePagesExists As Boolean = True
            Try
                Dim retValue As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM StorePages")
            Catch ex As System.Data.Common.DbException
                LogErrorEx(ex, "CheckTableStorePages")
                storePagesExists = False
            End Try

            If Not storePagesExists Then
                InstallTableStorePages()
            Else
                ' Only IsUpdateable is added. Existing pages get 1 from its DEFAULT.
                For Each column As String In StorePagesNewColumns
                    AddColumnToTable("StorePages", column)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Creates StorePages and seeds two pages. As with the configuration seed, both inserts run
        ''' after the Select even for an unmatched DatabaseType, and they are not guarded, so their
        ''' errors reach CheckDBExtension.
        ''' </summary>
        Private Sub InstallTableStorePages()
            Dim command As String = ""
            Select Case m_usrData.userConfiguration.DatabaseType
                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    command = command & " IF NOT EXISTS (SELECT * FROM sysobjects WHERE id = object_id(N'[dbo].[StorePages]'))"
                    command = command & " CREATE TABLE [StorePages]("
                    command = command & " [ID] [int] IDENTITY(1,1) NOT NULL, "
                    command = command & " [MenuText] [nvarchar](255) NOT NULL, "
                    command = command & " [PageHtml] text NULL, "
                    command = command & " [Position] [int], "
                    ' On SQL Server the column is NOT NULL with default 1. The MySQL variant below
                    ' declares it nullable, also with default 1.
                    command = command & " [IsUpdateable] [bit] NOT NULL DEFAULT ((1)), " & Environment.NewLine
                    command = command & " CONSTRAINT [PK_StorePages] PRIMARY KEY CLUSTERED ([ID] ASC) ON [PRIMARY] " & Environment.NewLine
                    command = command & " ) ON [PRIMARY] "
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As SqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStorePages")
                    End Try
                Case TDBAccessType.MySQL
                    command = command & " CREATE TABLE IF NOT EXISTS StorePages ("
                    command = command & " ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, "
                    command = command & " MenuText varchar(100) NOT NULL, "
                    ' LONGTEXT is the MySQL counterpart of the SQL Server text column, so both
                    ' dialects accept long page HTML.
                    command = command & " PageHtml LONGTEXT NULL, "
                    command = command & " Position int, "
                    command = command & " IsUpdateable BIT DEFAULT 1);" & Environment.NewLine
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As MySqlConnector.MySqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStorePages")
                    End Try
            End Select

            ' Page at Position 2, built from resource strings. IsUpdateable is omitted and takes
            ' its default of 1. The resource text is embedded without quote doubling, so it must
            ' hold no single quote for the statement to parse.
            command = "INSERT INTO StorePages (MenuText, PageHtml, Position) VALUES ('" & Resources.Dictionary.strPaymentTypes & "', '" & Resources.Dictionary.paymentTypesHtml & "', 2) "
            m_usrData.userDatabase.ExecuteNonQuery(command)

            ' Page at Position 3, which embeds feedback.aspx in an iframe. Unlike the other seeded
            ' page, IsUpdateable is written as 0. No page at Position 1 is seeded here.
            command = "INSERT INTO StorePages (MenuText, PageHtml, Position, IsUpdateable) VALUES ('" & Resources.Dictionary.strFeedBack & "', '<iframe src=""feedback.aspx"" frameborder=""0"" width=""100%"" height=""350px""></iframe>', 3, 0) "
            m_usrData.userDatabase.ExecuteNonQuery(command)
        End Sub

        'store banners
        Private Sub CheckTableStoreBanners()
            ' StoreBanners has no new-column list, so an existing table is left unchanged.
            Dim tableExists As Boolean = True
            Try
                Dim retValue As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM StoreBanners")
            Catch ex As System.Data.Common.DbException
                LogErrorEx(ex, "CheckTableStoreBanners")
                tableExists = False
            End Try
            If Not tableExists Then
                InstallTableStoreBanners()
            End If
        End Sub
        ''' <summary>
        ''' Creates an empty StoreBanners table. The T-SQL branch has no IF NOT EXISTS guard and
        ''' relies on the probe having failed. If the table exists anyway, the CREATE fails and the
        ''' SqlException is logged and swallowed.
        ''' </summary>
        Private Sub InstallTableStoreBanners()
            Dim command As String = ""
            Select Case m_usrData.userConfiguration.DatabaseType
                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    command = command & " CREATE TABLE [dbo].[StoreBanners]( "
                    command = command & " [ID] [int] IDENTITY(1,1) NOT NULL, "
                    command = command & " [NavigateUrl] [nvarchar](1024) NOT NULL, "
                    command = command & " [ClientUrl] [nvarchar](255) NOT NULL, "
                    command = command & " [AlternateText] [nvarchar](255) NOT NULL DEFAULT '', "
                    command = command & " [Impressions] [int] NOT NULL DEFAULT 1, "
                    command = command & " [Keyword] [nvarchar](255) DEFAULT NULL, "
                    command = command & " [ImageUrl] [nvarchar](255) NOT NULL DEFAULT '', "
                    command = command & " [Company] [nvarchar](255) NOT NULL DEFAULT '', "
                    command = command & " [ContactPerson] [nvarchar](255) NOT NULL DEFAULT '', "
                    ' Telephone is text on SQL Server but nvarchar(255) in the MySQL variant, so
                    ' its length limit depends on the dialect.
                    command = command & " [Telephone] [text] NOT NULL DEFAULT '', "
                    command = command & " [Address] [nvarchar](255) NOT NULL DEFAULT '', "
                    command = command & " [Email] [nvarchar](255) NOT NULL DEFAULT '', "
                    command = command & " [PublishDate] [datetime] NULL, "
                    command = command & " [ExpiredDate] [datetime] NULL, "
                    command = command & " [ClicksCount] [int] NOT NULL DEFAULT 0, "
                    command = command & " [Position] [int] NOT NULL DEFAULT 1, "
                    command = command & " CONSTRAINT [PK_StoreBanners] PRIMARY KEY CLUSTERED ([ID] ASC)) "
                    command = command & " ON [PRIMARY] "
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As SqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreBanners")
                    End Try
                Case TDBAccessType.MySQL
                    command = command & " CREATE TABLE IF NOT EXISTS StoreBanners( "
                    command = command & " ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, "
                    ' MySQL accepts nvarchar as a synonym for its national-character varchar, so
                    ' these definitions parse there.
                    command = command & " NavigateUrl nvarchar(1024) NOT NULL, "
                    command = command & " ClientUrl nvarchar(255) NOT NULL, "
                    command = command & " AlternateText nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " Impressions int NOT NULL DEFAULT 1, "
                    command = command & " Keyword nvarchar(255) DEFAULT NULL, "
                    command = command & " ImageUrl nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " Company nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " ContactPerson nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " Telephone nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " Address nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " Email nvarchar(255) NOT NULL DEFAULT '', "
                    command = command & " PublishDate datetime NULL, "
                    command = command & " ExpiredDate datetime NULL, "
                    command = command & " ClicksCount int NOT NULL DEFAULT 0, "
                    command = command & " Position int NOT NULL DEFAULT 1);"
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As MySqlConnector.MySqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreBanners")
                    End Try
            End Select
        End Sub

        'store hidden goods groups
        Private Sub CheckTableStoreHiddenGoodGroups()
            Dim tableExists As Boolean = True
            Try
                ' Same probe pattern; only an existing table skips the install, and no columns are
                ' ever added.
                Dim retValue As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM StoreHiddenGoodGroups")
            Catch ex As System.Data.Common.DbException
                LogErrorEx(ex, "CheckTableStoreHiddenGoodGroups")
                tableExists = False
            End Try
            If Not tableExists Then
                InstallTableStoreHiddenGoodGroups()
            End If
        End Sub
        ''' <summary>
        ''' Creates a single-column table of group codes with no primary key and seeds no rows.
        ''' </summary>
        Private Sub InstallTableStoreHiddenGoodGroups()
            Dim command As String = ""
            Select Case m_usrData.userConfiguration.DatabaseType
                Case TDBAccessType.ODBC, TDBAccessType.OLE
                    command = command & " IF NOT EXISTS (SELECT * FROM sysobjects WHERE id = object_id(N'[dbo].[StoreHiddenGoodGroups]'))"
                    command = command & " CREATE TABLE [dbo].[StoreHiddenGoodGroups]( "
                    command = command & " [GroupCode] [nvarchar](255) NOT NULL) "
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As SqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreHiddenGoodGroups")
                    End Try
                Case TDBAccessType.MySQL
                    command = command & " CREATE TABLE IF NOT EXISTS StoreHiddenGoodGroups(GroupCode varchar(255) NOT NULL) "
                    Try
                        m_usrData.userDatabase.ExecuteNonQuery(command)
                    Catch ex As MySqlConnector.MySqlException
                        LogErrorEx(ex, "DataContextManager.InstallTableStoreHiddenGoodGroups")
                    End Try
            End Select
        End Sub

        ''' <summary>
        ''' Runs the six table checks at most once while the cached flag exists. HttpContext.Current
        ''' must be non-null, so this works only during an ASP.NET request. The flag lives in the
        ''' application-wide cache, so it is shared by all requests of the application rather than
        ''' kept per user database.
        ''' </summary>
        Public Function CheckDBExtension() As Boolean

            ' check database structure
            Dim retValue As Boolean = True
            ' Any non-null entry short-circuits with True, even if the run that set it returned
            ' False.
            If HttpContext.Current.Cache.Item("CheckDatabase") IsNot Nothing Then
                Return True
            End If
            ' A check runs only if every earlier one finished without an escaping exception. For
            ' example, a failed StorePages seed insert skips the banners and hidden-groups checks.
            ' Errors swallowed inside the checks do not stop the sequence.
            Try
                CheckTableStoreConfigurations()
                CheckTableStoreCustomers()
                CheckTableStoreOrders()
                CheckTableStorePages()
                CheckTableStoreBanners()
                CheckTableStoreHiddenGoodGroups()
            Catch ex As Exception
                retValue = False
            End Try
            ' The flag is set after both success and failure, so a failed run is not retried until
            ' the cache drops the entry, for example when the application restarts or the entry is
            ' evicted.
            HttpContext.Current.Cache.Item("CheckDatabase") = True
            Return retValue
        End Function

        ''' <summary>
        ''' Reads the version stored in the System table and compares it with configDbVersion.
        ''' currentDbVersion receives the raw, untrimmed value for the caller to use. ToString needs
        ''' a non-null scalar, so the query must return a value.
        ''' </summary>
        Public Function CheckDBVersion(ByVal configDbVersion As String, ByRef currentDbVersion As String) As Boolean
            currentDbVersion = m_usrData.userDatabase.ExecuteScalar("SELECT [version] FROM [System]").ToString()
            ' Both sides are trimmed only for the comparison. For example, "1.4 " matches "1.4",
            ' but "1.4" does not match "1.40".
            Return If(configDbVersion.Trim() = currentDbVersion.Trim(), True, False)
        End Function

    End Class
End Namespace
