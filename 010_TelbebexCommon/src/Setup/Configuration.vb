Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Setup

    ''' <summary>
    ''' The settings of the program. The workstation's settings (where the database is and how to
    ''' open it, its object, its fiscal printer) come from a settings file: an XML App.config whose
    ''' appSettings hold one key per setting. The settings of the warehouse (prices, lots,
    ''' printing ...) come from the configuration table of the database: one row per setting,
    ''' [Key] = "configkey" and the setting's number, UserID -1 for the whole warehouse or a user's
    ''' ID for that user's own answers.
    ''' </summary>
    Partial Public Class Configuration

        Private ReadOnly m_fileValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_dbValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_changed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private m_configFileName As String = String.Empty
        Private m_setupMode As Boolean
        Private m_activeUserID As Integer = 1

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads the settings file; a missing file leaves every setting at its default
        ''' (DatabaseType dbUnknown).
        ''' </summary>
        Public Sub New(ByVal configFileName As String)
            m_configFileName = configFileName
            LoadFile()
        End Sub

#Region "Enums"

        ''' <summary>Where receipts are sent for the fiscal printer.</summary>
        Public Enum TPrintReceiptSource
            None = 0
            PrintToFPServerOld = 1
            PrintToFPManagerNew = 2
            PrintToDeviceManager = 3
            PrintToSmartPrinter = 4
        End Enum

        ''' <summary>How the Discount percent of a row works on its price.</summary>
        Public Enum TDiscountMethod
            ''' <summary>Discount percent taken off the price: 100 at 10% gives 90.</summary>
            dmBasedOnDocumentPriceExcludeVatIncludeDiscount = 0
            ''' <summary>Discount already inside the price: 110 at 10% gives 100.</summary>
            dmBasedOnDocumentPriceIncludeVatExcludeDiscount = 1
            ''' <summary>Set by the operations for fiscal devices (discount by value).</summary>
            Value = 2
            ''' <summary>Set by the operations for OSS.</summary>
            Advanced = 3
        End Enum

        ''' <summary>The additional columns shown in the operations' grids (flags).</summary>
        <Flags()>
        Public Enum TAdditionalColumns
            acStdCode = 1
            acStdBarcode = 2
            acStdCatalog = 4
            acStdNote = 8
            acStdQuantity = 16
            acStdCurrency = 32
            acStdVATPercent = 64
        End Enum

        ''' <summary>
        ''' The work method of the warehouse, under each name the code gives it. Without lots, 0 keeps the weighted
        ''' (moving) average purchase price and 1 the last one; with lots, it is the order in which lots are taken (1: the
        ''' newest first; 2, FEFO: by end date; 3, Demand: the user chooses under the seven-day rule; else by their order).
        ''' </summary>
        Public Enum TWorkMethod
            Weighted = 0
            MovingAverage = 0
            Average = 0
            Middle = 0
            WAVE = 0
            Stock = 0
            wmAverage = 0
            wmFIFO = 0
            wmProductMethod = 0
            FIFO = 1
            LIFO = 1
            Last = 1
            ObjectStore = 1
            LotsLIFO = 1
            WORK_METHOD_LIFO = 1
            wmLIFO = 1
            wmLastPrice = 1
            wmObjectMethod = 1
            FEFO = 2
            Expiry = 2
            LotsFEFO = 2
            WORK_METHOD_FEFO = 2
            wmGoodByDate = 2
            Demand = 3
            SevenDayRule = 3
        End Enum

        ''' <summary>How a document's payment is taken when it is saved.</summary>
        Public Enum TPaymentMethod
            ''' <summary>No payment dialog; the payment goes on the receipt as it stands.</summary>
            None = 0
            ''' <summary>The payment dialog, its paid sum the debt of the document (PaymentsEditForm: 2, "по фактура").</summary>
            PaymentPerInvoice = 2
            ''' <summary>The payment dialog, its paid sum empty.</summary>
            pmAlwaysEmpty = 1
            ' The same methods under the other names the code gives them.
            pmUseDefaultValue = PaymentPerInvoice
            Cash = PaymentPerInvoice
            SAMEASAPPORTIONED = PaymentPerInvoice
            INCORRECTLY = PaymentPerInvoice
            NonCash = pmAlwaysEmpty
            SAMEASPAYED = pmAlwaysEmpty
            CORRECTLY = pmAlwaysEmpty
        End Enum

        ''' <summary>How a fiscal receipt is made up.</summary>
        Public Enum TFiscalReceiptCalculationMode
            ''' <summary>The document's goods as sold items.</summary>
            WareHouse = 0
            ''' <summary>The document's goods as text lines, the amount by VAT group.</summary>
            ByGoodFromDocument = 1
            ''' <summary>Only the paid totals.</summary>
            ByTotalAmounts = 2
        End Enum

        ''' <summary>Whether a saved document is printed.</summary>
        Public Enum TStandartPrint
            Ever = 0
            Question = 1
            Never = 2
        End Enum

        ''' <summary>The price by which a revision's difference is paid.</summary>
        Public Enum TRevisionPaymentType
            REVISION_PAYMENT_PURCHASE = 0
            REVISION_PAYMENT_SALES = 1
        End Enum

        ''' <summary>
        ''' The quantity precision as the configuration table holds it (less one): 0 is the default
        ''' (2 decimals), n gives n - 1 decimals.
        ''' </summary>
        Public Enum TNumericPrecision As Byte
            DefaultPrecision = 0
            Decimals0 = 1
            Decimals1 = 2
            Decimals2 = 3
            Decimals3 = 4
            Decimals4 = 5
            Decimals5 = 6
        End Enum

        ''' <summary>The answer to a question the user may tell not to ask again.</summary>
        Public Enum CheckMatching
            Dont_Request = 0
            Ask = 1
            Yes = 2
            No = 3
        End Enum

        ''' <summary>Whether documents before the lock date are locked (any value but None).</summary>
        Public Enum EnumLockModes
            None = 0
        End Enum

#End Region

#Region "Settings file"

        Public Property ConfigFileName() As String
            Get
                Return m_configFileName
            End Get
            Set(ByVal value As String)
                m_configFileName = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the appSettings of the settings file.
        ''' </summary>
        Public Sub LoadFile()
            m_fileValues.Clear()
            If String.IsNullOrEmpty(m_configFileName) OrElse Not File.Exists(m_configFileName) Then Return
            Dim document As New XmlDocument
            document.Load(m_configFileName)
            For Each node As XmlNode In document.SelectNodes("/configuration/appSettings/add")
                Dim key As XmlAttribute = node.Attributes("key")
                Dim value As XmlAttribute = node.Attributes("value")
                If key IsNot Nothing Then m_fileValues(key.Value) = If(value Is Nothing, String.Empty, value.Value)
            Next
        End Sub

        ''' <summary>
        ''' Writes the workstation's settings to the settings file, keeping its other content.
        ''' </summary>
        Public Sub SaveFile()
            Dim document As New XmlDocument
            If File.Exists(m_configFileName) Then
                document.Load(m_configFileName)
            Else
                document.AppendChild(document.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            End If
            Dim root As XmlElement = document.DocumentElement
            If root Is Nothing Then
                root = document.CreateElement("configuration")
                document.AppendChild(root)
            End If
            Dim appSettings As XmlElement = CType(root.SelectSingleNode("appSettings"), XmlElement)
            If appSettings Is Nothing Then
                appSettings = document.CreateElement("appSettings")
                root.AppendChild(appSettings)
            End If
            For Each pair As KeyValuePair(Of String, String) In m_fileValues
                Dim node As XmlElement = Nothing
                For Each add As XmlElement In appSettings.SelectNodes("add")
                    If String.Equals(add.GetAttribute("key"), pair.Key, StringComparison.OrdinalIgnoreCase) Then node = add
                Next
                If node Is Nothing Then
                    node = document.CreateElement("add")
                    node.SetAttribute("key", pair.Key)
                    appSettings.AppendChild(node)
                End If
                node.SetAttribute("value", pair.Value)
            Next
            Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(m_configFileName))
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            document.Save(m_configFileName)
        End Sub

        Private Function FileValue(ByVal key As String, ByVal defaultValue As String) As String
            Dim value As String = Nothing
            If m_fileValues.TryGetValue(key, value) Then Return value
            Return defaultValue
        End Function

        Private Sub SetFileValue(ByVal key As String, ByVal value As String)
            m_fileValues(key) = If(value, String.Empty)
        End Sub

        Private Function FileInteger(ByVal key As String, ByVal defaultValue As Integer) As Integer
            Dim result As Integer
            If Integer.TryParse(FileValue(key, String.Empty), NumberStyles.Integer, CultureInfo.InvariantCulture, result) Then Return result
            Return defaultValue
        End Function

        ''' <summary>
        ''' The engine of the database. An unknown or missing entry gives dbUnknown.
        ''' </summary>
        Public Property DatabaseType() As TDBAccessType
            Get
                Dim text As String = FileValue("DatabaseType", String.Empty).Trim()
                Dim number As Integer
                If Integer.TryParse(text, number) AndAlso [Enum].IsDefined(GetType(TDBAccessType), number) Then
                    Return CType(number, TDBAccessType)
                End If
                For Each name As String In [Enum].GetNames(GetType(TDBAccessType))
                    If String.Equals(name, text, StringComparison.OrdinalIgnoreCase) Then
                        Return CType([Enum].Parse(GetType(TDBAccessType), name), TDBAccessType)
                    End If
                Next
                Return TDBAccessType.dbUnknown
            End Get
            Set(ByVal value As TDBAccessType)
                SetFileValue("DatabaseType", value.ToString())
            End Set
        End Property

        Public Property ServerName() As String
            Get
                Return FileValue("ServerName", String.Empty)
            End Get
            Set(ByVal value As String)
                SetFileValue("ServerName", value)
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return FileValue("UserName", String.Empty)
            End Get
            Set(ByVal value As String)
                SetFileValue("UserName", value)
            End Set
        End Property

        Public Property UserPassword() As String
            Get
                Return FileValue("UserPassword", String.Empty)
            End Get
            Set(ByVal value As String)
                SetFileValue("UserPassword", value)
            End Set
        End Property

        Public Property DatabaseName() As String
            Get
                Return FileValue("DatabaseName", String.Empty)
            End Get
            Set(ByVal value As String)
                SetFileValue("DatabaseName", value)
            End Set
        End Property

        ''' <summary>
        ''' The database file of an Access database.
        ''' </summary>
        Public Property DatabasePath() As String
            Get
                Return FileValue("DatabasePath", String.Empty)
            End Get
            Set(ByVal value As String)
                SetFileValue("DatabasePath", value)
            End Set
        End Property

        Public Property OracleSID() As String
            Get
                Return FileValue("OracleSID", String.Empty)
            End Get
            Set(ByVal value As String)
                SetFileValue("OracleSID", value)
            End Set
        End Property

        Public Property UseThreading() As Boolean
            Get
                Return ToBoolean(FileValue("UseThreading", "False"))
            End Get
            Set(ByVal value As Boolean)
                SetFileValue("UseThreading", value.ToString())
            End Set
        End Property

        Public Property UseTransactions() As Boolean
            Get
                Return ToBoolean(FileValue("UseTransactions", "True"))
            End Get
            Set(ByVal value As Boolean)
                SetFileValue("UseTransactions", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' The object (location) of the workstation; 0 when it has none.
        ''' </summary>
        Public Property ObjectID() As Integer
            Get
                Return FileInteger("ObjectID", 0)
            End Get
            Set(ByVal value As Integer)
                SetFileValue("ObjectID", value.ToString(CultureInfo.InvariantCulture))
            End Set
        End Property

        Public Property FPPrintSource() As TPrintReceiptSource
            Get
                Return CType(FileInteger("FPPrintSource", 0), TPrintReceiptSource)
            End Get
            Set(ByVal value As TPrintReceiptSource)
                SetFileValue("FPPrintSource", CInt(value).ToString(CultureInfo.InvariantCulture))
            End Set
        End Property

        ''' <summary>
        ''' The base address of the smart printer's HTTP service.
        ''' </summary>
        Public Property SmartPrinterAddress() As String
            Get
                Return FileValue("SmartPrinterAddress", "http://127.0.0.1:4444")
            End Get
            Set(ByVal value As String)
                SetFileValue("SmartPrinterAddress", value)
            End Set
        End Property

        ''' <summary>
        ''' A fiscal printer is joined to the workstation.
        ''' </summary>
        Public Property PrintToFP() As Boolean
            Get
                Return ToBoolean(FileValue("PrintToFP", "False"))
            End Get
            Set(ByVal value As Boolean)
                SetFileValue("PrintToFP", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' A customer display is joined to the workstation.
        ''' </summary>
        Public Property ClientDisplayInfo() As Boolean
            Get
                Return ToBoolean(FileValue("ClientDisplayInfo", "False"))
            End Get
            Set(ByVal value As Boolean)
                SetFileValue("ClientDisplayInfo", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' The touch screen shows its toolbar.
        ''' </summary>
        Public Property ShowToolbar() As Boolean
            Get
                Return ToBoolean(FileValue("ShowToolbar", "True"))
            End Get
            Set(ByVal value As Boolean)
                SetFileValue("ShowToolbar", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' The folder of the program (its templates, pictures and documents are beside it).
        ''' </summary>
        Public ReadOnly Property ApplicationPath() As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory
            End Get
        End Property

        ''' <summary>
        ''' The Database engine that DatabaseType names.
        ''' </summary>
        Public ReadOnly Property DatabaseEngine() As Database.DatabaseTypes
            Get
                Select Case DatabaseType
                    Case TDBAccessType.Access
                        Return Database.DatabaseTypes.MSAccess
                    Case TDBAccessType.ODBC, TDBAccessType.OLE
                        Return Database.DatabaseTypes.SQLServer
                    Case TDBAccessType.ORCL
                        Return Database.DatabaseTypes.OracleSQL
                    Case Else
                        Return Database.DatabaseTypes.MySQL
                End Select
            End Get
        End Property

        ''' <summary>
        ''' A Database opened the way the settings file says.
        ''' </summary>
        Public Function CreateDatabase() As Database
            Dim db As Database
            If DatabaseType = TDBAccessType.Access Then
                db = New Database(DatabasePath)
            Else
                db = New Database(ServerName, UserName, UserPassword, DatabaseName, DatabaseEngine, OracleSID)
            End If
            db.UseThreading = UseThreading
            db.UseTransactions = UseTransactions
            Return db
        End Function

        ''' <summary>
        ''' The object of the workstation. With checkDatabase, an object that db no longer holds
        ''' gives 0; without it, db is not used (and may be Nothing).
        ''' </summary>
        Public Function GetObjectID(ByVal db As Database, ByVal checkDatabase As Boolean) As Integer
            Dim id As Integer = ObjectID
            If id = 0 OrElse Not checkDatabase Then Return id
            If db.ExecuteScalar("SELECT ID FROM objects WHERE ID = ?", id) Is Nothing Then Return 0
            Return id
        End Function

#End Region

#Region "Database"

        ''' <summary>
        ''' Set by the forms while they change settings from their own menus.
        ''' </summary>
        Public Property SetupMode() As Boolean
            Get
                Return m_setupMode
            End Get
            Set(ByVal value As Boolean)
                m_setupMode = value
            End Set
        End Property

        ''' <summary>
        ''' True when a setting of the database was given a new value that SaveChanges has not
        ''' written yet.
        ''' </summary>
        Public ReadOnly Property HasChanges() As Boolean
            Get
                Return m_changed.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Reads the warehouse's settings from the configuration table: the rows of the whole
        ''' warehouse (UserID -1), and the active user's own rows over them.
        ''' </summary>
        Public Sub Load(ByVal db As Database)
            m_dbValues.Clear()
            m_changed.Clear()
            Dim rows As DataTable = db.ExecuteDataset("SELECT [Key], [Value], UserID FROM configuration WHERE UserID = -1 OR UserID = ? ORDER BY ID",
                                                      ActiveUserID).Tables(0)
            For Each userRows As Boolean In New Boolean() {False, True}
                For Each row As DataRow In rows.Rows
                    If (CInt(row("UserID")) <> -1) = userRows Then
                        m_dbValues(CStr(row("Key"))) = If(IsDBNull(row("Value")), String.Empty, CStr(row("Value")))
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Writes every setting held for the database to the configuration table.
        ''' </summary>
        Public Sub Save(ByVal db As Database)
            SaveKeys(db, New List(Of String)(m_dbValues.Keys))
            m_changed.Clear()
        End Sub

        ''' <summary>
        ''' Writes the settings changed since the last Load or save to the configuration table.
        ''' </summary>
        Public Sub SaveChanges(ByVal db As Database)
            SaveKeys(db, New List(Of String)(m_changed))
            m_changed.Clear()
        End Sub

        Private Sub SaveKeys(ByVal db As Database, ByVal keys As List(Of String))
            If keys.Count = 0 Then Return
            db.BeginTransaction()
            Try
                For Each name As String In keys
                    Dim userID As Integer = If(IsUserKey(name), ActiveUserID, -1)
                    Dim value As String = m_dbValues(name)
                    If db.ExecuteNonQuery("UPDATE configuration SET [Value] = ? WHERE [Key] = ? AND UserID = ?", value, name, userID) = 0 _
                       AndAlso CInt(db.ExecuteScalar("SELECT COUNT(*) FROM configuration WHERE [Key] = ? AND UserID = ?", name, userID)) = 0 Then
                        db.ExecuteNonQuery("INSERT INTO configuration ([Key], [Value], UserID) VALUES (?, ?, ?)", name, value, userID)
                    End If
                Next
                db.CommitTransaction()
            Catch
                db.RollBackTransaction()
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The settings of the configuration table; [Key] is "configkey" and the number. Numbers
        ''' above 100 are the user's own settings.
        ''' </summary>
        Private Enum Key
            Country = 1
            Language = 2
            Lot = 3
            VATPrice = 4
            VATRegistration = 5
            Regulation18 = 6
            DecimalPlacesPrice = 7
            DocsByObjects = 8
            HideDeliveryPrices = 9
            WorkMethod = 10
            MustLogAdvancedData = 11
            HideQuantityInGoods = 12
            OperationsLockMode = 13
            OperationsLockDate = 14
            FiscalReceiptCalculationMode = 15
            DiscountCalculation = 16
            ''' <summary>The quantity precision; the store rebuild of Operations_DBL reads it in SQL.</summary>
            NumericPrecision = 17
            AllowChangeSalePrice = 18
            IsPaymentCashAllowed = 19
            PaymentMethod = 20
            DefaultQtty = 21
            PrintZeroPayment = 22
            RevisionPaymentType = 23
            TransferPriceOut = 24
            WriteOffByPriceOut = 25
            NegativeQtty = 26
            QuickInvoice = 27
            AllowSaleWithNoPrice = 28
            ColoredInvalidQtty = 29
            AutoPrepaid = 30
            CompleteRevision = 31
            AutoProduceMode = 32
            PriceRulesActive = 33
            PriceRulesPreview = 34
            DocumentModifyIsAllowed = 35
            MixedPayment = 36
            GroupPayment = 37
            LogoName = 38
            PrintPreview = 39
            DocStyle = 40
            PrintController = 41
            MelsatixEmail = 42
            MelsatixPassword = 43
            PrintLot = 44
            AdditionalColumns = 101
            WarningSaveChanges = 102
            SavingDraft = 103
            RestoringDraft = 104
            ChangeAllCurrencies = 105
            ExistingInvoiceDuplicate = 106
            StandardPrint = 107
            Assistant = 108
            UserDiscount = 109
            ObjectRegID = 110
        End Enum

        Private Shared Function KeyName(ByVal setting As Key) As String
            Return "configkey" & CInt(setting).ToString(CultureInfo.InvariantCulture)
        End Function

        Private Shared Function IsUserKey(ByVal name As String) As Boolean
            Dim number As Integer
            Return Integer.TryParse(name.Substring("configkey".Length), number) AndAlso number > 100
        End Function

        Private Function DbValue(ByVal setting As Key, ByVal defaultValue As String) As String
            Dim value As String = Nothing
            If m_dbValues.TryGetValue(KeyName(setting), value) Then Return value
            Return defaultValue
        End Function

        Private Sub SetDbValue(ByVal setting As Key, ByVal value As String)
            Dim name As String = KeyName(setting)
            Dim old As String = Nothing
            If m_dbValues.TryGetValue(name, old) AndAlso old = value Then Return
            m_dbValues(name) = If(value, String.Empty)
            m_changed.Add(name)
        End Sub

        Private Function DbBoolean(ByVal setting As Key, ByVal defaultValue As Boolean) As Boolean
            Return ToBoolean(DbValue(setting, If(defaultValue, "1", "0")))
        End Function

        Private Sub SetDbBoolean(ByVal setting As Key, ByVal value As Boolean)
            SetDbValue(setting, If(value, "1", "0"))
        End Sub

        Private Function DbInteger(ByVal setting As Key, ByVal defaultValue As Integer) As Integer
            Dim result As Integer
            If Integer.TryParse(DbValue(setting, String.Empty), NumberStyles.Integer, CultureInfo.InvariantCulture, result) Then Return result
            Return defaultValue
        End Function

        Private Sub SetDbInteger(ByVal setting As Key, ByVal value As Integer)
            SetDbValue(setting, value.ToString(CultureInfo.InvariantCulture))
        End Sub

        Private Function DbDouble(ByVal setting As Key, ByVal defaultValue As Double) As Double
            Dim result As Double
            If Double.TryParse(DbValue(setting, String.Empty), NumberStyles.Float, CultureInfo.InvariantCulture, result) Then Return result
            Return defaultValue
        End Function

        Private Sub SetDbDouble(ByVal setting As Key, ByVal value As Double)
            SetDbValue(setting, value.ToString("R", CultureInfo.InvariantCulture))
        End Sub

        Private Shared Function ToBoolean(ByVal text As String) As Boolean
            Select Case If(text, String.Empty).Trim().ToLowerInvariant()
                Case "1", "true", "-1", "yes"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

#End Region

#Region "Session"

        ''' <summary>
        ''' The user working with the program.
        ''' </summary>
        Public Property ActiveUserID() As Integer
            Get
                Return m_activeUserID
            End Get
            Set(ByVal value As Integer)
                m_activeUserID = value
            End Set
        End Property

#End Region

    End Class

End Namespace
