Imports System.Globalization
Imports System.IO
Imports Telbebex.Common.CommonModule

Namespace WarehousePro

    ''' <summary>
    ''' Export to Telbebex Delta, the accounting program of the same maker. The file is text in
    ''' Windows-1251, one tab-separated line per record, in the order the Fill calls were made:
    ''' <list type="bullet">
    ''' <item>a document: kind (PI purchase invoice, PR goods receipt, SI sales invoice, SR sales
    ''' receipt, DN/CN issued debit/credit note, RDN/RCN received debit/credit note), number, date,
    ''' location, partner code, name, Bulstat and VAT number, net, VAT, total and, with the accounting
    ''' value, the purchase value of the goods (quantity by purchase price);</item>
    ''' <item>with payments, each payment of the document after it: PAY, kind, number, date, amount,
    ''' payment method;</item>
    ''' <item>a cash statement: CS, date, location, net, VAT and total of the day's sales receipts;</item>
    ''' <item>with the general net asset, one NA line at the end: the purchase value of all goods sold.</item>
    ''' </list>
    ''' Amounts have two decimals and a point; dates are dd.MM.yyyy.
    ''' </summary>
    Public Class DeltaExport
        Implements IAccountingExport

        ''' <summary>
        ''' Every query goes through this connection's ExecuteDataset, with the values bound to the
        ''' ? placeholders in the order they were added.
        ''' </summary>
        Private ReadOnly dbConnection As Telbebex.Data.Database
        ''' <summary>Prices are stored with VAT (Configuration.VATPrice).</summary>
        Private ReadOnly vatIncluded As Boolean
        ''' <summary>
        ''' With it, each document line gets a twelfth field: its cost, quantity by purchase price.
        ''' </summary>
        Private ReadOnly accountingValue As Boolean
        ''' <summary>
        ''' With it, the cost of the sales documents is summed in netAssetTotal, and ExportData
        ''' writes that sum as the closing NA line.
        ''' </summary>
        Private ReadOnly generalNetAsset As Boolean
        ''' <summary>
        ''' With it, each document line is followed at once by its PAY lines.
        ''' </summary>
        Private ReadOnly exportPayments As Boolean
        ''' <summary>The location whose documents are exported; 0 for all.</summary>
        Private ReadOnly filterObjectID As Integer
        ''' <summary>
        ''' The records in the order the Fill calls made them. Nothing here empties the list, so
        ''' each Fill call adds after the earlier ones.
        ''' </summary>
        Private ReadOnly lines As New List(Of String)
        ''' <summary>
        ''' The running cost of the sales documents, added to in FillDocuments and written only by
        ''' ExportData.
        ''' </summary>
        Private netAssetTotal As Double
        ''' <summary>
        ''' This is a bare name, so ExportData puts the file in the application data folder. A
        ''' rooted path given through ExportFileName is used as it stands, because Path.Combine then
        ''' returns it unchanged.
        ''' </summary>
        Private fileName As String = "Delta.txt"

        ''' <summary>The program's configuration; it gives the form of the document numbers.</summary>
        Public Property Config As Telbebex.Setup.Configuration

        ''' <summary>
        ''' An objectID of 0 or less leaves the location filter out of every query.
        ''' </summary>
        Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal inclVAT As Boolean, ByVal accountingValue As Boolean,
                       ByVal generalNetAsset As Boolean, ByVal exportPayments As Boolean, Optional ByVal objectID As Integer = 0)
            dbConnection = dbApp
            vatIncluded = inclVAT
            Me.accountingValue = accountingValue
            Me.generalNetAsset = generalNetAsset
            Me.exportPayments = exportPayments
            filterObjectID = objectID
        End Sub

        ''' <summary>The older export form's call: no general net asset, all locations.</summary>
        Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal inclVAT As Boolean, ByVal accountingValue As Boolean, ByVal exportPayments As Boolean)
            ' Chains to the full constructor with generalNetAsset False and objectID left at its
            ' default of 0.
            Me.New(dbApp, inclVAT, accountingValue, False, exportPayments)
        End Sub

        Public Property ExportFileName() As String Implements IAccountingExport.ExportFileName
            Get
                Return fileName
            End Get
            Set(ByVal value As String)
                fileName = value
            End Set
        End Property

#Region "Documents"

        ''' <summary>
        ''' These operation types are written as PI or PR lines, depending on whether they have a
        ''' documents row.
        ''' </summary>
        Private Shared ReadOnly Purchases As TOperType() = {TOperType.Delivery, TOperType.ReceiveConsignationAccounting}
        Private Shared ReadOnly Sales As TOperType() = {TOperType.Sale, TOperType.ConsignationAccounting}

        ''' <summary>
        ''' By invoice date: this becomes a PI line for each delivery that has a documents row.
        ''' </summary>
        Public Sub FillPurchaseInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
            FillDocuments("PI", Purchases, True, False, dateFrom, dateTo)
        End Sub

        ''' <summary>
        ''' By invoice number: the range is compared as a number, not as text.
        ''' </summary>
        Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
            FillDocuments("PI", Purchases, True, True, docNoFrom, docNoTo)
        End Sub

        ''' <summary>
        ''' Deliveries without a documents row, filtered by operation date.
        ''' </summary>
        Public Sub FillPurchaseReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData
            FillDocuments("PR", Purchases, False, False, dateFrom, dateTo)
        End Sub

        ''' <summary>
        ''' Deliveries without a documents row, filtered by their Acct number.
        ''' </summary>
        Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData
            FillDocuments("PR", Purchases, False, True, docNoFrom, docNoTo)
        End Sub

        Public Sub FillSaleInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            FillDocuments("SI", Sales, True, False, dateFrom, dateTo)
        End Sub

        Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            FillDocuments("SI", Sales, True, True, docNoFrom, docNoTo)
        End Sub

        Public Sub FillSaleReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillSaleReceiptData
            FillDocuments("SR", Sales, False, False, dateFrom, dateTo)
        End Sub

        Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData
            FillDocuments("SR", Sales, False, True, docNoFrom, docNoTo)
        End Sub

        Public Sub FillDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            ' Notes always count as invoiced, so they are filtered by their invoice date or
            ' invoice number.
            FillDocuments("DN", {TOperType.DebitNote}, True, False, dateFrom, dateTo)
        End Sub

        Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            FillDocuments("DN", {TOperType.DebitNote}, True, True, docNoFrom, docNoTo)
        End Sub

        Public Sub FillCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            FillDocuments("CN", {TOperType.CreditNote}, True, False, dateFrom, dateTo)
        End Sub

        Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            FillDocuments("CN", {TOperType.CreditNote}, True, True, docNoFrom, docNoTo)
        End Sub

        ''' <summary>
        ''' The kind begins with R, so FillDocuments takes purchase prices for it.
        ''' </summary>
        Public Sub FillReceivedCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData
            FillDocuments("RCN", {TOperType.ReceivedCreditNote}, True, False, dateFrom, dateTo)
        End Sub

        Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData
            FillDocuments("RCN", {TOperType.ReceivedCreditNote}, True, True, docNoFrom, docNoTo)
        End Sub

        Public Sub FillReceivedDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData
            FillDocuments("RDN", {TOperType.ReceivedDebitNote}, True, False, dateFrom, dateTo)
        End Sub

        Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData
            FillDocuments("RDN", {TOperType.ReceivedDebitNote}, True, True, docNoFrom, docNoTo)
        End Sub

        ''' <summary>
        ''' One line a document of the given types. Invoices and notes are the documents with a
        ''' documents row, filtered by invoice date or invoice number; receipts those without one,
        ''' filtered by date or document number. A date bound of Date.MinValue is no bound.
        ''' </summary>
        Private Sub FillDocuments(ByVal kind As String, ByVal operTypes As TOperType(), ByVal invoiced As Boolean,
                                  ByVal byNumber As Boolean, ByVal fromValue As Object, ByVal toValue As Object)
            ' PI, PR, RCN and RDN read PriceIn and VATIn. SI, SR, DN and CN read PriceOut and
            ' VATOut.
            Dim purchase As Boolean = (kind = "PI" OrElse kind = "PR" OrElse kind.StartsWith("R"))
            Dim price As String = If(purchase, "o.PriceIn", "o.PriceOut")
            Dim vat As String = If(purchase, "o.VATIn", "o.VATOut")
            ' VAT is stored per unit. With prices stored with VAT, a price of 12 and VAT of 2 give
            ' a net of 10; without VAT, the price already is the net.
            Dim net As String = If(vatIncluded, "(" & price & " - " & vat & ")", price)
            Dim parameters As New List(Of Object)

            ' One row per document (OperType, Acct). MIN picks a single date and location name for
            ' the group, and CostTotal always uses PriceIn, on both sides.
            Dim sql As String = "SELECT o.OperType, o.Acct, MIN(o.[Date]) AS DocDate, MIN(ob.Name) AS ObjectName, " &
                "d.InvoiceNumber, d.InvoiceDate, p.Code AS PartnerCode, p.Company AS PartnerName, p.Bulstat, p.TaxNo, " &
                "SUM(o.Qtty * " & net & ") AS NetTotal, SUM(o.Qtty * " & vat & ") AS VATTotal, SUM(o.Qtty * o.PriceIn) AS CostTotal " &
                "FROM ((operations o LEFT JOIN partners p ON o.PartnerID = p.ID) LEFT JOIN objects ob ON o.ObjectID = ob.ID) " &
                "LEFT JOIN documents d ON d.OperType = o.OperType AND d.Acct = o.Acct " &
                "WHERE o.OperType IN (" & String.Join(", ", operTypes.Select(Function(t) "?")) & ")"
            ' One ? per type was written above, so the values go in the same order, as integers.
            parameters.AddRange(operTypes.Select(Function(t) CObj(CInt(t))))

            ' The bigint cast makes the invoice numbers compare as numbers, so "0000000010" falls
            ' between 5 and 20.
            Dim dateColumn As String = If(invoiced, "d.InvoiceDate", "o.[Date]")
            Dim numberColumn As String = If(invoiced, "CAST(d.InvoiceNumber AS bigint)", "o.Acct")
            ' Invoiced means a matching documents row exists. Receipts are the rows with none, so
            ' the two sets never share a document.
            sql &= If(invoiced, " AND d.ID IS NOT NULL", " AND d.ID IS NULL")
            If byNumber Then
                sql &= " AND " & numberColumn & " BETWEEN ? AND ?"
                parameters.Add(fromValue)
                parameters.Add(toValue)
            Else
                ' A bound of Date.MinValue is left out, so a period can be open on either side.
                If CDate(fromValue) > Date.MinValue Then
                    sql &= " AND " & dateColumn & " >= ?"
                    parameters.Add(CDate(fromValue).Date)
                End If
                If CDate(toValue) > Date.MinValue Then
                    ' The upper bound is the next day and is exclusive, so times during the last
                    ' day still count. A dateTo of 31.03 becomes < 01.04.
                    sql &= " AND " & dateColumn & " < ?"
                    parameters.Add(CDate(toValue).Date.AddDays(1))
                End If
            End If
            ' Added after the range values, so the ? order matches the parameter list.
            If filterObjectID > 0 Then
                sql &= " AND o.ObjectID = ?"
                parameters.Add(filterObjectID)
            End If
            ' Every column that is not summed has to be grouped. Ordering keeps each type's
            ' documents together by number.
            sql &= " GROUP BY o.OperType, o.Acct, d.InvoiceNumber, d.InvoiceDate, p.Code, p.Company, p.Bulstat, p.TaxNo" &
                   " ORDER BY o.OperType, o.Acct"

            Dim documents As DataTable = dbConnection.ExecuteDataset(sql, parameters.ToArray()).Tables(0)
            For Each row As DataRow In documents.Rows
                ' Invoiced documents show their stored invoice number. Receipts show their Acct in
                ' the configured document-number format.
                Dim number As String = If(invoiced, Text(row("InvoiceNumber")), FormatDocumentNumber(CInt(row("Acct"))))
                Dim docDate As Object = If(invoiced, row("InvoiceDate"), row("DocDate"))
                ' Net and VAT are rounded before they are added, so the total is the sum of the
                ' rounded values: 10.004 and 2.004 give 10.00, 2.00 and 12.00.
                Dim netValue As Double = Amount(row("NetTotal"))
                Dim vatValue As Double = Amount(row("VATTotal"))
                Dim fields As New List(Of String) From {kind, number, FormatDate(docDate), Text(row("ObjectName")),
                    Text(row("PartnerCode")), Text(row("PartnerName")), Text(row("Bulstat")), Text(row("TaxNo")),
                    FormatAmount(netValue), FormatAmount(vatValue), FormatAmount(netValue + vatValue)}
                Dim cost As Double = Amount(row("CostTotal"))
                ' Without accountingValue the line has eleven fields, and with it twelve.
                If accountingValue Then fields.Add(FormatAmount(cost))
                ' Purchase kinds and the DN and CN notes are left out, so only SI and SR lines add
                ' their cost to the net asset.
                If generalNetAsset AndAlso Not purchase AndAlso kind <> "DN" AndAlso kind <> "CN" Then netAssetTotal += cost
                lines.Add(String.Join(vbTab, fields))

                If exportPayments Then
                    ' The row's OperType and Acct, not the printed number, find the payments. The
                    ' printed number is repeated on each PAY line so it ties back to its document.
                    FillPayments(kind, number, CInt(row("OperType")), CInt(row("Acct")))
                End If
            Next
        End Sub

        Private Sub FillPayments(ByVal kind As String, ByVal number As String, ByVal operType As Integer, ByVal acct As Integer)
            ' Only payments whose Mode is 1 are taken, in the order of their IDs.
            Dim payments As DataTable = dbConnection.ExecuteDataset(
                "SELECT pay.[Date], pay.Qtty, pt.PaymentMethod FROM payments pay LEFT JOIN paymenttypes pt ON pay.Type = pt.ID " &
                "WHERE pay.Mode = 1 AND pay.OperType = ? AND pay.Acct = ? ORDER BY pay.ID", operType, acct).Tables(0)
            ' A document without payments gets no PAY line.
            For Each payment As DataRow In payments.Rows
                lines.Add(String.Join(vbTab, New String() {"PAY", kind, number, FormatDate(payment("Date")),
                                                           FormatAmount(Amount(payment("Qtty"))), Text(payment("PaymentMethod"))}))
            Next
        End Sub

        ''' <summary>
        ''' The cash statement: the sales receipts (sales without an invoice) of each day and location
        ''' in the period, one CS line each.
        ''' </summary>
        Public Sub FillCashStatementData(ByVal dateFrom As Date, ByVal dateTo As Date)
            ' The same net rule as FillDocuments, always on sale prices.
            Dim net As String = If(vatIncluded, "(o.PriceOut - o.VATOut)", "o.PriceOut")
            ' The values follow the ? order of the WHERE clause: both types, then the start and
            ' the exclusive end. Unlike FillDocuments, both dates always bound the period.
            Dim parameters As New List(Of Object) From {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), dateFrom.Date, dateTo.Date.AddDays(1)}
            Dim sql As String = "SELECT o.[Date], ob.Name AS ObjectName, SUM(o.Qtty * " & net & ") AS NetTotal, SUM(o.Qtty * o.VATOut) AS VATTotal " &
                "FROM (operations o LEFT JOIN objects ob ON o.ObjectID = ob.ID) LEFT JOIN documents d ON d.OperType = o.OperType AND d.Acct = o.Acct " &
                "WHERE o.OperType IN (?, ?) AND d.ID IS NULL AND o.[Date] >= ? AND o.[Date] < ?"
            ' Appended last, matching its ? at the end of the clause.
            If filterObjectID > 0 Then
                sql &= " AND o.ObjectID = ?"
                parameters.Add(filterObjectID)
            End If
            ' One CS line for each distinct o.[Date] value and location name, ordered by date and
            ' then by name.
            sql &= " GROUP BY o.[Date], ob.Name ORDER BY o.[Date], ob.Name"

            ' Each group's sums are rounded and totalled as for document lines.
            For Each row As DataRow In dbConnection.ExecuteDataset(sql, parameters.ToArray()).Tables(0).Rows
                Dim netValue As Double = Amount(row("NetTotal"))
                Dim vatValue As Double = Amount(row("VATTotal"))
                lines.Add(String.Join(vbTab, New String() {"CS", FormatDate(row("Date")), Text(row("ObjectName")),
                                                           FormatAmount(netValue), FormatAmount(vatValue), FormatAmount(netValue + vatValue)}))
            Next
        End Sub

#End Region

        ''' <summary>Writes the file (replacing one of the same name) in the application data folder, unless the name is a full path.</summary>
        Public Sub ExportData() Implements IAccountingExport.ExportData
            ' A copy is made, so the NA line never enters lines and a second ExportData call
            ' writes the same content.
            Dim output As New List(Of String)(lines)
            ' The net asset is written as the last line, after every document, payment and
            ' cash-statement record.
            If generalNetAsset Then output.Add(String.Join(vbTab, New String() {"NA", FormatAmount(netAssetTotal)}))
            ' An existing file of that name is overwritten. The lines are encoded in code page
            ' 1251.
            File.WriteAllLines(Path.Combine(GetApplicationDataPath(), ExportFileName), output, System.Text.Encoding.GetEncoding(1251))
        End Sub

        Private Function FormatDocumentNumber(ByVal number As Integer) As String
            ' Without a configuration, numbers are padded to ten digits: 42 becomes "0000000042".
            Return number.ToString(If(Config Is Nothing, "0000000000", Config.StringFormatDocument))
        End Function

        Private Shared Function FormatDate(ByVal value As Object) As String
            ' A missing date, such as an invoice date from the outer join, becomes an empty field.
            If IsDBNull(value) OrElse value Is Nothing Then Return String.Empty
            Return CDate(value).ToString("dd.MM.yyyy", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Amount(ByVal value As Object) As Double
            If IsDBNull(value) OrElse value Is Nothing Then Return 0
            ' A null sum, for example from a document with no matching values, counts as 0.
            Return MIRound(CDbl(value), 2)
        End Function

        Private Shared Function FormatAmount(ByVal value As Double) As String
            ' The invariant culture keeps the decimal point a point whatever the system's culture
            ' is.
            Return MIRound(value, 2).ToString("0.00", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A field's text; tabs and line breaks would split the record, so they become spaces.</summary>
        Private Shared Function Text(ByVal value As Object) As String
            If IsDBNull(value) OrElse value Is Nothing Then Return String.Empty
            ' The spaces are trimmed, so padded database text doesn't carry into the fields.
            Return CStr(value).Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim()
        End Function

    End Class

End Namespace
