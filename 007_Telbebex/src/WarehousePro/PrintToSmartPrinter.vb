' Sends fiscal receipts, reports and cash operations to a printer service reached over HTTP at
' config.SmartPrinterAddress, and records printed receipts in the database. Each operation builds
' a Receipt object, which SendData serializes to XML, posts to the PostMessage endpoint and reads
' back as a ReceiptResult. Status queries go through GetProperty to the GetProperty endpoint, and
' both calls wait for their answer in ResponseOf while the window's message loop keeps running.
' Receipt printing fills items and payments from the CashReceipt and attaches pipe-separated
' script info that GetScriptInfoData builds from database queries. On success it hands the
' device's receipt ID, date and register ID to SaveReceipt, and the public print methods ask the
' user whether to retry after a failure.
Imports System.IO
Imports System.Globalization
Imports System.Text
Imports System.Xml.Serialization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.DeviceManagerSettings

Namespace WarehousePro
    ''' <summary>
    ''' Works only through the HTTP service at config.SmartPrinterAddress; no member keeps a
    ''' connection open, so every property read or print is a separate request.
    ''' </summary>
    Public Class PrintToSmartPrinter
        Inherits PrintToFiscalPrinterBase

        Private _appDataPath As String

        Public Sub New(db As Telbebex.Data.Database, cfg As Telbebex.Setup.Configuration)
            MyBase.New(db, cfg)
        End Sub

#Region "IPrintToSmartPrinter functions implementation"
        ''' <summary>
        ''' PING Smart Printer and chech for response (IsConnected property).
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function IsConnected() As Boolean
            ' Each GetProperty call is its own GET request, so this check costs two round trips.
            ' If a request fails, GetProperty returns the Field of a freshly built result, so a
            ' failed read counts as not connected.
            Dim connected As Boolean = Me.GetProperty(Of Boolean)("IsConnected")
            ' The device must report connected and also a DeviceType of exactly 0. A connected
            ' device that reports any other type makes this return False.
            Return (connected AndAlso Me.GetProperty(Of Integer)("DeviceType") = 0)
        End Function

        Public Overrides Function GetFPSerial() As String
            ' No caching: each call asks the device again. On a failed request the caller receives
            ' the Field of an unfilled result rather than an exception.
            Return Me.GetProperty(Of String)("Serial")
        End Function

        Public Overrides Function GetFiscalMemory() As String
            Return Me.GetProperty(Of String)("FMID")
        End Function

        ''' <summary>
        ''' Executes report on Fp.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ExecuteReport(reportType As CommonEnums.TReports, from As String, [to] As String)
            ' One Receipt is built per report type. A TReports value not listed below leaves
            ' ReceiptType as the Receipt constructor set it, and that receipt is still sent.
            Dim smartReceipt = New Receipt

            Select Case reportType
                Case CommonEnums.TReports.Z_Report
                    smartReceipt.ReceiptType = TReceiptType.ZReport

                Case CommonEnums.TReports.X_Report
                    smartReceipt.ReceiptType = TReceiptType.XReport

                Case CommonEnums.TReports.ByNumber
                    smartReceipt.ReceiptType = TReceiptType.extendedReport
                    smartReceipt.ExtendedReport = New ReceiptExtendedReport
                    ' Report carries the integer value of the TReports member itself, not a
                    ' TReceiptType value, so the device sees the application's own report
                    ' numbering.
                    smartReceipt.ExtendedReport.Report = CInt(reportType)
                    ' Every extended report, including ByNumber and ByBlocks, passes from and to
                    ' through the exact "dd.MM.yyyy 00:00:00" parse. Any other text throws a
                    ' FormatException that is not caught in this method.
                    smartReceipt.ExtendedReport.From = ConvertDateToDouble(from)
                    smartReceipt.ExtendedReport.To = ConvertDateToDouble([to])

                Case CommonEnums.TReports.ByBlocks
                    smartReceipt.ReceiptType = TReceiptType.extendedReport
                    smartReceipt.ExtendedReport = New ReceiptExtendedReport
                    smartReceipt.ExtendedReport.Report = CInt(reportType)
                    smartReceipt.ExtendedReport.From = ConvertDateToDouble(from)
                    smartReceipt.ExtendedReport.To = ConvertDateToDouble([to])

                Case CommonEnums.TReports.ByDates
                    smartReceipt.ReceiptType = TReceiptType.extendedReport
                    smartReceipt.ExtendedReport = New ReceiptExtendedReport
                    smartReceipt.ExtendedReport.Report = CInt(reportType)
                    smartReceipt.ExtendedReport.From = ConvertDateToDouble(from)
                    smartReceipt.ExtendedReport.To = ConvertDateToDouble([to])

                Case CommonEnums.TReports.VATReport
                    smartReceipt.ReceiptType = TReceiptType.extendedReport
                    smartReceipt.ExtendedReport = New ReceiptExtendedReport
                    smartReceipt.ExtendedReport.Report = CInt(reportType)
                    smartReceipt.ExtendedReport.From = ConvertDateToDouble(from)
                    smartReceipt.ExtendedReport.To = ConvertDateToDouble([to])

                Case CommonEnums.TReports.LastReceiptDuplicate
                    smartReceipt.ReceiptType = TReceiptType.PrintLastReceipt
            End Select

            ' The ReceiptResult is discarded; a device or network error is reported only by the
            ' dialog SendData itself shows.
            SendData(smartReceipt)
        End Sub

        ''' <summary>
        ''' Execute Pay In on Fp.
        ''' </summary>
        ''' <param name="sum">The sum.</param>
        ''' <remarks></remarks>
        Public Overrides Sub ExecutePayIn(sum As Double)
            Dim smartReceipt = New Receipt
            smartReceipt.ReceiptType = TReceiptType.PayIn
            ' The Double sum is converted to Decimal as given, with no rounding here and no check
            ' for zero or negative values.
            smartReceipt.Total = CDec(sum)

            SendData(smartReceipt)
        End Sub

        ''' <summary>
        ''' Execute Pay Out on Fp.
        ''' </summary>
        ''' <param name="sum">The sum.</param>
        ''' <remarks></remarks>
        Public Overrides Sub ExecutePayOut(sum As Double)
            Dim smartReceipt = New Receipt
            smartReceipt.ReceiptType = TReceiptType.PayOut
            smartReceipt.Total = CDec(sum)

            SendData(smartReceipt)
        End Sub

        Public Overrides Function PrintReceipt(receipt As CashReceipt, ecrData As ECRReceipt, Optional dontPrintReceipt As Boolean = False) As Boolean
            Dim printed As Boolean
            Try
                ' Marking the data as a service receipt before the save below means the stored
                ' record carries that type even though nothing is printed.
                If dontPrintReceipt Then
                    ecrData.ReceiptType = CommonEnums.ReceiptTypes.rtServiceReceipt
                End If

                If dontPrintReceipt Then
                    ' No print request is sent. The register serial and fiscal memory ID are read
                    ' with two GET requests, the source document's Acct stands in as receipt ID
                    ' and the local clock as receipt date. Because no Receipt is passed,
                    ' SaveReceipt rebuilds the script info to get the unique sale number.
                    Return SaveReceipt(ecrData, ecrData.SourceDocs(0).Acct, Now, Me.GetProperty(Of String)("Serial"), Me.GetProperty(Of String)("FMID"))
                Else
                    ' False covers both a device-reported error and a failed request, since
                    ' SendData turns exceptions into an error text.
                    printed = PrintReceiptInternal(receipt, ecrData, dontPrintReceipt)
                    If printed = False Then
                        If MIMessageBox.Show(Resources.Dictionary.GetResource("strDeviceConnUnsuccessfulTryAgainSmartPrinter", Resources.Dictionary.GetResource("strSmartPrinter")), Resources.Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Error) = MIMessageBox.DialogResult.Yes Then
                            dbApplication.ApplicationLog(Resources.Dictionary.GetResource("strPrintError"), config.ActiveUserID)

                            ' Each Yes logs one line and calls this method again, adding a stack
                            ' level. Attempts repeat until one succeeds or the user answers No,
                            ' and the value returned is that of the last attempt.
                            printed = PrintReceipt(receipt, ecrData, dontPrintReceipt)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' This catch also covers exceptions thrown inside a nested retry, which end the
                ' whole chain with False.
                ErrorReport.ShowError(ex, "PrintToSmartPrinter.PrintReceipt.EX")
                Return False
            End Try
            Return printed
        End Function

        Public Overrides Function PrintPartialReceipt(receipt As CashReceipt, ecrData As ECRReceipt, isLastPayment As Boolean) As Boolean
            Dim printed As Boolean
            Try
                ' Follows the same ask-log-retry cycle as PrintReceipt, with isLastPayment passed
                ' unchanged to every attempt.
                printed = PrintPartialReceiptInternal(receipt, ecrData, isLastPayment)
                If printed = False Then
                    If MIMessageBox.Show(Resources.Dictionary.GetResource("strDeviceConnUnsuccessfulTryAgainSmartPrinter", Resources.Dictionary.GetResource("strSmartPrinter")), Resources.Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Error) = MIMessageBox.DialogResult.Yes Then
                        dbApplication.ApplicationLog(Resources.Dictionary.GetResource("strPrintError"), config.ActiveUserID)

                        printed = PrintPartialReceipt(receipt, ecrData, isLastPayment)
                    End If
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, "PrintToSmartPrinter.PrintPartialReceipt.EX")
                Return False
            End Try
            Return printed
        End Function
#End Region

        ''' <summary>
        ''' Builds one fiscal receipt with an item per receipt line, an optional rounding addition
        ''' and all payment amounts, sends it and stores the device's answer. It returns False only
        ''' when the device reports an error.
        ''' </summary>
        Private Function PrintReceiptInternal(receipt As CashReceipt, ecrData As ECRReceipt, dontPrintReceipt As Boolean) As Boolean
            Dim smartReceipt = New Receipt
            Dim smartReceiptItem As ReceiptItem

            'Fill the Receipt object
            With smartReceipt
                .ReceiptType = TReceiptType.FiscalReceipt
                ' The application's country setting is translated by GetDeviceManagerCountryID
                ' before sending; the raw config value is still used for the country checks below.
                .Country = GetDeviceManagerCountryID(config.Country)
                ' Only the first source document supplies Acct and OperType, so ecrData.SourceDocs
                ' must hold at least one entry.
                .Acct = ecrData.SourceDocs(0).Acct
                .Opertype = ecrData.SourceDocs(0).OperType
                .Total = CDec(receipt.Total)
                ' GetScriptInfoData queries the database for this document's Acct and OperType, so
                ' those rows must already be stored before printing.
                .ScriptInfo = GetScriptInfoData(ecrData)
                .Items = New List(Of ReceiptItem)
            End With

            Dim mtotal As Double = 0
            Dim itemVATCode = Nothing
            Dim itemVATValue As Double = 0

            'Fill the receipt items
            For Each rl As ReceiptLine In receipt.ReceiptLines
                smartReceiptItem = New ReceiptItem

                smartReceiptItem.Name = rl.PrintName
                'Пееправка за неразпознаване на стоката от ФП
                If smartReceiptItem.Name Is Nothing Or smartReceiptItem.Name = String.Empty Then
                    smartReceiptItem.Name = rl.Name
                End If
                'Изпращане на цени и количества към ФУ в положителни стойности
                smartReceiptItem.Price = CDec(MIRound(Math.Abs(CDbl(rl.Price)), 2))
                smartReceiptItem.Quantity = CDec(MIRound(rl.Quantity, 3))

                If rl.VATCode Is Nothing Then
                    ' This writes into the caller's ReceiptLine, so after printing a missing VAT
                    ' code reads as an empty string there too.
                    rl.VATCode = String.Empty
                End If
                smartReceiptItem.Code = rl.Code
                smartReceiptItem.TaxGroup = rl.VATCode
                ' VATValue is a fraction and is sent as a percent: 0.2 becomes 20.
                smartReceiptItem.TaxPercent = CDec(rl.VATValue * 100)
                smartReceiptItem.Description = rl.ItemDescription
                smartReceiptItem.Measure = rl.Measure

                ' GoodType is shifted by one, so GoodType 0 is sent as SubjectSign 1.
                If config.Country = TCountry.Russia Then
                    'Код за предмет на продажбата
                    smartReceiptItem.SubjectSign = rl.GoodType + 1
                    'Начин на плащнане
                    smartReceiptItem.PaymentSign = rl.PaymentType
                End If

                ' The marking fields are copied only for these two countries; for others they stay
                ' as the ReceiptItem constructor left them.
                If (config.Country = TCountry.Russia) Or (config.Country = TCountry.Macedonia) Then
                    'ЕЕ - 11 цифри - №..
                    smartReceiptItem.ItemIdentifier = rl.ItemIdentifier
                    smartReceiptItem.LabelType = rl.ItemLabelType
                    smartReceiptItem.GTIN = rl.ItemGTIN
                    smartReceiptItem.Prefix = rl.ItemPrefix
                    smartReceiptItem.Serial = rl.ItemSerial
                End If

                ' A text line keeps its price and quantity but is flagged as free text carrying
                ' its name.
                If rl.IsText Then
                    smartReceiptItem.FreeText = smartReceiptItem.Name
                    smartReceiptItem.IsFreeItem = True
                End If

                smartReceipt.Items.Add(smartReceiptItem)

                ' Each line value is rounded to 2 places on its own before summing, so mtotal can
                ' fall short of receipt.Total. Three lines of 1 x 3.33 sum to 9.99 against a total
                ' of 10.00.
                mtotal += MIRound(Convert.ToDouble(CDec(Convert.ToDouble(smartReceiptItem.Price) * Convert.ToDouble(smartReceiptItem.Quantity))), 2)
                ' Only the last line's VAT code and value survive the loop; they are reused for
                ' the addition line below.
                itemVATValue = rl.VATValue
                itemVATCode = rl.VATCode
            Next

            'Adds VAT item if total print sum is lower than ecrData sum VAT items rounding
            If Not smartReceipt.Opertype = TOperType.PaymentOffset AndAlso mtotal < receipt.Total And Math.Abs(MIRound(receipt.Total - mtotal, 2)) > 0 Then
                ' mtotal is reused here to hold the missing difference, not the running sum.
                mtotal = Math.Abs(MIRound(receipt.Total - mtotal, 2))
                smartReceiptItem = New ReceiptItem
                smartReceiptItem.Code = ""
                smartReceiptItem.Name = Resources.Dictionary.GetResource("strCashReceiptAddition")
                smartReceiptItem.Price = CDec(mtotal)
                smartReceiptItem.Quantity = 1
                'В опаковката за служебен бон, полетата "група ДДС" и "ДДС - %" са празни
                smartReceiptItem.TaxGroup = itemVATCode.ToString()
                smartReceiptItem.TaxPercent = CDec(itemVATValue * 100)
                smartReceiptItem.Description = ""
                smartReceipt.Items.Add(smartReceiptItem)
            End If

            'Payments
            smartReceipt.Payment = New ReceiptPayment

            With smartReceipt.Payment
                ' Every tender amount is copied, zero or not, so the device receives the full
                ' payment breakdown.
                .Cash = CDec(receipt.PaidCash)
                .Card = CDec(receipt.PaidCard)
                .Bank = CDec(receipt.PaidBank)
                .Voucher = CDec(receipt.PaidVoucher)
                .ElectronicPoints = CDec(receipt.PaidElectronicPoints)
                .Other1 = CDec(receipt.PaidOther1)
                .Other2 = CDec(receipt.PaidOther2)
                .Other3 = CDec(receipt.PaidOther3)
                .Other4 = CDec(receipt.PaidOther4)
            End With
            ' Advance payment is sent only when positive and the document is not a payment offset;
            ' otherwise Advanced keeps its constructed value.
            If Not smartReceipt.Opertype = TOperType.PaymentOffset And receipt.PaidAdvanced > 0 Then
                smartReceipt.Payment.Advanced = CDec(receipt.PaidAdvanced)
            End If
            ' PortMonitor is True when the process command line contains "portmon" in any letter
            ' case.
            smartReceipt.PortMonitor = Command.ToLowerInvariant().Contains("portmon")
            ' SendData may change Opertype from CreditNote to Refund on this same object before it
            ' is serialized.
            Dim result = SendData(smartReceipt)

            ' A non-empty Error means either the device refused the receipt or the request failed;
            ' nothing is saved in that case.
            If Not String.IsNullOrEmpty(result.Error) Then
                ErrorReport.ShowError(New Exception(result.Error), "PrintToSmartPrinter.PrintReceipt")
                Return False
            Else
                ' The device's receipt ID, date and register ID go to SaveReceipt, which
                ' substitutes Acct for an ID of 0 and the local clock for a date before 1900.
                Return SaveReceipt(ecrData, CInt(result.ReceiptID), result.ReceiptDate, result.ECRID, result.FMID, smartReceipt)
            End If
        End Function

        ''' <summary>
        ''' Prints a receipt that belongs to a split payment. The last payment gets itemized lines
        ''' with a discount line up to receipt.Total, and earlier payments get VAT-group totals plus
        ''' descriptive free text. Both branches send, then save like PrintReceiptInternal.
        ''' </summary>
        Private Function PrintPartialReceiptInternal(receipt As CashReceipt, ecrData As ECRReceipt, isLastPayment As Boolean) As Boolean
            Dim smartReceipt = New Receipt
            Dim smartReceiptItem As ReceiptItem

            ' True builds itemized lines as in PrintReceiptInternal; False prints per-VAT-group
            ' amounts sized to this payment's total.
            Select Case isLastPayment
                Case True
                    'Fill the Receipt object
                    With smartReceipt
                        .ReceiptType = TReceiptType.FiscalReceipt
                        .Country = GetDeviceManagerCountryID(config.Country)
                        .Acct = ecrData.SourceDocs(0).Acct
                        .Opertype = ecrData.SourceDocs(0).OperType
                        .Total = CDec(receipt.Total)
                        .ScriptInfo = GetScriptInfoData(ecrData)
                        .Items = New List(Of ReceiptItem)
                    End With

                    Dim mtotal As Double = 0
                    Dim itemVATCode = Nothing
                    Dim itemVATValue As Double = 0

                    'Fill the receipt items
                    For Each rl As ReceiptLine In receipt.ReceiptLines
                        smartReceiptItem = New ReceiptItem

                        smartReceiptItem.Name = rl.PrintName
                        'Пееправка за неразпознаване на стоката от ФП
                        If smartReceiptItem.Name Is Nothing Or smartReceiptItem.Name = String.Empty Then
                            smartReceiptItem.Name = rl.Name
                        End If
                        'Изпращане на цени и количества към ФУ в положителни стойности
                        smartReceiptItem.Price = CDec(MIRound(Math.Abs(CDbl(rl.Price)), 2))
                        smartReceiptItem.Quantity = CDec(MIRound(rl.Quantity, 3))

                        If rl.VATCode Is Nothing Then
                            rl.VATCode = String.Empty
                        End If
                        smartReceiptItem.Code = rl.Code
                        smartReceiptItem.TaxGroup = rl.VATCode
                        smartReceiptItem.TaxPercent = CDec(rl.VATValue * 100)
                        smartReceiptItem.Description = rl.ItemDescription
                        smartReceiptItem.Measure = rl.Measure

                        smartReceipt.Items.Add(smartReceiptItem)

                        mtotal += MIRound(Convert.ToDouble(CDec(Convert.ToDouble(smartReceiptItem.Price) * Convert.ToDouble(smartReceiptItem.Quantity))), 2)
                        itemVATValue = rl.VATValue
                        itemVATCode = rl.VATCode
                    Next

                    'Adds VAT item if total print sum is lower than ecrData sum VAT items rounding
                    If Not smartReceipt.Opertype = TOperType.PaymentOffset AndAlso mtotal < receipt.Total And Math.Abs(MIRound(receipt.Total - mtotal, 2)) > 0 Then
                        smartReceiptItem = New ReceiptItem
                        smartReceiptItem.Code = ""
                        smartReceiptItem.Name = Resources.Dictionary.GetResource("strCashReceiptAddition")
                        smartReceiptItem.Price = CDec(Math.Abs(MIRound(receipt.Total - mtotal, 2)))
                        ' Here mtotal keeps its running sum and grows by the addition, so the
                        ' Discount below comes out as 0 when an addition was made. Lines of 9.99
                        ' on a total of 10.00 give an addition of 0.01, mtotal 10.00 and Discount
                        ' 0.
                        mtotal += CDbl(smartReceiptItem.Price)
                        smartReceiptItem.Quantity = 1
                        'В опаковката за служебен бон, полетата "група ДДС" и "ДДС - %" са празни
                        smartReceiptItem.TaxGroup = itemVATCode.ToString()
                        smartReceiptItem.TaxPercent = CDec(itemVATValue * 100)
                        smartReceiptItem.Description = ""
                        smartReceipt.Items.Add(smartReceiptItem)
                    End If

                    'Payments
                    smartReceipt.Payment = New ReceiptPayment

                    With smartReceipt.Payment
                        .Cash = CDec(receipt.PaidCash)
                        .Card = CDec(receipt.PaidCard)
                        .Bank = CDec(receipt.PaidBank)
                        .Voucher = CDec(receipt.PaidVoucher)
                        .ElectronicPoints = CDec(receipt.PaidElectronicPoints)
                        .Other1 = CDec(receipt.PaidOther1)
                        .Other2 = CDec(receipt.PaidOther2)
                        .Other3 = CDec(receipt.PaidOther3)
                        .Other4 = CDec(receipt.PaidOther4)
                    End With
                    If Not smartReceipt.Opertype = TOperType.PaymentOffset And receipt.PaidAdvanced > 0 Then
                        smartReceipt.Payment.Advanced = CDec(receipt.PaidAdvanced)
                    End If
                    smartReceipt.PortMonitor = Command.ToLowerInvariant().Contains("portmon")
                    ' Discount is mtotal minus the receipt total. mtotal is the rounded line sum,
                    ' including the addition line above when it was added.
                    ' Example: lines summing 100.00 on a total of 95.00 add no line and
                    ' send a Discount of 5.00.
                    smartReceipt.Discount = CDec(IIf(isLastPayment, mtotal - receipt.Total, 0))
                    Dim result = SendData(smartReceipt)

                    If Not String.IsNullOrEmpty(result.Error) Then
                        ErrorReport.ShowError(New Exception(result.Error), "PrintToSmartPrinter.PrintReceipt")
                        Return False
                    Else
                        Return SaveReceipt(ecrData, CInt(result.ReceiptID), result.ReceiptDate, result.ECRID, result.FMID, smartReceipt)
                    End If
                Case False

                    'Fill the Receipt object
                    With smartReceipt
                        .ReceiptType = TReceiptType.FiscalReceipt
                        .Country = GetDeviceManagerCountryID(config.Country)
                        .Acct = ecrData.SourceDocs(0).Acct
                        .Opertype = ecrData.SourceDocs(0).OperType
                        .Total = CDec(receipt.Total)
                        .ScriptInfo = GetScriptInfoData(ecrData)
                        .Items = New List(Of ReceiptItem)
                    End With

                    'Fill the receipt items
                    Dim VatGroupByReceipt As DataTable = GetReceiptByVATGroups(receipt.Total, smartReceipt.Acct, smartReceipt.Opertype)

                    For Each row As DataRow In VatGroupByReceipt.Rows
                        smartReceiptItem = New ReceiptItem

                        ' Every group item carries the same fixed name with quantity 1, so the
                        ' groups differ only by amount and tax group.
                        smartReceiptItem.Name = "ЧАСТИЧНО ПЛАЩАНЕ"
                        smartReceiptItem.Price = CDec(row.Item("SaleSum"))
                        smartReceiptItem.Quantity = CDec(1)
                        smartReceiptItem.TaxGroup = CStr(row.Item("VATCode"))
                        ' The VATValue column is vg.VATValue/100 from GetOperationGroupedByVAT and
                        ' is scaled back to a percent, as the itemized paths send rl.VATValue * 100.
                        smartReceiptItem.TaxPercent = CDec(CDbl(row.Item("VATValue")) * 100)
                        ' Group items carry no discount of their own.
                        smartReceiptItem.Discount = CDec(0)

                        smartReceipt.Items.Add(smartReceiptItem)
                    Next

                    'При Частично плащане в бона да се извежда единствено артикул "ЧАСТИЧНО ПЛАЩАНЕ" на обща сума (сбора на реда "Получено в брой" и платеното във валута за конкретния бон с лимит)
                    Dim mtotal As Double = 0
                    ' Each receipt line produces two free-text items: a quantity-times-price line
                    ' and a name-and-value line.
                    For Each rl As ReceiptLine In receipt.ReceiptLines
                        smartReceiptItem = New ReceiptItem

                        smartReceiptItem.Price = CDec(MIRound(Math.Abs(CDbl(rl.Price)), 2))
                        smartReceiptItem.Quantity = CDec(MIRound(rl.Quantity, 3))
                        ' Quantity is shown with 3 decimals and price with 2 in the current
                        ' culture. Quantity 2 and price 4.50 give "2.000 x 4.50" under a culture
                        ' with a point separator.
                        smartReceiptItem.FreeText = smartReceiptItem.Quantity.ToString("0.000") & " x " & smartReceiptItem.Price.ToString("0.00")
                        smartReceiptItem.IsFreeItem = True
                        smartReceipt.Items.Add(smartReceiptItem)

                        smartReceiptItem = New ReceiptItem

                        smartReceiptItem.Name = rl.PrintName
                        'Пееправка за неразпознаване на стоката от ФП
                        smartReceiptItem.Price = CDec(MIRound(Math.Abs(CDbl(rl.Price)), 2))
                        smartReceiptItem.Quantity = CDec(MIRound(rl.Quantity, 3))

                        If smartReceiptItem.Name Is Nothing Or smartReceiptItem.Name = String.Empty Then
                            smartReceiptItem.Name = rl.Name
                        End If
                        ' The name and the rounded line value are joined by the literal
                        ' "<STRETCH>" marker, which is sent as given. Quantity 2 at 4.50 produces
                        ' the name followed by "<STRETCH>9.00".
                        smartReceiptItem.FreeText = smartReceiptItem.Name & "<STRETCH>" & MIRound(Convert.ToDouble(CDec(Convert.ToDouble(smartReceiptItem.Price) * Convert.ToDouble(smartReceiptItem.Quantity))), 2).ToString("0.00")
                        smartReceiptItem.IsFreeItem = True
                        smartReceipt.Items.Add(smartReceiptItem)
                    Next

                    'Payments
                    smartReceipt.Payment = New ReceiptPayment

                    With smartReceipt.Payment
                        .Cash = CDec(receipt.PaidCash)
                        .Card = CDec(receipt.PaidCard)
                        .Bank = CDec(receipt.PaidBank)
                        .Voucher = CDec(receipt.PaidVoucher)
                        .ElectronicPoints = CDec(receipt.PaidElectronicPoints)
                        .Other1 = CDec(receipt.PaidOther1)
                        .Other2 = CDec(receipt.PaidOther2)
                        .Other3 = CDec(receipt.PaidOther3)
                        .Other4 = CDec(receipt.PaidOther4)
                    End With
                    If Not smartReceipt.Opertype = TOperType.PaymentOffset And receipt.PaidAdvanced > 0 Then
                        smartReceipt.Payment.Advanced = CDec(receipt.PaidAdvanced)
                    End If
                    smartReceipt.PortMonitor = Command.ToLowerInvariant().Contains("portmon")
                    ' As in the other branches, a device error skips the save, and success stores
                    ' the device's identifiers for ecrData.
                    Dim result = SendData(smartReceipt)

                    If Not String.IsNullOrEmpty(result.Error) Then
                        ErrorReport.ShowError(New Exception(result.Error), "PrintToSmartPrinter.PrintReceipt")
                        Return False
                    Else
                        Return SaveReceipt(ecrData, CInt(result.ReceiptID), result.ReceiptDate, result.ECRID, result.FMID, smartReceipt)
                    End If
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Copies the device's receipt ID, date and register ID into ecrData, fills gaps from the
        ''' source document or the clock, and stores the record with SaveReceiptInDatabase. It
        ''' always returns True, and the FMID argument is not written into ecrData.
        ''' </summary>
        Private Function SaveReceipt(ecrData As ECRReceipt, receiptID As Integer, receiptDate As DateTime, ECRID As String, FMID As String, Optional receiptData As Receipt = Nothing) As Boolean
            'Fill ecrData after receipt print
            ecrData.ReceiptID = receiptID
            ecrData.ReceiptDate = receiptDate
            ecrData.ECRID = ECRID

            If receiptData IsNot Nothing Then
                With receiptData
                    ' The description holds the unique sale number only when config.isRegulation18
                    ' is set; otherwise it is cleared.
                    ecrData.Description = If(config.isRegulation18, .ScriptInfo.UniqueSaleNumber, String.Empty)
                    ' An ID of 0 from the device falls back to the Acct sent with the receipt.
                    If ecrData.ReceiptID = 0 Then ecrData.ReceiptID = .Acct
                    ' A year before 1900 catches an unset date such as DateTime.MinValue, which is
                    ' replaced by the local time.
                    If ecrData.ReceiptDate.Year < 1900 Then ecrData.ReceiptDate = Now
                    SaveReceiptInDatabase(ecrData)
                End With
                Return True
            Else
                ' Without a sent Receipt, the script info is rebuilt, which repeats the database
                ' queries of GetScriptInfoData just to read the unique sale number.
                ecrData.Description = If(config.isRegulation18, GetScriptInfoData(ecrData).UniqueSaleNumber, String.Empty)
                If ecrData.ReceiptID = 0 Then ecrData.ReceiptID = ecrData.SourceDocs(0).Acct
                If ecrData.ReceiptDate.Year < 1900 Then ecrData.ReceiptDate = Now
                SaveReceiptInDatabase(ecrData)
                Return True
            End If
        End Function

        ''' <summary>
        ''' Send data to smart printer
        ''' </summary>
        ''' <param name="data">Object</param>
        ''' <returns>Print result items</returns>
        ''' <remarks></remarks>
        Private Function SendData(data As Receipt) As ReceiptResult
            ' Posts the receipt as XML and turns the answer into a ReceiptResult. Any failure is
            ' shown to the user and returned as Error text instead of being thrown, so callers
            ' only need to test Error.
            Dim request As System.Net.WebRequest = Nothing
            Dim reader As StreamReader = Nothing
            Dim requestStream As Stream = Nothing
            Dim result = New ReceiptResult

            Try
                'OPER_27 -- OPER_34
                If data.Opertype = TOperType.CreditNote Then
                    ' The change is made on the caller's Receipt object, so the caller sees Refund
                    ' afterwards as well.
                    data.Opertype = TOperType.Refund
                End If

                'required to send portmonitor command
                result.Acct = data.Acct
                ' These prefilled values survive only on the error paths, because a successful
                ' answer replaces the whole result object.
                result.Opertype = data.Opertype
                result.Country = data.Country
                result.Total = CDbl(data.Total)
                result.ReceiptType = CInt(data.ReceiptType)

                ' XmlSerializer produces XML; the variable name json does not reflect the format
                ' sent.
                Dim ser = New XmlSerializer(data.GetType)
                Dim writer As TextWriter = New StringWriter()
                ser.Serialize(writer, data)
                Dim json As String = writer.ToString()

                Dim postData() As Byte = Encoding.UTF8.GetBytes(json)
                ' The endpoint is the configured base address followed by "/PostMessage"; the
                ' address must not end with a slash or the path gets a double slash.
                request = System.Net.WebRequest.Create(String.Format("{0}/PostMessage", config.SmartPrinterAddress))
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                request.ContentLength = postData.Length
                requestStream = request.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Close()
                ' ResponseOf waits for the answer without freezing the window, and rethrows
                ' request failures so the catches below still see them.
                reader = New StreamReader(ResponseOf(request).GetResponseStream)

                Dim response As String = reader.ReadToEnd()
                ' The answer is an XML document wrapped as an escaped JSON string. These
                ' replacements undo the \/ and \" escapes, so <\/Result> becomes </Result>.
                response = response.Replace("<\/", "</")
                response = response.Replace("\/>", "/>")
                response = response.Replace("\/", "/")
                response = response.Replace("\""", """")

                ' Drops the first and last characters, the surrounding quotes. An answer shorter
                ' than 2 characters throws here and ends up as an Error text.
                response = response.Substring(1, response.Length - 2)

                Dim serRequest = New XmlSerializer(GetType(ReceiptResult))
                Using txtr As TextReader = New StringReader(response)
                    ' The deserialized ReceiptResult replaces the prefilled one completely,
                    ' including Acct, Opertype and Total.
                    result = DirectCast(serRequest.Deserialize(txtr), ReceiptResult)
                End Using
            Catch ex As Net.WebException
                ' The configured address is appended so the shown error names the device that
                ' could not be reached.
                result.Error = "WebException: " & ex.Message & " - " & config.SmartPrinterAddress
                ErrorReport.ShowError(ex, "PrintToSmartPrinter.SendData - " & config.SmartPrinterAddress)
            Catch ex As Exception
                result.Error = ex.Message
                ErrorReport.ShowError(ex, "PrintToSmartPrinter.SendData - " & config.SmartPrinterAddress)
            End Try

            ' Cleanup runs after the try on both paths. On success the request stream was already
            ' closed above, and closing it again does no harm.
            If reader IsNot Nothing Then
                reader.Close()
            End If

            If requestStream IsNot Nothing Then
                requestStream.Close()
            End If

            Return result
        End Function

        ''' <summary>
        ''' The answer to a request. Under Mono the answer reaches a waiting call only through the window's message
        ''' loop once the POS has run, so a GetResponse that blocks the window's thread waited for ever (the receipt
        ''' was never posted): the request is answered on a pool thread while the window's messages are handled.
        ''' </summary>
        Private Shared Function ResponseOf(request As System.Net.WebRequest) As System.Net.WebResponse
            ' GetResponse runs on a pool thread; the calling thread only polls the task.
            Dim answer As Threading.Tasks.Task(Of System.Net.WebResponse) = Threading.Tasks.Task.Run(Function() request.GetResponse())
            While Not answer.IsCompleted
                ' While waiting, other window events are processed, so event handlers in the
                ' application can run before this call returns.
                Application.DoEvents()
                ' The 10 ms sleep keeps the polling loop from using a full processor core.
                Threading.Thread.Sleep(10)
            End While
            ' GetAwaiter().GetResult() rethrows the original exception rather than an
            ' AggregateException, so callers' WebException catches still match.
            Return answer.GetAwaiter().GetResult()
        End Function

        ''' <summary>
        ''' Reads the document's first operation row, or payment row for payment offsets, to get
        ''' partner, operator, location, quantity and list and charged totals. It derives discount
        ''' values from these and fills every pipe-separated script-info section. The sections are
        ''' independent, so their generator calls can run in any order.
        ''' </summary>
        Private Function GetScriptInfoData(ecrData As ECRReceipt) As ReceiptScriptInfoData
            Dim scriptInfo = New ReceiptScriptInfoData
            Dim query As String
            Dim partner As New TPartner
            Dim location As New TObject
            Dim user As New TUser
            Dim ownerInfo As New TObjectRegistration
            Dim reader As IDataReader
            Dim documentNumber As String
            Dim i As Integer
            Dim quantity As Double = 0
            Dim chargedTotal As Double = 0
            Dim listTotal As Double = 0
            Dim sign As Integer

            ' The owner section always comes from DefaultObjectRegistration and never from the
            ' document.
            ownerInfo = DefaultObjectRegistration

            If ecrData.SourceDocs(0).OperType <> TOperType.PaymentOffset Then
                ' TOP 1 limits the loop below to one row. So i ends as 0 or 1, and quantity, listTotal and
                ' chargedTotal come from that single operation row.
                query = "  SELECT TOP 1 u.ID as UserID, ob.ID as ObjID, p.ID as PartID, "
                query &= " o.Qtty, o.Sign, g.PriceOut2 as GPrice,"
                ' Without VAT-inclusive prices, OPrice adds VatOut and VatValue becomes a factor
                ' such as 1.2 for a 20% group, so both totals below are gross. With VAT-inclusive
                ' prices the factor is 1.
                If Not config.VATPrice Then
                    query &= "(o.PriceOut + o.VatOut) AS OPrice, "
                    query &= "  (1+(vg.VatValue/100)) as VatValue "
                Else
                    query &= "o.PriceOut AS OPrice, "
                    query &= "  1 as VatValue "
                End If
                query &= " FROM operations as o, users as u, objects as ob, partners as p, goods as g, vatgroups as vg "
                query &= " WHERE o.OperatorID = u.ID "
                query &= " AND o.ObjectID = ob.ID "
                query &= " AND o.PartnerID = p.ID "
                query &= " AND o.GoodID = g.ID "
                query &= " AND vg.ID = g.TaxGroup "
                ' The two ? placeholders are bound by position: Acct first, then OperType.
                query &= " AND o.Acct =? and o.Opertype =?"
            Else
                ' Payment offsets read from payments with quantity 1 and GPrice = OPrice = o.Qtty,
                ' so disc is 0 apart from the 2-place rounding of listTotal. The operator is the
                ' partner's UserID rather than an OperatorID.
                query = "  SELECT TOP 1 u.ID as UserID, ob.ID as ObjID, p.ID as PartID, "
                query &= " 1 as Qtty, -1 as Sign, o.Qtty as GPrice,"
                query &= " o.Qtty  AS OPrice, 1 as VatValue "
                query &= " FROM payments as o, users as u, objects as ob, partners as p "
                query &= " WHERE p.UserID = u.ID "
                query &= " AND o.ObjectID = ob.ID "
                query &= " AND o.PartnerID = p.ID "
                query &= " AND o.Acct =? and o.Opertype =?"
            End If


            ' OperType is passed as its integer value to match the Opertype column.
            reader = dbApplication.ExecuteReader(query, ecrData.SourceDocs(0).Acct, CInt(ecrData.SourceDocs(0).OperType))
            With reader

                Do While reader.Read
                    ' An ID is taken only while it is still 0, so the first row read supplies
                    ' partner, operator and location.
                    If partner.ID = 0 Then partner.ID = CInt(reader!PartID)
                    If user.ID = 0 Then user.ID = CInt(reader!UserID)
                    If location.ID = 0 Then location.ID = CInt(reader!ObjID)
                    quantity += CDbl(reader!Qtty)
                    ' The stored Sign is negated, so a row with Sign -1 adds positively to the
                    ' totals.
                    sign = CInt(reader!Sign) * (-1)
                    ' The list price GPrice is taken with VAT, rounded to 2 places, then
                    ' multiplied by quantity; chargedTotal is the price actually charged. Example: GPrice
                    ' 10, VatValue 1.2, Qtty 2, Sign -1, OPrice 11 gives listTotal 24.00, chargedTotal 22.00, so
                    ' disc 2.00 and discPrcnt 8.3.
                    listTotal += CDbl(Format(CDbl(reader!GPrice) * CDbl(reader!VatValue), "0.00")) * CDbl(reader!Qtty) * sign
                    chargedTotal += CDbl(reader!OPrice) * CDbl(reader!Qtty) * sign
                    i += 1
                Loop

            End With

            reader.Close()

            ' When no row gave a partner, a lookup for ID 0 is made, and on an empty result the
            ' Partner currently held by Partners is used. The operator and location below follow
            ' the same pattern.
            If partner.ID = 0 Then
                'Ако имаме отстъпка на ниво обект то името на партньора, не е с празна стойност а с кода на обекта, 
                'което да предизвика проблем при търсенето на партньор
                If Partners.Find(partner.ID) = Nomenclatures.INomenclature.SearchResultsType.EmptyResult Then
                    partner = Partners.Partner
                End If
            End If

            If user.ID = 0 Then
                'Ако имаме отстъпка на ниво обект то името на партньора, не е с празна стойност а с кода на обекта, 
                'което да предизвика проблем при търсенето на партньор
                If Users.Find(user.ID) = Nomenclatures.INomenclature.SearchResultsType.EmptyResult Then
                    user = Users.User
                End If
            End If

            If location.ID = 0 Then
                'Ако имаме отстъпка на ниво обект то името на партньора, не е с празна стойност а с кода на обекта, 
                'което да предизвика проблем при търсенето на партньор
                If Locations.Find(location.ID) = Nomenclatures.INomenclature.SearchResultsType.EmptyResult Then
                    location = Locations.Object
                End If
            End If


            ' disc is rounded to 2 places and flips sign for refunds, and for credit notes only
            ' when config.isRegulation18 is set.
            Dim disc As Double
            ' Return documents report the discount with the opposite sign; ReturnCash counts as a
            ' return here only under config.isRegulation18. Example: listTotal 24 and chargedTotal 22 give 2.00
            ' on a sale and -2.00 on ReturnServices.
            If ecrData.SourceDocs(0).OperType = TOperType.Refund OrElse
               (config.isRegulation18 AndAlso ecrData.SourceDocs(0).OperType = TOperType.CreditNote) Then
                disc = CDbl(Format((listTotal - chargedTotal) * (-1D), "0.00"))
            Else
                disc = CDbl(Format((listTotal - chargedTotal), "0.00"))
            End If

            Dim discPrcnt As Double

            ' listTotal is 0 when no row was read or the list value is zero. The percentage is then
            ' reported as 100 instead of dividing by zero.
            If listTotal <> 0 Then
                ' The percentage is never sign-flipped and is rounded to 1 decimal. listTotal 24
                ' and chargedTotal 22 give 8.3 for any document type.
                discPrcnt = CDbl(Format(((listTotal - chargedTotal) / listTotal * 100D), "0.0"))
            Else
                discPrcnt = 100
            End If

            ' Quantity is rounded to 3 places here, but GenerateCommonScriptInfo prints it with 2.
            Dim qttyF As Double = CDbl(Format(quantity, "0.000"))

            documentNumber = ecrData.SourceDocs(0).Acct.ToString
            ' Acct numbers are left-padded with zeros to 10 digits, so 1234 becomes "0000001234";
            ' longer numbers stay unchanged.
            If documentNumber.Length <= 10 Then documentNumber = Format(ecrData.SourceDocs(0).Acct, "0000000000")

            GenerateCaptionScriptInfo(scriptInfo, ecrData)
            GeneratePartnerScriptInfo(scriptInfo, partner)
            GenerateObjectScriptInfo(scriptInfo, location)
            GenerateOperatorScriptInfo(scriptInfo, user)
            GenerateOwnerScriptInfo(scriptInfo, ownerInfo)
            GenerateInvoiceScriptInfo(scriptInfo, ecrData)
            GenerateSDCScriptInfo(scriptInfo, ecrData)
            GenerateUTMScriptInfo(scriptInfo, ecrData)
            GenerateCommonScriptInfo(scriptInfo, disc, discPrcnt, qttyF, i, documentNumber)
            scriptInfo.UniqueSaleNumber = ecrData.SourceDocs(0).UniqueSerialNumber
            ' Refund details are copied only when the source document carries RefundParameters;
            ' otherwise those script-info fields keep their constructed values.
            If ecrData.SourceDocs(0).RefundParameters IsNot Nothing Then
                scriptInfo.RefundFMID = ecrData.SourceDocs(0).RefundParameters.FMID
                scriptInfo.RefundReason = CStr(ecrData.SourceDocs(0).RefundParameters.Reason)
                scriptInfo.ReceiptID = ecrData.SourceDocs(0).RefundParameters.ReceiptID
                scriptInfo.ReceiptDate = ecrData.SourceDocs(0).RefundParameters.ReceiptDate
            End If

            Return scriptInfo
        End Function


        ''' <summary>
        ''' Splits amount across the document's VAT groups in proportion to each group's share of
        ''' the total sale sum, rounding each share to 2 places and giving any shortfall to the last
        ''' group. It returns an empty three-column table when the document has no operations.
        ''' </summary>
        Private Function GetReceiptByVATGroups(amount As Double, DocNumber As Integer, operType As Integer) As DataTable
            Dim tblOper As DataTable = GetOperationGroupedByVAT(DocNumber, operType)
            Dim returnValue As DataTable = New DataTable()
            returnValue.Columns.Add(New DataColumn("SaleSum", GetType(Double)))
            returnValue.Columns.Add(New DataColumn("VATCode", GetType(String)))
            returnValue.Columns.Add(New DataColumn("VATValue", GetType(Double)))

            If (tblOper.Rows.Count = 0) Then
                Return returnValue
            End If

            Dim vatGroups = New SortedDictionary(Of String, Double)

            Dim totalSaleSum As Double = 0
            ' Distinct VAT codes come from a copy of the table; quotes in a code are doubled so
            ' the filter expression stays valid.
            For Each row As DataRow In tblOper.DefaultView.ToTable(True, "VATCode").Rows
                If Not vatGroups.ContainsKey(CStr(row("VATCode"))) Then
                    totalSaleSum += CDbl(tblOper.Compute("SUM([SaleSum])", String.Format("VATCode = '{0}'", CStr(row("VATCode")).Replace("'", "''"))))
                    vatGroups.Add(CStr(row("VATCode")), CDbl(tblOper.Compute("SUM([SaleSum])", String.Format("VATCode = '{0}'", CStr(row("VATCode")).Replace("'", "''")))))
                End If
            Next

            ' percentSum is the payment as a percentage of the whole sale. Paying 50 of a 100 sale
            ' gives 50, so a group worth 60 gets 30.00.
            Dim percentSum = (amount * 100) / totalSaleSum
            Dim vatValue As Double = 0
            Dim saleSum As Double = 0
            Dim counter = 0
            For Each item As KeyValuePair(Of String, Double) In vatGroups
                ' Each group's share is rounded on its own, so the shares can add up to less than
                ' amount.
                saleSum = MIRound((item.Value * percentSum) / 100, 2)
                vatValue += saleSum

                'Декларирани платежни средства за частично плащане не отговарят на прогласените
                If counter = vatGroups.Count - 1 Then
                    If MIRound(vatValue, 2) < MIRound(amount, 2) Then
                        saleSum += MIRound(amount - vatValue, 2)
                    End If
                End If

                ' The VAT fraction is read from the first operation row with that code.
                Dim itemVATValue = CDbl(tblOper.Select(String.Format("VATCode = '{0}'", item.Key.Replace("'", "''")))(0)("VATValue"))
                Dim newRow As DataRow = returnValue.NewRow()
                newRow("SaleSum") = saleSum
                newRow("VATCode") = item.Key
                newRow("VATValue") = itemVATValue
                returnValue.Rows.Add(newRow)
                counter += 1
            Next

            Return returnValue
        End Function

        ''' <summary>
        ''' Sums each VAT group's sale value for one document, joining goods and VAT groups with
        ''' left joins. VatValue is returned as a fraction of one.
        ''' </summary>
        Private Function GetOperationGroupedByVAT(Acct As Long, Opertype As Integer) As DataTable
            Dim operationData As DataTable = New DataTable()

            ' CInt of a VB Boolean gives -1 for True and 0 for False, so the factor on VATOut is 0
            ' with VAT-inclusive prices and 1 without. Qtty 2, PriceOut 10, VATOut 2 gives 20 or
            ' 24.
            Dim sql As String = "SELECT SUM(o.Qtty*(o.PriceOut + o.VATOut * (1 + (" + CStr(CInt(config.VATPrice)) + ")))) AS [SaleSum], vg.Code AS VATCode, vg.VATValue/100 AS VatValue "
            sql += " FROM ((operations o "
            sql += " LEFT JOIN goods g ON g.ID = o.GoodID)"
            sql += " LEFT JOIN vatgroups vg ON vg.ID = g.TaxGroup)"
            sql += " WHERE Acct = ? AND OperType = ?"
            sql += " GROUP BY vg.Code, vg.VATValue"

            Try
                ' On a query error the table stays empty with no columns, which
                ' GetReceiptByVATGroups treats as having no operations.
                operationData = (dbApplication.ExecuteDataset(sql, Acct, Opertype)).Tables(0).Copy
            Catch ex As Exception
                ErrorReport.ShowError(ex, "GetOperationGroupedByVAT")
            End Try

            Return operationData
        End Function

        ''' <summary>
        ''' Reads one named property from the device with a GET request and returns its Field.
        ''' Errors are recorded only in the local result and never shown or returned, so a failure
        ''' yields the Field of a newly built Property(Of T).
        ''' </summary>
        Private Function GetProperty(Of T)(propertyName As String) As T
            ' The property name is placed into the query string as given, so only plain names
            ' without URL-special characters work.
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(String.Format("{0}/GetProperty?propertyName={1}", config.SmartPrinterAddress, propertyName))
            Dim json As String
            Dim result = New [Property](Of T)

            Try
                Dim serRequest As XmlSerializer
                Using reader As StreamReader = New StreamReader(ResponseOf(request).GetResponseStream)
                    json = reader.ReadToEnd()
                End Using

                json = json.Replace("<\/", "</")
                json = json.Replace("\/>", "/>")
                json = json.Replace("\/", "/")
                json = json.Replace("\""", """")

                ' Unwraps the answer in the same way as SendData: escapes undone, then the
                ' surrounding quotes removed.
                json = json.Substring(1, json.Length - 2)

                serRequest = New XmlSerializer(result.GetType)
                Using txtr As TextReader = New StringReader(json)
                    result = DirectCast(serRequest.Deserialize(txtr), [Property](Of T))
                End Using
            Catch ex As Net.WebException
                result.Error = "WebException: " & ex.Message & " - " & config.SmartPrinterAddress
            Catch ex As Exception
                result.Error = ex.Message
            End Try

            Return result.Field
        End Function

        ''' <summary>
        ''' Caption has eight positional fields; the first and the last two are always empty.
        ''' </summary>
        Private Sub GenerateCaptionScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, ecrData As ECRReceipt)
            Dim scriptInfoCaption As String

            scriptInfoCaption = String.Format("{0}|{1}|{2}|{3}|{4}|{5}|{6}|{7}", String.Empty,
                                         GetOperationDescription(ecrData.SourceDocs(0).OperType),
                                         Resources.Dictionary.GetResource("strRefund"),
                                         Resources.Dictionary.GetResource("strSaleOp"),
                                         Resources.Dictionary.GetResource("strAdvancePayment"),
                                         Resources.Dictionary.GetResource("strTotalSum"),
                                         String.Empty, String.Empty)

            scriptInfo.Caption = scriptInfoCaption
        End Sub

        ''' <summary>
        ''' The partner section is 17 positional fields, each followed by a pipe; the receiving side
        ''' reads them by position, so the order must be kept.
        ''' </summary>
        Private Sub GeneratePartnerScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, partner As TPartner)
            Dim scriptInfoPartner As String = String.Empty
            scriptInfoPartner &= (partner.Code & "|")
            scriptInfoPartner &= (partner.DisplayCompany & "|")
            scriptInfoPartner &= (partner.DisplayMOL & "|")
            scriptInfoPartner &= (partner.Bulstat & "|")
            scriptInfoPartner &= (partner.TaxNo & "|")
            scriptInfoPartner &= (partner.DisplayCity & "|")
            scriptInfoPartner &= (partner.DisplayCity & " " & partner.DisplayAddress & "|")
            scriptInfoPartner &= (partner.DisplayAddress & "|")
            scriptInfoPartner &= (partner.DisplayPhone & "|")
            ' PartnerBalance is queried for the partner ID, which may still be 0 when no partner
            ' was found.
            scriptInfoPartner &= (PartnerBalance(partner.ID).ToString("0.00") & "|")
            scriptInfoPartner &= (partner.CardNumber & "|")
            scriptInfoPartner &= (partner.PaymentDays.ToString("0") & "|")
            scriptInfoPartner &= (partner.Discount.ToString("0.00") & "|")
            ' Two fixed fields, an empty one and a literal "0", keep the later notes in their
            ' positions.
            scriptInfoPartner &= (String.Empty & "|")
            scriptInfoPartner &= "0" & "|"
            scriptInfoPartner &= (partner.Note1 & "|")
            scriptInfoPartner &= (partner.Note2 & "|")

            scriptInfo.Partner = scriptInfoPartner
        End Sub

        ''' <summary>
        ''' Code and name appear twice, each pair followed by an empty field, giving six fields.
        ''' </summary>
        Private Sub GenerateObjectScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, location As TObject)
            Dim scriptInfoObject As String = String.Empty

            scriptInfoObject = scriptInfoObject & location.Code & "|"
            scriptInfoObject = scriptInfoObject & location.DisplayName & "|"
            scriptInfoObject = scriptInfoObject & String.Empty & "|"
            scriptInfoObject = scriptInfoObject & location.Code & "|"
            scriptInfoObject = scriptInfoObject & location.DisplayName & "|"
            scriptInfoObject = scriptInfoObject & String.Empty & "|"
            scriptInfo.Object = scriptInfoObject
        End Sub

        ''' <summary>
        ''' Six fields: code, name and password, an empty field, the code again and a final empty
        ''' field.
        ''' </summary>
        Private Sub GenerateOperatorScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, user As TUser)
            Dim scriptInfoOperator As String = String.Empty

            scriptInfoOperator = scriptInfoOperator & user.Code & "|"
            scriptInfoOperator = scriptInfoOperator & user.DisplayName & "|"
            scriptInfoOperator = scriptInfoOperator & user.Password & "|"
            scriptInfoOperator = scriptInfoOperator & String.Empty & "|"
            scriptInfoOperator = scriptInfoOperator & user.Code & "|"
            scriptInfoOperator = scriptInfoOperator & String.Empty & "|"
            scriptInfo.Operator = scriptInfoOperator
        End Sub

        ''' <summary>
        ''' Twelve owner fields, with city joined to address in the sixth as in the partner section.
        ''' </summary>
        Private Sub GenerateOwnerScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, objectRegistration As TObjectRegistration)
            Dim scriptInfoOwner As String = String.Empty
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Company & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.MOL & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Bulstat & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.TaxNo & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.City & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.City & " " & objectRegistration.Address & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Address & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Phone & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Code & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Note1 & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.Note2 & "|"
            scriptInfoOwner = scriptInfoOwner & objectRegistration.email & "|"

            scriptInfo.Owner = scriptInfoOwner
        End Sub

        ''' <summary>
        ''' The common section has 27 positional fields: document number, an empty field, discount,
        ''' percent with a % sign, item count, quantity, currency, 19 empty fields and finally
        ''' m_Message.
        ''' </summary>
        Private Sub GenerateCommonScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, discount As Double, discountPercent As Double, totalQtty As Double, itemsCount As Integer, document As String)
            Dim scriptInfoCommon As String = String.Empty
            Dim currency As String
            ' The two flags passed to GetDefaultVATAbbrevs depend on the country; every country
            ' not listed uses False, False.
            Select Case config.Country
                Case TCountry.Bulgaria : currency = GetDefaultVATAbbrevs(True, True)
                Case TCountry.Russia : currency = GetDefaultVATAbbrevs(True, False)
                Case TCountry.Greece : currency = GetDefaultVATAbbrevs(True, False)
                Case TCountry.Czech, TCountry.Slovakia : currency = GetDefaultVATAbbrevs(True, False)
                Case Else : currency = GetDefaultVATAbbrevs(False, False)
            End Select

            scriptInfoCommon = scriptInfoCommon & document & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & discount.ToString("0.00") & "|"
            ' The percent is formatted with one decimal and a literal % sign, so 8.3 becomes
            ' "8.3%".
            scriptInfoCommon = scriptInfoCommon & discountPercent.ToString("0.0") & "%|"
            scriptInfoCommon = scriptInfoCommon & itemsCount.ToString("0") & "|"
            ' Total quantity is printed with 2 decimals even though it was rounded to 3.
            scriptInfoCommon = scriptInfoCommon & totalQtty.ToString("0.00") & "|"
            scriptInfoCommon = scriptInfoCommon & currency & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & String.Empty & "|"
            scriptInfoCommon = scriptInfoCommon & m_Message & "|"

            scriptInfo.Common = scriptInfoCommon
        End Sub

        ''' <summary>
        ''' The invoice, SDC and UTM sections are always sent as empty strings, whatever ecrData
        ''' holds.
        ''' </summary>
        Private Sub GenerateInvoiceScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, ecrData As ECRReceipt)
            scriptInfo.Invoice = String.Empty
        End Sub

        Private Sub GenerateSDCScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, ecrData As ECRReceipt)
            scriptInfo.SDC = String.Empty
        End Sub

        Private Sub GenerateUTMScriptInfo(ByRef scriptInfo As ReceiptScriptInfoData, ecrData As ECRReceipt)
            scriptInfo.UTM = String.Empty
        End Sub

        ''' <summary>
        ''' Converts a "dd.MM.yyyy 00:00:00" string into an OLE Automation date, the day count the
        ''' report request carries.
        ''' </summary>
        Private Function ConvertDateToDouble(stringDate As String) As Double
            Dim datevalue As Date = ConvertStringToDate(stringDate)
            Return datevalue.ToOADate()
        End Function

        Private Function ConvertStringToDate(stringDate As String) As DateTime
            ' The time part must be the literal text 00:00:00, and the invariant culture applies,
            ' so only dot-separated day, month and year with that fixed time parse.
            Return DateTime.ParseExact(stringDate, "dd.MM.yyyy 00:00:00", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' These values are sent to the device as integers through Receipt.ReceiptType, and
        ''' SendData copies them into ReceiptResult with CInt.
        ''' </summary>
        Private Enum TReceiptType As Integer
            Unknown = 0
            FiscalReceipt = 1
            NonFiscalReceipt = 2
            Refund = 3
            PayIn = 4
            PayOut = 5
            ZReport = 6
            XReport = 7
            extendedReport = 8
            FreeTextReceipt = 9
            PrintLastReceipt = 10
        End Enum
    End Class
End Namespace
