Imports Telbebex.Common
Imports Telbebex.Data
Namespace WarehousePro
    ''' <summary>
    ''' Gathers purchase and sale lines from the warehouse database into two in-memory tables and
    ''' writes them as tab-separated files. The Fill methods choose which rows go in, and ExportData
    ''' writes them.
    ''' </summary>
    Public Class BusinessNavigatorExport
        Implements IAccountingExport

#Region "Variables"
        ''' <summary>
        ''' Values are written as they are, so a tab inside a name or address would add an extra
        ''' field to that line.
        ''' </summary>
        Private Const fieldSplitter As String = vbTab
        ''' <summary>
        ''' Supplies ExecuteReader for every Fill query; only the constructor assigns it, and no
        ''' method here replaces it.
        ''' </summary>
        Private dbApplication As Database
        ''' <summary>
        ''' Read in three places: by the invoice and note Fill methods when choosing between gross
        ''' and net prices, by ExportData when deciding whether to run ChangePricesWithoutVAT, and
        ''' by ChangePricesInExportTable when deciding whether to write reworked prices back.
        ''' </summary>
        Private isVATIncluded As Boolean
        ''' <summary>
        ''' Incoming holds purchases; outgoing holds sales, debit notes and credit notes. Nothing in
        ''' this class clears these tables, so repeated Fill calls keep appending rows.
        ''' </summary>
        Private dsExportOutgoingDocuments, dsExportIncomingDocuments As DataSet
        ''' <summary>
        ''' Decimal places passed to MIRound: 3 for quantities, 6 for unit prices, 2 for totals and
        ''' for the reworked prices.
        ''' </summary>
        Private qttyRounding As Integer = 3
        Private priceRounding As Integer = 6
        ''' <summary>
        ''' The one-cent search in AdjustPricesToFitTaxBase also measures its gap in hundredths, so
        ''' it relies on this value being 2.
        ''' </summary>
        Private sumRounding As Integer = 2
        Private fileName As String
#End Region

#Region "Properties"
        ''' <summary>
        ''' Part of IAccountingExport and plain storage with no checks, so Nothing or an empty name
        ''' is accepted as it is.
        ''' </summary>
        Property ExportFileName() As String Implements IAccountingExport.ExportFileName
            Get
                Return fileName
            End Get
            Set(ByVal Value As String)
                ' Writes straight to the backing field, which the constructor has already set to
                ' an empty string.
                fileName = Value
            End Set
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' isVAT drives both the net prices read at fill time and the price rework in ExportData.
        ''' The DataSets are built here, so the Fill methods can append to them straight away.
        ''' </summary>
        Public Sub New(ByVal dbApp As Database, ByVal isVAT As Boolean)
            dbApplication = dbApp
            isVATIncluded = isVAT
            ' The assignment goes through the property, so the value lands in fileName.
            ExportFileName = String.Empty
            ' Has to run before any Fill call. Every Fill method reads Tables(0) of one of the two
            ' DataSets, and both stay Nothing until this call.
            InitExportDataSet()
        End Sub
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Purchase invoices and purchase receipts that have a documents row, filtered by invoice
        ''' date. The inner join on paymenttypes leaves out any document whose PaymentType has no
        ''' matching row.
        ''' </summary>
        Public Sub FillPurchaseInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
            Dim sqlQueryText As String
            Dim docDateFilter As String
            Dim params() As Object
            ' The state picks one of four filter texts. Each Case builds a params array whose
            ' length matches the number of ? marks in the finished query.
            Dim state As EnumDocFilter = GetDateFilterState(dateFrom, dateTo)
            ' GetDateFilterState returns only these four values, so exactly one Case runs and both
            ' docDateFilter and params are set before the query is built.
            Select Case state
                Case EnumDocFilter.Both
                    ' BETWEEN includes both ends. dateTo is bound as a full Date value, so any
                    ' time part it carries takes part in the comparison.
                    docDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                    ' Parameters are bound by position. The two operation types come first, then
                    ' the range ends, in the order of the placeholders in docDateFilter.
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, dateFrom, dateTo}
                Case EnumDocFilter.From
                    docDateFilter = "AND d.InvoiceDate >= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, dateFrom}
                Case EnumDocFilter.To
                    docDateFilter = "AND d.InvoiceDate <= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, dateTo}
                Case EnumDocFilter.None
                    ' With no filter, only the operation-type condition remains, so every purchase
                    ' document in the database is read.
                    docDateFilter = String.Empty
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt}
            End Select

            ' ORDER BY 12 sorts by the twelfth column, DocNo, which keeps each document's lines
            ' together for ChangePricesWithoutVAT. InvoicePrice is the unit price minus its VAT
            ' amount.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "1 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            " (o.Qtty * o.PriceIn) AS TotalSum, (o.PriceIn - o.VatIn) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceIn AS Price, " & _
                            "pt.PaymentMethod AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g, paymenttypes pt " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND d.PaymentType = pt.ID " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND o.OperType IN (?,?) " & _
                             docDateFilter & " " & _
                             "ORDER BY 12"

            ' Returns one row per operation line, joined to its document, partner, good and
            ' payment type. The joins are written as commas plus WHERE conditions, so a line that
            ' lacks a partner or good row is dropped as well.
            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)

            ' Each reader row becomes one export row. Nothing is merged, so a document with five
            ' lines gives five rows that share one DocNo.
            While readerInvoices.Read()
                ' Starts as gross PriceIn and is replaced below only when VAT is included.
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                ' A NULL Qtty or Price makes CDbl throw, which ends the loop. Rows added before
                ' that point stay in the table.
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                ' NewRow gives a detached row with this table's schema. RowID is never set in this
                ' code; the auto-increment column supplies it, and ChangePricesWithoutVAT later
                ' relies on it to find the row again.
                Dim docNewRow As DataRow = dsExportIncomingDocuments.Tables(0).NewRow()

                ' Paired with EndInit below on every pass, and the row is added only after
                ' EndInit.
                dsExportIncomingDocuments.Tables(0).BeginInit()

                ' Reader values are copied as they come, DBNull included. WriteTable later writes
                ' a DBNull field as empty text.
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                ' DocType is the constant 1 from the query. The sale invoice queries use the same
                ' value.
                docNewRow("DocType") = readerInvoices("DocType")
                ' Ten digits, zero padded: 123 becomes 0000000123. The pattern has no decimals, so
                ' any fraction from the float cast is rounded away.
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                ' Day, month and year joined by dots, with no time part.
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' With VAT included, both the total and the exported price use the net unit price.
                ' Example: quantity 2, PriceIn 12 and VatIn 2 give a price of 10 and a total of
                ' 20.00.
                If isVATIncluded Then
                    ' InvoicePrice is computed in SQL. A NULL VatIn makes the subtraction NULL,
                    ' and CDbl then throws.
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                    invoicePrice = CDbl(readerInvoices("InvoicePrice"))
                Else
                    ' Gross total, rounded to sumRounding places. Example: quantity 2 and PriceIn
                    ' 12 give 24.00.
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                ' Rounding happens after DocTotal has been computed, so the total uses the
                ' unrounded quantity and price.
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' A missing payment method becomes 0.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                ' Rows.Add after EndInit also checks the RowID primary key for uniqueness.
                dsExportIncomingDocuments.Tables(0).EndInit()
                dsExportIncomingDocuments.Tables(0).Rows.Add(docNewRow)
            End While

            ' The DataTable already holds copies of the values, so nothing after this point
            ' depends on the reader.
            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Same rows as the date variant, filtered by invoice number instead. Total and price are
        ''' taken from PriceIn as stored.
        ''' </summary>
        Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
            Dim sqlQueryText As String
            Dim docNoFilter As String
            Dim params() As Object
            ' GetDocumentsFilterState treats 0 or below as an open end, so the default call with
            ' zeros selects every document.
            Dim state As EnumDocFilter = GetDocumentsFilterState(docNoFrom, docNoTo)
            Select Case state
                Case EnumDocFilter.Both
                    ' InvoiceNumber is compared as a number, so 9 comes before 10. As text, "10"
                    ' would sort before "9".
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    ' Integers are compared with a float expression, so a stored invoice number
                    ' such as 12.5 falls inside a range from 12 to 13.
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, docNoFrom}
                Case EnumDocFilter.To
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, docNoTo}
                Case EnumDocFilter.None
                    docNoFilter = String.Empty
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt}
            End Select

            ' Same SELECT as the date variant with only the filter text changed. The first twelve
            ' columns are unchanged, so ORDER BY 12 still sorts by DocNo.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "1 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            " (o.Qtty * o.PriceIn) AS TotalSum, (o.PriceIn - o.VatIn) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceIn AS Price, " & _
                            "pt.PaymentMethod AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g, paymenttypes pt " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND d.PaymentType = pt.ID " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND o.OperType IN (?,?) " & _
                             docNoFilter & " " & _
                             "ORDER BY 12"

            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            ' Rows from this call are appended after any rows already in the incoming table,
            ' including rows from the date variant.
            While readerInvoices.Read()
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                Dim docNewRow As DataRow = dsExportIncomingDocuments.Tables(0).NewRow

                dsExportIncomingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' No VAT branch here. Example: quantity 3 and PriceIn 4.999 give 14.997, stored as
                ' 15.00 after rounding to two places.
                docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' Six places. Example: 4.9999994 is stored as 4.999999.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' As in the date variant, a document without a paymenttypes match never reaches
                ' this test, because the inner join has already dropped it.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportIncomingDocuments.Tables(0).EndInit()
                dsExportIncomingDocuments.Tables(0).Rows.Add(docNewRow)
            End While

            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Purchase operations that have no documents row of either purchase type, filtered by
        ''' operation date. DocNo is the operation's Acct. The payment method comes from the first
        ''' Mode 1 payment the sub-select returns.
        ''' </summary>
        Public Sub FillPurchaseReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData
            Dim sqlQueryText As String
            Dim docDateFilter As String
            Dim params() As Object
            ' Filters on the operation's own Date, since these lines have no documents row that
            ' could supply an InvoiceDate.
            Dim state As EnumDocFilter = GetDateFilterState(dateFrom, dateTo)
            Select Case state
                Case EnumDocFilter.Both
                    docDateFilter = "AND o.Date BETWEEN ? AND ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, dateFrom, dateTo}
                Case EnumDocFilter.From
                    docDateFilter = "AND o.Date >= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, dateFrom}
                Case EnumDocFilter.To
                    docDateFilter = "AND o.Date <= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, dateTo}
                Case EnumDocFilter.None
                    docDateFilter = String.Empty
                    ' Without a range, every purchase operation whose Acct has no purchase
                    ' document is read.
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt}
            End Select

            ' The NOT IN list holds operation types written into the query text, not placeholders,
            ' so params still lines up with the ? marks before it. An Acct that has a purchase
            ' document is left to FillPurchaseInvoiceData.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "3 AS DocType, o.Acct AS DocNo, o.Date AS DocDate, " & _
                            " (o.Qtty * o.PriceIn) AS TotalSum, " & _
                            "o.Qtty AS Qtty, o.PriceIn AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, partners p, goods g " & _
                            "WHERE p.ID = o.PartnerID AND g.ID = o.GoodID " & _
                            "AND o.OperType IN (?,?) " & _
                             docDateFilter & " " & _
                            "AND o.Acct NOT IN (SELECT Acct FROM documents WHERE OperType IN (" & EnumOperType.BuyInvoice & "," & EnumOperType.BuyReceipt & ")) " & _
                             "ORDER BY 12"

            Dim readerDocuments As IDataReader

            ' The NOT IN check uses Acct alone. An Acct that appears in documents under either
            ' purchase type excludes every operation with that Acct, whichever of the two types
            ' the operation carries.
            readerDocuments = dbApplication.ExecuteReader(sqlQueryText, params)

            ' ORDER BY 12 sorts by Acct here, so the lines of one operation set come out together.
            While readerDocuments.Read()

                ' This query has no InvoicePrice column, so isVATIncluded has no effect on these
                ' rows and gross PriceIn is exported.
                Dim invoicePrice As Double = CDbl(readerDocuments("Price"))
                Dim qtty As Double = CDbl(readerDocuments("Qtty"))
                Dim docNewRow As DataRow = dsExportIncomingDocuments.Tables(0).NewRow


                dsExportIncomingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerDocuments("ItemCode")
                docNewRow("ItemName") = readerDocuments("ItemName")
                docNewRow("ItemMeasure") = readerDocuments("ItemMeasure")
                docNewRow("PartnerCode") = readerDocuments("PartnerCode")
                docNewRow("PartnerName") = readerDocuments("PartnerName")
                docNewRow("PartnerMOL") = readerDocuments("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerDocuments("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerDocuments("PartnerBulstat")
                docNewRow("PartnerCity") = readerDocuments("PartnerCity")
                docNewRow("PartnerAddress") = readerDocuments("PartnerAddress")
                docNewRow("DocType") = readerDocuments("DocType")
                ' Acct is padded with the same ten-digit pattern as invoice numbers. Example: Acct
                ' 45 becomes 0000000045, the same text as invoice 45, and only DocType tells the
                ' two apart in the file.
                docNewRow("DocNo") = Format(readerDocuments("DocNo"), "0000000000")
                ' o.Date is used as the document date. A NULL there makes CDate throw.
                docNewRow("DocDate") = CDate(readerDocuments("DocDate")).ToString("dd.MM.yyyy")
                ' Example: quantity 0.5 and PriceIn 3.33 give 1.665. How MIRound treats that
                ' midpoint decides between 1.66 and 1.67.
                docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' The sub-select yields NULL when no matching payment exists, and that NULL
                ' becomes 0 here.
                If Not readerDocuments("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerDocuments("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerDocuments("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportIncomingDocuments.Tables(0).EndInit()
                dsExportIncomingDocuments.Tables(0).Rows.Add(docNewRow)
            End While
            ' The incoming table now holds these rows after any earlier ones; ExportData writes
            ' them unchanged.
            readerDocuments.Close()
        End Sub
        ''' <summary>
        ''' Same rows as the date variant, filtered by an Acct range instead. Acct is compared as
        ''' stored, without a cast.
        ''' </summary>
        Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData
            Dim sqlQueryText As String
            Dim docNoFilter As String
            Dim params() As Object
            ' Here the numbers filter Acct, not InvoiceNumber, so the same range can select
            ' different documents than FillPurchaseInvoiceData does.
            Dim state As EnumDocFilter = GetDocumentsFilterState(docNoFrom, docNoTo)
            Select Case state
                Case EnumDocFilter.Both
                    ' Both ends are inclusive. Example: 10 to 12 takes Acct 10, 11 and 12.
                    docNoFilter = "AND o.Acct BETWEEN ? AND ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    docNoFilter = "AND o.Acct >= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, docNoFrom}
                Case EnumDocFilter.To
                    docNoFilter = "AND o.Acct <= ?"
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt, docNoTo}
                Case EnumDocFilter.None
                    docNoFilter = String.Empty
                    params = {EnumOperType.BuyInvoice, EnumOperType.BuyReceipt}
            End Select

            ' The range narrows only the outer operations. The NOT IN sub-select still checks
            ' every purchase document, whatever its Acct.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "3 AS DocType, o.Acct AS DocNo, o.Date AS DocDate, " & _
                            " (o.Qtty * o.PriceIn) AS TotalSum, " & _
                            "o.Qtty AS Qtty, o.PriceIn AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, partners p, goods g " & _
                            "WHERE p.ID = o.PartnerID AND g.ID = o.GoodID " & _
                            "AND o.OperType IN (?,?) " & _
                             docNoFilter & " " & _
                            "AND o.Acct NOT IN (SELECT Acct FROM documents WHERE OperType IN (" & EnumOperType.BuyInvoice & "," & EnumOperType.BuyReceipt & ")) " & _
                             "ORDER BY 12"

            Dim readerDocuments As IDataReader

            readerDocuments = dbApplication.ExecuteReader(sqlQueryText, params)
            ' Same row mapping as the date variant. With no VAT branch, gross PriceIn goes through
            ' to the file.
            While readerDocuments.Read()
                Dim invoicePrice As Double = CDbl(readerDocuments("Price"))
                Dim qtty As Double = CDbl(readerDocuments("Qtty"))
                Dim docNewRow As DataRow = dsExportIncomingDocuments.Tables(0).NewRow

                dsExportIncomingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerDocuments("ItemCode")
                docNewRow("ItemName") = readerDocuments("ItemName")
                docNewRow("ItemMeasure") = readerDocuments("ItemMeasure")
                docNewRow("PartnerCode") = readerDocuments("PartnerCode")
                docNewRow("PartnerName") = readerDocuments("PartnerName")
                docNewRow("PartnerMOL") = readerDocuments("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerDocuments("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerDocuments("PartnerBulstat")
                docNewRow("PartnerCity") = readerDocuments("PartnerCity")
                docNewRow("PartnerAddress") = readerDocuments("PartnerAddress")
                docNewRow("DocType") = readerDocuments("DocType")
                ' DocNo is the padded Acct, which also fixes the sort order within this call.
                docNewRow("DocNo") = Format(readerDocuments("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerDocuments("DocDate")).ToString("dd.MM.yyyy")
                docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' The value comes from the TOP 1 sub-select, and a missing payment yields NULL,
                ' stored as 0.
                If Not readerDocuments("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerDocuments("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerDocuments("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportIncomingDocuments.Tables(0).EndInit()
                dsExportIncomingDocuments.Tables(0).Rows.Add(docNewRow)
            End While
            ' The rows stay in the incoming table until ExportData writes it.
            readerDocuments.Close()
        End Sub
        ''' <summary>
        ''' Sale invoices and retail operations that have a documents row, filtered by invoice date.
        ''' These rows go to the outgoing table, the only one reworked in ExportData.
        ''' </summary>
        Public Sub FillSaleInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            Dim sqlQueryText As String
            Dim docDateFilter As String
            Dim params() As Object
            ' An open end on either side just drops that bound; the sale and retail types are
            ' always bound first.
            Dim state As EnumDocFilter = GetDateFilterState(dateFrom, dateTo)
            Select Case state
                Case EnumDocFilter.Both
                    docDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                    ' The sale and retail types fill the two ? marks of the OR condition, and the
                    ' dates follow them.
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, dateFrom, dateTo}
                Case EnumDocFilter.From
                    docDateFilter = "AND d.InvoiceDate >= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, dateFrom}
                Case EnumDocFilter.To
                    docDateFilter = "AND d.InvoiceDate <= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, dateTo}
                Case EnumDocFilter.None
                    docDateFilter = String.Empty
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail}
            End Select

            ' Same shape as the purchase invoice query, but on PriceOut and VatOut. The OR form
            ' selects the same rows as IN (?,?).
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "1 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            "(o.Qtty * o.PriceOut) AS TotalSum, (o.PriceOut - o.VatOut) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "pt.PaymentMethod AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g, paymenttypes pt " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND d.PaymentType = pt.ID " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND (o.OperType = ? OR o.OperType = ?) " & _
                             docDateFilter & " " & _
                             "ORDER BY 12"

            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            ' Rows go to the outgoing table, which ChangePricesWithoutVAT later groups by DocNo.
            ' ORDER BY keeps each document's lines adjacent within this call.
            While readerInvoices.Read()
                ' Gross PriceOut. It is replaced below only when VAT is included.
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow
                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' With VAT, both DocTotal and Price switch to PriceOut minus VatOut. Example:
                ' quantity 4, PriceOut 6 and VatOut 1 give Price 5 and DocTotal 20.00.
                If isVATIncluded Then
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                    invoicePrice = CDbl(readerInvoices("InvoicePrice"))
                Else
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' This is the value that ChangePricesWithoutVAT reads back as the line price when
                ' VAT is included.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' PaymentMethod comes from the inner-joined paymenttypes row.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                ' Appended after any outgoing rows from earlier Fill calls, which matters for the
                ' grouping in ChangePricesWithoutVAT.
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)
            End While

            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Same sale and retail rows as the date variant, filtered by invoice number through the
        ''' same float cast.
        ''' </summary>
        Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
            Dim sqlQueryText As String
            Dim docNoFilter As String
            Dim params() As Object
            ' Zero or a negative number leaves that end open, as in the purchase variants.
            Dim state As EnumDocFilter = GetDocumentsFilterState(docNoFrom, docNoTo)
            Select Case state
                Case EnumDocFilter.Both
                    ' Numeric comparison. Example: the range 9 to 10 takes invoice numbers 9 and
                    ' 10 but not 100.
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, docNoFrom}
                Case EnumDocFilter.To
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, docNoTo}
                Case EnumDocFilter.None
                    docNoFilter = String.Empty
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail}
            End Select

            ' Identical to the date variant apart from the filter text.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "1 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            "(o.Qtty * o.PriceOut) AS TotalSum, (o.PriceOut - o.VatOut) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "pt.PaymentMethod AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g, paymenttypes pt " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND d.PaymentType = pt.ID " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND (o.OperType = ? OR o.OperType = ?) " & _
                             docNoFilter & " " & _
                             "ORDER BY 12"

            ' Each row is again one operation line joined to its document, partner, good and
            ' payment type.
            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            While readerInvoices.Read()
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow
                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' Only DocTotal uses InvoicePrice here. invoicePrice is not reassigned, so Price
                ' keeps gross PriceOut. Example: quantity 4, PriceOut 6 and VatOut 1 give DocTotal
                ' 20.00 and Price 6.
                If isVATIncluded Then
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                Else
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' ChangePricesWithoutVAT later starts from this stored price.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                ' RowID is assigned by the outgoing table, so it is unique only within that table.
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)
            End While

            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Sale and retail operations with no sale or retail documents row, filtered by operation
        ''' date. DocNo is the operation's Acct.
        ''' </summary>
        Public Sub FillSaleReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillSaleReceiptData
            Dim sqlQueryText As String
            Dim docDateFilter As String
            Dim params() As Object
            ' Filters on operation Date, since these sales have no documents row.
            Dim state As EnumDocFilter = GetDateFilterState(dateFrom, dateTo)
            Select Case state
                Case EnumDocFilter.Both
                    docDateFilter = "AND o.Date BETWEEN ? AND ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, dateFrom, dateTo}
                Case EnumDocFilter.From
                    docDateFilter = "AND o.Date >= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, dateFrom}
                Case EnumDocFilter.To
                    docDateFilter = "AND o.Date <= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, dateTo}
                Case EnumDocFilter.None
                    docDateFilter = String.Empty
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail}
            End Select

            ' The two sale types are written into the NOT IN list as literals. Any Acct that has a
            ' sale or retail document is left to FillSaleInvoiceData.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "3 AS DocType, o.Acct AS DocNo, o.Date AS DocDate, " & _
                            " (o.Qtty * o.PriceOut) AS TotalSum, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, partners p, goods g " & _
                            "WHERE p.ID = o.PartnerID AND g.ID = o.GoodID " & _
                            "AND (o.OperType = ? OR o.OperType = ?) " & _
                             docDateFilter & " " & _
                            "AND o.Acct NOT IN (SELECT Acct FROM documents WHERE (OperType = " & EnumOperType.SaleInvoice & " OR OperType = " & EnumOperType.Retail & ")) " & _
                             "ORDER BY 12"

            Dim readerDocuments As IDataReader

            readerDocuments = dbApplication.ExecuteReader(sqlQueryText, params)
            ' These rows get DocType 3 and DocNo taken from Acct. ChangePricesWithoutVAT groups by
            ' DocNo text alone, so if the last row of an earlier Fill call and the first row here
            ' share that text, they are priced as one document.
            While readerDocuments.Read()
                ' This query has no InvoicePrice column and no VAT branch, so gross PriceOut is
                ' stored.
                Dim invoicePrice As Double = CDbl(readerDocuments("Price"))
                Dim qtty As Double = CDbl(readerDocuments("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow


                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerDocuments("ItemCode")
                docNewRow("ItemName") = readerDocuments("ItemName")
                docNewRow("ItemMeasure") = readerDocuments("ItemMeasure")
                docNewRow("PartnerCode") = readerDocuments("PartnerCode")
                docNewRow("PartnerName") = readerDocuments("PartnerName")
                docNewRow("PartnerMOL") = readerDocuments("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerDocuments("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerDocuments("PartnerBulstat")
                docNewRow("PartnerCity") = readerDocuments("PartnerCity")
                docNewRow("PartnerAddress") = readerDocuments("PartnerAddress")
                docNewRow("DocType") = readerDocuments("DocType")
                docNewRow("DocNo") = Format(readerDocuments("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerDocuments("DocDate")).ToString("dd.MM.yyyy")
                ' Example: quantity 2 and PriceOut 7.5 give DocTotal 15.00.
                docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' The TOP 1 sub-select has no ORDER BY. With several Mode 1 payments, the database
                ' picks one.
                If Not readerDocuments("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerDocuments("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerDocuments("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)
            End While
            ' The rows stay in the outgoing table for ExportData.
            readerDocuments.Close()
        End Sub
        ''' <summary>
        ''' Same rows as the date variant, filtered by an Acct range instead.
        ''' </summary>
        Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData
            Dim sqlQueryText As String
            Dim docNoFilter As String
            Dim params() As Object
            ' Values of 0 or below leave that end of the Acct range open.
            Dim state As EnumDocFilter = GetDocumentsFilterState(docNoFrom, docNoTo)
            Select Case state
                Case EnumDocFilter.Both
                    ' Both ends are inclusive and compared on Acct as stored.
                    docNoFilter = "AND o.Acct BETWEEN ? AND ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    docNoFilter = "AND o.Acct >= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, docNoFrom}
                Case EnumDocFilter.To
                    docNoFilter = "AND o.Acct <= ?"
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail, docNoTo}
                Case EnumDocFilter.None
                    docNoFilter = String.Empty
                    params = {EnumOperType.SaleInvoice, EnumOperType.Retail}
            End Select

            ' The NOT IN sub-select is not narrowed by the Acct range.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "3 AS DocType, o.Acct AS DocNo, o.Date AS DocDate, " & _
                            " (o.Qtty * o.PriceOut) AS TotalSum, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, partners p, goods g " & _
                            "WHERE p.ID = o.PartnerID AND g.ID = o.GoodID " & _
                            "AND (o.OperType = ? OR o.OperType = ?) " & _
                             docNoFilter & " " & _
                            "AND o.Acct NOT IN (SELECT Acct FROM documents WHERE (OperType = " & EnumOperType.SaleInvoice & " OR OperType = " & EnumOperType.Retail & ")) " & _
                             "ORDER BY 12"
            Dim readerDocuments As IDataReader

            readerDocuments = dbApplication.ExecuteReader(sqlQueryText, params)
            ' Mapping and rounding match the date variant line for line.
            While readerDocuments.Read()
                Dim invoicePrice As Double = CDbl(readerDocuments("Price"))
                Dim qtty As Double = CDbl(readerDocuments("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow


                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerDocuments("ItemCode")
                docNewRow("ItemName") = readerDocuments("ItemName")
                docNewRow("ItemMeasure") = readerDocuments("ItemMeasure")
                docNewRow("PartnerCode") = readerDocuments("PartnerCode")
                docNewRow("PartnerName") = readerDocuments("PartnerName")
                docNewRow("PartnerMOL") = readerDocuments("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerDocuments("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerDocuments("PartnerBulstat")
                docNewRow("PartnerCity") = readerDocuments("PartnerCity")
                docNewRow("PartnerAddress") = readerDocuments("PartnerAddress")
                docNewRow("DocType") = readerDocuments("DocType")
                docNewRow("DocNo") = Format(readerDocuments("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerDocuments("DocDate")).ToString("dd.MM.yyyy")
                ' Gross total from PriceOut, rounded to two places.
                docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' NULL from the sub-select ends up as 0.
                If Not readerDocuments("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerDocuments("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerDocuments("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)
            End While
            ' Rows appended here join the same outgoing table as the invoice and note rows.
            readerDocuments.Close()
        End Sub
        ''' <summary>
        ''' Debit notes filtered by document date. paymenttypes is not joined here, so a note
        ''' without a matching payment is still exported, with PaymentMethod 0.
        ''' </summary>
        Public Sub FillDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            Dim sqlQueryText As String
            Dim docDateFilter As String
            Dim params() As Object
            ' The same four filter states as the other Fill methods, with fewer leading
            ' parameters.
            Dim state As EnumDocFilter = GetDateFilterState(dateFrom, dateTo)
            Select Case state
                Case EnumDocFilter.Both
                    docDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                    ' Only one operation type is bound here, so the range ends take the second and
                    ' third positions.
                    params = {EnumOperType.DebitNote, dateFrom, dateTo}
                Case EnumDocFilter.From
                    docDateFilter = "AND d.InvoiceDate >= ?"
                    params = {EnumOperType.DebitNote, dateFrom}
                Case EnumDocFilter.To
                    docDateFilter = "AND d.InvoiceDate <= ?"
                    params = {EnumOperType.DebitNote, dateTo}
                Case EnumDocFilter.None
                    docDateFilter = String.Empty
                    ' Only the type placeholder remains, so params has a single element.
                    params = {EnumOperType.DebitNote}
            End Select

            ' DocType is 5. The payment method comes from the TOP 1 sub-select, so the FROM list
            ' has four tables, not five.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "5 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            " (o.Qtty * o.PriceOut) AS TotalSum, (o.PriceOut - o.VatOut) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND o.OperType = ? " & _
                             docDateFilter & " " & _
                             "ORDER BY 12"

            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            ' Only rows with a documents entry of the debit note type reach this loop.
            While readerInvoices.Read()
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow
                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' With VAT, DocTotal uses PriceOut minus VatOut, but invoicePrice is not
                ' reassigned, so Price stays gross. Example: quantity 2, PriceOut 12 and VatOut 2
                ' give DocTotal 20.00 and Price 12.
                If isVATIncluded Then
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                Else
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' Price is still gross PriceOut at this point, whatever isVATIncluded is.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' The sub-select yields NULL without a Mode 1 payment, and that NULL becomes 0.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                ' Debit note rows join the same outgoing table, so they take part in the DocNo
                ' grouping of ChangePricesWithoutVAT.
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)

            End While
            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Debit notes filtered by invoice number through the float cast; otherwise the same as the
        ''' date variant.
        ''' </summary>
        Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData
            Dim sqlQueryText As String
            Dim docNoFilter As String
            Dim params() As Object
            ' 0 or below leaves that end of the number range open.
            Dim state As EnumDocFilter = GetDocumentsFilterState(docNoFrom, docNoTo)
            Select Case state
                Case EnumDocFilter.Both
                    ' Example: the range 5 to 7 takes notes numbered 5, 6 and 7.
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    params = {EnumOperType.DebitNote, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                    params = {EnumOperType.DebitNote, docNoFrom}
                Case EnumDocFilter.To
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                    params = {EnumOperType.DebitNote, docNoTo}
                Case EnumDocFilter.None
                    docNoFilter = String.Empty
                    params = {EnumOperType.DebitNote}
            End Select

            ' Identical to the date variant except for the filter.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "5 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            " (o.Qtty * o.PriceOut) AS TotalSum, (o.PriceOut - o.VatOut) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND o.OperType = ? " & _
                             docNoFilter & " " & _
                             "ORDER BY 12"

            ' Each row is one debit-note operation line.
            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            While readerInvoices.Read()
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow
                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' As in the date variant, only DocTotal switches to the net price.
                If isVATIncluded Then
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                Else
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' Rounded to priceRounding places from gross PriceOut.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' A NULL from the sub-select becomes 0.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)

            End While
            ' Rows stay in the outgoing table for ExportData.
            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Credit notes filtered by document date. As with debit notes, the payment method comes
        ''' from a sub-select, and a note without payment gets 0.
        ''' </summary>
        Public Sub FillCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            Dim sqlQueryText As String
            Dim docDateFilter As String
            Dim params() As Object
            ' The same four filter states; the credit note type fills the only leading ? mark.
            Dim state As EnumDocFilter = GetDateFilterState(dateFrom, dateTo)
            Select Case state
                Case EnumDocFilter.Both
                    docDateFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                    ' The type comes first, then the two ends of the range.
                    params = {EnumOperType.CreditNote, dateFrom, dateTo}
                Case EnumDocFilter.From
                    docDateFilter = "AND d.InvoiceDate >= ?"
                    params = {EnumOperType.CreditNote, dateFrom}
                Case EnumDocFilter.To
                    docDateFilter = "AND d.InvoiceDate <= ?"
                    params = {EnumOperType.CreditNote, dateTo}
                Case EnumDocFilter.None
                    docDateFilter = String.Empty
                    params = {EnumOperType.CreditNote}
            End Select

            ' DocType is 4. The filter is followed directly by " ORDER BY 12", and the leading
            ' space keeps it apart from the last condition or from "?".
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "4 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            " (o.Qtty * o.PriceOut) AS TotalSum, (o.PriceOut - o.VatOut) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND o.OperType = ? " & _
                             docDateFilter &
                             " ORDER BY 12"
            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            ' Only rows with a documents entry of the credit note type reach this loop.
            While readerInvoices.Read()
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))

                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow
                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' Only DocTotal switches to PriceOut minus VatOut. Example: quantity 1, PriceOut
                ' 30 and VatOut 5 give DocTotal 25.00 and Price 30.
                If isVATIncluded Then
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                Else
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' Gross PriceOut rounded to six places.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' A missing Mode 1 payment yields NULL, stored as 0.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                ' Added to the outgoing table after any sale and debit note rows from earlier
                ' calls.
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)

            End While
            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' Credit notes filtered by invoice number through the float cast; otherwise the same as
        ''' the date variant.
        ''' </summary>
        Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData
            Dim sqlQueryText As String
            Dim docNoFilter As String
            Dim params() As Object
            ' 0 or below leaves that end of the invoice-number range open.
            Dim state As EnumDocFilter = GetDocumentsFilterState(docNoFrom, docNoTo)
            Select Case state
                Case EnumDocFilter.Both
                    ' The number is compared after the float cast, as in the other invoice-number
                    ' filters.
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                    params = {EnumOperType.CreditNote, docNoFrom, docNoTo}
                Case EnumDocFilter.From
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                    params = {EnumOperType.CreditNote, docNoFrom}
                Case EnumDocFilter.To
                    docNoFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                    params = {EnumOperType.CreditNote, docNoTo}
                Case EnumDocFilter.None
                    docNoFilter = String.Empty
                    params = {EnumOperType.CreditNote}
            End Select

            ' Identical to the date variant apart from the filter text.
            sqlQueryText = "SELECT g.Code AS ItemCode, g.Name AS ItemName, g.Measure1 AS ItemMeasure, p.Code AS PartnerCode, " & _
                            "p.Company AS PartnerName, p.MOL AS PartnerMOL, p.TaxNo AS PartnerTaxNo, p.Bulstat AS PartnerBulstat, p.City AS PartnerCity, p.Address AS PartnerAddress, " & _
                            "4 AS DocType, CAST(d.InvoiceNumber AS float) AS DocNo, d.InvoiceDate AS DocDate, " & _
                            " (o.Qtty * o.PriceOut) AS TotalSum, (o.PriceOut - o.VatOut) AS InvoicePrice, " & _
                            "o.Qtty AS Qtty, o.PriceOut AS Price, " & _
                            "(SELECT TOP 1 pt.PaymentMethod FROM paymenttypes pt, payments WHERE pt.ID = payments.Type AND payments.OperType = o.OperType AND payments.Acct = o.Acct AND payments.Mode = 1) AS PaymentMethod " & _
                            "FROM operations o, documents d, partners p, goods g " & _
                            "WHERE o.OperType = d.OperType AND o.Acct = d.Acct " & _
                            "AND o.PartnerID = p.ID AND o.GoodID = g.ID " & _
                            "AND o.OperType = ? " & _
                             docNoFilter &
                             " ORDER BY 12"

            ' Each row is one credit-note operation line.
            Dim readerInvoices As IDataReader = dbApplication.ExecuteReader(sqlQueryText, params)
            While readerInvoices.Read()
                Dim invoicePrice As Double = CDbl(readerInvoices("Price"))
                Dim qtty As Double = CDbl(readerInvoices("Qtty"))
                Dim docNewRow As DataRow = dsExportOutgoingDocuments.Tables(0).NewRow
                dsExportOutgoingDocuments.Tables(0).BeginInit()
                docNewRow("ItemCode") = readerInvoices("ItemCode")
                docNewRow("ItemName") = readerInvoices("ItemName")
                docNewRow("ItemMeasure") = readerInvoices("ItemMeasure")
                docNewRow("PartnerCode") = readerInvoices("PartnerCode")
                docNewRow("PartnerName") = readerInvoices("PartnerName")
                docNewRow("PartnerMOL") = readerInvoices("PartnerMOL")
                docNewRow("PartnerTaxNo") = readerInvoices("PartnerTaxNo")
                docNewRow("PartnerBulstat") = readerInvoices("PartnerBulstat")
                docNewRow("PartnerCity") = readerInvoices("PartnerCity")
                docNewRow("PartnerAddress") = readerInvoices("PartnerAddress")
                docNewRow("DocType") = readerInvoices("DocType")
                docNewRow("DocNo") = Format(readerInvoices("DocNo"), "0000000000")
                docNewRow("DocDate") = CDate(readerInvoices("DocDate")).ToString("dd.MM.yyyy")
                ' Only DocTotal uses the net price here.
                If isVATIncluded Then
                    docNewRow("DocTotal") = MIRound(qtty * CDbl(readerInvoices("InvoicePrice")), sumRounding)
                Else
                    docNewRow("DocTotal") = MIRound(qtty * invoicePrice, sumRounding)
                End If
                docNewRow("Qtty") = MIRound(qtty, qttyRounding)
                ' Price stays gross PriceOut rounded to six places.
                docNewRow("Price") = MIRound(invoicePrice, priceRounding)
                ' A NULL from the sub-select becomes 0.
                If Not readerInvoices("PaymentMethod") Is Nothing AndAlso Convert.DBNull IsNot readerInvoices("PaymentMethod") Then
                    docNewRow("PaymentMethod") = readerInvoices("PaymentMethod")
                Else
                    docNewRow("PaymentMethod") = 0
                End If
                dsExportOutgoingDocuments.Tables(0).EndInit()
                dsExportOutgoingDocuments.Tables(0).Rows.Add(docNewRow)

            End While
            ' The outgoing table now holds these rows for ExportData.
            readerInvoices.Close()
        End Sub
        ''' <summary>
        ''' The Fill methods must run first; this method only reworks and writes what they
        ''' collected. With isVATIncluded, outgoing prices are reworked before anything is written.
        ''' Incoming rows go to BNIncoming.txt and outgoing rows to BNOutgoing.txt, both under the
        ''' application data path.
        ''' </summary>
        Public Sub ExportData() Implements IAccountingExport.ExportData
            ' Only the outgoing table is ever passed to the rework. Incoming rows are written
            ' exactly as filled.
            If isVATIncluded Then
                ' Runs before either file is written, so any change it makes to the outgoing table
                ' reaches BNOutgoing.txt.
                ChangePricesWithoutVAT()
            End If
            ' RowID is named as the column to skip. The incoming file is written first.
            WriteTable(dsExportIncomingDocuments, IO.Path.Combine(GetApplicationDataPath, "BNIncoming.txt"), "RowID")
            ' Each call opens its own writer, so BNOutgoing.txt is replaced even when the outgoing
            ' table is empty, leaving an empty file.
            WriteTable(dsExportOutgoingDocuments, IO.Path.Combine(GetApplicationDataPath, "BNOutgoing.txt"), "RowID")
        End Sub
#End Region

#Region "Private Methods"
        ''' <summary>
        ''' Writes one line per row, with fields in the column order of InitExportDataSet, separated
        ''' by fieldSplitter. The file is replaced, not appended to, and is written in code page
        ''' 1251.
        ''' </summary>
        Private Sub WriteTable(ByRef dsExport As DataSet, ByVal fileName As String, ByVal exceptColumn As String)
            ' Code page 1251 is Windows Cyrillic. Characters it cannot hold are replaced by the
            ' encoder's fallback character.
            Dim encode As Text.Encoding = Text.Encoding.GetEncoding(1251)
            ' Passing False for append truncates an existing file or creates a new one. If opening
            ' throws, the Try is never entered and there is no writer to close.
            Dim tableContent As System.IO.StreamWriter = New System.IO.StreamWriter(fileName, False, encode)
            ' Only the first table is written; each DataSet built by InitExportDataSet holds
            ' exactly one.
            Dim dtExportOldDoc As DataTable = dsExport.Tables(0)
            Try

            ' Rows are written in table order: Fill call order first, then each query's ORDER BY.
            For Each dataRowOldDoc As DataRow In dtExportOldDoc.Rows
                ' Columns are read by index, so the file's field order follows the order in which
                ' InitExportDataSet adds them.
                For i As Integer = 0 To dtExportOldDoc.Columns.Count - 1
                    ' The skipped column gets no value and no separator. RowID is the first
                    ' column, so skipping it leaves no stray separator. An excluded last column
                    ' would leave a trailing one on the column before it.
                    If dtExportOldDoc.Columns(i).ColumnName <> exceptColumn Then
                        ' The last column ends the line with no separator after it.
                        If i = dtExportOldDoc.Columns.Count - 1 Then
                            ' CStr formats Doubles with the current culture, so the decimal
                            ' separator in the file follows it. Example: 8.33 can be written as
                            ' 8,33.
                            tableContent.Write(If(dataRowOldDoc.IsNull(i), String.Empty, CStr(dataRowOldDoc(i))))
                        Else
                            tableContent.Write(If(dataRowOldDoc.IsNull(i), String.Empty, CStr(dataRowOldDoc(i))) + fieldSplitter)
                        End If
                    End If
                Next
                ' WriteLine with no argument ends the row with Environment.NewLine.
                tableContent.WriteLine()
            Next
            Finally
                ' Close flushes buffered text to the file; it runs even if a row fails to convert.
                tableContent.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds one schema and gives each DataSet its own copy. The column order here is the
        ''' field order of the export files. RowID is an auto-increment primary key used for
        ''' Rows.Find, and WriteTable leaves it out of the files. Clone copies the structure and the
        ''' key but no rows.
        ''' </summary>
        Private Sub InitExportDataSet()
            ' The table name is shared by both copies, since the clone keeps it.
            Dim dtContentTable As New DataTable("ExportTable")
            ' Integer key, first column. Its position is what lets WriteTable skip it without
            ' leaving a leading separator.
            Dim dtIdColumnOldDoc As DataColumn = dtContentTable.Columns.Add("RowID", GetType(Integer))
            ' AutoIncrement starts at 0 and steps by 1 by default, so the first row in each table
            ' gets RowID 0. The clone keeps these settings.
            dtIdColumnOldDoc.AutoIncrement = True

            dtContentTable.Columns.Add("ItemCode", GetType(String))
            dtContentTable.Columns.Add("ItemName", GetType(String))
            dtContentTable.Columns.Add("ItemMeasure", GetType(String))
            dtContentTable.Columns.Add("PartnerCode", GetType(String))
            dtContentTable.Columns.Add("PartnerName", GetType(String))
            dtContentTable.Columns.Add("PartnerMOL", GetType(String))
            dtContentTable.Columns.Add("PartnerTaxNo", GetType(String))
            dtContentTable.Columns.Add("PartnerBulstat", GetType(String))
            dtContentTable.Columns.Add("PartnerCity", GetType(String))
            dtContentTable.Columns.Add("PartnerAddress", GetType(String))
            ' DocType holds the constant from each query: 1, 3, 4 or 5.
            dtContentTable.Columns.Add("DocType", GetType(Integer))
            ' DocNo and DocDate hold formatted text, so the grouping in ChangePricesWithoutVAT
            ' compares text, not numbers.
            dtContentTable.Columns.Add("DocNo", GetType(String))
            dtContentTable.Columns.Add("DocDate", GetType(String))
            ' DocTotal, Qtty and Price are Doubles in the table. ChangePricesWithoutVAT converts
            ' them to Decimal for the cent arithmetic.
            dtContentTable.Columns.Add("DocTotal", GetType(Double))
            dtContentTable.Columns.Add("Qtty", GetType(Double))
            dtContentTable.Columns.Add("Price", GetType(Double))
            ' Integer column, so whatever the reader returns for PaymentMethod is converted to
            ' Integer when it is stored.
            dtContentTable.Columns.Add("PaymentMethod", GetType(Integer))
            ' Setting the key makes Rows.Find by RowID possible and makes Rows.Add reject a
            ' duplicate RowID.
            dtContentTable.PrimaryKey = New DataColumn() {dtIdColumnOldDoc}

            ' Both tables keep the name ExportTable. Each sits in its own DataSet, so the names do
            ' not clash.
            Dim dtContentOldTable As DataTable = dtContentTable.Clone()
            dsExportOutgoingDocuments = New DataSet("ExportOutgoingData")
            dsExportIncomingDocuments = New DataSet("ExportIncomingData")
            ' The original table goes to the outgoing DataSet, the one later reworked.
            dsExportOutgoingDocuments.Tables.Add(dtContentTable)
            ' The clone goes to the incoming DataSet.
            dsExportIncomingDocuments.Tables.Add(dtContentOldTable)
        End Sub

        ''' <summary>
        ''' A Nothing date (Date.MinValue) leaves that end of the range open; two Nothing dates mean
        ''' no date filter at all. The returned state decides which placeholders and parameters each
        ''' Fill method adds.
        ''' </summary>
        Private Function GetDateFilterState(ByVal docDateFrom As Date, ByVal docDateTo As Date) As EnumDocFilter
            ' Example: dateFrom left as Nothing and dateTo set gives To, so the query uses only an
            ' upper bound.
            If docDateFrom <> Nothing AndAlso docDateTo <> Nothing Then
                Return EnumDocFilter.Both
            ElseIf docDateFrom <> Nothing Then
                Return EnumDocFilter.From
            ElseIf docDateTo <> Nothing Then
                Return EnumDocFilter.To
            Else : Return EnumDocFilter.None
            End If
        End Function

        ''' <summary>
        ''' Zero or a negative number leaves that end open, so 0 for both ends exports every
        ''' document.
        ''' </summary>
        Private Function GetDocumentsFilterState(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) As EnumDocFilter
            ' Example: 5 and 0 give From, which means number 5 and above. -1 and 8 give To, which
            ' means 8 and below.
            If docNoFrom > 0 AndAlso docNoTo > 0 Then
                Return EnumDocFilter.Both
            ElseIf docNoFrom > 0 Then
                Return EnumDocFilter.From
            ElseIf docNoTo > 0 Then
                Return EnumDocFilter.To
            Else : Return EnumDocFilter.None
            End If
        End Function

        ''' <summary>
        ''' Groups the outgoing rows into documents by DocNo and reprices each group against its own
        ''' total. Rows of one document must be adjacent. A DocNo that appears again after another
        ''' document starts a new group with a separate total. Each Fill query sorts by DocNo, but
        ''' rows from separate Fill calls are simply appended one after another.
        ''' </summary>
        Private Sub ChangePricesWithoutVAT()
            ' Holds the DocNo text of the previous row, so a change of text marks the start of a
            ' new document.
            Dim documentNo As String = String.Empty
            ' Decimal, so the gross sum adds up without binary drift. The Double values from the
            ' table are converted as they are read.
            Dim documentTotal As Decimal = 0D
            ' Stays Nothing until the first row arrives. An empty outgoing table leaves it
            ' Nothing, and nothing is adjusted.
            Dim doc As List(Of DocumentLine) = Nothing
            Dim row As DocumentLine

            ' Walks the outgoing rows in insertion order, the same order in which WriteTable will
            ' write them.
            For Each dataRowOldDoc As DataRow In dsExportOutgoingDocuments.Tables(0).Rows
                ' documentNo starts empty, so the first row always opens a group. A group is only
                ' processed when the next DocNo starts.
                If CStr(dataRowOldDoc("DocNo")) <> documentNo Then
                    ' The previous group is finished before a new one starts.
                    If Not doc Is Nothing Then
                        AdjustPricesToFitTaxBase(doc, documentTotal)
                        ' Prices are written back right after each group is adjusted, before the
                        ' next group is built.
                        ChangePricesInExportTable(doc)
                    End If
                    ' Each group starts from a zero total.
                    documentTotal = 0D
                    doc = New List(Of DocumentLine)
                End If
                ' Each DocumentLine carries its RowID, so ChangePricesInExportTable can find the
                ' same DataRow later.
                row = New DocumentLine
                row.RowID = CInt(dataRowOldDoc("RowID"))
                ' Qtty and Price are the values the Fill methods already rounded.
                row.Quantity = CDec(dataRowOldDoc("Qtty"))
                row.Price = CDec(dataRowOldDoc("Price"))
                ' Total of the stored prices before any change. This total divided by 1.2 is the
                ' target the adjusted lines must meet.
                documentTotal += row.Quantity * row.Price
                ' The line joins the group that is currently open.
                doc.Add(row)

                ' Updated after the line is added, so the comparison on the next row sees this
                ' row's DocNo.
                documentNo = CStr(dataRowOldDoc("DocNo"))
            Next

            ' Processes the last document, which no later change of DocNo would close.
            If Not doc Is Nothing Then
                ' Same two steps as for any earlier group.
                AdjustPricesToFitTaxBase(doc, documentTotal)
                ChangePricesInExportTable(doc)
            End If
        End Sub

        ''' <summary>
        ''' Finds each line in the outgoing table by RowID, which works through the primary key set
        ''' in InitExportDataSet.
        ''' </summary>
        Private Sub ChangePricesInExportTable(ByVal doc As List(Of DocumentLine))
            ' Reused for each line of the document.
            Dim newDataRow As DataRow
            For Each row As DocumentLine In doc
                ' Find returns Nothing for an unknown key. Every RowID here was read from this
                ' same table.
                newDataRow = dsExportOutgoingDocuments.Tables(0).Rows.Find(row.RowID)
                ' The table is written only when isVATIncluded is False. DocTotal is then
                ' recomputed from the new price, so the line and its total agree.
                If Not isVATIncluded Then
                    newDataRow("Price") = row.Price
                    ' Example: quantity 3 at 8.34 gives DocTotal 25.02.
                    newDataRow("DocTotal") = MIRound(Convert.ToDouble(row.Quantity * row.Price), sumRounding)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Turns each line price into a net price rounded to cents, then moves a few prices by one
        ''' cent so the lines add up to the document's gross total divided by 1.2, rounded to cents.
        ''' Example: two lines of quantity 1 at 10.00 give a gross total of 20. Each price becomes
        ''' 8.33, the lines add up to 16.66, the target is 16.67, and the first line is raised to
        ''' 8.34.
        ''' </summary>
        Private Sub AdjustPricesToFitTaxBase(ByRef doc As List(Of DocumentLine), ByVal documentTotal As Decimal)
            ' After this loop, differenceBetweenPrices is the number of cents by which the rounded
            ' lines fall short of the rounded net total. A positive value means prices must rise.
            ' Example: one line of quantity 3 at 10.00 gives 8.33, a line sum of 24.99, a target
            ' of 25.00 and a gap of 1.
            Dim taxBaseSum As Decimal = 0D
            ' Prices are changed on the DocumentLine objects themselves, and
            ' ChangePricesInExportTable later reads those same objects.
            For Each row As DocumentLine In doc
                ' Each line loses VAT on its own and is rounded to cents, which is what opens the
                ' gap. Example: 10.00 / 1.2 = 8.333... becomes 8.33.
                row.Price = CDec(MIRound(CDbl(row.Price) / 1.2, sumRounding))
                ' Adds the rounded net line sums; the gap is measured against this total.
                taxBaseSum += row.Price * row.Quantity
            Next

            'Vazstanoviavane na bazata ot dokumenta
            Dim differenceBetweenPrices As Integer = -CInt((MIRound(Convert.ToDouble(taxBaseSum), sumRounding) - MIRound(Convert.ToDouble(documentTotal) / 1.2, sumRounding)) * 100)
            ' Keys are signed sums of line quantities reached so far; each value is the sum it was
            ' reached from. Moving a price by one cent on a line with quantity q moves the line
            ' sum by q cents. So a key equal to the cent gap names a set of lines whose one-cent
            ' changes close it exactly.
            Dim differenceDictionary As Dictionary(Of Decimal, Decimal)
            ' Example: one line of quantity 3 cannot close a gap of 1. The reachable sums are 0, 3
            ' and -3, none equals 1, and the nearest, 0, leaves the price at 8.33. For whole
            ' quantities, the keys are limited to the whole numbers between minus and plus the
            ' total quantity.
            differenceDictionary = New Dictionary(Of Decimal, Decimal)
            ' A zero gap leaves the rounded prices as they are.
            If differenceBetweenPrices <> 0 Then
                ' Stays Nothing until a combination is chosen. The row loop and the nearest-sum
                ' step both test it.
                Dim changedQuantities As List(Of Decimal) = Nothing
                ' The empty combination. FindChangedQuantities stops when it walks back to this
                ' key.
                differenceDictionary.Add(0, 0)
                ' Lines are tried in document order, so earlier lines set the first path kept for
                ' each sum.
                For Each row As DocumentLine In doc
                    ' New sums for this row are collected here first. That way
                    ' differenceDictionary is not changed while it is being enumerated, and each
                    ' row's quantity is added or subtracted at most once along any path.
                    Dim rowDiffDictionary As Dictionary(Of Decimal, Decimal) = New Dictionary(Of Decimal, Decimal)
                    For Each dictionaryRow As KeyValuePair(Of Decimal, Decimal) In differenceDictionary
                        ' Each existing sum can be extended by this quantity upwards or downwards,
                        ' or left as it is, which is the existing key itself.
                        Dim posValue As Decimal = dictionaryRow.Key + row.Quantity
                        Dim negValue As Decimal = dictionaryRow.Key - row.Quantity
                        Dim canAddPosValue As Boolean = True
                        Dim canAddNegValue As Boolean = True

                        ' Only the first path to a given sum is kept, since adding an existing key
                        ' again would throw.
                        If differenceDictionary.ContainsKey(posValue) OrElse rowDiffDictionary.ContainsKey(posValue) Then
                            canAddPosValue = False
                        End If
                        If differenceDictionary.ContainsKey(negValue) OrElse rowDiffDictionary.ContainsKey(negValue) Then
                            canAddNegValue = False
                        End If

                        ' Exact match: this row's sums are merged and the path is traced back. The
                        ' jump out of both loops must follow at once. differenceDictionary has
                        ' just been changed inside its own For Each, and going on with that
                        ' enumeration would throw.
                        If posValue = differenceBetweenPrices Then
                            ' The gap key cannot already be present: the gap is never 0, and any
                            ' earlier sum equal to it would already have ended the search. So this
                            ' Add does not throw.
                            rowDiffDictionary.Add(posValue, dictionaryRow.Key)
                            For Each rowDifference As KeyValuePair(Of Decimal, Decimal) In rowDiffDictionary
                                differenceDictionary.Add(rowDifference.Key, rowDifference.Value)
                            Next
                            ' The chain is traced on the merged table, which now holds the path to
                            ' posValue.
                            changedQuantities = FindChangedQuantities(differenceDictionary, posValue)
                            GoTo ChangeDoc
                        ElseIf negValue = differenceBetweenPrices Then
                            ' The same invariant applies to the negative side.
                            rowDiffDictionary.Add(negValue, dictionaryRow.Key)
                            For Each rowDifference As KeyValuePair(Of Decimal, Decimal) In rowDiffDictionary
                                differenceDictionary.Add(rowDifference.Key, rowDifference.Value)
                            Next
                            changedQuantities = FindChangedQuantities(differenceDictionary, negValue)
                            GoTo ChangeDoc
                        End If
                        ' New sums are collected apart from the table being enumerated; they are
                        ' merged only after the pass.
                        If canAddPosValue Then
                            rowDiffDictionary.Add(posValue, dictionaryRow.Key)
                        End If
                        If canAddNegValue Then
                            rowDiffDictionary.Add(negValue, dictionaryRow.Key)
                        End If
                    Next
' Reached either after a full pass over this row's sums, or by the jump above with
' changedQuantities set, which then ends the row loop.
ChangeDoc:
                    ' Without a match, this row's sums join the table before the next row is
                    ' tried.
                    If changedQuantities Is Nothing Then
                        ' Merges this row's new sums so that the next row can extend them.
                        For Each rowDifference As KeyValuePair(Of Decimal, Decimal) In rowDiffDictionary
                            differenceDictionary.Add(rowDifference.Key, rowDifference.Value)
                        Next
                    Else
                        ' Ends the row loop once a combination is chosen; later rows are not
                        ' tried.
                        Exit For
                    End If
                Next
                ' No exact match: the reachable sum nearest the gap is used instead, so the cents
                ' left over are as few as the quantities allow. On a tie, the first key met in the
                ' enumeration wins.
                If changedQuantities Is Nothing Then
                    ' A key is always found, since 0 is in the table and its distance is below
                    ' Decimal.MaxValue.
                    Dim minDifference As Decimal = Decimal.MaxValue
                    Dim difference As Decimal = Decimal.MaxValue
                    For Each rowDiff As KeyValuePair(Of Decimal, Decimal) In differenceDictionary
                        If Math.Abs(rowDiff.Key - differenceBetweenPrices) < minDifference Then
                            minDifference = Math.Abs(rowDiff.Key - differenceBetweenPrices)
                            difference = rowDiff.Key
                        End If
                    Next
                    ' If the nearest key is 0, the chain has a single step of 0, which matches no
                    ' line with a nonzero quantity, so those prices stay as rounded.
                    changedQuantities = FindChangedQuantities(differenceDictionary, difference)
                End If
                ' Marks lines already changed, so two equal quantities in the combination move two
                ' different lines, not one line twice. Only indexes 0 to doc.Count - 1 are used.
                Dim temp(doc.Count) As Boolean
                ' Each signed quantity in the chain moves one line by one cent.
                For Each changedQuantity As Decimal In changedQuantities
                    ' The first unmarked line with that quantity is taken, so among equal
                    ' quantities the earlier line moves.
                    For index As Integer = 0 To doc.Count - 1
                        ' Quantities are compared as absolute values, since subtracted steps are
                        ' stored as negatives.
                        If doc(index).Quantity = Math.Abs(changedQuantity) AndAlso Not temp(index) Then
                            temp(index) = True
                            ' Quantity / changedQuantity is 1 or -1, so the price moves by exactly
                            ' one cent. It goes up for a quantity that was added and down for one
                            ' that was subtracted. Example: quantity 3 picked as -3 turns 8.33
                            ' into 8.32.
                            doc(index).Price += 0.01D * (doc(index).Quantity / changedQuantity)
                            ' Stops at the first matching line, so a step never moves two lines.
                            Exit For
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Walks the chain of predecessors from sum back to 0 and returns the signed quantity added
        ''' at each step. Example: with {0:0, 3:0, 4:3} and sum 4, it returns 1 and then 3. sum must
        ''' be a key, and its chain must end at the 0 entry.
        ''' </summary>
        Private Function FindChangedQuantities(ByVal dict As Dictionary(Of Decimal, Decimal), ByVal sum As Decimal) As List(Of Decimal)
            ' Steps are listed from the target sum back towards 0, in the reverse of the order
            ' they were added.
            Dim result As New List(Of Decimal)
            ' The test follows the body, so even a sum of 0 yields one step, namely 0.
            Do
                ' A step is a sum minus the sum it was reached from, which is the signed quantity
                ' of one line.
                result.Add(sum - dict(sum))
                ' dict(sum) throws KeyNotFoundException if sum is not a key.
                sum = dict(sum)
            Loop Until sum = 0
            ' The signed steps are returned; the caller matches them to lines by absolute
            ' quantity.
            Return result
        End Function
        Public Sub FillReceivedCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData

        End Sub

        Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData

        End Sub

        Public Sub FillReceivedDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData

        End Sub

        Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData

        End Sub
#End Region

        ''' <summary>
        ''' The operation types this export reads, as stored in operations.OperType: purchases are
        ''' deliveries (1) and goods taken on consignment (42), sales are sales (2) and consignment
        ''' accounting (16), as in the other Business Navigator exports.
        ''' </summary>
        Private Enum EnumOperType
            ''' <summary>
            ''' In the receipt queries these members are joined into the SQL text with &amp;, which
            ''' writes them as their numbers.
            ''' </summary>
            BuyInvoice = 1
            ''' <summary>
            ''' Bound together with BuyInvoice in every purchase query.
            ''' </summary>
            BuyReceipt = 42
            ''' <summary>
            ''' Bound together with Retail in every sale query.
            ''' </summary>
            SaleInvoice = 2
            ''' <summary>
            ''' Counted as a sale type, so its documents go to the outgoing table.
            ''' </summary>
            Retail = 16
            ''' <summary>
            ''' Read alone by the debit note queries, where it fills the single type placeholder.
            ''' </summary>
            DebitNote = 26
            ''' <summary>
            ''' Read alone by the credit note queries, where it fills the single type placeholder.
            ''' </summary>
            CreditNote = 27
        End Enum

    End Class
End Namespace
