' Sends fiscal-printer jobs for the warehouse code: partial payments, single-line receipts,
' reports, cash pay-in and pay-out, serial-number reads and connection checks. It also rebuilds a
' receipt from stored operations in the database. Each printing method picks a back end from
' m_config.FPPrintSource, creates a fresh one, makes one call on it and disposes it, so no printer
' state lasts between calls. Receipt methods fill a CashReceipt with lines and payments, and an
' ECRReceipt request holding one ReceiptSource; for Bulgaria they may show a refund dialog first
' and then attach a unique sale number before printing. GetReceiptData uses the database and
' configuration passed to it, while every other method uses the pair given to the constructor.
Namespace WarehousePro

Public Class FiscalPrinterController
    ''' <summary>
    ''' Database handed to every printer back end, to Regulation18, to the user and refund-form
    ''' lookups, and used directly for the Romanian VAT queries.
    ''' </summary>
    Private m_dbApplication As Data.Database
    ''' <summary>
    ''' Configuration read on each call for FPPrintSource, Country and ActiveUserID, and passed on
    ''' to every back end that is created.
    ''' </summary>
    Private m_config As Setup.Configuration

    ''' <summary>
    ''' Stores both references as given; nothing is opened or checked until a method runs.
    ''' </summary>
    Public Sub New(ByVal dbRepl As Data.Database, ByVal cfg As Setup.Configuration)
        Me.m_dbApplication = dbRepl
        Me.m_config = cfg
    End Sub

    ''' <summary>
    ''' Печатане на частично плащане по документ
    ''' </summary>
    ''' <param name="paidamount">Платена сума</param>
    ''' <param name="payType">Вид плащане</param>
    ''' <param name="operType">Тип документ</param>
    ''' <param name="docNumber">Номер на документ</param>
    ''' <param name="rcpt">Касова бележка</param>
    ''' <param name="ECRLine">Допълнителна информация за бележката</param>
    ''' <param name="isLastPayment">Указва дали плащането е последно</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PrintPartialPaymentReceipt(ByVal paidamount As Double, ByVal payType As Common.CommonModule.TPaymentType, ByVal operType As Common.CommonModule.TOperType, ByVal docNumber As Integer, ByVal rcpt As CashReceipt, ByVal ECRLine As ECRReceipt, Optional ByVal isLastPayment As Boolean = False) As Boolean
        ' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase
        Dim receipt As New CashReceipt
        ' The caller's rcpt, not the empty receipt created above, is what gets printed, so its
        ' lines and payments must already be filled in. paidamount only sets the total of the
        ' request's ReceiptSource.
        receipt = rcpt

        ' Four sources map to a back end; any other FPPrintSource leaves PrintReceiptObject as
        ' Nothing.
        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                PrintReceiptObject = New PrintToFPServerOld(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                PrintReceiptObject = New PrintToFPManagerNew(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
            Case Else
                PrintReceiptObject = Nothing
        End Select

        ' Create request's additional information.
        Dim printReceiptRequestInfo As New ECRReceipt()
        ' One ReceiptSource describes the document being paid: its number, its operation type, and
        ' the amount paid now rather than the full document amount.
        Dim receiptSource As New ReceiptSource
        '' Fill information in the request.

        receiptSource.Acct = docNumber
        receiptSource.OperType = operType
        receiptSource.Total = paidamount
        ' Every receipt method in this class sends this same receipt type.
        printReceiptRequestInfo.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.SellingUnderPriceChange

        ' Only the external invoice number and date are taken from ECRLine; when it is Nothing
        ' they keep the ECRReceipt defaults.
        If Not ECRLine Is Nothing Then
            printReceiptRequestInfo.ExternalInvoiceNumber = ECRLine.ExternalInvoiceNumber
            printReceiptRequestInfo.ExternalInvoiceDate = ECRLine.ExternalInvoiceDate
        End If

        ' Added before the Bulgarian steps, which reach it as SourceDocs(0).
        printReceiptRequestInfo.SourceDocs.Add(receiptSource)

        ' Here only voids open the refund dialog in Bulgaria; client returns do not, unlike in
        ' both PrintSingleLineReceipt overloads.
        If operType = Common.CommonModule.TOperType.OPERATION_VOID_OPERATION And m_config.Country = Common.CommonModule.TCountry.Bulgaria Then
            Dim Users As New Nomenclatures.Users(m_dbApplication, m_dbApplication, m_config)
            Users.Load(m_config.ActiveUserID)
            ' The operator code comes from the active user, and a blank or whitespace code is
            ' replaced by "0001" before the form opens.
            Dim refundForm As New Operations.RefundParametersForm(m_dbApplication, m_config, printReceiptRequestInfo.SourceDocs(0).Acct, IIf(Common.CommonModule.IsNullOrWhiteSpace(Users.User.Code), "0001", Users.User.Code))
            refundForm.ShowDialog()
            ' Cancelling the dialog returns False before anything prints and before a unique sale
            ' number is requested.
            If refundForm.DialogResult = DialogResult.OK Then
                Dim refParams As RefundParameters
                refParams = refundForm.RefundParameters
                printReceiptRequestInfo.SourceDocs(0).RefundParameters = refParams
            Else
                Return False
            End If
        End If

        If m_config.Country = Common.CommonModule.TCountry.Bulgaria Then
            ' Regulation18 is built from the chosen back end and the request, with the zeros and
            ' True passed as they stand. Its next unique sale number goes on the first source
            ' document, after any refund parameters are set.
            Dim regulation18 As New Operations.Regulation18(m_dbApplication, m_config, PrintReceiptObject, printReceiptRequestInfo, 0, 0, True)
            printReceiptRequestInfo.SourceDocs(0).UniqueSerialNumber = regulation18.GetNextUniqueSaleNumber
            regulation18 = Nothing
        End If

        ' Send request to printer.
        Dim returnValue As Boolean = PrintReceiptObject.PrintPartialReceipt(receipt, printReceiptRequestInfo, isLastPayment)
        ' Disposed right after the single print; the Boolean from the back end is returned
        ' unchanged.
        PrintReceiptObject.Dispose()

        Return returnValue
    End Function

    ''' <summary>
    ''' Prints one fiscal line of paidamount named lineText. When rcpt is given, it adds two text
    ''' lines for each of rcpt's lines as a breakdown and copies rcpt's payments; without rcpt, all
    ''' of paidamount goes to the field chosen by payType.
    ''' </summary>
    Public Function PrintSingleLineReceipt(ByVal lineText As String, ByVal debtAmount As Double, ByVal paidamount As Double, ByVal payType As Common.CommonModule.TPaymentType, ByVal operType As Common.CommonModule.TOperType, ByVal docNumber As Integer, Optional rcpt As CashReceipt = Nothing, Optional ECRLine As ECRReceipt = Nothing) As Boolean
        ' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase
        ' This receipt is built here, so rcpt only supplies payments and breakdown lines.
        Dim receipt = New CashReceipt
        Dim line As ReceiptLine

        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                PrintReceiptObject = New PrintToFPServerOld(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                PrintReceiptObject = New PrintToFPManagerNew(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
            Case Else
                PrintReceiptObject = Nothing
        End Select

        ' Set reciept information.
        receipt.Total = paidamount
        ' With rcpt, every paid field, including PaidAdvanced, is copied as it is and Total stays
        ' paidamount, so the copied amounts are not checked against it.
        If Not rcpt Is Nothing Then
            receipt.PaidCard = rcpt.PaidCard
            receipt.PaidCash = rcpt.PaidCash
            receipt.PaidBank = rcpt.PaidBank
            receipt.PaidVoucher = rcpt.PaidVoucher
            receipt.PaidElectronicPoints = rcpt.PaidElectronicPoints
            receipt.PaidOther1 = rcpt.PaidOther1
            receipt.PaidOther2 = rcpt.PaidOther2
            receipt.PaidOther3 = rcpt.PaidOther3
            receipt.PaidOther4 = rcpt.PaidOther4
            receipt.PaidAdvanced = rcpt.PaidAdvanced
        Else
            ' PaidBank and PaidAdvanced have no case, so any type not listed fills PaidCash.
            Select Case payType
                Case Common.CommonModule.TPaymentType.Cash
                    receipt.PaidCash = paidamount
                Case Common.CommonModule.TPaymentType.Card
                    receipt.PaidCard = paidamount
                Case Common.CommonModule.TPaymentType.Voucher
                    receipt.PaidVoucher = paidamount
                Case Common.CommonModule.TPaymentType.ElectronicPoints
                    receipt.PaidElectronicPoints = paidamount
                Case Common.CommonModule.TPaymentType.Other1
                    receipt.PaidOther1 = paidamount
                Case Common.CommonModule.TPaymentType.Other2
                    receipt.PaidOther2 = paidamount
                Case Common.CommonModule.TPaymentType.Other3
                    receipt.PaidOther3 = paidamount
                Case Common.CommonModule.TPaymentType.Other4
                    receipt.PaidOther4 = paidamount
                Case Else
                    receipt.PaidCash = paidamount
            End Select
        End If

        ' The fiscal line is one unit at paidamount, so its amount equals the receipt total.
        line = New ReceiptLine
        line.Name = lineText
        line.Quantity = 1.0
        line.Price = paidamount
        ' Romanian sales and voids take the VAT group of the goods row with ID 1, plus fixed
        ' GoodType and PaymentType values; other countries and operation types leave these at the
        ' ReceiptLine defaults.
        If operType = Common.CommonModule.TOperType.OPERATION_VOID_OPERATION OrElse operType = Common.CommonModule.TOperType.Sale Then
            If m_config.Country = Common.CommonModule.TCountry.Romania Then
                line.VATCode = m_dbApplication.ExecuteScalar("SELECT vg.Code FROM vatgroups vg, goods g WHERE vg.ID = g.TaxGroup AND g.ID = 1").ToString
                ' The stored percentage becomes a fraction, e.g. 19 gives 0.19.
                line.VATValue = CDbl(m_dbApplication.ExecuteScalar("SELECT vg.VATValue FROM vatgroups vg, goods g WHERE vg.ID = g.TaxGroup AND g.ID = 1")) / 100.0
                line.GoodType = 9
                line.PaymentType = 7
            End If
        End If
        ' Added before the loop, so the fiscal line prints ahead of all text lines.
        receipt.ReceiptLines.Add(line)

        If Not rcpt Is Nothing Then
            ' Each rcpt line becomes two text lines: first the arithmetic, then the item name
            ' (PrintName, or Name when PrintName is empty).
            For Each currentLine In rcpt.ReceiptLines
                line = New ReceiptLine
                line.IsText = True
                Dim itemPrintName As String = currentLine.PrintName
                If itemPrintName Is Nothing Or itemPrintName = String.Empty Then
                    itemPrintName = currentLine.Name
                End If
                ' Price is rounded to 2 places and quantity to 3, so the printed product agrees
                ' with the printed factors. Example: quantity 1.5 and price 2.499 print as "1.500
                ' x 2.50 = 3.75".
                currentLine.Price = Common.CommonModule.MIRound(currentLine.Price, 2)
                currentLine.Quantity = Common.CommonModule.MIRound(currentLine.Quantity, 3)
                line.Name = Format(currentLine.Quantity, "0.000") & " x " & Format(currentLine.Price, "0.00") & " = " & Format(currentLine.Quantity * currentLine.Price, "0.00")
                line.PrintName = line.Name
                receipt.ReceiptLines.Add(line)

                line = New ReceiptLine
                line.IsText = True
                line.Name = itemPrintName
                line.PrintName = line.Name
                receipt.ReceiptLines.Add(line)
            Next
        End If

        ' Create request's additional information.
        Dim printReceiptRequestInfo As _
            New ECRReceipt()
        ' The request is built as in PrintPartialPaymentReceipt, with paidamount as the source
        ' total.
        Dim receiptSource As New ReceiptSource
        '' Fill information in the request.

        receiptSource.Acct = docNumber
        receiptSource.OperType = operType
        receiptSource.Total = paidamount
        printReceiptRequestInfo.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.SellingUnderPriceChange

        If Not ECRLine Is Nothing Then
            printReceiptRequestInfo.ExternalInvoiceNumber = ECRLine.ExternalInvoiceNumber
            printReceiptRequestInfo.ExternalInvoiceDate = ECRLine.ExternalInvoiceDate
        End If

        printReceiptRequestInfo.SourceDocs.Add(receiptSource)

        ' In Bulgaria, both voids and client returns open the refund dialog here.
        If (operType = Common.CommonModule.TOperType.OPERATION_VOID_OPERATION Or (operType = Common.CommonModule.TOperType.OPERATION_CLIENT_RETURN)) And m_config.Country = Common.CommonModule.TCountry.Bulgaria Then
            Dim Users As New Nomenclatures.Users(m_dbApplication, m_dbApplication, m_config)
            Users.Load(m_config.ActiveUserID)
            Dim refundForm As New Operations.RefundParametersForm(m_dbApplication, m_config, printReceiptRequestInfo.SourceDocs(0).Acct, IIf(Common.CommonModule.IsNullOrWhiteSpace(Users.User.Code), "0001", Users.User.Code))
            refundForm.ShowDialog()
            If refundForm.DialogResult = DialogResult.OK Then
                Dim refParams As RefundParameters
                refParams = refundForm.RefundParameters
                printReceiptRequestInfo.SourceDocs(0).RefundParameters = refParams
            Else
                ' A cancelled dialog returns False and nothing is printed.
                Return False
            End If
        End If

        ' Reached only after any refund dialog was confirmed, so a cancelled refund never asks
        ' Regulation18 for a number.
        If m_config.Country = Common.CommonModule.TCountry.Bulgaria Then
            Dim regulation18 As New Operations.Regulation18(m_dbApplication, m_config, PrintReceiptObject, printReceiptRequestInfo, 0, 0, True)
            printReceiptRequestInfo.SourceDocs(0).UniqueSerialNumber = regulation18.GetNextUniqueSaleNumber
            regulation18 = Nothing
        End If

        ' Send request to printer.
        Dim returnValue As Boolean = PrintReceiptObject.PrintReceipt(receipt, printReceiptRequestInfo, False)
        PrintReceiptObject.Dispose()

        Return returnValue
    End Function

    ''' <summary>
    ''' Печатане на текст без ДДС ФБ
    ''' </summary>
    ''' <param name="lineText">Текст за печат</param>
    ''' <param name="IsText">Указва дали реда е само текст без артикул</param>
    ''' <param name="paidamount">Сума на реда</param>
    ''' <param name="payType">Вид плащане</param>
    '''<param name="operType">Тип документ</param>
    '''<param name="docNumber">Номер на документ</param>
    ''' <param name="VATCode">Код по ДДС</param>
    ''' <param name="VATValue">ДДС тип</param>
    ''' <param name="receipt">COM обект за обединяване на множество редовете, при печатане на клиентска касова бележка</param>
    ''' <param name="Accumulate">Да продължи ли да събира реда за общата сума при печатане на клиентска касова бележка</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PrintSingleLineReceipt(ByVal lineText As String, ByVal IsText As Boolean, ByVal paidamount As Double, ByVal payType As Common.CommonModule.TPaymentType, ByVal operType As Common.CommonModule.TOperType, ByVal docNumber As Integer, Optional VATCode As String = Nothing, Optional VATValue As Double = -1.0, Optional ByRef receipt As CashReceipt = Nothing, Optional Accumulate As Boolean = False) As Boolean
        '' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase

        ' Because receipt is ByRef, a receipt created here is handed back to the caller, who can
        ' pass it in again to add more lines.
        If receipt Is Nothing Then receipt = New CashReceipt
        Dim line As ReceiptLine

        line = New ReceiptLine
        line.Name = lineText
        line.Quantity = 1.0
        line.Price = paidamount
        line.IsText = IsText
        If Not VATCode Is Nothing Then
            line.VATCode = VATCode
        End If
        ' -1.0 means "not given", so this parameter cannot set a VAT value of exactly -1.
        If Not VATValue = -1.0 Then
            line.VATValue = VATValue
        End If
        ' The line is added on every call, whatever Accumulate says.
        receipt.ReceiptLines.Add(line)

        ' With Accumulate True, the line is only collected and False is returned without printing.
        ' The later call with Accumulate False prints every collected line.
        If Accumulate = False Then
            ' The advance is subtracted only when paidamount is larger. Example: paidamount 50
            ' with PaidAdvanced 20 gives 30, while paidamount 15 with PaidAdvanced 20 stays 15.
            ' This figure becomes Total; the prices of the collected lines are not summed.
            paidamount = paidamount - CDbl(IIf(paidamount > receipt.PaidAdvanced, receipt.PaidAdvanced, 0))

            receipt.Total = paidamount


            ' Paid amounts that add up to the total, both rounded to 2 places, are kept. Otherwise only the
            ' payType field is overwritten with the total, and amounts already set on other types
            ' stay. PaidAdvanced is not part of this sum.
            If Common.CommonModule.MIRound(receipt.PaidCash + receipt.PaidCard + receipt.PaidBank + receipt.PaidVoucher + receipt.PaidElectronicPoints + receipt.PaidOther1 + receipt.PaidOther2 + receipt.PaidOther3 + receipt.PaidOther4, 2) <> Common.CommonModule.MIRound(receipt.Total, 2) Then
                Select Case payType
                    Case Common.CommonModule.TPaymentType.Cash
                        receipt.PaidCash = paidamount
                    Case Common.CommonModule.TPaymentType.Card
                        receipt.PaidCard = paidamount
                    Case Common.CommonModule.TPaymentType.Voucher
                        receipt.PaidVoucher = paidamount
                    Case Common.CommonModule.TPaymentType.ElectronicPoints
                        receipt.PaidElectronicPoints = paidamount
                    Case Common.CommonModule.TPaymentType.Other1
                        receipt.PaidOther1 = paidamount
                    Case Common.CommonModule.TPaymentType.Other2
                        receipt.PaidOther2 = paidamount
                    Case Common.CommonModule.TPaymentType.Other3
                        receipt.PaidOther3 = paidamount
                    Case Common.CommonModule.TPaymentType.Other4
                        receipt.PaidOther4 = paidamount
                    Case Else
                        receipt.PaidCash = paidamount
                End Select
            End If

            ' The back end is created only once printing is due, so accumulating calls create
            ' none.
            Select Case m_config.FPPrintSource
                Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                    PrintReceiptObject = New PrintToFPServerOld(m_dbApplication, m_config)
                Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                    PrintReceiptObject = New PrintToFPManagerNew(m_dbApplication, m_config)
                Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                    PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
                Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                    PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
                Case Else
                    PrintReceiptObject = Nothing
            End Select


            ' Create request's additional information.
            Dim printReceiptRequestInfo As _
                New ECRReceipt()
            Dim receiptSource As New ReceiptSource
            '' Fill information in the request.

            receiptSource.Acct = docNumber
            receiptSource.OperType = operType
            receiptSource.Total = paidamount
            printReceiptRequestInfo.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.SellingUnderPriceChange

            printReceiptRequestInfo.SourceDocs.Add(receiptSource)

            If (operType = Common.CommonModule.TOperType.OPERATION_VOID_OPERATION Or operType = Common.CommonModule.TOperType.OPERATION_CLIENT_RETURN) And m_config.Country = Common.CommonModule.TCountry.Bulgaria Then
                Dim Users As New Nomenclatures.Users(m_dbApplication, m_dbApplication, m_config)
                Users.Load(m_config.ActiveUserID)
                ' docNumber is the same value already stored in SourceDocs(0).Acct.
                Dim refundForm As New Operations.RefundParametersForm(m_dbApplication, m_config, docNumber, IIf(Common.CommonModule.IsNullOrWhiteSpace(Users.User.Code), "0001", Users.User.Code))
                refundForm.ShowDialog()
                If refundForm.DialogResult = DialogResult.OK Then
                    Dim refParams As RefundParameters
                    refParams = refundForm.RefundParameters
                    printReceiptRequestInfo.SourceDocs(0).RefundParameters = refParams
                Else
                    Return False
                End If
            End If

            If m_config.Country = Common.CommonModule.TCountry.Bulgaria Then
                Dim regulation18 As New Operations.Regulation18(m_dbApplication, m_config, PrintReceiptObject, printReceiptRequestInfo, 0, 0, True)
                printReceiptRequestInfo.SourceDocs(0).UniqueSerialNumber = regulation18.GetNextUniqueSaleNumber
                regulation18 = Nothing
            End If

            ' Send request to printer.
            Dim returnValue As Boolean = PrintReceiptObject.PrintReceipt(receipt, printReceiptRequestInfo, False)
            PrintReceiptObject.Dispose()

            Return returnValue
        Else
            ' An accumulating call sends nothing, so this False does not mean the printer failed.
            Return False
        End If


    End Function

    ''' <summary>
    ''' Връщане на инфорамция за ФУ по документ
    ''' </summary>
    ''' <param name="dbApplication"></param>
    ''' <param name="cfg"></param>
    ''' <param name="operType"></param>
    ''' <param name="docNumbers"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReceiptData(ByVal dbApplication As Data.Database, ByVal cfg As Setup.Configuration, ByVal operType As Common.CommonModule.TOperType, ByVal docNumbers() As Long) As CashReceipt
        Dim cmd As String
        Dim receipt As New CashReceipt
        Dim line As ReceiptLine
        Dim rdOps As IDataReader
        Dim priceStr As String

        ' With cfg.VATPrice set, PriceOut alone is the line price; otherwise VatOut is added to
        ' it. The total query below makes the same choice.
        If cfg.VATPrice Then
            priceStr = "o.PriceOut"
        Else
            priceStr = "(o.PriceOut + o.VatOut) "
        End If

        ' Document numbers are turned into text and inlined as the IN list, not passed as
        ' parameters.
        Dim docNums As String = String.Join(",", Array.ConvertAll(docNumbers, New System.Converter(Of Long, String)(AddressOf Common.CommonModule.ConvertLongToString)))

        ' Left joins keep operations whose goods or VAT group row is missing, and the VAT percent
        ' is divided by 100 in SQL.
        cmd = String.Format("SELECT g.Code, g.Name2 AS Name, o.Qtty AS Qtty, {0} AS Price, g.Type AS GoodType, vg.Code AS VATCode, vg.VATValue/100 AS VatValue " &
                             "  FROM ((operations o LEFT JOIN goods g ON o.GoodID = g.ID) " &
                             " LEFT JOIN vatgroups vg ON vg.ID = g.TaxGroup) " &
                             " WHERE o.OperType IN (?, ?) AND o.Acct IN ({1})", priceStr, docNums)

        ' Returns read rows of their own type, passed twice to fill both placeholders; any other
        ' type reads sale and consignation rows together.
        If operType = Common.CommonModule.TOperType.OPERATION_VALUABLE_RETURN Or operType = Common.CommonModule.TOperType.OPERATION_CLIENT_RETURN Then
            rdOps = dbApplication.ExecuteReader(cmd, CInt(operType), CInt(operType))
        Else
            rdOps = dbApplication.ExecuteReader(cmd, CInt(Common.CommonModule.TOperType.Sale), CInt(Common.CommonModule.TOperType.ConsignationAccounting))
        End If

        ' The Finally closes the reader even when reading a column throws.
        Try
        Do While rdOps.Read
            line = New ReceiptLine

            line.Code = CStr(rdOps("Code"))
            line.Name = CStr(rdOps("Name"))
            line.Quantity = CDbl(rdOps("Qtty"))
            line.Price = CDbl(rdOps("Price"))
            line.GoodType = CInt(rdOps("GoodType"))
            line.VATCode = CStr(rdOps("VATCode"))
            line.VATValue = CDbl(rdOps("VATValue"))

            ' In ByGoodFromDocument mode every line is flagged as text.
            If cfg.FiscalReceiptCalculationMode = Setup.Configuration.TFiscalReceiptCalculationMode.ByGoodFromDocument Then
                line.IsText = True
            End If

            receipt.ReceiptLines.Add(line)
        Loop
        Finally
            rdOps.Close()
        End Try

        ' Total is set only for a single document; with several documents it keeps the CashReceipt
        ' default.
        If docNumbers.Length = 1 Then
            Dim sumStr As String
            Dim result As Object

            If cfg.VATPrice Then
                sumStr = "SUM(Qtty * PriceOut)"
            Else
                sumStr = "SUM(Qtty * (PriceOut + VatOut))"
            End If

            ' The document number is written into the SQL text, while the operation types use the
            ' same two placeholders as above.
            cmd = String.Format("SELECT {0} AS Total FROM operations WHERE OperType IN (?, ?) AND Acct = {1}", sumStr, docNumbers(0))

            If operType = Common.CommonModule.TOperType.OPERATION_VALUABLE_RETURN Or operType = Common.CommonModule.TOperType.OPERATION_CLIENT_RETURN Then
                result = dbApplication.ExecuteScalar(cmd, CInt(operType), CInt(operType))
            Else
                result = dbApplication.ExecuteScalar(cmd, CInt(Common.CommonModule.TOperType.Sale), CInt(Common.CommonModule.TOperType.ConsignationAccounting))
            End If

            ' Only a Double is taken, so a SUM over no rows, which comes back as a database null,
            ' leaves Total unset.
            If result.GetType Is GetType(Double) Then
                receipt.Total = CDbl(result)
            End If

            rdOps.Close()
        End If

        Return receipt
    End Function

    ''' <summary>
    ''' Отпечатва отчет от ФУ
    ''' </summary>
    ''' <param name="reportType">Вид отчет</param>
    ''' <param name="from">От дата/номер на ФУ</param>
    ''' <param name="to">До дата/номер на ФУ</param>
    ''' <remarks></remarks>
    Public Sub PrintReport(ByVal reportType As DeviceManagerSettings.CommonEnums.TReports, ByVal from As String, ByVal [to] As String)
        ' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase

        ' Reports use only the DeviceManager and SmartPrinter back ends; with any other source the
        ' call does nothing and reports no error.
        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
            Case Else
                PrintReceiptObject = Nothing
        End Select

        If Not PrintReceiptObject Is Nothing Then
            PrintReceiptObject.ExecuteReport(reportType, from, [to])
            PrintReceiptObject.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Внася/изнася суми от ФУ
    ''' </summary>
    ''' <param name="sum">Сума</param>
    ''' <param name="isPayIn">Вид (true - внасяне; false - изнасяне)</param>
    ''' <remarks></remarks>
    Public Sub PayInOut(ByVal sum As Double, ByVal isPayIn As Boolean)
        ' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase

        ' Same two back ends as PrintReport; with any other source nothing happens. isPayIn picks
        ' ExecutePayIn, otherwise ExecutePayOut, and sum is passed unchanged.
        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
            Case Else
                PrintReceiptObject = Nothing
        End Select

        If Not PrintReceiptObject Is Nothing Then
            If isPayIn Then
                PrintReceiptObject.ExecutePayIn(sum)
            Else
                PrintReceiptObject.ExecutePayOut(sum)
            End If

            PrintReceiptObject.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Връща сериен номер на ФУ
    ''' </summary>
    ''' <returns>Сериен номер на ФУ</returns>
    ''' <remarks></remarks>
    Public Function GetFPSerialNumber() As String
        ' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase
        Dim serialNumber As String


        ' Uses the same two back ends as PrintReport. A fresh one is created and disposed for each
        ' read. Other sources give Nothing, as for a printer that does not answer.
        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
            Case Else
                PrintReceiptObject = Nothing
        End Select

        If Not PrintReceiptObject Is Nothing Then
            serialNumber = PrintReceiptObject.GetFPSerial()
            PrintReceiptObject.Dispose()
        End If

        Return serialNumber
    End Function

    ''' <summary>
    ''' Проверява дали ФУ е свързано
    ''' </summary>
    ''' <returns>Връща true ако ФУ е свързано</returns>
    ''' <remarks></remarks>
    Public Function IsConnected() As Boolean
        ' Create object that implements IPrintReceiptOnReceiptPrinter.
        Dim PrintReceiptObject As PrintToFiscalPrinterBase
        ' Stays False when no back end matches the configured source.
        Dim returnValue As Boolean

        ' Same two back ends as PrintReport; a fresh one is created for each check and disposed
        ' afterwards.
        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintReceiptObject = New PrintToDeviceManager(m_dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintReceiptObject = New PrintToSmartPrinter(m_dbApplication, m_config)
            Case Else
                PrintReceiptObject = Nothing
        End Select

        If Not PrintReceiptObject Is Nothing Then
            returnValue = PrintReceiptObject.IsConnected
            PrintReceiptObject.Dispose()
        End If

        Return returnValue
    End Function

End Class

End Namespace
