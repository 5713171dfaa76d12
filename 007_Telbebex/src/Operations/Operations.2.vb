' Sets up payment records, turns them into cash-receipt amounts, and loads rows into the operation
' table from a saved document, from source documents, or from import tables. The load and import
' methods get OperationData lists from GetDataForOperation or GetDataForTransformation, clear
' OperationTable, reset its auto-increment column, add one row per item, and then call
' CalculateTotal. On the payment side, InitPayment creates or reopens m_payment, PatchPaymentTable
' rewrites its PaymentTable, and AddPaymentInfoToCashReceipt reads that table into m_cashReceipt.
' InitReceiptData must run before AddPaymentInfoToCashReceipt, because it is what creates
' m_cashReceipt.
Imports Telbebex.Common.CommonModule

Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Data.Classes
Imports Telbebex.Common.Classes
Imports Telbebex.Operations.PriceRules
Imports Telbebex.Operations.Returns
Imports Telbebex.Resources.Dictionary

Imports Telbebex.Data.Classes.Database
Imports Microsoft.VisualBasic.Devices
Imports System.Drawing.Printing

Namespace Operations
    Partial Public MustInherit Class operations
        Implements IDisposable

#Region "Member Variables"

#End Region

#Region "Properties"

#End Region

#Region " Init "
        ''' <summary>
        ''' Builds a new UpdateTable that holds only a schema. Every column gets a default, so a row
        ''' added without setting all fields still holds 0, an empty string, GoodType.Standard or
        ''' False. The method is Overridable, so a derived operation can change the layout.
        ''' </summary>
        Protected Overridable Sub InitUpdateTable()
            UpdateTable = New DataTable("UpdateTable")
            UpdateTable.Columns.Clear()

            Dim col As DataColumn
            col = New DataColumn("RowIndex", GetType(System.Int32)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("ObjectID", GetType(System.Int32)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("GoodID", GetType(System.Int32)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("GoodName", GetType(System.String)) With {.DefaultValue = String.Empty}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("Quantity", GetType(System.Double)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("LotName", GetType(System.String)) With {.DefaultValue = String.Empty}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("LotPrice", GetType(System.Double)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("LotID", GetType(System.Int32)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("StoreQtty", GetType(System.Double)) With {.DefaultValue = 0}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("GoodType", GetType(GoodType)) With {.DefaultValue = GoodType.Standard}
            UpdateTable.Columns.Add(col)

            col = New DataColumn("IsRecipe", GetType(System.Boolean)) With {.DefaultValue = False}
            UpdateTable.Columns.Add(col)
            col.Dispose()
        End Sub

        Public Sub InitPayment(ByVal AddNew As Boolean, Optional ByVal Acct As Long = 0)
            Dim endDate As Date
            Dim paymentDays As Integer

            ' The due date is the document date plus the partner's PaymentDays. For example, a
            ' document dated on day 1 with PaymentDays 30 gets an end date of day 31. A value of 0
            ' makes the end date the document date.
            paymentDays = CInt(dbReplication.ExecuteScalar("SELECT PaymentDays FROM partners WHERE ID =  ?", _
                                                                    New Object() {PartnerID}))
            endDate = m_docDate.AddDays(paymentDays)
            displayManager.SendTotal(m_SumToPay)

            ' For a new document, the whole m_SumToPay is recorded as debt, with nothing paid and
            ' mode None. Otherwise the existing payments for m_docNumber are reloaded and patched.
            If AddNew Then

                Dim paymentData As New Payment

                With paymentData
                    .Acct = Acct
                    .OperType = m_operType
                    .PartnerID = m_partnerID
                    .PaymentDate = m_docDate
                    .EndDate = endDate.ToShortDateString
                    .DebtSum = m_SumToPay
                    .PaidSum = 0
                    .PaymentMode = PaymentMode.None
                    ' Payment type ID 2 is used only when cash is not allowed by config and the
                    ' operation is ExportProducts, Reserve or Expenses. Every other case gets ID
                    ' 1.
                    If Config.IsPaymentCashAllowed OrElse _
                        (m_operType <> TOperType.ExportProducts AndAlso _
                         m_operType <> TOperType.Reserve AndAlso _
                         m_operType <> TOperType.Expenses) Then
                        .PaymentTypeID = 1
                    Else
                        .PaymentTypeID = 2
                    End If
                    .TransactionNumber = " "
                End With

                m_payment = New Payments(dbOperations, dbReplication, m_config, paymentData, m_objectID, m_operatorID)

                ' AndAlso short-circuits, so the null check on m_priceRulesParam guards the later
                ' PaymentTransaction read. An advance payment is registered only when all five
                ' conditions hold.
                If m_priceRulesParam IsNot Nothing AndAlso Options.ApplyPriceRules AndAlso PriceRulesConfirmed AndAlso _
                    HasAdvancePaymentFromPriceRule AndAlso m_priceRulesParam.PaymentTransaction > 0 Then
                    m_payment.AdvancePayment(m_priceRulesParam.PaymentTransaction, TPaymentType.Cash, 1, m_partnerID, m_objectID, 0, 0.0, True)
                End If
            Else

                m_payment = New Payments(dbOperations, dbReplication, m_config, CLng(m_docNumber), m_operType, m_partnerID, m_objectID, m_operatorID)

                ' Assumes the reloaded PaymentTable has at least one row. Its first row is
                ' overwritten with the current total and document date so the stored debt follows
                ' edits to the document.
                m_payment.PaymentTable.Rows(0)("Qtty") = m_SumToPay
                m_payment.PaymentTable.Rows(0)("CurrentDate") = m_docDate.ToShortDateString
                ' When that first row is already a Payment-mode row, a fresh Payment carrying the
                ' full sum as unpaid debt is passed to PatchOperationPayment.
                If CInt(m_payment.PaymentTable.Rows(0)("Mode")) = CInt(PaymentMode.Payment) Then
                    Dim paymentData As New Payment
                    With paymentData
                        .Acct = m_docNumber
                        .OperType = m_operType
                        .PartnerID = m_partnerID
                        .PaymentDate = m_docDate
                        .EndDate = endDate.ToShortDateString
                        .DebtSum = m_SumToPay
                        .PaidSum = 0
                        .PaymentMode = PaymentMode.None
                        If Config.IsPaymentCashAllowed OrElse _
                            (m_operType <> TOperType.ExportProducts AndAlso _
                             m_operType <> TOperType.Reserve AndAlso _
                             m_operType <> TOperType.Expenses) Then
                            .PaymentTypeID = 1
                        Else
                            .PaymentTypeID = 2
                        End If
                        .TransactionNumber = " "
                    End With
                    m_payment.PatchOperationPayment(paymentData)
                End If
            End If
        End Sub

#End Region

#Region " Cash Register "

        ''' <summary>
        ''' Rebuilds PaymentTable from scratch. First it adds a mode-None row holding the full
        ''' debtAmount, then one Payment row per entry of paymentData whose PaidAmount is above
        ''' zero. Each Payment row is capped at the debt still uncovered.
        ''' </summary>
        Public Sub PatchPaymentTable(ByVal debtAmount As Double, ByVal paymentData As DataTable)
            Dim row As DataRow
            Dim rowAmount As Double

            m_payment.PaymentTable.Clear()

            row = m_payment.PaymentTable.NewRow
            row("Acct") = m_docNumber
            row("OperType") = m_operType
            row("PartnerID") = m_partnerID
            row("Qtty") = debtAmount
            row("Mode") = PaymentMode.None
            row("CurrentDate") = Now.ToShortDateString
            row("Type") = 1
            row("Sign") = 0
            m_payment.PaymentTable.Rows.Add(row)

            Dim remainingAmount As Double = debtAmount
            ' Walks paymentData from its last row to its first. For example, with debt 100 and
            ' rows read as card 70 and then cash 50, this gives card 70 and cash 30 (Math.Min(30,
            ' 50)). The remainder then reaches 0 and the loop stops, so earlier rows are not used.
            For i As Integer = paymentData.Rows.Count - 1 To 0 Step -1
                Dim dataRow As DataRow = paymentData.Rows(i)

                Dim paidAmount As Double = CDbl(dataRow("PaidAmount"))
                If paidAmount > 0 Then
                    Dim usedAmount As Double = Math.Min(remainingAmount, paidAmount)

                    row = m_payment.PaymentTable.NewRow
                    row("Acct") = m_docNumber
                    row("OperType") = m_operType
                    row("PartnerID") = m_partnerID
                    row("Qtty") = usedAmount
                    row("Mode") = PaymentMode.Payment
                    row("CurrentDate") = Now.ToShortDateString
                    row("Type") = CInt(dataRow("PaymentTypeID"))
                    row("PayType") = dataRow("PaymentTypeName")
                    row("Sign") = 0
                    row("TransactionNumber") = CStr(IIf(CBool(dataRow("IsAdvancedPayment")), GetResource("strAdvancePayment"), " "))

                    m_payment.PaymentTable.Rows.Add(row)

                    ' An advance-paid entry gets a second row for the same amount, with OperType
                    ' Advanced, mode None and Type 5. AddPaymentInfoToCashReceipt reads such rows
                    ' as PaidAdvanced.
                    If CBool(dataRow("IsAdvancedPayment")) Then
                        row = m_payment.PaymentTable.NewRow
                        row("Acct") = m_docNumber
                        row("OperType") = CInt(TOperType.Advanced)
                        row("PartnerID") = m_partnerID
                        row("Qtty") = usedAmount
                        row("Mode") = PaymentMode.None
                        row("CurrentDate") = Now.ToShortDateString
                        row("Type") = 5
                        row("PayType") = dataRow("PaymentTypeName")
                        row("Sign") = 0

                        m_payment.PaymentTable.Rows.Add(row)
                    End If

                    remainingAmount -= usedAmount

                    If remainingAmount <= 0 Then Exit For
                End If
            Next

            ' The count includes the debt row. So two payment rows, or one payment row plus its
            ' advance row (three rows in all), both mark the payment as mixed.
            If m_payment.PaymentTable.Rows.Count > 2 Then
                m_payment.IsMixedPayment = True
            End If
        End Sub

        ''' <summary>
        ''' Add payment info to cash receipt
        ''' </summary>
        Public Sub AddPaymentInfoToCashReceipt()
            ' A CashReceiptPaidAmount of -1 is treated as unset and is replaced by the receipt
            ' total.
            m_cashReceipt.Total = TotalSum
            If m_payment.CashReceiptPaidAmount = -1 Then m_payment.CashReceiptPaidAmount = m_cashReceipt.Total

            ' Unless this is a mixed payment in POS mode, Payment-mode amounts are added together
            ' and Advanced amounts are subtracted. The net result goes to the single method of the
            ' last Payment-mode row seen. The mode-None debt row is ignored.
            If Not m_payment.IsMixedPayment OrElse Not Options.POSMode Then

                Dim paidAmount As Double
                Dim paymentMethod As TPaymentType
                For Each row As DataRow In m_payment.PaymentTable.Rows
                    Dim paymentTypesData As PaymentTypes = New PaymentTypes(DatabaseApplication, DatabaseReplication)

                    Dim amount As Double = CDbl(row("Qtty"))
                    If amount > 0 Then

                        ' With a pair from PatchPaymentTable, such as a payment row of 40 and an
                        ' advance row of 40, paidAmount nets to 0 and PaidAdvanced becomes 40. If
                        ' there are several Advanced rows, the last one sets PaidAdvanced.
                        If CInt(row("OperType")) = CInt(TOperType.Advanced) Then
                            m_cashReceipt.PaidAdvanced = amount
                            paidAmount -= amount
                        Else

                            If CInt(row("Mode")) = CInt(PaymentMode.Payment) Then
                                paidAmount += amount
                                paymentMethod = paymentTypesData.GetPaymentMethodByID(CInt(row("Type")))
                            End If
                        End If
                    End If
                Next

                Select Case paymentMethod
                    ' Outside POS mode, cash and card are capped at the receipt total. In POS mode
                    ' they take the larger of paidAmount and CashReceiptPaidAmount. For example,
                    ' paid 80 with CashReceiptPaidAmount 100 gives 100.
                    Case TPaymentType.Cash
                        If Not Options.POSMode Then
                            m_cashReceipt.PaidCash = Math.Min(paidAmount, m_cashReceipt.Total)
                        Else
                            m_cashReceipt.PaidCash = Math.Max(paidAmount, m_payment.CashReceiptPaidAmount)
                        End If
                    ' Bank, voucher, points and the Other types take paidAmount as it is, with no
                    ' cap.
                    Case TPaymentType.Bank
                        m_cashReceipt.PaidBank = paidAmount
                    Case TPaymentType.Card
                        If Not Options.POSMode Then
                            m_cashReceipt.PaidCard = Math.Min(paidAmount, m_cashReceipt.Total)
                        Else
                            m_cashReceipt.PaidCard = Math.Max(paidAmount, m_payment.CashReceiptPaidAmount)
                        End If
                    Case TPaymentType.Voucher
                        m_cashReceipt.PaidVoucher = paidAmount
                    Case TPaymentType.Other1
                        m_cashReceipt.PaidOther1 = paidAmount
                    Case TPaymentType.Other2
                        m_cashReceipt.PaidOther2 = paidAmount
                    Case TPaymentType.Other3
                        m_cashReceipt.PaidOther3 = paidAmount
                    Case TPaymentType.Other4
                        m_cashReceipt.PaidOther4 = paidAmount
                    Case TPaymentType.ElectronicPoints
                        m_cashReceipt.PaidElectronicPoints = paidAmount
                    Case Else
                End Select
            Else
                ' Mixed payment in POS mode: RemainingSum starts at TotalSum. Advanced rows lower
                ' it, and each non-cash Payment row is cut to what remains. Cash rows are skipped,
                ' and any remainder at the end becomes PaidCash.
                Dim RemainingSum As Double = TotalSum
                Dim RowSum As Double

                Dim rowPaymentMethod As TPaymentType
                For Each row As DataRow In m_payment.PaymentTable.Rows
                    Dim paymentTypesData As PaymentTypes = New PaymentTypes(DatabaseApplication, DatabaseReplication)
                    ' The method is looked up for every row, including the debt row and advance
                    ' rows, but only Payment-mode rows use it.
                    rowPaymentMethod = paymentTypesData.GetPaymentMethodByID(CInt(row("Type")))

                    RowSum = CDbl(row("Qtty"))

                    If CInt(row("OperType")) = CInt(TOperType.Advanced) Then
                        m_cashReceipt.PaidAdvanced = RowSum
                        RemainingSum -= RowSum

                    ElseIf (CInt(row("Mode")) = CInt(PaymentMode.Payment) AndAlso RemainingSum > 0) And rowPaymentMethod <> TPaymentType.Cash Then

                        ' For example, total 100 with card 60 and voucher 50 gives card 60 and
                        ' voucher 40. RemainingSum reaches 0, so later non-cash rows add nothing
                        ' and no cash is set.
                        If RowSum > RemainingSum Then
                            RowSum = RemainingSum
                        End If

                        Select Case rowPaymentMethod
                            Case TPaymentType.Bank
                                m_cashReceipt.PaidBank += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.Card
                                m_cashReceipt.PaidCard += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.Voucher
                                m_cashReceipt.PaidVoucher += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.ElectronicPoints
                                m_cashReceipt.PaidElectronicPoints += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.Other1
                                m_cashReceipt.PaidOther1 += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.Other2
                                m_cashReceipt.PaidOther2 += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.Other3
                                m_cashReceipt.PaidOther3 += RowSum
                                RemainingSum -= RowSum
                            Case TPaymentType.Other4
                                m_cashReceipt.PaidOther4 += RowSum
                                RemainingSum -= RowSum
                        End Select
                    End If
                Next

                ' Cash gets only a positive leftover. It is assigned rather than added, so it
                ' replaces any earlier PaidCash value.
                If RemainingSum > 0 Then
                    m_cashReceipt.PaidCash = RemainingSum
                End If
            End If
        End Sub

        ''' <summary>
        ''' Must run before AddPaymentInfoToCashReceipt, which writes into m_cashReceipt without
        ''' creating it.
        ''' </summary>
        Public Sub InitReceiptData()
            m_cashReceipt = New WarehousePro.CashReceipt()
        End Sub

        ''' <summary>
        ''' Returns a receipt holding one source entry that describes this document and the first of
        ''' its source numbers. DocSourceNumber therefore needs at least one element.
        ''' </summary>
        Public Function GetECRReceiptDataFromOperation(ByVal RefundParameters As RefundParameters) As WarehousePro.ECRReceipt
            GetECRReceiptDataFromOperation = New WarehousePro.ECRReceipt()

            Dim returnedReceipt As New WarehousePro.ReceiptSource
            With returnedReceipt
                .Acct = DocNumber
                .OperType = OperType
                .Total = TotalSum
                .SourceAcct = DocSourceNumber(0)
                .SourceOpertype = docSourceOperType
                .RefundParameters = RefundParameters
            End With

            ' A refund reverses a receipt; any other document is a fiscal receipt (as PrintToFiscalPrinterBase.GetECRReceiptsData).
            If OperType = TOperType.Refund Then
                GetECRReceiptDataFromOperation.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.Refund
            Else
                GetECRReceiptDataFromOperation.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.Fiscal
            End If
            GetECRReceiptDataFromOperation.SourceDocs.Add(returnedReceipt)
        End Function

#End Region

#Region " Load Operation "

        ''' <summary>
        ''' Copies configuration into the fields the rest of the class reads. A touch-screen
        ''' operation uses LIFO lots whatever the configured work method is. calcMode is reset to
        ''' Classic on each load.
        ''' </summary>
        Protected Overridable Sub LoadConfiguration()
            IsVATIncluded = m_config.VATPrice
            isVATRegistered = m_config.VATRegistration
            maxDiscount = m_config.UserDiscount
            IsDocsByObjects = m_config.DocsByObjects
            loggedUserID = m_config.ActiveUserID
            IsNegativeQtty = m_config.NegativeQtty

            discountMode = m_config.DiscountCalculation
            lockedObjectID = m_config.GetObjectID(DatabaseApplication, True)
            IsLotsActive = m_config.Lot
            If m_IsTouchScreen Then
                lotWorkType = Telbebex.Setup.Configuration.TWorkMethod.LIFO
            Else
                lotWorkType = m_config.WorkMethod
            End If

            IsPriceInHidden = m_config.HideDeliveryPrices
            priceDecimalPlaces = m_config.DecimalPlacesPrice
            qttyDecimalPlaces = m_config.DecimalPlacesQuantity
            printToCashRegister = m_config.PrintToFP
            calcMode = CalculationMode.Classic

            ' Auto-producing counts as enabled for any AutoProduceMode above zero.
            isAutoProducingEnabled = Config.AutoProduceMode > 0
        End Sub

        ''' <summary>
        ''' Loads operation data from database
        ''' </summary>
        ''' <param name="acct">Operation Acct</param>
        Public Sub LoadOperationFromDatabase(ByVal acct As Integer)
            ' Puts the operation into Edit state for an existing document. When isLogicalDeleting
            ' is set, the data is still fetched but the tables are left as they are.
            VATFlag = 1
            m_operState = TOperationState.Edit

            Dim dataList As ArrayList = GetDataForOperation(m_operType, acct)
            If Not isLogicalDeleting Then
                OperationTable.Rows.Clear()
                If IsLotsActive Then m_lotsTable.Rows.Clear()

                ' Restarting the auto-increment makes the reloaded rows number again from the
                ' column's seed.
                ResetAutoIncrementColumn()
                ' Total recalculation is held off while rows are added, so totals are worked out
                ' once, by CalculateTotal, after the batch.
                SuspendTotalCalculationWhenAddingRow()

                For Each Data As OperationData In dataList
                    AddOperationRow(Data)
                Next
                ResumeTotalCalculationWhenAddingRow()

                ' Marks the loaded rows as unchanged, so only later edits show up as row changes.
                OperationTable.AcceptChanges()
                CalculateTotal()
            End If
        End Sub

        ''' <summary>
        ''' Loads operation using docs as sources
        ''' </summary>
        ''' <param name="sourceOperType">Source Operation Type</param>
        ''' <param name="sourceDocNumbers">array of Operation Acct</param>
        Public Overridable Sub LoadOperationFromDatabase(ByVal sourceOperType As TOperType, _
                                            ByVal sourceDocNumbers As Integer())
            ' Transformation builds a new document from source documents. docSourceOperType is
            ' kept so later steps know where the rows came from.
            m_operState = TOperationState.Transformation
            docSourceOperType = sourceOperType

            Dim dataList As ArrayList = GetDataForTransformation(sourceDocNumbers)

            OperationTable.Rows.Clear()
            If IsLotsActive Then m_lotsTable.Rows.Clear()
            ResetAutoIncrementColumn()
            ' AcceptChanges runs before rows are added. Unlike the edit load, the new rows
            ' therefore stay Added.
            OperationTable.AcceptChanges()

            SuspendTotalCalculationWhenAddingRow()

            ' số lot sau khi gom, đếm để tìm RowIndex trong lotTable
            Dim numberOfSplittedLots As Integer
            Dim row As DataRow
            Dim i As Integer = 0

            For Each Data As OperationData In dataList
                ' The row returned by AddOperationRow is used for lot filling and for
                ' PatchDataLoading. The index i is used for SplitByLots.
                row = AddOperationRow(Data)

                'Fill Lot
                If Options.SplitLots Then
                    'Fill Lots
                    FillGoodLots(Data.GoodID, Data.Measure, 1, Data.Quantity, Data.Measure, row, False)
                    'Split Lots
                    numberOfSplittedLots = Me.SplitByLots(Me.GetOperationRow(row), row, i, True)
                End If

                ' A hook that runs for each added row. It does nothing here, and derived
                ' operations can adjust the row.
                PatchDataLoading(row)

                'Cập nhật chỉ số dòng trong OperTable
                i += numberOfSplittedLots + 1
            Next

            ResumeTotalCalculationWhenAddingRow()
            CalculateTotal()
        End Sub

        ''' <summary>
        ''' Loads operation using a doc as source
        ''' </summary>
        ''' <param name="sourceOperType">Source Operation Type</param>
        ''' <param name="acct">Operation Acct</param>
        Public Sub LoadOperationFromDatabase(ByVal sourceOperType As TOperType, ByVal acct As Integer)
            ' Wraps the single document number in an array and uses the multi-document
            ' transformation load.
            LoadOperationFromDatabase(sourceOperType, New Integer() {acct})
        End Sub

        ''' <summary>
        ''' Empty by default, so a transformation load adds no per-row changes unless a derived
        ''' class overrides this.
        ''' </summary>
        Protected Overridable Sub PatchDataLoading(ByVal dataRowToPatch As DataRow)

        End Sub
#End Region

#Region " Import Operation "

        ''' <summary>
        ''' Unlike the database loads, import does not suspend total calculation while adding rows.
        ''' CalculateTotal still runs once at the end.
        ''' </summary>
        Public Sub ImportOperation(ByVal importTable As DataTable)
            Dim dataList As ArrayList = GetDataForOperation(importTable)

            m_operState = TOperationState.Import
            OperationTable.Rows.Clear()
            ResetAutoIncrementColumn()
            OperationTable.AcceptChanges()

            ' số lot sau khi gom, đếm để tìm RowIndex trong lotTable
            Dim numberOfSplittedLots As Integer
            Dim i As Integer = 0


            For Each Data As OperationData In dataList

                AddOperationRow(Data)

                'Fill Lot khi nhập Hàng bán trong Catering 
                If Options.SplitLots OrElse (Config.Lot AndAlso m_operType = TOperType.Sale) Then
                    'Fill Lots
                    FillGoodLots(Data.GoodID, Data.Measure, 1, Data.Quantity, Data.Measure, OperationTable.Rows(i), False)
                    'Split Lots
                    numberOfSplittedLots = Me.SplitByLots(Me.GetOperationRow(OperationTable.Rows(i)), OperationTable.Rows(i), i, False)
                End If

                'Cập nhật chỉ số dòng trong OperTable
                i += numberOfSplittedLots + 1
            Next

            CalculateTotal()
        End Sub


        ''' <summary>
        ''' Sets OriginalPriceOut on existing rows by position. numberOfSplittedLots is never
        ''' assigned here, so it stays 0 and i moves by one per item. The import list must line up
        ''' one-to-one with OperationTable rows, and rows must exist for each item.
        ''' </summary>
        Public Sub ImportOperationPrices(ByVal importTable As DataTable, ByVal goods As Nomenclatures.Goods)
            Dim dataList As ArrayList = GetDataForOperation(importTable)

            Dim numberOfSplittedLots As Integer
            Dim i As Integer = 0


            For Each Data As OperationData In dataList
                ' Only goods found in the given Goods get a price, taken from goods.Good after a
                ' Found result. When goods is Nothing, no row changes.
                If goods IsNot Nothing AndAlso goods.Find(Data.GoodID) = Nomenclatures.INomenclature.SearchResultsType.Found Then
                    OperationTable.Rows(i)("OriginalPriceOut") = goods.Good.PriceOut
                End If

                i += numberOfSplittedLots + 1
            Next

        End Sub

        ''' <summary>
        ''' Loads operation using import table from another data source (another program)
        ''' </summary>
        Public Overridable Sub ImportOperation(ByVal tblImport As ImportOperationTable, Optional ByVal checkPurchasePrice As Boolean = False)
            ' Same import flow without lot filling or splitting. checkPurchasePrice is passed on
            ' to GetDataForOperation.
            Dim dataList As ArrayList = GetDataForOperation(tblImport, checkPurchasePrice)

            m_operState = TOperationState.Import
            OperationTable.Rows.Clear()
            ResetAutoIncrementColumn()
            OperationTable.AcceptChanges()

            ' số lot sau khi gom, đếm để tìm RowIndex trong lotTable
            Dim numberOfSplittedLots As Integer
            Dim i As Integer = 0

            For Each Data As OperationData In dataList

                AddOperationRow(Data)

                'Cập nhật chỉ số dòng trong OperTable
                i += numberOfSplittedLots + 1
            Next

            CalculateTotal()
        End Sub

#End Region

    End Class

End Namespace
