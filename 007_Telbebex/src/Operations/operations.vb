' Keeps a trade document's item lines (invoices, returns, sales and similar types) in an in-memory
' DataTable. Computed columns on that table derive VAT, row sums and display sums, while
' subclasses supply the sum expressions, captions and quantity filling. The protected constructor
' stores both databases, the configuration and the discount price object, loads configuration and
' then builds the tables. Setting OperType builds them again, so lines entered before a type
' change are replaced by an empty table. Each build runs in a fixed order: country check, line
' table with its event handlers, update table, print data set, source-number arrays, and, when
' lots are active, lot columns plus a lots table related to the lines inside a DataSet. Deleting a
' line recalculates totals unless suspendFlag is set, and Dispose releases the tables, data sets,
' payment and device managers.
Imports System.Resources
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup.Configuration
Imports Telbebex.Data
Imports Telbebex.WarehousePro
Imports Telbebex.Resources

Namespace Operations
Partial Public MustInherit Class operations
    Implements IDisposable

    ''' <summary>
    ''' Set once Dispose(Boolean) has run, whatever its argument, so any later Dispose call skips
    ''' all releasing.
    ''' </summary>
    Protected disposed As Boolean = False
    Protected m_docNumber As Integer
    ''' <summary>
    ''' Initialised when the instance is created, so a new document carries its construction time
    ''' until DocDate is assigned.
    ''' </summary>
    Protected m_docDate As DateTime = Now
    Protected m_partnerName As String
    Protected m_objectName As String
    Protected m_operatorName As String
    Private m_docNote As String = String.Empty
    Private m_partnerID As Integer
    Private m_objectID As Integer
    Private m_operatorID As Integer
    Private m_dsOperationLots As DataSet
    ''' <summary>
    ''' Filled by InitOperationTables from Config.Country; the OperType setter reads it to force
    ''' fiscal-device calculation with value discounts.
    ''' </summary>
    Private AlternativeCountrySwitch As Boolean
    Protected m_usedLotsInOperation As DataTable
    Protected m_lotsTable As DataTable
    Protected m_UpdateStore As DataTable
    Protected skipCalculateTotal As Boolean
    ''' <summary>
    ''' When True, deleting rows from OperationTable does not trigger CalculateTotal, so a caller
    ''' can remove many rows and total once afterwards.
    ''' </summary>
    Protected suspendFlag As Boolean
    Protected originalObjectID As Integer
    Protected m_operState As TOperationState = Nothing
    Protected m_operType As TOperType
    Protected m_operSign As Integer
    Protected m_cashReceipt As CashReceipt
    Private m_operationTable As DataTable
    ''' <summary>
    ''' Resources named "operations" are looked up in the assembly of the runtime type, so a
    ''' subclass compiled into another assembly reads that assembly's resources rather than this
    ''' one's.
    ''' </summary>
    Protected RM As ResourceManager = New ResourceManager("operations", Me.GetType().Assembly)
    Protected dbOperations As Database
    Protected dbReplication As Database
    Protected m_totalValue As Double
    Protected m_totalVAT As Double
    Protected m_totalSum As Double
    Protected m_SumToPay As Double
    Protected priceToDiscount As DiscountedPrice
    Protected calculationPrice As String
    Protected calculationVAT As String
    Protected IsVATIncluded As Boolean
    Protected isVATRegistered As Boolean
    Protected maxDiscount As Double
    Protected loggedUserID As Integer
    Protected IsDocsByObjects As Boolean
    Private printToCashRegister As Boolean
    ''' <summary>
    ''' Switched to CalculationMode.FiscalDevices by InitOperationTables for the listed countries
    ''' and by the OperType setter; nothing in this class switches it back to another mode.
    ''' </summary>
    Protected calcMode As CalculationMode
    Protected isSalePriceChangingEnabled As Boolean
    Protected discountMode As TDiscountMethod
    Protected IsNegativeQtty As Boolean
    Protected isAutoProducingEnabled As Boolean
    Protected IsPriceInHidden As Boolean
    Protected priceDecimalPlaces As Integer
    Protected lockedObjectID As Integer
    Protected IsLotsActive As Boolean
    Protected lotWorkType As TWorkMethod
    Protected m_priceGroupToUpdate As Telbebex.Common.CommonModule.GoodPriceGroup
    Protected m_payment As Payments
    Protected m_printData As DataSet
    Protected m_config As Telbebex.Setup.Configuration
    Protected m_isDeleteOperation As Boolean
    Protected docSourceOperType As TOperType = Nothing
    Protected dsChangePrices As ChangePricesDataSet
    Protected myCompanyFlag As Boolean
    Protected m_invalidData As TInvalidData
    Protected operOptions As TOperationOptions
    Private Const operationsTableWeight As Integer = 50
    Private m_priceRulesParam As PriceRules.PriceRuleParameter
    Private m_priceRulesResults As Collection
    Private m_showPriceRulesPreview As Boolean
    Private m_BONCreated As Boolean
    Private qttyDecimalPlaces As Integer
    Private hasDuplicateRows As Boolean
    Private scaleManager As ScalesDeviceManager
    Protected displayManager As DisplaysDeviceManager
    ''' <summary>
    ''' Starts empty and is emptied again by the constructor, so a new document carries no applied
    ''' price rules.
    ''' </summary>
    Private appliedPriceRules As String() = New String() {}
    Protected m_isImportProcessing As Boolean
    Protected isLogicalDeleting As Boolean
    Private Const floatDecimalPrice As String = "0.000001"
    Private updateFlag As Boolean
    Private dvFind As DataView
    Private previousFindKey As String = String.Empty
    Private matchCounter As Integer

    Public Event DocumentTotalChanged As DocumentTotalChangedEventHandler
    Public Event OperationSavingProgressChanged As OperationSavingProgressChangedEventHandler
    Public Event nextDocNumber As nextDocNumberEventHandler

    ''' <summary>
    ''' Each of these returns DataColumn expression text used while InitBaseTable builds the line
    ''' table; the text may refer to base columns and to columns from AddAdditionalTableColumns,
    ''' since those already exist when the computed columns are added.
    ''' </summary>
    Protected MustOverride Function GetExpressionRowSum() As String
    Protected MustOverride Function GetExpressionVATSum() As String
    Protected MustOverride Function GetExpressionDisplayVAT() As String
    Protected MustOverride Function GetExpressionDisplaySum() As String
    Protected MustOverride Function GetExpressionPaintPrice() As String
    Public MustOverride Function GetSpecificColumns() As String()
    Protected MustOverride Sub FillQuantity(ByVal rowIndex As Integer)

    ''' <summary>
    ''' Leaves databases, configuration and tables unset: InitOperationTables is not run, so
    ''' OperationTable and Config stay Nothing until something assigns them.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' m_config is stored before InitOperationTables because that method reads Config.Country, and
    ''' LoadConfiguration runs before the build so configuration-derived fields are in place when
    ''' IsLotsActive is checked.
    ''' </summary>
    Protected Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Telbebex.Setup.Configuration, ByVal prToDisc As DiscountedPrice)
        priceToDiscount = prToDisc
        dbOperations = dbApp
        dbReplication = dbRepl
        m_config = currentConfig
        LoadConfiguration()
        InitOperationTables()
        appliedPriceRules = New String() {}
        displayManager = New DisplaysDeviceManager()
        isLogicalDeleting = False
    End Sub

    ''' <summary>
    ''' Managed objects are released only when disposing is True, but disposed is set either way.
    ''' Handlers are removed from OperationTable before the table is disposed, so it no longer calls
    ''' back into this instance.
    ''' </summary>
    Public Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                If m_usedLotsInOperation IsNot Nothing Then
                    m_usedLotsInOperation.Dispose()
                    m_usedLotsInOperation = Nothing
                End If
                If m_lotsTable IsNot Nothing Then
                    m_lotsTable.Dispose()
                    m_lotsTable = Nothing
                End If
                If UpdateTable IsNot Nothing Then
                    UpdateTable.Dispose()
                    UpdateTable = Nothing
                End If
                If OperationTable IsNot Nothing Then
                    RemoveHandler OperationTable.ColumnChanged, AddressOf OperationTable_OnColumnChanged
                    RemoveHandler OperationTable.RowDeleted, AddressOf OperationTable_RowDeleted
                    OperationTable.Dispose()
                    OperationTable = Nothing
                End If
                If m_printData IsNot Nothing Then
                    m_printData.Dispose()
                    m_printData = Nothing
                End If
                ' OperationTable and m_lotsTable belong to this DataSet when lots are active, and
                ' they have already been disposed and dropped above, before the set itself is
                ' released.
                If m_dsOperationLots IsNot Nothing Then
                    m_dsOperationLots.Dispose()
                    m_dsOperationLots = Nothing
                End If
                If m_payment IsNot Nothing Then
                    m_payment.Dispose()
                    m_payment = Nothing
                End If
                If dsChangePrices IsNot Nothing Then
                    dsChangePrices.Dispose()
                    dsChangePrices = Nothing
                End If
                If scaleManager IsNot Nothing Then
                    scaleManager.Dispose()
                    scaleManager = Nothing
                End If
                If displayManager IsNot Nothing Then
                    displayManager.Dispose()
                    displayManager = Nothing
                End If
                If RM IsNot Nothing Then
                    RM = Nothing
                End If
            End If
        End If
        disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Public IDisposable entry; always takes the managed-release path of the overload.
        Dispose(True)
    End Sub

    Public ReadOnly Property GetLockedObjectID() As Integer
        Get
            Return lockedObjectID
        End Get
    End Property

    '/// Отметка дали операцията е с НДС или без НДС
    Public Property VATFlag() As Integer
        Get
            Return _VATFlag
        End Get
        Set(ByVal Value As Integer)
            _VATFlag = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 1, the same default the VATFlag column of OperationTable gives each new line.
    ''' </summary>
    Private _VATFlag As Integer = 1
    '/// ****** CONFIGURATION ******
    Public ReadOnly Property Config() As Telbebex.Setup.Configuration
        Get
            Return m_config
        End Get
    End Property
    Public ReadOnly Property dsPrint() As DataSet
        Get
            Return m_printData
        End Get
    End Property
    '    /////////////////////////////////////////////////////////////////////////
    '    // Description: Operations properties
    '    //
    Public Property Options() As TOperationOptions
        Get
            Return operOptions
        End Get

        Set
            operOptions = Value
        End Set
    End Property

    '    /////////////////////////////////////////////////////////////////////////
    '    // Description: Access to operation database
    '    // Returns:      Database object
    '    //
    Public ReadOnly Property DatabaseApplication() As Database
        Get
            Return dbOperations
        End Get
    End Property

    '    /////////////////////////////////////////////////////////////////////////
    '    // Description: Access to replication database
    '    // Returns:     Database object
    '    //
    Public ReadOnly Property DatabaseReplication() As Database
        Get
            Return dbReplication
        End Get
    End Property

    Public Property PartnerID() As Integer
        Get
            Return m_partnerID
        End Get

        Set
            m_partnerID = Value
            ' The hook runs after the field is stored, so an override already sees PartnerID
            ' holding the new value; the base hook does nothing.
            OnPartnerChanged(Value)
        End Set
    End Property

    Public Property ObjectID() As Integer
        Get
            Return m_objectID
        End Get

        Set
            ' Unlike PartnerID, assigning ObjectID raises no hook.
            m_objectID = Value
        End Set
    End Property


    Public Property OperatorID() As Integer
        Get
            Return m_operatorID
        End Get

        Set
            m_operatorID = Value
        End Set
    End Property

    Public Property DocNumber() As Integer
        Get
            Return m_docNumber
        End Get
        Set(ByVal value As Integer)
            m_docNumber = value
        End Set
    End Property
    Public Property DocSourceNumber() As Integer()
        Get
            Return m_docSourceNumber
        End Get
        Set(ByVal value As Integer())
            m_docSourceNumber = value
        End Set
    End Property

    ''' <summary>
    ''' InitOperationTables replaces this with a one-element array holding 0 on every build, so
    ''' after construction it is not Nothing.
    ''' </summary>
    Private m_docSourceNumber() As Integer
    '/// Номера на документи, за които е приложена трансформация
    Public Property TransformationSourceNumber() As Integer()
        Get
            Return _TransformationSourceNumber
        End Get
        Set(ByVal value As Integer())
            _TransformationSourceNumber = value
        End Set
    End Property
    Private _TransformationSourceNumber() As Integer
    Public Property DocDate() As Date
        Get
            Return m_docDate
        End Get
        Set(ByVal value As Date)
            m_docDate = value
        End Set
    End Property

    Public Property DocNote() As String
        Get
            Return m_docNote
        End Get
        Set(ByVal value As String)
            m_docNote = value
        End Set
    End Property

    Public Property OperType() As TOperType
        Get
            Return m_operType
        End Get
        Set(ByVal value As TOperType)
            ' In warehouse fiscal-receipt mode with PrintToFP on, the listed invoice, return and
            ' closure types switch calculation to fiscal devices with value discounts.
            ' AlternativeCountrySwitch is read here before InitOperationTables refreshes it, so it
            ' holds the value from the previous build, which comes from the same Config.Country.
            ' Neither branch resets calcMode or discountMode for other types.
            If Config.FiscalReceiptCalculationMode = TFiscalReceiptCalculationMode.WareHouse Then
                Select Case value
                    Case TOperType.Invoice,
                         TOperType.InvoiceClient, TOperType.InvoiceServer, TOperType.InvoicePartner, TOperType.InvoiceSubPartner,
                         TOperType.ReturnInvoice,
                         TOperType.ReturnSold, TOperType.ReturnGiven,
                         TOperType.ClosureSale
                        If m_config.PrintToFP Then
                            calcMode = CalculationMode.FiscalDevices
                            discountMode = TDiscountMethod.Value
                        End If
                End Select
            End If
            If AlternativeCountrySwitch Then
                calcMode = CalculationMode.FiscalDevices
                discountMode = TDiscountMethod.Value
            End If
            ' The type is stored before the rebuild, so the derived expression methods called
            ' during it see the new type; the rebuild replaces OperationTable and drops all
            ' existing lines.
            m_operType = value
            InitOperationTables()
        End Set
    End Property

    Public ReadOnly Property PartnerName() As String
        Get
            Return m_partnerName
        End Get
    End Property

    Public ReadOnly Property ObjectName() As String
        Get
            Return m_objectName
        End Get
    End Property

    Public ReadOnly Property OperatorName() As String
        Get
            Return m_operatorName
        End Get
    End Property
    '          /// ****** BASE OPERATION TABLE ******
    Public Property OperationTable() As DataTable
        Get
            Return m_operationTable
        End Get
        Set(ByVal value As DataTable)
            ' The setter only swaps the reference; the column-change and row-deleted handlers are
            ' attached by InitBaseTable, not here.
            m_operationTable = value
        End Set
    End Property
    Public Property UpdateTable() As DataTable
        Get
            Return m_UpdateStore
        End Get
        Set(ByVal value As DataTable)
            m_UpdateStore = value
        End Set
    End Property
    Public ReadOnly Property OperationLots() As DataSet
        Get
            ' Only InitLotsTable assigns this set, so it stays Nothing until a table build runs
            ' with IsLotsActive set.
            Return m_dsOperationLots
        End Get
    End Property
    '#(table OSSVATGroups):#
    Public Property OSSVATGroups As DataView
    '/// Ценова група, щ която ще се обновяват цените на избраните стоки
    Public Property PriceGroupToUpdate() As Telbebex.Common.CommonModule.GoodPriceGroup
        Get
            Return m_priceGroupToUpdate
        End Get
        Set(ByVal value As Telbebex.Common.CommonModule.GoodPriceGroup)
            m_priceGroupToUpdate = value
        End Set
    End Property

    '     /// ***** PRICES *****
    Public ReadOnly Property TotalValue() As Double
        Get
            ' These totals only return stored fields; reading them does not recalculate anything.
            Return m_totalValue
        End Get
    End Property

    Public ReadOnly Property TotalVAT() As Double
        Get
            Return m_totalVAT
        End Get
    End Property

    Public ReadOnly Property TotalSum() As Double
        Get
            Return m_totalSum
        End Get
    End Property

    Public ReadOnly Property SumToPay() As Double
        Get
            Return m_SumToPay
        End Get
    End Property

    Public ReadOnly Property InvalidData() As TInvalidData
        Get
            Return m_invalidData
        End Get
    End Property
    '     /// ***** STATUS *****
    '/// Състояние на данъчен документ

    Public Property OperState() As TOperationState
        Get
            Return m_operState
        End Get
        Set(ByVal value As TOperationState)
            m_operState = value
        End Set
    End Property

    Public ReadOnly Property Payment() As Payments
        Get
            Return m_payment
        End Get
    End Property
    '/// Таблица с партиди, използвани в операцията.
    Public ReadOnly Property LotsInOperation As DataTable
        Get
            Return m_usedLotsInOperation
        End Get
    End Property
    '/// ***** OPERATION DANGER FUNCTION *******
    Public MustOverride Function GetFormText() As String
    Public MustOverride Function GetCaptionText() As String
    Friend MustOverride Function GetSerializationFileName() As String

    Public MustOverride Function GetHelpKeyword() As String
    '      /// ****** PRINT DOCUMENTS ******
    '/// Вярно, ако данъчният документ е създаден от данъчна каса
    Friend Property BONCreated() As Boolean
        Get
            Return m_BONCreated
        End Get
        Set(ByVal value As Boolean)
            m_BONCreated = value
        End Set
    End Property

    Friend ReadOnly Property CashReceipt() As CashReceipt
        Get
            Return m_cashReceipt
        End Get
    End Property
    '///[ Price Changed ]
    '// Променени по аномалия цени при продажба разхлабена стока в единица,
    '// различна от базовата.Използва се за актуализиране на ценовите групи.
    Public ReadOnly Property HasChangedPrices() As Boolean
        Get
            ' True as soon as a ChangePricesDataSet object exists, whether or not it holds any
            ' rows.
            Return (dsChangePrices IsNot Nothing)
        End Get
    End Property
    '/// Връща списък на променените цени
    Public ReadOnly Property ChangePricesDataSet() As ChangePricesDataSet
        Get
            Return dsChangePrices
        End Get
    End Property
    '#(property PriceRulesConfirmed):#
    Public Property PriceRulesConfirmed As Boolean
        Get
            Return _priceRulesConfirmed
        End Get
        Set(ByVal value As Boolean)
            _priceRulesConfirmed = value
        End Set
    End Property

    Private _priceRulesConfirmed As Boolean

    Public Property HasAdvancePaymentFromPriceRule As Boolean
        Get
            Return _paymentFromPR
        End Get
        Set(ByVal value As Boolean)
            _paymentFromPR = value
        End Set
    End Property

    Private _paymentFromPR As Boolean = False
    '/// Данни от колектора за промяна начин на отчитане при печат след освобождаване заключени таблици
    Public WriteOnly Property ModifySourceDoc() As TModifySourceDoc
        Set(ByVal value As TModifySourceDoc)
            ' Write-only: the value is kept for later processing and cannot be read back through
            ' this property.
            m_ModifySourceDoc = value
        End Set
    End Property
    Private m_ModifySourceDoc As TModifySourceDoc
    '/// Вход през тъчскрийн терминал
    Public Property IsTouchScreen() As Boolean
        Get
            Return m_IsTouchScreen
        End Get
        Set(ByVal value As Boolean)
            m_IsTouchScreen = value
        End Set
    End Property
    Protected m_IsTouchScreen As Boolean
    '/// Извършване на автоматично произвеждане при продажба
    Public Property IsAutoProductionAfterSale() As Boolean
        Get
            Return m_isAutoProductionAfterSale
        End Get
        Set(ByVal value As Boolean)
            m_isAutoProductionAfterSale = value
        End Set
    End Property
    Private m_isAutoProductionAfterSale As Boolean
    '/// Отметка дали операцията е в процес на импорт
    Public ReadOnly Property IsImportProcessing() As Boolean
        Get
            Return m_isImportProcessing
        End Get
    End Property
    '/// Данъчна логика за регистрация в ОSS
    Protected Property VATGroupsByCountries() As DataTable = New DataTable("OSSVATGroups")
    '/// Актуализиране на общата сума на над отделни редове
    Private Sub OperationTable_RowDeleted(ByVal sender As System.Object, ByVal e As System.Data.DataRowChangeEventArgs)
        ' RowDeleted fires once per removed row, so without suspendFlag deleting n rows runs
        ' CalculateTotal n times.
        If Not suspendFlag Then
            CalculateTotal()
        End If
    End Sub
    '      /// ****** PARTNER SUBROUTINE ******
    Protected Overridable Sub OnPartnerChanged(ByVal partnerID As Integer)
    End Sub

    '      /// ****** OPERATION INITIALITION ******
    Protected Overridable Sub InitOperationTables()
        ' Seven countries set AlternativeCountrySwitch. For them calcMode becomes FiscalDevices on
        ' every build, while other countries keep whatever calcMode already holds.
        Select Case Me.Config.Country
            Case TCountry.Bosnia, TCountry.Italy, TCountry.Ireland, _
                 TCountry.Romania, TCountry.Spain, TCountry.USA, TCountry.China

                AlternativeCountrySwitch = True
            Case Else
                AlternativeCountrySwitch = False
        End Select

        If AlternativeCountrySwitch Then
            calcMode = CalculationMode.FiscalDevices
        End If
        ' Order matters: InitBaseTable must create OperationTable before the lot columns are
        ' appended and before InitLotsTable adds that table to a DataSet.
        InitBaseTable()
        InitUpdateTable()
        m_printData = New DataSet("PrintData")

        ' New Integer(0) {} has upper bound 0, giving one element with value 0, so index 0 can be
        ' read right after a build.
        m_docSourceNumber = New Integer(0) {}
        TransformationSourceNumber = New Integer(0) {}

        If IsLotsActive Then
            '/// създаване името на партидата
            Dim dcLotName As New DataColumn("LotName", GetType(String))
            dcLotName.DefaultValue = String.Empty
            OperationTable.Columns.Add(dcLotName)
            '/// създаване поле за ID на лота
            Dim dcLotID As New DataColumn("LotID", GetType(String))
            dcLotID.DefaultValue = 1
            OperationTable.Columns.Add(dcLotID)


            InitLotsTable()

            InitLotsInOperationTable()
        End If
    End Sub

    Private Sub InitBaseTable()
        ' A new table is made on every build; the previous one is replaced along with its rows,
        ' and the handlers below are attached to the new table.
        OperationTable = New DataTable("Operation")
        OperationTable.Columns.Clear()
        AddHandler OperationTable.ColumnChanged, AddressOf OperationTable_OnColumnChanged
        AddHandler OperationTable.RowDeleted, AddressOf OperationTable_RowDeleted

        Dim tmpCol As New DataColumn("RowNumber", GetType(Integer))
        tmpCol.AutoIncrement = True
        tmpCol.AutoIncrementSeed = 1
        tmpCol.AutoIncrementStep = 1
        tmpCol.ReadOnly = True
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("SortIndex", GetType(Integer))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("GoodID", GetType(Integer))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Code", GetType(String))
        tmpCol.DefaultValue = String.Empty
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Barcode1", GetType(String))
        tmpCol.DefaultValue = String.Empty
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Catalog1", GetType(String))
        tmpCol.DefaultValue = String.Empty
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("OriginalName", GetType(String))
        tmpCol.DefaultValue = String.Empty
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Name", GetType(String))
        tmpCol.DefaultValue = String.Empty
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Measure", GetType(String))
        ' The default is read from the resource dictionary once, when the column is created, and
        ' every new line then gets that stored text.
        tmpCol.DefaultValue = Dictionary.GetResource("strMeasureNumber")
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Ratio", GetType(Double))
        tmpCol.DefaultValue = 1
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("ItemRatio", GetType(Double))
        tmpCol.DefaultValue = 1
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Quantity", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("StoreQuantity", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("OriginalPriceIn", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("PriceIn", GetType(Decimal))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("OriginalPriceOut", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("PriceOut", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Discount", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("IsFixedPrice", GetType(Boolean))
        tmpCol.DefaultValue = False
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("FixedPrice", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("GoodType", GetType(Integer))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("CurrencyRate", GetType(Double))
        tmpCol.DefaultValue = 1
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("VATValue", GetType(Double))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("VATFlag", GetType(Integer))
        tmpCol.DefaultValue = 1
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("VATIn", GetType(Double))
        ' VATIn and VATOut come from GetVATExpression on the named price column and are added
        ' before the subclass sum expressions, so those expressions can refer to them.
        tmpCol.Expression = GetVATExpression("PriceIn")
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("VATOut", GetType(Double))
        tmpCol.Expression = GetVATExpression("PriceOut")
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("CurrencyID", GetType(Integer))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Currency", GetType(String))
        tmpCol.DefaultValue = String.Empty
        OperationTable.Columns.Add(tmpCol)

        ' Subclass hook; columns added here exist before RowSum and the other computed columns, so
        ' the derived expressions may use them.
        AddAdditionalTableColumns()

        ' DataColumn expressions are checked when the column is added, so an expression naming a
        ' column not yet in the table fails at this point.
        tmpCol = New DataColumn("RowSum", GetType(Double))
        tmpCol.Expression = GetExpressionRowSum()
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("VATSum", GetType(Double))
        tmpCol.Expression = GetExpressionVATSum()
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("DisplayVAT", GetType(Double))
        tmpCol.Expression = GetExpressionDisplayVAT()
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("DisplaySum", GetType(Double))
        tmpCol.Expression = GetExpressionDisplaySum()
        OperationTable.Columns.Add(tmpCol)

        ' Both depend on DisplaySum and DisplayVAT and must stay after them; for example,
        ' DisplaySum 100 with CurrencyRate 1.95583 gives DocumentSum 195.583.
        tmpCol = New DataColumn("DocumentSum", GetType(Double))
        tmpCol.Expression = "DisplaySum * CurrencyRate"
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("DocumentVATSum", GetType(Double))
        tmpCol.Expression = "DisplayVAT * CurrencyRate"
        OperationTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("IsRecipe", GetType(Boolean))
        tmpCol.DefaultValue = False
        OperationTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("PaintQtty", GetType(Boolean))
        ' True when a line asks for more than is in stock, e.g. Quantity 5 against StoreQuantity
        ' 3; a quantity equal to stock gives False.
        tmpCol.Expression = "Quantity > StoreQuantity"
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("PaintPrice", GetType(Boolean))
        tmpCol.Expression = GetExpressionPaintPrice()
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("PaintDuplicate", GetType(Boolean))
        tmpCol.DefaultValue = False
        OperationTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("UserRealTime", GetType(DateTime))
        tmpCol.DefaultValue = Nothing
        OperationTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn("Note", GetType(String))
        tmpCol.DefaultValue = ""
        OperationTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("Acct", GetType(Integer))
        tmpCol.DefaultValue = 0
        OperationTable.Columns.Add(tmpCol)
        ' #(colum LabeledItem):#
        tmpCol = New DataColumn("LabeledItem", GetType(Telbebex.Common.CommonModule.TLabeledItemType))
        tmpCol.DefaultValue = Nothing
        OperationTable.Columns.Add(tmpCol)
        tmpCol.Dispose()
    End Sub
    '/// Добавяне на допълнителни колони към таблицата с Артикули в ДО
    Protected Overridable Sub AddAdditionalTableColumns()
    End Sub

    Private Sub InitLotsTable()
        ' Each lot row belongs to the line whose RowNumber equals its OperationID and whose GoodID
        ' matches, through the GoodLots relation built below.
        m_lotsTable = New DataTable("Lots")
        m_lotsTable.Columns.Clear()

        Dim tmpCol As New DataColumn("OperationID", GetType(Integer))
        tmpCol.DefaultValue = 1
        tmpCol.ReadOnly = True
        m_lotsTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("GoodID", GetType(Integer))
        tmpCol.DefaultValue = 0
        m_lotsTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("SerialNo", GetType(String))
        tmpCol.DefaultValue = " "
        m_lotsTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("EndDate", GetType(DateTime))
        tmpCol.DefaultValue = Nothing
        m_lotsTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("ProductionDate", GetType(DateTime))
        tmpCol.DefaultValue = Nothing
        m_lotsTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn("Location", GetType(String))
        tmpCol.DefaultValue = " "
        m_lotsTable.Columns.Add(tmpCol)

        tmpCol.Dispose()


        m_dsOperationLots = New DataSet("OperationLots")
        ' A DataTable can belong to only one DataSet; this works because InitBaseTable has just
        ' created a fresh OperationTable.
        m_dsOperationLots.Tables.Add(OperationTable)
        m_dsOperationLots.Tables.Add(m_lotsTable)
        ' With constraints off, lot rows whose OperationID and GoodID match no line are accepted,
        ' and the key columns on the line table are not forced to be unique.
        m_dsOperationLots.EnforceConstraints = False

        Dim lotsInOperationkey() As DataColumn
        ReDim lotsInOperationkey(1)
        lotsInOperationkey(0) = OperationTable.Columns("RowNumber")
        lotsInOperationkey(1) = OperationTable.Columns("GoodID")

        Dim parentLotsColumns() As DataColumn
        ReDim parentLotsColumns(1)
        parentLotsColumns(0) = m_lotsTable.Columns("OperationID")
        parentLotsColumns(1) = m_lotsTable.Columns("GoodID")

        ' Relations.Add takes the parent columns first, so OperationTable (RowNumber, GoodID) is
        ' the parent and the lots table (OperationID, GoodID) is the child; a line's lots are
        ' reached as child rows of GoodLots.
        m_dsOperationLots.Relations.Add("GoodLots", lotsInOperationkey, parentLotsColumns)

    End Sub

    ''' <summary>
    ''' Builds a standalone table, outside OperationLots and with no relation, listing the lots
    ''' drawn on per good with their quantities, prices and dates; it is Protected so subclasses can
    ''' rebuild it themselves.
    ''' </summary>
    Protected Sub InitLotsInOperationTable()
        '/// Таблица за партидите за коригиране в операцията
        m_usedLotsInOperation = New DataTable("GoodLots")
        m_usedLotsInOperation.Columns.Clear()

        '/// ред на партидата
        Dim tmpCol As New DataColumn("RowNumber", GetType(Integer))
        ' Lot rows are numbered 1, 2, 3 independently of the line numbers in OperationTable, and
        ' the numbering restarts whenever the table is rebuilt.
        tmpCol.AutoIncrement = True
        tmpCol.AutoIncrementSeed = 1
        tmpCol.AutoIncrementStep = 1
        tmpCol.ReadOnly = True
        m_usedLotsInOperation.Columns.Add(tmpCol)
        ' код на стока
        tmpCol = New DataColumn("GoodID", GetType(Integer))
        tmpCol.DefaultValue = 0
        m_usedLotsInOperation.Columns.Add(tmpCol)
        ' общо количество на всички лотове за стоката в текущия документ
        tmpCol = New DataColumn("StoreQtty", GetType(Double))
        tmpCol.DefaultValue = 0
        m_usedLotsInOperation.Columns.Add(tmpCol)
        ' бален остатък при разпределяне на общото количество за лотовете
        tmpCol = New DataColumn("RemainingQtty", GetType(Double))
        tmpCol.DefaultValue = 0
        m_usedLotsInOperation.Columns.Add(tmpCol)
        '/// количество на лота
        tmpCol = New DataColumn("LotQtty", GetType(Double))
        tmpCol.DefaultValue = 0
        m_usedLotsInOperation.Columns.Add(tmpCol)
        '/// цена на лота
        tmpCol = New DataColumn("LotPrice", GetType(Double))
        tmpCol.DefaultValue = 0
        m_usedLotsInOperation.Columns.Add(tmpCol)
        '/// partida name
        tmpCol = New DataColumn("LotName", GetType(String))
        tmpCol.DefaultValue = String.Empty
        m_usedLotsInOperation.Columns.Add(tmpCol)
        '/// partida id
        tmpCol = New DataColumn("LotID", GetType(Integer))
        tmpCol.DefaultValue = 0
        m_usedLotsInOperation.Columns.Add(tmpCol)

        tmpCol = New DataColumn("SerialNo", GetType(String))
        tmpCol.DefaultValue = " "
        m_usedLotsInOperation.Columns.Add(tmpCol)

        tmpCol = New DataColumn("EndDate", GetType(DateTime))
        tmpCol.DefaultValue = Nothing
        m_usedLotsInOperation.Columns.Add(tmpCol)

        tmpCol = New DataColumn("ProductionDate", GetType(DateTime))
        tmpCol.DefaultValue = Nothing
        m_usedLotsInOperation.Columns.Add(tmpCol)

        tmpCol = New DataColumn("Location", GetType(String))
        tmpCol.DefaultValue = " "
        m_usedLotsInOperation.Columns.Add(tmpCol)

    End Sub
End Class
End Namespace
